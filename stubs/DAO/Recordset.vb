' Stand-in for DAO (the Jet database engine, a COM library that is not here). A recordset holds the rows
' of its query; a dynaset or table recordset writes each Update, AddNew and Delete through to the SQLite
' file at once, by the rowid of the row's table, and its fields give values typed as Jet gives them.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace DAO

    Friend Class Column
        Public Name As String
        Public Type As DataTypeEnum
        Public Size As Integer
        ''' <summary>Index of the column's table among the recordset's tables; -1 for an expression.</summary>
        Public Table As Integer = -1
        Public BaseName As String
        Public AutoIncr As Boolean
    End Class

    Friend Class Row
        Public Values As Object()
        Public Rowids As Object()
        Public Deleted As Boolean
        Public Added As Boolean
    End Class

    ''' <summary>What a recordset and its clones share: the query, the columns and the rows.</summary>
    Friend Class RowSet
        Public Cols As New List(Of Column)
        Public Rows As New List(Of Row)
        Public Deleted As Integer
        Public Tables As New List(Of String())
    End Class

    Public Class Recordset
        Private ReadOnly Db As Database
        Private ReadOnly SqlText As String
        Private ReadOnly Pars As List(Of Object)
        Private ReadOnly Options As Integer
        Private ReadOnly TableName As String
        Private Data As RowSet
        Private Pos As Integer
        Private MaxReached As Integer = -1
        Private Buffer As Object()
        Private Changed As Boolean()
        Private Closed As Boolean
        Private Const BofPos As Integer = -1
        Private Const EofPos As Integer = -2
        Private Const EditNone As Integer = 0
        Private Const EditInProgress As Integer = 1
        Private Const EditAdd As Integer = 2

        Public ReadOnly Property Type As RecordsetTypeEnum
        Public ReadOnly Property Fields As Fields
        ''' <summary>0: none, 1: Edit, 2: AddNew.</summary>
        Private EditMode As Integer
        Public Property NoMatch As Boolean
        ''' <summary>
        ''' Nothing in this class reads LockEdits, so setting it changes nothing here, unlike DAO,
        ''' where True locks the record from Edit until Update.
        ''' </summary>
        Public Property LockEdits As Boolean = True

        Friend Sub New(db As Database, sql As String, type As RecordsetTypeEnum, options As Integer, pars As List(Of Object), tableName As String)
            Me.Db = db
            SqlText = sql
            Me.Type = type
            Me.Options = options
            Me.Pars = pars
            Me.TableName = tableName
            Fields = New Fields(Me)
            Load()
        End Sub

        Private Sub New(source As Recordset)
            Db = source.Db
            SqlText = source.SqlText
            Type = source.Type
            Options = source.Options
            Pars = source.Pars
            TableName = source.TableName
            Data = source.Data
            Fields = New Fields(Me)
            For k = 0 To Data.Cols.Count - 1
                Fields.Items.Add(New Field(Me, k))
            Next
            Pos = BofPos
        End Sub

        Private Function Updatable() As Boolean
            Return (Type = RecordsetTypeEnum.dbOpenDynaset OrElse Type = RecordsetTypeEnum.dbOpenTable) AndAlso
                (Options And RecordsetOptionEnum.dbReadOnly) = 0 AndAlso Data.Tables.Count > 0
        End Function

        Private Sub Load()
            Dim plan = JetSql.Translate(SqlText, Type = RecordsetTypeEnum.dbOpenDynaset OrElse Type = RecordsetTypeEnum.dbOpenTable)
            Data = New RowSet With {.Tables = plan.Tables}
            Fields.Items.Clear()
            Dim nrid = plan.Tables.Count
            Using cmd = Db.File.Command(plan.Sql, Pars)
                Using r = cmd.ExecuteReader()
                    Dim schema = r.GetSchemaTable()
                    For k = nrid To r.FieldCount - 1
                        Dim c As New Column With {.Name = r.GetName(k)}
                        c.Type = JetSql.TypeOfDecl(r.GetDataTypeName(k), c.Size)
                        Dim srow = schema.Rows(k)
                        Dim baseTable = Convert.ToString(srow("BaseTableName"))
                        c.BaseName = Convert.ToString(srow("BaseColumnName"))
                        c.Table = plan.Tables.FindIndex(Function(tn) String.Equals(tn(0), baseTable, StringComparison.OrdinalIgnoreCase))
                        c.AutoIncr = r.GetDataTypeName(k).ToUpperInvariant() = "INTEGER" AndAlso Not TypeOf srow("IsKey") Is DBNull AndAlso CBool(srow("IsKey"))
                        Data.Cols.Add(c)
                    Next
                    ' Jet names the fields that two tables share table.field
                    For Each c In Data.Cols
                        If c.Table >= 0 AndAlso Data.Cols.Where(Function(o) String.Equals(o.Name, c.Name, StringComparison.OrdinalIgnoreCase)).Count() > 1 Then
                            c.Name = plan.Tables(c.Table)(0) & "." & c.Name
                        End If
                    Next
                    If (Options And RecordsetOptionEnum.dbAppendOnly) = 0 Then
                        While r.Read()
                            Dim row As New Row With {.Values = New Object(Data.Cols.Count - 1) {}, .Rowids = New Object(nrid - 1) {}}
                            For k = 0 To nrid - 1
                                row.Rowids(k) = r.GetValue(k)
                            Next
                            For k = 0 To Data.Cols.Count - 1
                                row.Values(k) = JetSql.FromStore(Raw(r, nrid + k), Data.Cols(k).Type)
                            Next
                            Data.Rows.Add(row)
                        End While
                    End If
                End Using
            End Using
            For k = 0 To Data.Cols.Count - 1
                Fields.Items.Add(New Field(Me, k))
            Next
            Pos = EofPos
            MaxReached = -1
            Dim first = NextVisible(-1, 1)
            If first >= 0 Then Goto_(first)
        End Sub

        ''' <summary>The stored value; text that the driver can't read as the declared type comes back as text.</summary>
        Private Shared Function Raw(r As SqliteDataReader, k As Integer) As Object
            Try
                Return r.GetValue(k)
            Catch ex As FormatException
                Return r.GetString(k)
            End Try
        End Function

        Private Sub Goto_(i As Integer)
            Pos = i
            If i > MaxReached Then MaxReached = i
            Buffer = Nothing
            EditMode = EditNone
        End Sub

        ''' <summary>The next row not deleted from i in direction d, or -1.</summary>
        Private Function NextVisible(i As Integer, d As Integer) As Integer
            Dim k = i + d
            While k >= 0 AndAlso k < Data.Rows.Count
                If Not Data.Rows(k).Deleted Then Return k
                k += d
            End While
            Return -1
        End Function

        Private ReadOnly Property Empty As Boolean
            Get
                Return Data.Deleted = Data.Rows.Count
            End Get
        End Property

        Private Sub CheckOpen()
            If Closed Then Throw New DAOException(3420, "Objet incorrect ou n'est plus défini.")
        End Sub

        Private Sub CheckCurrent()
            CheckOpen()
            If Pos < 0 Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            If Data.Rows(Pos).Deleted Then Throw New DAOException(3167, "L'enregistrement est supprimé.")
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return Pos = EofPos OrElse (Pos = BofPos AndAlso Empty)
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                CheckOpen()
                Return Pos = BofPos OrElse (Pos = EofPos AndAlso Empty)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(TableName, SqlText)
            End Get
        End Property

        ''' <summary>As with Jet, the rows reached so far (all of them for a table), plus those added.</summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                Dim n = 0
                For k = 0 To Data.Rows.Count - 1
                    Dim r = Data.Rows(k)
                    If Not r.Deleted AndAlso (k <= MaxReached OrElse r.Added OrElse Type = RecordsetTypeEnum.dbOpenTable) Then n += 1
                Next
                Return n
            End Get
        End Property

        ''' <summary>
        ''' This property can only be read here, unlike DAO, where assigning AbsolutePosition moves
        ''' to the row at that position.
        ''' </summary>
        Public ReadOnly Property AbsolutePosition As Integer
            Get
                If Pos < 0 Then Return -1
                Return Data.Rows.Take(Pos).Count(Function(r) Not r.Deleted)
            End Get
        End Property

        ''' <summary>As DAO: 3021 only where BOF and EOF are both True; a move from the last row deleted leaves them both True.</summary>
        Public Sub MoveFirst()
            CheckOpen()
            If BOF AndAlso EOF Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            Goto_(NextVisible(-1, 1))
        End Sub

        ''' <summary>
        ''' Options is ignored here, unlike DAO, where dbRunAsync runs the move asynchronously.
        ''' </summary>
        Public Sub MoveLast(Optional Options As Integer = 0)
            CheckOpen()
            If BOF AndAlso EOF Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            Goto_(NextVisible(Data.Rows.Count, -1))
        End Sub

        Public Sub MoveNext()
            CheckOpen()
            If EOF Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            Dim k = NextVisible(Pos, 1)
            If k < 0 Then
                MaxReached = Data.Rows.Count - 1
                Goto_(EofPos)
            Else
                Goto_(k)
            End If
        End Sub

        ''' <summary>
        ''' MovePrevious here works on any type of recordset, unlike DAO, where a forward-only
        ''' recordset cannot move back.
        ''' </summary>
        Public Sub MovePrevious()
            CheckOpen()
            If BOF Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            Dim k = NextVisible(If(Pos = EofPos, Data.Rows.Count, Pos), -1)
            Goto_(If(k < 0, BofPos, k))
        End Sub

        ''' <summary>
        ''' StartBookmark is ignored here, so the move always counts from the current row, unlike
        ''' DAO, which counts from the bookmarked row when one is given.
        ''' </summary>
        Public Sub Move(Rows As Integer, Optional StartBookmark As Object = Nothing)
            CheckOpen()
            If BOF AndAlso EOF Then Throw New DAOException(3021, "Aucun enregistrement en cours.")
            Dim k = If(Pos = EofPos, Data.Rows.Count, Pos)
            Dim d = Math.Sign(Rows)
            For n = 1 To Math.Abs(Rows)
                k = NextVisible(k, d)
                If k < 0 Then
                    Goto_(If(d > 0, EofPos, BofPos))
                    Return
                End If
            Next
            Goto_(k)
        End Sub

        Public Sub FindFirst(Criteria As String)
            CheckOpen()
            Dim c As New DAO.Criteria(Criteria)
            Dim k = NextVisible(-1, 1)
            While k >= 0
                Dim row = Data.Rows(k)
                If c.Matches(Function(n) row.Values(Fields.Ordinal(n))) Then
                    NoMatch = False
                    Goto_(k)
                    Return
                End If
                k = NextVisible(k, 1)
            End While
            NoMatch = True
        End Sub

        ''' <summary>The value of field i in the current row, or in the row being edited or added.</summary>
        Friend Function GetValue(i As Integer) As Object
            If EditMode <> EditNone Then Return Buffer(i)
            CheckCurrent()
            Return Data.Rows(Pos).Values(i)
        End Function

        Friend Sub SetValue(i As Integer, v As Object)
            CheckOpen()
            If EditMode = EditNone Then Throw New DAOException(3020, "Update ou CancelUpdate sans AddNew ou Edit.")
            If Data.Cols(i).Table < 0 Then Throw New DAOException(3164, "Impossible de mettre à jour le champ '" & Data.Cols(i).Name & "'.")
            Buffer(i) = JetSql.ToJet(v, Data.Cols(i).Type)
            Changed(i) = True
        End Sub

        Friend Function ColumnAt(i As Integer) As Column
            Return Data.Cols(i)
        End Function

        Friend ReadOnly Property CanUpdate As Boolean
            Get
                Return Updatable()
            End Get
        End Property

        Private Sub CheckUpdatable()
            CheckOpen()
            If Not Updatable() Then Throw New DAOException(3027, "Mise à jour impossible. La base de données ou l'objet est en lecture seule.")
        End Sub

        Public Sub Edit()
            CheckUpdatable()
            CheckCurrent()
            Buffer = CType(Data.Rows(Pos).Values.Clone(), Object())
            Changed = New Boolean(Data.Cols.Count - 1) {}
            EditMode = EditInProgress
        End Sub

        ''' <summary>Starts a new row. As with Jet, its counter is numbered at once, so it can be read before Update.</summary>
        Public Sub AddNew()
            CheckUpdatable()
            Buffer = Enumerable.Repeat(Of Object)(DBNull.Value, Data.Cols.Count).ToArray()
            Changed = New Boolean(Data.Cols.Count - 1) {}
            For k = 0 To Data.Cols.Count - 1
                Dim c = Data.Cols(k)
                If c.AutoIncr AndAlso c.Table >= 0 Then
                    Dim t = Data.Tables(c.Table)(0)
                    Dim seq = "(SELECT seq FROM sqlite_sequence WHERE name = " & JetSql.Quote(t) & ")"
                    If Not TableExists("sqlite_sequence") Then seq = "0"
                    Using cmd = Db.File.Command("SELECT max(ifnull(" & seq & ", 0), ifnull((SELECT max([" & c.BaseName & "]) FROM [" & t & "]), 0)) + 1")
                        Buffer(k) = CInt(cmd.ExecuteScalar())
                    End Using
                    Changed(k) = True
                ElseIf c.Type = DataTypeEnum.dbBoolean AndAlso c.Table >= 0 Then
                    ' A Jet Yes/No field is never Null: a new row's starts at No.
                    Buffer(k) = False
                    Changed(k) = True
                End If
            Next
            EditMode = EditAdd
        End Sub

        Private Function TableExists(name As String) As Boolean
            Using cmd = Db.File.Command("SELECT count(*) FROM sqlite_master WHERE name = " & JetSql.Quote(name))
                Return CLng(cmd.ExecuteScalar()) > 0
            End Using
        End Function

        ''' <summary>
        ''' UpdateType and Force are ignored here, so every call writes the row at once, unlike DAO,
        ''' where they select batch updating and overwriting of other users' changes.
        ''' </summary>
        Public Sub Update(Optional UpdateType As Integer = UpdateTypeEnum.dbUpdateRegular, Optional Force As Boolean = False)
            CheckOpen()
            If EditMode = EditNone Then Throw New DAOException(3020, "Update ou CancelUpdate sans AddNew ou Edit.")
            If EditMode = EditInProgress Then
                Dim row = Data.Rows(Pos)
                For ti = 0 To Data.Tables.Count - 1
                    Dim sets As New List(Of String)
                    Dim vals As New List(Of Object)
                    For k = 0 To Data.Cols.Count - 1
                        If Changed(k) AndAlso Data.Cols(k).Table = ti Then
                            sets.Add("[" & Data.Cols(k).BaseName & "] = @p" & vals.Count)
                            vals.Add(Buffer(k))
                        End If
                    Next
                    If sets.Count = 0 OrElse TypeOf row.Rowids(ti) Is DBNull Then Continue For
                    vals.Add(row.Rowids(ti))
                    Db.File.Exec("UPDATE [" & Data.Tables(ti)(0) & "] SET " & String.Join(", ", sets) & " WHERE rowid = @p" & (vals.Count - 1), vals)
                Next
                row.Values = Buffer
            Else
                Dim row As New Row With {.Values = Buffer, .Rowids = Enumerable.Repeat(Of Object)(DBNull.Value, Data.Tables.Count).ToArray(), .Added = True}
                For ti = 0 To Data.Tables.Count - 1
                    Dim cols As New List(Of String)
                    Dim vals As New List(Of Object)
                    For k = 0 To Data.Cols.Count - 1
                        If Changed(k) AndAlso Data.Cols(k).Table = ti Then
                            cols.Add("[" & Data.Cols(k).BaseName & "]")
                            vals.Add(Buffer(k))
                        End If
                    Next
                    If cols.Count = 0 AndAlso ti > 0 Then Continue For
                    Dim t = Data.Tables(ti)(0)
                    If cols.Count = 0 Then
                        Db.File.Exec("INSERT INTO [" & t & "] DEFAULT VALUES")
                    Else
                        Db.File.Exec("INSERT INTO [" & t & "] (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", vals.Select(Function(v, n) "@p" & n)) & ")", vals)
                    End If
                    Using cmd = Db.File.Command("SELECT last_insert_rowid()")
                        row.Rowids(ti) = cmd.ExecuteScalar()
                    End Using
                    ' read the row back, for the values that the table gives by default
                    Dim tIndex = ti
                    Dim own = Enumerable.Range(0, Data.Cols.Count).Where(Function(k) Data.Cols(k).Table = tIndex).ToList()
                    If own.Count = 0 Then Continue For
                    Using cmd = Db.File.Command("SELECT " & String.Join(", ", own.Select(Function(k) "[" & Data.Cols(k).BaseName & "]")) & " FROM [" & t & "] WHERE rowid = @p0", {row.Rowids(ti)})
                        Using r = cmd.ExecuteReader()
                            If r.Read() Then
                                For n = 0 To own.Count - 1
                                    row.Values(own(n)) = JetSql.FromStore(Raw(r, n), Data.Cols(own(n)).Type)
                                Next
                            End If
                        End Using
                    End Using
                Next
                Data.Rows.Add(row)
            End If
            Buffer = Nothing
            EditMode = EditNone
        End Sub

        ''' <summary>Drops the row being edited or added; the current row stays as it was.</summary>
        Public Sub CancelUpdate()
            CheckOpen()
            If EditMode = EditNone Then Throw New DAOException(3020, "Update ou CancelUpdate sans AddNew ou Edit.")
            Buffer = Nothing
            EditMode = EditNone
        End Sub

        ''' <summary>Deletes the current row from its table; it stays current, as a deleted row, until the next move.</summary>
        Public Sub Delete()
            CheckUpdatable()
            CheckCurrent()
            Dim row = Data.Rows(Pos)
            Dim ti = Array.FindIndex(row.Rowids, Function(x) Not TypeOf x Is DBNull)
            If ti >= 0 Then Db.File.Exec("DELETE FROM [" & Data.Tables(ti)(0) & "] WHERE rowid = @p0", {row.Rowids(ti)})
            row.Deleted = True
            Data.Deleted += 1
            Buffer = Nothing
            EditMode = EditNone
        End Sub

        ''' <summary>
        ''' NewQueryDef is ignored here, so the recordset reruns its own query, unlike DAO, which
        ''' runs the query of the QueryDef given.
        ''' </summary>
        Public Sub Requery(Optional NewQueryDef As Object = Nothing)
            CheckOpen()
            Load()
        End Sub

        Public Function Clone() As Recordset
            CheckOpen()
            Dim rs As New Recordset(Me)
            Db.Recordsets.Add(rs)
            Return rs
        End Function

        ''' <summary>
        ''' The index of a table recordset: its rows are put in the index's order, for Seek. "PrimaryKey" is the
        ''' table's key; other names are the table's indexes.
        ''' </summary>
        Public Property Index As String
            Get
                Return _Index
            End Get
            Set(value As String)
                CheckOpen()
                If Type <> RecordsetTypeEnum.dbOpenTable Then Throw New DAOException(3251, "Opération non supportée pour ce type d'objet.")
                Dim cols As New List(Of String)
                If String.Equals(value, "PrimaryKey", StringComparison.OrdinalIgnoreCase) Then
                    Using cmd = Db.File.Command("PRAGMA table_info([" & TableName & "])")
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                If Convert.ToInt32(r("pk")) > 0 Then cols.Add(CStr(r("name")))
                            End While
                        End Using
                    End Using
                Else
                    Dim idx = New TableDef(Db, TableName, True).Indexes.Items.Find(
                        Function(x) String.Equals(x.Name, value, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(x.Name, TableName & "_" & value, StringComparison.OrdinalIgnoreCase))
                    If idx Is Nothing Then Throw New DAOException(3800, "'" & value & "' n'est pas un index de cette table.")
                    cols.AddRange(idx.Champs.Select(Function(f) f.Name))
                End If
                _Index = value
                IndexCols = cols.Select(Function(n) Fields.Ordinal(n)).ToArray()
                Data.Rows.Sort(Function(a, b) CompareKeys(a, IndexCols.Select(Function(k) b.Values(k)).ToArray()))
                Dim first = NextVisible(-1, 1)
                Goto_(If(first < 0, EofPos, first))
            End Set
        End Property
        Private _Index As String
        Private IndexCols As Integer()

        Private Function CompareKeys(r As Row, keys As Object()) As Integer
            For n = 0 To Math.Min(keys.Length, IndexCols.Length) - 1
                Dim a = r.Values(IndexCols(n))
                Dim b = JetSql.ToJet(keys(n), Data.Cols(IndexCols(n)).Type)
                If TypeOf a Is DBNull OrElse TypeOf b Is DBNull Then
                    Dim c = (TypeOf b Is DBNull).CompareTo(TypeOf a Is DBNull)
                    If c <> 0 Then Return c
                    Continue For
                End If
                Dim d = DAO.Criteria.Compare(a, b)
                If d <> 0 Then Return d
            Next
            Return 0
        End Function

        ''' <summary>Finds in the current index the first row (last, for &lt; and &lt;=) that compares to the keys as asked.</summary>
        Public Sub Seek(Comparison As String, ParamArray Keys() As Object)
            CheckOpen()
            If IndexCols Is Nothing Then Throw New DAOException(3019, "Opération incorrecte sans index en cours.")
            Dim found = -1
            Dim k = NextVisible(-1, 1)
            While k >= 0
                Dim c = CompareKeys(Data.Rows(k), Keys)
                Dim ok As Boolean
                Select Case Comparison.Trim()
                    Case "=" : ok = c = 0
                    Case ">=" : ok = c >= 0
                    Case ">" : ok = c > 0
                    Case "<=" : ok = c <= 0
                    Case "<" : ok = c < 0
                End Select
                If ok Then
                    found = k
                    If Comparison.Trim().StartsWith(">") OrElse Comparison.Trim() = "=" Then Exit While
                End If
                k = NextVisible(k, 1)
            End While
            NoMatch = found < 0
            Goto_(If(found < 0, EofPos, found))
        End Sub

        ''' <summary>The user-defined properties of a table recordset's table.</summary>
        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(Db.File, If(TableName, ""))
            End Get
        End Property

        ''' <summary>The field named, as rs!name and rs("name") give it; assigning sets its value.</summary>
        Default Public Property Item(Index As Object) As Object
            Get
                Return Fields(Index)
            End Get
            Set(value As Object)
                Fields(Index).Value = value
            End Set
        End Property

        Public Sub Close()
            If Closed Then Return
            Closed = True
            Db.Recordsets.Remove(Me)
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable(Of Field)
        Private ReadOnly Rs As Recordset
        Private ReadOnly Table As TableDef
        Friend ReadOnly Items As New List(Of Field)

        Friend Sub New(rs As Recordset)
            Me.Rs = rs
        End Sub

        Friend Sub New(t As TableDef)
            Table = t
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The position of a field by its name (without regard to case, table.field accepted), or -1.</summary>
        Friend Function Find(name As String) As Integer
            Dim n = name.Trim("["c, "]"c).Replace("].[", ".")
            Dim k = Items.FindIndex(Function(f) String.Equals(f.Name, n, StringComparison.OrdinalIgnoreCase))
            If k < 0 AndAlso n.Contains(".") Then
                Dim shortName = n.Substring(n.LastIndexOf("."c) + 1)
                k = Items.FindIndex(Function(f) String.Equals(f.Name, shortName, StringComparison.OrdinalIgnoreCase))
            End If
            Return k
        End Function

        Friend Function Ordinal(name As String) As Integer
            Dim k = Find(name)
            If k < 0 Then Throw New DAOException(3265, "Élément '" & name & "' introuvable dans cette collection.")
            Return k
        End Function

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then Return Items(Ordinal(CStr(Index)))
                Dim k = CInt(Index)
                If k < 0 OrElse k >= Items.Count Then Throw New DAOException(3265, "Élément introuvable dans cette collection.")
                Return Items(k)
            End Get
        End Property

        ''' <summary>Adds a field to a new table definition, or a column to an existing table.</summary>
        Public Sub Append([Object] As Field)
            If Table IsNot Nothing AndAlso Table.Created Then
                Table.File.Exec("ALTER TABLE [" & Table.Name & "] ADD COLUMN " & TableDefs.ColumnDef([Object]))
            End If
            Items.Add([Object])
        End Sub

        Public Sub Delete(Name As String)
            Dim k = Ordinal(Name)
            If Table IsNot Nothing AndAlso Table.Created Then
                Table.File.Exec("ALTER TABLE [" & Table.Name & "] DROP COLUMN [" & Items(k).Name & "]")
            End If
            Items.RemoveAt(k)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Field) Implements IEnumerable(Of Field).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A field. In a recordset it reads and writes its column of the current row; in expressions it stands
    ''' for its value, as Jet's default member does.
    ''' </summary>
    Partial Public Class Field
        Implements IConvertible
        Private ReadOnly Rs As Recordset
        Private ReadOnly Ordinal As Integer
        Private Own As Object = DBNull.Value

        Friend Sub New(name As String, type As DataTypeEnum, size As Integer)
            Me.Name = name
            Me.Type = type
            Me.Size = size
        End Sub

        Friend Sub New(rs As Recordset, ordinal As Integer)
            Me.Rs = rs
            Me.Ordinal = ordinal
            Dim c = rs.ColumnAt(ordinal)
            Name = c.Name
            Type = c.Type
            Size = c.Size
            If c.AutoIncr Then Attributes = FieldAttributeEnum.dbAutoIncrField
        End Sub

        Public Property Value As Object
            Get
                If Rs Is Nothing Then Return Own
                Return Rs.GetValue(Ordinal)
            End Get
            Set(v As Object)
                If Rs Is Nothing Then
                    Own = JetSql.ToJet(v, 0)
                Else
                    Rs.SetValue(Ordinal, v)
                End If
            End Set
        End Property

        Public ReadOnly Property DataUpdatable As Boolean
            Get
                Return Rs IsNot Nothing AndAlso Rs.CanUpdate AndAlso Rs.ColumnAt(Ordinal).Table >= 0
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value, CultureInfo.CurrentCulture)
        End Function

        Public Shared Operator =(a As Field, b As Object) As Object
            Return a.Value = b
        End Operator
        Public Shared Operator <>(a As Field, b As Object) As Object
            Return a.Value <> b
        End Operator
        Public Shared Operator <(a As Field, b As Object) As Object
            Return a.Value < b
        End Operator
        Public Shared Operator >(a As Field, b As Object) As Object
            Return a.Value > b
        End Operator
        Public Shared Operator <=(a As Field, b As Object) As Object
            Return a.Value <= b
        End Operator
        Public Shared Operator >=(a As Field, b As Object) As Object
            Return a.Value >= b
        End Operator
        Public Shared Operator +(a As Field, b As Object) As Object
            Return a.Value + b
        End Operator
        Public Shared Operator -(a As Field, b As Object) As Object
            Return a.Value - b
        End Operator
        ' A total that adds a field's value (EV79TRTRSP: mtacf = mtacf + rs!montantact).
        Public Shared Operator +(a As Object, b As Field) As Object
            Return a + b.Value
        End Operator
        Public Shared Operator &(a As Field, b As Object) As Object
            Return a.Value & b
        End Operator

        Private Function V() As IConvertible
            Return DirectCast(Value, IConvertible)
        End Function
        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return Convert.GetTypeCode(Value)
        End Function
        Public Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return V.ToBoolean(p)
        End Function
        Public Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return V.ToByte(p)
        End Function
        Public Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
            Return V.ToChar(p)
        End Function
        Public Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return V.ToDateTime(p)
        End Function
        Public Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return V.ToDecimal(p)
        End Function
        Public Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return V.ToDouble(p)
        End Function
        Public Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return V.ToInt16(p)
        End Function
        Public Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return V.ToInt32(p)
        End Function
        Public Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return V.ToInt64(p)
        End Function
        Public Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return V.ToSByte(p)
        End Function
        Public Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return V.ToSingle(p)
        End Function
        Public Overloads Function ToString(p As IFormatProvider) As String Implements IConvertible.ToString
            Return V.ToString(p)
        End Function
        Public Function ToType(t As System.Type, p As IFormatProvider) As Object Implements IConvertible.ToType
            Return V.ToType(t, p)
        End Function
        Public Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return V.ToUInt16(p)
        End Function
        Public Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return V.ToUInt32(p)
        End Function
        Public Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return V.ToUInt64(p)
        End Function
    End Class

End Namespace
