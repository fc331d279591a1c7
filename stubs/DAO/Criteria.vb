' Stand-in for DAO: evaluates the criteria of Recordset.FindFirst (a Jet WHERE expression) against the
' recordset's own rows, as Jet does: text compares without regard to case, Null compares to nothing.
Imports System.Globalization
Imports Microsoft.VisualBasic.CompilerServices

Namespace DAO

    Friend Class Criteria
        Private ReadOnly Toks As List(Of Tok)
        Private P As Integer
        Private Row As Func(Of String, Object)

        Friend Sub New(text As String)
            Toks = JetSql.Tokenize(text).FindAll(Function(t) t.Kind <> TokKind.Space)
        End Sub

        ''' <summary>True when the row whose fields the lookup gives meets the criteria.</summary>
        Friend Function Matches(lookup As Func(Of String, Object)) As Boolean
            Row = lookup
            P = 0
            Dim v = OrExpr()
            If P < Toks.Count Then Throw New DAOException(3077, "Erreur de syntaxe dans l'expression : " & Toks(P).Text)
            ' A criteria that evaluates to a number, such as "1", matches no row in this stub,
            ' because only a Boolean True counts here, while Jet takes any nonzero value as true.
            Return TypeOf v Is Boolean AndAlso CBool(v)
        End Function

        Private Function Peek(Optional k As Integer = 0) As Tok
            Return If(P + k < Toks.Count, Toks(P + k), New Tok(TokKind.Space, ""))
        End Function

        Private Function Accept(word As String) As Boolean
            Dim t = Peek()
            If t.IsWord(word) OrElse (t.Kind = TokKind.Op AndAlso t.Text = word) Then
                P += 1
                Return True
            End If
            Return False
        End Function

        Private Function OrExpr() As Object
            Dim a = AndExpr()
            While Accept("OR")
                Dim b = AndExpr()
                If IsTrue(a) OrElse IsTrue(b) Then
                    a = True
                ElseIf a Is Nothing OrElse b Is Nothing Then
                    a = Nothing
                Else
                    a = False
                End If
            End While
            Return a
        End Function

        Private Function AndExpr() As Object
            Dim a = NotExpr()
            While Accept("AND")
                Dim b = NotExpr()
                If IsFalse(a) OrElse IsFalse(b) Then
                    a = False
                ElseIf a Is Nothing OrElse b Is Nothing Then
                    a = Nothing
                Else
                    a = True
                End If
            End While
            Return a
        End Function

        Private Function NotExpr() As Object
            If Accept("NOT") Then
                Dim v = NotExpr()
                Return If(v Is Nothing, Nothing, CObj(Not IsTrue(v)))
            End If
            Return Comparison()
        End Function

        Private Function Comparison() As Object
            Dim a = Sum()
            Dim negate = False
            If Accept("IS") Then
                negate = Accept("NOT")
                If Not Accept("NULL") Then Throw New DAOException(3077, "Erreur de syntaxe dans l'expression.")
                Return (a Is Nothing) Xor negate
            End If
            If Peek().IsWord("NOT") AndAlso (Peek(1).IsWord("LIKE") OrElse Peek(1).IsWord("IN") OrElse Peek(1).IsWord("BETWEEN")) Then
                P += 1
                negate = True
            End If
            Dim op = Peek()
            If op.IsWord("LIKE") Then
                P += 1
                Dim pat = Sum()
                If a Is Nothing OrElse pat Is Nothing Then Return Nothing
                Return LikeOperator.LikeString(Text(a), Text(pat), CompareMethod.Text) Xor negate
            End If
            If op.IsWord("BETWEEN") Then
                P += 1
                Dim lo = Sum()
                If Not Accept("AND") Then Throw New DAOException(3077, "Erreur de syntaxe dans l'expression.")
                Dim hi = Sum()
                If a Is Nothing OrElse lo Is Nothing OrElse hi Is Nothing Then Return Nothing
                Return (Compare(a, lo) >= 0 AndAlso Compare(a, hi) <= 0) Xor negate
            End If
            If op.IsWord("IN") Then
                P += 1
                ' The parentheses around the IN list are optional in this stub, so "x IN 1, 2" is
                ' accepted, while Jet requires them and reports a syntax error without them.
                Accept("(")
                Dim found = False
                Do
                    Dim v = Sum()
                    If a IsNot Nothing AndAlso v IsNot Nothing AndAlso Compare(a, v) = 0 Then found = True
                Loop While Accept(",")
                Accept(")")
                If a Is Nothing Then Return Nothing
                Return found Xor negate
            End If
            If op.Kind = TokKind.Op AndAlso Array.IndexOf({"=", "<>", "<", ">", "<=", ">="}, op.Text) >= 0 Then
                P += 1
                Dim b = Sum()
                If a Is Nothing OrElse b Is Nothing Then Return Nothing
                Dim c = Compare(a, b)
                Select Case op.Text
                    Case "=" : Return c = 0
                    Case "<>" : Return c <> 0
                    Case "<" : Return c < 0
                    Case ">" : Return c > 0
                    Case "<=" : Return c <= 0
                    Case Else : Return c >= 0
                End Select
            End If
            Return a
        End Function

        Private Function Sum() As Object
            Dim a = Product()
            Do
                Dim op = Peek()
                If Not (op.Kind = TokKind.Op AndAlso (op.Text = "+" OrElse op.Text = "-" OrElse op.Text = "&")) Then Return a
                P += 1
                Dim b = Product()
                If op.Text = "&" Then
                    a = Text(a) & Text(b)
                ElseIf a Is Nothing OrElse b Is Nothing Then
                    a = Nothing
                ElseIf op.Text = "+" AndAlso TypeOf a Is String AndAlso TypeOf b Is String Then
                    a = CStr(a) & CStr(b)
                Else
                    a = If(op.Text = "+", Number(a) + Number(b), Number(a) - Number(b))
                End If
            Loop
        End Function

        Private Function Product() As Object
            Dim a = Unary()
            Do
                Dim op = Peek()
                ' Only * and / are parsed at this level, so Jet's Mod operator is left unread and
                ' Matches raises error 3077 for it, where Jet would compute the remainder.
                If Not (op.Kind = TokKind.Op AndAlso (op.Text = "*" OrElse op.Text = "/")) Then Return a
                P += 1
                Dim b = Unary()
                If a Is Nothing OrElse b Is Nothing Then
                    a = Nothing
                Else
                    a = If(op.Text = "*", Number(a) * Number(b), Number(a) / Number(b))
                End If
            Loop
        End Function

        Private Function Unary() As Object
            If Accept("-") Then
                Dim v = Unary()
                Return If(v Is Nothing, Nothing, CObj(-Number(v)))
            End If
            Return Primary()
        End Function

        Private Function Primary() As Object
            Dim t = Peek()
            P += 1
            Select Case t.Kind
                Case TokKind.Number
                    Return Double.Parse(t.Text, CultureInfo.InvariantCulture)
                Case TokKind.Str
                    Return JetSql.StrValue(t)
                Case TokKind.DateLit
                    Return JetSql.ParseJetDate(t.Text)
                Case TokKind.Op
                    If t.Text = "(" Then
                        Dim v = OrExpr()
                        If Not Accept(")") Then Throw New DAOException(3077, "Parenthèse manquante dans l'expression.")
                        Return v
                    End If
                Case TokKind.Ident, TokKind.Bracket
                    If t.Kind = TokKind.Ident Then
                        Select Case t.Text.ToUpperInvariant()
                            Case "NULL" : Return Nothing
                            Case "TRUE", "YES" : Return True
                            Case "FALSE", "NO" : Return False
                        End Select
                    End If
                    Dim name = t.Name
                    ' table.field or [table].[field]
                    While Peek().Kind = TokKind.Op AndAlso Peek().Text = "." AndAlso Peek(1).IsName
                        name = name & "." & Peek(1).Name
                        P += 2
                    End While
                    Dim v = Row(name)
                    Return If(TypeOf v Is DBNull, Nothing, v)
            End Select
            Throw New DAOException(3077, "Erreur de syntaxe dans l'expression : " & t.Text)
        End Function

        Private Shared Function IsTrue(v As Object) As Boolean
            Return TypeOf v Is Boolean AndAlso CBool(v)
        End Function

        Private Shared Function IsFalse(v As Object) As Boolean
            Return TypeOf v Is Boolean AndAlso Not CBool(v)
        End Function

        Private Shared Function Text(v As Object) As String
            If v Is Nothing Then Return ""
            Return CStr(v)
        End Function

        Private Shared Function Number(v As Object) As Double
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is Date Then Return CDate(v).ToOADate()
            Return CDbl(v)
        End Function

        ''' <summary>Jet's comparison: numbers and dates by value, text without regard to case.</summary>
        Friend Shared Function Compare(a As Object, b As Object) As Integer
            If TypeOf a Is String AndAlso TypeOf b Is String Then
                Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCultureIgnoreCase)
            End If
            If TypeOf a Is Date AndAlso TypeOf b Is String Then b = CDate(b)
            If TypeOf b Is Date AndAlso TypeOf a Is String Then a = CDate(a)
            Return Number(a).CompareTo(Number(b))
        End Function
    End Class

End Namespace
