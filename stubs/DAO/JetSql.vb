' Stand-in for DAO: turns the Jet SQL that the parts send into SQLite, only where the two dialects
' differ for that SQL, and converts values between Jet's types and what the SQLite file stores.
Imports System.Globalization
Imports System.Text
Imports Microsoft.VisualBasic.CompilerServices
Imports Mono.Data.Sqlite

Namespace DAO

    Friend Enum TokKind
        Space
        Str
        DateLit
        Ident
        Bracket
        Number
        Op
    End Enum

    Friend Class Tok
        Public Kind As TokKind
        Public Text As String
        Public Sub New(k As TokKind, t As String)
            Kind = k
            Text = t
        End Sub
        ''' <summary>The name of an identifier, without its brackets.</summary>
        Public ReadOnly Property Name As String
            Get
                If Kind = TokKind.Bracket Then Return Text.Substring(1, Text.Length - 2)
                Return Text
            End Get
        End Property
        Public Function IsWord(w As String) As Boolean
            Return Kind = TokKind.Ident AndAlso String.Equals(Text, w, StringComparison.OrdinalIgnoreCase)
        End Function
        Public ReadOnly Property IsName As Boolean
            Get
                Return Kind = TokKind.Ident OrElse Kind = TokKind.Bracket
            End Get
        End Property
    End Class

    ''' <summary>A Jet statement translated to SQLite, with what the recordset needs to update its rows.</summary>
    Friend Class SqlPlan
        Public Sql As String
        Public ParamNames As New List(Of String)
        Public ParamTypes As New List(Of String)
        ''' <summary>Tables of the FROM clause (name, alias) whose rowid is selected first as __rid0, __rid1…</summary>
        Public Tables As New List(Of String())
    End Class

    Friend Module JetSql

        Friend ReadOnly StoreDateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private ReadOnly EndOfFrom As String() = {"WHERE", "GROUP", "ORDER", "HAVING", "UNION", "LIMIT"}
        Private ReadOnly NotAlias As String() = {"ON", "INNER", "LEFT", "RIGHT", "OUTER", "JOIN", "CROSS", "FULL", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "LIMIT", "IN"}

        Friend Function Tokenize(s As String) As List(Of Tok)
            Dim l As New List(Of Tok)
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                Dim j = i + 1
                If Char.IsWhiteSpace(c) Then
                    While j < s.Length AndAlso Char.IsWhiteSpace(s(j))
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Space, s.Substring(i, j - i)))
                ElseIf c = "'"c OrElse c = """"c Then
                    ' a doubled quote stands for one quote inside the literal
                    While j < s.Length
                        If s(j) = c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = c Then
                                j += 2
                                Continue While
                            End If
                            j += 1
                            Exit While
                        End If
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Str, s.Substring(i, j - i)))
                ElseIf c = "#"c AndAlso s.IndexOf("#"c, j) > 0 Then
                    j = s.IndexOf("#"c, j) + 1
                    l.Add(New Tok(TokKind.DateLit, s.Substring(i, j - i)))
                ElseIf c = "["c Then
                    j = s.IndexOf("]"c, j)
                    j = If(j < 0, s.Length, j + 1)
                    l.Add(New Tok(TokKind.Bracket, s.Substring(i, j - i)))
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < s.Length AndAlso Char.IsDigit(s(j))) Then
                    While j < s.Length AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c)
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Number, s.Substring(i, j - i)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c)
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Ident, s.Substring(i, j - i)))
                Else
                    If j < s.Length AndAlso ((c = "<"c AndAlso (s(j) = ">"c OrElse s(j) = "="c)) OrElse (c = ">"c AndAlso s(j) = "="c)) Then j += 1
                    l.Add(New Tok(TokKind.Op, s.Substring(i, j - i)))
                End If
                i = j
            End While
            Return l
        End Function

        ''' <summary>The text of a string literal ('…' or "…").</summary>
        Friend Function StrValue(t As Tok) As String
            Dim q = t.Text(0)
            Dim inner = t.Text.Substring(1, Math.Max(0, t.Text.Length - 2))
            Return inner.Replace(q & q, q)
        End Function

        Friend Function Quote(s As String) As String
            Return "'" & s.Replace("'", "''") & "'"
        End Function

        ''' <summary>A Jet date literal: month first (#mm/dd/yyyy#), day first where the month can't be one, or ISO.</summary>
        Friend Function ParseJetDate(lit As String) As Date
            Dim s = lit.Trim("#"c).Trim()
            Dim d As Date
            Dim fmts = {"M/d/yyyy", "M/d/yyyy H:m:s", "M/d/yyyy H:m", "M/d/yy", "d/M/yyyy", "d/M/yyyy H:m:s", "yyyy-M-d", "yyyy-M-d H:m:s", "H:m:s", "H:m"}
            If Date.TryParseExact(s, fmts, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces Or DateTimeStyles.NoCurrentDateDefault, d) Then
                If d.Year = 1 Then d = New Date(1899, 12, 30).Add(d.TimeOfDay)
                Return d
            End If
            Return Date.Parse(s, CultureInfo.InvariantCulture)
        End Function

        Private Function NextSig(t As List(Of Tok), i As Integer) As Integer
            Dim k = i + 1
            While k < t.Count AndAlso t(k).Kind = TokKind.Space
                k += 1
            End While
            Return k
        End Function

        Private Function PrevSig(t As List(Of Tok), i As Integer) As Integer
            Dim k = i - 1
            While k >= 0 AndAlso t(k).Kind = TokKind.Space
                k -= 1
            End While
            Return k
        End Function

        ''' <summary>
        ''' Jet SQL to SQLite. The PARAMETERS clause of a query definition is read off and its names become
        ''' SQLite parameters. When withRowids is set and the statement is a plain SELECT, the rowid of each table
        ''' of its FROM clause is selected first, so the recordset can write its rows back.
        ''' </summary>
        Friend Function Translate(jet As String, withRowids As Boolean) As SqlPlan
            Dim plan As New SqlPlan
            Dim t = Tokenize(jet)
            ' PARAMETERS a Text (255), b Long; …
            Dim f = NextSig(t, -1)
            If f < t.Count AndAlso t(f).IsWord("PARAMETERS") Then
                Dim k = NextSig(t, f)
                While k < t.Count AndAlso Not (t(k).Kind = TokKind.Op AndAlso t(k).Text = ";")
                    If t(k).IsName Then
                        plan.ParamNames.Add(t(k).Name)
                        Dim ty = NextSig(t, k)
                        plan.ParamTypes.Add(If(ty < t.Count AndAlso t(ty).Kind = TokKind.Ident, t(ty).Text, ""))
                        ' skip to the next comma or the semicolon
                        While k < t.Count AndAlso Not (t(k).Kind = TokKind.Op AndAlso (t(k).Text = "," OrElse t(k).Text = ";"))
                            k += 1
                        End While
                        If k < t.Count AndAlso t(k).Text = "," Then k += 1
                    Else
                        k += 1
                    End If
                End While
                t.RemoveRange(0, Math.Min(k + 1, t.Count))
            End If

            Dim first = NextSig(t, -1)
            Dim isSelect = first < t.Count AndAlso t(first).IsWord("SELECT")
            Dim isDelete = first < t.Count AndAlso t(first).IsWord("DELETE")
            Dim limit As String = Nothing
            Dim depth = 0
            Dim i = 0
            While i < t.Count
                Dim tk = t(i)
                If tk.Kind = TokKind.Op AndAlso tk.Text = "(" Then depth += 1
                If tk.Kind = TokKind.Op AndAlso tk.Text = ")" Then depth -= 1
                Select Case tk.Kind
                    Case TokKind.Str
                        If tk.Text(0) = """"c Then tk.Text = Quote(StrValue(tk))
                    Case TokKind.DateLit
                        tk.Kind = TokKind.Str
                        tk.Text = Quote(ParseJetDate(tk.Text).ToString(StoreDateFormat, CultureInfo.InvariantCulture))
                    Case TokKind.Op
                        ' Jet's & treats Null as an empty string, but SQLite's || yields NULL when
                        ' either side is NULL. So "a" & Null gives "a" in Jet and NULL here.
                        If tk.Text = "&" Then tk.Text = "||"
                    Case TokKind.Ident, TokKind.Bracket
                        Dim pi = plan.ParamNames.FindIndex(Function(n) String.Equals(n, tk.Name, StringComparison.OrdinalIgnoreCase))
                        If pi >= 0 Then
                            tk.Kind = TokKind.Ident
                            tk.Text = "@p" & pi
                        ElseIf tk.Kind = TokKind.Ident Then
                            Select Case tk.Text.ToUpperInvariant()
                                Case "TRUE"
                                    tk.Text = "-1"
                                Case "FALSE"
                                    tk.Text = "0"
                                Case "YES", "NO"
                                    Dim p = PrevSig(t, i)
                                    If p >= 0 AndAlso t(p).Kind = TokKind.Op AndAlso (t(p).Text = "=" OrElse t(p).Text = "<>") Then
                                        tk.Text = If(tk.Text.ToUpperInvariant() = "YES", "-1", "0")
                                    End If
                                Case "DISTINCTROW"
                                    ' DISTINCTROW is simply dropped here, unlike Jet, where it
                                    ' removes rows that duplicate whole rows of the underlying
                                    ' tables.
                                    t.RemoveAt(i)
                                    If i < t.Count AndAlso t(i).Kind = TokKind.Space Then t.RemoveAt(i)
                                    Continue While
                                Case "TOP"
                                    Dim p = PrevSig(t, i)
                                    Dim n = NextSig(t, i)
                                    ' Only a TOP followed by a number, directly after SELECT or
                                    ' DISTINCT and outside any parentheses, becomes a LIMIT. TOP n
                                    ' PERCENT and a TOP inside a subquery stay as written, which
                                    ' SQLite does not accept, while Jet supports both.
                                    If depth = 0 AndAlso p >= 0 AndAlso (t(p).IsWord("SELECT") OrElse t(p).IsWord("DISTINCT")) AndAlso n < t.Count AndAlso t(n).Kind = TokKind.Number Then
                                        limit = t(n).Text
                                        t.RemoveRange(i, n - i + 1)
                                        Continue While
                                    End If
                            End Select
                        End If
                End Select
                i += 1
            End While

            ' DELETE * FROM t, DELETE t.a, t.b FROM t: SQLite takes DELETE FROM t
            If isDelete Then
                Dim d = NextSig(t, first)
                Dim fr = d
                While fr < t.Count AndAlso Not t(fr).IsWord("FROM")
                    fr += 1
                End While
                ' DELETE t.* FROM t LEFT JOIN u ON … WHERE …: the rows of t that the joined
                ' select finds, DELETE FROM t WHERE rowid IN (SELECT t.rowid FROM t LEFT JOIN u …)
                Dim target As String = Nothing
                For k = d To fr - 1
                    If target Is Nothing AndAlso t(k).IsName AndAlso k + 2 < fr AndAlso t(k + 1).Text = "." AndAlso t(k + 2).Text = "*" Then target = t(k).Text
                Next
                If fr < t.Count AndAlso fr > d Then t.RemoveRange(d, fr - d)
                fr = d
                If fr < t.Count AndAlso t.Skip(fr).TakeWhile(Function(x) Not x.IsWord("WHERE")).Any(Function(x) x.IsWord("JOIN")) Then
                    If target Is Nothing Then target = t.Skip(fr + 1).First(Function(x) x.IsName).Text
                    t.Insert(fr + 1, New Tok(TokKind.Op, " " & target & " WHERE rowid IN (SELECT " & target & ".rowid FROM"))
                    Dim fin = PrevSig(t, t.Count)
                    t.Insert(If(fin >= 0 AndAlso t(fin).Text = ";", fin, t.Count), New Tok(TokKind.Op, ")"))
                End If
            End If

            If isSelect AndAlso withRowids Then AddRowids(t, first, plan)

            Dim sb As New StringBuilder
            For Each tk In t
                sb.Append(tk.Text)
            Next
            Dim sql = sb.ToString().TrimEnd()
            If limit IsNot Nothing Then
                sql = sql.TrimEnd(";"c).TrimEnd() & " LIMIT " & limit
            End If
            plan.Sql = sql
            Return plan
        End Function

        ''' <summary>Finds the tables of the top-level FROM and selects their rowids in front of the select list.</summary>
        Private Sub AddRowids(t As List(Of Tok), sel As Integer, plan As SqlPlan)
            Dim depth = 0
            Dim from = -1
            For k = sel To t.Count - 1
                If t(k).Kind = TokKind.Op AndAlso t(k).Text = "(" Then depth += 1
                If t(k).Kind = TokKind.Op AndAlso t(k).Text = ")" Then depth -= 1
                If depth = 0 AndAlso (t(k).IsWord("UNION") OrElse t(k).IsWord("DISTINCT")) Then Return
                If depth = 0 AndAlso t(k).IsWord("FROM") AndAlso from < 0 Then from = k
            Next
            If from < 0 Then Return
            ' a table follows FROM, JOIN, a comma of the table list, or an opening parenthesis in those places
            Dim expectTable = True
            Dim inOn = False
            Dim k2 = NextSig(t, from)
            depth = 0
            While k2 < t.Count
                Dim tk = t(k2)
                If tk.Kind = TokKind.Op AndAlso tk.Text = "(" Then
                    Dim n = NextSig(t, k2)
                    If n < t.Count AndAlso t(n).IsWord("SELECT") Then Return
                    depth += 1
                ElseIf tk.Kind = TokKind.Op AndAlso tk.Text = ")" Then
                    depth -= 1
                    If depth < 0 Then Exit While
                ElseIf depth = 0 AndAlso tk.Kind = TokKind.Ident AndAlso Array.IndexOf(EndOfFrom, tk.Text.ToUpperInvariant()) >= 0 Then
                    Exit While
                ElseIf tk.Kind = TokKind.Op AndAlso tk.Text = ";" Then
                    Exit While
                End If
                If tk.IsName AndAlso expectTable Then
                    Dim name = tk.Name
                    Dim aliasName = name
                    Dim n = NextSig(t, k2)
                    If n < t.Count AndAlso t(n).IsWord("AS") Then n = NextSig(t, n)
                    If n < t.Count AndAlso t(n).IsName AndAlso Array.IndexOf(NotAlias, t(n).Text.ToUpperInvariant()) < 0 Then
                        aliasName = t(n).Name
                        k2 = n
                    End If
                    plan.Tables.Add({name, aliasName})
                    expectTable = False
                ElseIf tk.Kind <> TokKind.Space Then
                    If tk.IsWord("ON") Then inOn = True
                    If tk.IsWord("JOIN") Then inOn = False
                    expectTable = tk.IsWord("JOIN") OrElse (tk.Kind = TokKind.Op AndAlso ((tk.Text = "," AndAlso Not inOn) OrElse (tk.Text = "(" AndAlso expectTable)))
                End If
                k2 += 1
            End While
            If plan.Tables.Count = 0 Then Return
            Dim cols As New StringBuilder(" ")
            For r = 0 To plan.Tables.Count - 1
                cols.Append("[" & plan.Tables(r)(1) & "].rowid AS __rid" & r & ", ")
            Next
            t.Insert(sel + 1, New Tok(TokKind.Space, cols.ToString().TrimEnd()))
            t.Insert(sel + 2, New Tok(TokKind.Space, " "))
        End Sub

        ''' <summary>The Jet type of a column from the type it is declared with in the SQLite file.</summary>
        Friend Function TypeOfDecl(decl As String, ByRef size As Integer) As DataTypeEnum
            size = 0
            Dim d = If(decl, "").Trim().ToUpperInvariant()
            Dim p = d.IndexOf("("c)
            If p >= 0 Then
                Integer.TryParse(d.Substring(p + 1).TrimEnd(")"c).Split(","c)(0).Trim(), size)
                d = d.Substring(0, p).Trim()
            End If
            Select Case d
                Case "BIT", "BOOLEAN", "BOOL", "YESNO", "LOGICAL"
                    size = 1
                    Return DataTypeEnum.dbBoolean
                Case "BYTE", "TINYINT"
                    size = 1
                    Return DataTypeEnum.dbByte
                Case "SHORT", "SMALLINT"
                    size = 2
                    Return DataTypeEnum.dbInteger
                Case "LONG", "INTEGER", "INT", "COUNTER", "AUTOINCREMENT"
                    size = 4
                    Return DataTypeEnum.dbLong
                Case "CURRENCY", "MONEY"
                    size = 8
                    Return DataTypeEnum.dbCurrency
                Case "SINGLE"
                    size = 4
                    Return DataTypeEnum.dbSingle
                Case "DOUBLE", "FLOAT", "REAL", "NUMERIC", "DECIMAL", "NUMBER"
                    size = 8
                    Return DataTypeEnum.dbDouble
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP"
                    size = 8
                    Return DataTypeEnum.dbDate
                Case "LONGBINARY", "BLOB", "IMAGE", "OLEOBJECT", "BINARY", "VARBINARY"
                    Return DataTypeEnum.dbLongBinary
                Case "MEMO", "LONGTEXT", "NOTE"
                    Return DataTypeEnum.dbMemo
                Case ""
                    Return 0
                Case Else
                    If size = 0 Then size = 255
                    Return DataTypeEnum.dbText
            End Select
        End Function

        Friend Function DeclOfType(type As DataTypeEnum, size As Integer) As String
            Select Case type
                Case DataTypeEnum.dbBoolean : Return "BIT"
                Case DataTypeEnum.dbByte : Return "BYTE"
                Case DataTypeEnum.dbInteger : Return "SHORT"
                Case DataTypeEnum.dbLong : Return "LONG"
                Case DataTypeEnum.dbCurrency : Return "CURRENCY"
                Case DataTypeEnum.dbSingle : Return "SINGLE"
                Case DataTypeEnum.dbDouble : Return "DOUBLE"
                Case DataTypeEnum.dbDate : Return "DATETIME"
                Case DataTypeEnum.dbLongBinary : Return "LONGBINARY"
                Case DataTypeEnum.dbMemo : Return "MEMO"
                Case Else : Return "TEXT(" & If(size > 0, size, 255) & ")"
            End Select
        End Function

        Private Function IsStoredDate(s As String) As Boolean
            Return s.Length = 19 AndAlso s(4) = "-"c AndAlso s(7) = "-"c AndAlso s(10) = " "c AndAlso s(13) = ":"c AndAlso Char.IsDigit(s(0))
        End Function

        ''' <summary>A value read from the file, typed as Jet gives it for a column of that type (0: no declared type).</summary>
        Friend Function FromStore(v As Object, type As DataTypeEnum) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            Try
                Select Case type
                    Case DataTypeEnum.dbBoolean
                        If TypeOf v Is Boolean Then Return v
                        Return CDbl(v) <> 0
                    Case DataTypeEnum.dbByte : Return CByte(v)
                    Case DataTypeEnum.dbInteger : Return CShort(v)
                    Case DataTypeEnum.dbLong : Return CInt(v)
                    Case DataTypeEnum.dbCurrency : Return CDec(v)
                    Case DataTypeEnum.dbSingle : Return CSng(v)
                    Case DataTypeEnum.dbDouble : Return CDbl(v)
                    Case DataTypeEnum.dbDate
                        If TypeOf v Is Date Then Return v
                        If TypeOf v Is String Then Return ToDate(CStr(v))
                        Return Date.FromOADate(CDbl(v))
                    Case DataTypeEnum.dbText, DataTypeEnum.dbMemo
                        If TypeOf v Is Date Then Return CDate(v).ToString(StoreDateFormat, CultureInfo.InvariantCulture)
                        Return Convert.ToString(v, CultureInfo.InvariantCulture)
                    Case 0
                        If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                        If TypeOf v Is String AndAlso IsStoredDate(CStr(v)) Then Return ToDate(CStr(v))
                End Select
            Catch ex As InvalidCastException
            Catch ex As FormatException
            Catch ex As OverflowException
            End Try
            Return v
        End Function

        Friend Function ToDate(s As String) As Object
            Dim d As Date
            If Date.TryParseExact(s, StoreDateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
            Return s
        End Function

        ''' <summary>A value assigned by the caller, converted to the column's Jet type as Jet converts it.</summary>
        Friend Function ToJet(v As Object, type As DataTypeEnum) As Object
            If TypeOf v Is Field Then v = DirectCast(v, Field).Value
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            Select Case type
                Case DataTypeEnum.dbText, DataTypeEnum.dbMemo
                    Return CStr(v)
                Case DataTypeEnum.dbBoolean : Return CBool(v)
                Case DataTypeEnum.dbByte : Return CByte(v)
                Case DataTypeEnum.dbInteger : Return CShort(v)
                Case DataTypeEnum.dbLong : Return CInt(v)
                Case DataTypeEnum.dbCurrency : Return CDec(v)
                Case DataTypeEnum.dbSingle : Return CSng(v)
                Case DataTypeEnum.dbDouble : Return CDbl(v)
                Case DataTypeEnum.dbDate
                    If TypeOf v Is Date Then Return v
                    If TypeOf v Is String Then Return CDate(v)
                    Return Date.FromOADate(CDbl(v))
            End Select
            Return v
        End Function

        ''' <summary>A value as the SQLite file stores it: dates as sortable text, True as -1.</summary>
        Friend Function ToStore(v As Object) As Object
            If TypeOf v Is Field Then v = DirectCast(v, Field).Value
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Date Then Return CDate(v).ToString(StoreDateFormat, CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            ' Currency values are stored as Double here, so they can lose the exact four-decimal
            ' precision that Jet's Currency type keeps.
            If TypeOf v Is Decimal Then Return CDbl(v)
            Return v
        End Function

    End Module

    ' Jet functions that the SQL of the parts calls and SQLite lacks.

    <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetUCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return args(0)
            Return CStr(args(0)).ToUpper()
        End Function
    End Class

    ' LIKE reads Jet's pattern (*, ?, #, [...], [!...]), case-insensitive as Jet's LIKE is
    <SqliteFunction(Name:="LIKE", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetLike
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            Return LikeOperator.LikeString(Convert.ToString(args(1), CultureInfo.InvariantCulture), CStr(args(0)), CompareMethod.Text)
        End Function
    End Class

    <SqliteFunction(Name:="CDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetCDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return args(0)
            Return ToStore(CDate(JetSql.FromStore(args(0), DataTypeEnum.dbDate)))
        End Function
    End Class

    <SqliteFunction(Name:="DATEVALUE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetDateValue
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return args(0)
            Return ToStore(CDate(JetSql.FromStore(args(0), DataTypeEnum.dbDate)).Date)
        End Function
    End Class

End Namespace
