' Stand-in for DAO (the Jet database engine, a COM library that is not here). A database, its query
' definitions with their parameters, and its table definitions (tables, fields, indexes, properties),
' all read from and written to the SQLite file.
Imports Mono.Data.Sqlite

Namespace DAO

    Public Class Database
        Friend ReadOnly Workspace As Workspace
        Friend ReadOnly File As JetFile
        Public ReadOnly Property Name As String
        Public ReadOnly Property Recordsets As New List(Of Recordset)
        Public Property QueryTimeout As Short = 60

        Friend Sub New(ws As Workspace, f As JetFile, name As String)
            Workspace = ws
            File = f
            Me.Name = name
        End Sub

        Private Sub CheckOpen()
            If File Is Nothing OrElse Not Workspace.Databases.Contains(Me) Then Throw New DAOException(3420, "Objet incorrect ou n'est plus défini.")
        End Sub

        ''' <summary>
        ''' A recordset on a table name or a Jet SELECT. A table name opens a table-type recordset, SQL a dynaset,
        ''' unless the type says otherwise.
        ''' </summary>
        Public Function OpenRecordset(Name As String, Optional Type As Object = Nothing, Optional Options As Object = Nothing, Optional LockEdit As Object = Nothing) As Recordset
            CheckOpen()
            ' Any name that holds a space or starts with "(" is taken as SQL, so a table name with
            ' a space in it, such as [a b], is passed on as query text rather than opened as a
            ' table, while DAO opens any table name as a table-type recordset. LockEdit is ignored
            ' here, unlike DAO, where it sets the locking of the recordset.
            Dim isTable = Not Name.TrimStart().Contains(" ") AndAlso Not Name.TrimStart().StartsWith("(")
            Dim t As RecordsetTypeEnum = If(Type Is Nothing, If(isTable, RecordsetTypeEnum.dbOpenTable, RecordsetTypeEnum.dbOpenDynaset), CType(CInt(Type), RecordsetTypeEnum))
            Dim sql = If(isTable, "SELECT * FROM [" & Name.Trim().Trim("["c, "]"c) & "]", Name)
            Dim rs As New Recordset(Me, sql, t, If(Options Is Nothing, 0, CInt(Options)), Nothing, If(isTable, Name.Trim().Trim("["c, "]"c), Nothing))
            Recordsets.Add(rs)
            Return rs
        End Function

        Public Sub Execute(Query As String, Optional Options As Object = Nothing)
            CheckOpen()
            ' Options is ignored in this stub, so dbFailOnError changes nothing here, unlike DAO,
            ' where it makes a failing statement raise an error and roll back.
            File.Exec(JetSql.Translate(Query, False).Sql)
        End Sub

        Public Function CreateQueryDef(Optional Name As String = "", Optional SQLText As String = "") As QueryDef
            CheckOpen()
            ' The name is ignored and nothing is saved in the file, unlike DAO, where a query
            ' definition created with a non-empty name is stored in the database.
            Return New QueryDef(Me, SQLText)
        End Function

        Public ReadOnly Property TableDefs As TableDefs
            Get
                CheckOpen()
                Return New TableDefs(Me)
            End Get
        End Property

        Public Function CreateTableDef(Optional Name As String = "") As TableDef
            Return New TableDef(Me, Name, False)
        End Function

        Public Sub Close()
            If Not Workspace.Databases.Contains(Me) Then Return
            For k = Recordsets.Count - 1 To 0 Step -1
                Recordsets(k).Close()
            Next
            Workspace.Databases.Remove(Me)
            File.Release()
        End Sub
    End Class

    Public Class QueryDef
        Private ReadOnly Db As Database
        Private ReadOnly SQL As String
        Public ReadOnly Property Parameters As New Parameters

        Friend Sub New(db As Database, sqlText As String)
            Me.Db = db
            SQL = sqlText
            ' Only the names declared in a PARAMETERS clause become parameters here, unlike Jet,
            ' which also treats names it cannot resolve in the SQL as parameters.
            For Each p In JetSql.Translate(sqlText, False).ParamNames
                Parameters.Add(New Parameter With {.Name = p})
            Next
        End Sub

        Private Function Values() As List(Of Object)
            Return Parameters.Select(Function(p) p.Value).ToList()
        End Function

        Public Function OpenRecordset(Optional Type As Object = Nothing, Optional Options As Object = Nothing, Optional LockEdit As Object = Nothing) As Recordset
            Dim rs As New Recordset(Db, SQL, If(Type Is Nothing, RecordsetTypeEnum.dbOpenDynaset, CType(CInt(Type), RecordsetTypeEnum)), If(Options Is Nothing, 0, CInt(Options)), Values(), Nothing)
            Db.Recordsets.Add(rs)
            Return rs
        End Function

        Public Sub Execute(Optional Options As Object = Nothing)
            Db.File.Exec(JetSql.Translate(SQL, False).Sql, Values())
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class Parameters
        Inherits List(Of Parameter)
        Default Public Overloads ReadOnly Property Item(index As Object) As Parameter
            Get
                If TypeOf index Is String Then
                    Dim p = Find(Function(x) String.Equals(x.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If p Is Nothing Then Throw New DAOException(3265, "Élément '" & CStr(index) & "' introuvable dans cette collection.")
                    Return p
                End If
                Return MyBase.Item(CInt(index))
            End Get
        End Property
    End Class

    ''' <summary>The tables of the file, read afresh each time the collection is asked for.</summary>
    Public Class TableDefs
        Implements IEnumerable(Of TableDef)
        Private ReadOnly Db As Database
        Private ReadOnly Names As New List(Of String)

        Friend Sub New(db As Database)
            Me.Db = db
            Using cmd = db.File.Command("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite_*' AND name <> '" & PropertyTable & "' ORDER BY name")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Names.Add(r.GetString(0))
                    End While
                End Using
            End Using
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As TableDef
            Get
                Dim n As String
                If TypeOf index Is String Then
                    n = Names.Find(Function(x) String.Equals(x, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If n Is Nothing Then Throw New DAOException(3265, "Élément '" & CStr(index) & "' introuvable dans cette collection.")
                Else
                    n = Names(CInt(index))
                End If
                Return New TableDef(Db, n, True)
            End Get
        End Property

        ''' <summary>Creates the table of a new TableDef, with its fields and indexes.</summary>
        Public Sub Append([Object] As TableDef)
            Dim cols As New List(Of String)
            For Each f In [Object].Fields
                cols.Add(ColumnDef(f))
            Next
            Db.File.Exec("CREATE TABLE [" & [Object].Name & "] (" & String.Join(", ", cols) & ")")
            ' The new table's name is not added to this collection's list, so Count and Item on
            ' the same TableDefs object do not see it until Database.TableDefs is read again,
            ' unlike DAO.
            [Object].Created = True
            For Each i In [Object].Indexes
                [Object].Indexes.CreateIndex(i)
            Next
        End Sub

        ''' <summary>
        ''' Refresh does nothing in this stub, unlike DAO's Refresh, which updates the collection;
        ''' here a current list comes only from reading Database.TableDefs again.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of TableDef) Implements IEnumerable(Of TableDef).GetEnumerator
            Return Names.Select(Function(n) New TableDef(Db, n, True)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Friend Const PropertyTable As String = "MSysProperties"

        Friend Shared Function ColumnDef(f As Field) As String
            If (f.Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0 Then Return "[" & f.Name & "] INTEGER PRIMARY KEY AUTOINCREMENT"
            ' AllowZeroLength is not written to the column, so it has no effect in this stub,
            ' unlike DAO, which enforces it.
            Return "[" & f.Name & "] " & JetSql.DeclOfType(f.Type, f.Size) & If(f.Required, " NOT NULL", "")
        End Function
    End Class

    Public Class TableDef
        Private ReadOnly Db As Database
        Public Property Name As String
        Friend Created As Boolean
        Public ReadOnly Property Fields As Fields
        Public ReadOnly Property Indexes As Indexes
        Public ReadOnly Property Properties As Properties

        Friend Sub New(db As Database, name As String, created As Boolean)
            Me.Db = db
            Me.Name = name
            Me.Created = created
            Fields = New Fields(Me)
            Indexes = New Indexes(Me)
            Properties = New Properties(Me)
            If Not created Then Return
            Using cmd = db.File.Command("PRAGMA table_info([" & name & "])")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim size As Integer
                        Dim decl = Convert.ToString(r("type"))
                        Dim f As New Field(CStr(r("name")), JetSql.TypeOfDecl(decl, size), size) With {
                            .Required = Convert.ToInt32(r("notnull")) <> 0}
                        If Convert.ToInt32(r("pk")) <> 0 AndAlso decl.ToUpperInvariant() = "INTEGER" Then
                            f.Attributes = f.Attributes Or FieldAttributeEnum.dbAutoIncrField
                        End If
                        Fields.Items.Add(f)
                    End While
                End Using
            End Using
            Using cmd = db.File.Command("PRAGMA index_list([" & name & "])")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        ' An index read back has the name it carries in the file, which is the
                        ' table name, an underscore and then the given name, and Primary stays
                        ' False. DAO gives the appended name and marks the primary index.
                        Indexes.Items.Add(New Index With {.Name = CStr(r("name")), .Unique = Convert.ToInt32(r("unique")) <> 0})
                    End While
                End Using
            End Using
            For Each idx In Indexes
                Using cmd = db.File.Command("PRAGMA index_info([" & idx.Name & "])")
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            idx.Champs.Add(New Field(CStr(r("name")), 0, 0))
                        End While
                    End Using
                End Using
            Next
        End Sub

        Friend ReadOnly Property File As JetFile
            Get
                Return Db.File
            End Get
        End Property

        Public Function CreateField(Optional Name As String = "", Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
            Return New Field(Name, If(Type Is Nothing, DataTypeEnum.dbText, CType(CInt(Type), DataTypeEnum)), If(Size Is Nothing, 0, CInt(Size)))
        End Function

        Public Function CreateIndex(Optional Name As String = "") As Index
            Return New Index With {.Name = Name}
        End Function

        Public Function CreateProperty(Optional Name As String = "", Optional Type As Object = Nothing, Optional Value As Object = Nothing) As [Property]
            ' The Type argument is ignored and only the name and value are kept, unlike DAO, where
            ' Type sets the property's data type.
            Return New [Property] With {.Name = Name, .Value = Value}
        End Function
    End Class

    ''' <summary>A field: a column of a recordset's current row, or of a table definition.</summary>
    Partial Public Class Field
        ''' <summary>A field of a table definition, described by its properties before it is appended.</summary>
        Public Sub New()
        End Sub

        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Size As Integer
        Public Property Attributes As Integer
        Public Property Required As Boolean
        Public Property AllowZeroLength As Boolean = True
    End Class

    Public Class Indexes
        Implements IEnumerable(Of Index)
        Private ReadOnly Table As TableDef
        Friend ReadOnly Items As New List(Of Index)

        Friend Sub New(t As TableDef)
            Table = t
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As Index
            Get
                If TypeOf index Is String Then
                    Dim i = Items.Find(Function(x) String.Equals(x.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If i Is Nothing Then Throw New DAOException(3265, "Élément '" & CStr(index) & "' introuvable dans cette collection.")
                    Return i
                End If
                Return Items(CInt(index))
            End Get
        End Property

        Public Sub Append([Object] As Index)
            Items.Add([Object])
            If Table.Created Then CreateIndex([Object])
        End Sub

        ''' <summary>
        ''' A primary index on an autoincrement field is the table's key already (SQLite declares it with the column).
        ''' </summary>
        Friend Sub CreateIndex(i As Index)
            Dim cols = i.Champs.Select(Function(f) f.Name).ToList()
            If i.Primary AndAlso cols.Count = 1 Then
                Dim key = Table.Fields.Items.Find(Function(f) String.Equals(f.Name, cols(0), StringComparison.OrdinalIgnoreCase))
                If key IsNot Nothing AndAlso (key.Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0 Then Return
            End If
            Table.File.Exec("CREATE " & If(i.Unique OrElse i.Primary, "UNIQUE ", "") & "INDEX [" & Table.Name & "_" & i.Name & "] ON [" & Table.Name & "] (" &
                            String.Join(", ", cols.Select(Function(c) "[" & c & "]")) & ")")
        End Sub

        Public Sub Delete(Name As String)
            Dim i = Items.Find(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(x.Name, Table.Name & "_" & Name, StringComparison.OrdinalIgnoreCase))
            If i Is Nothing Then Throw New DAOException(3265, "Élément '" & Name & "' introuvable dans cette collection.")
            Table.File.Exec("DROP INDEX [" & i.Name & "]")
            Items.Remove(i)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Index) Implements IEnumerable(Of Index).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Index
        Public Property Name As String
        Public Property Primary As Boolean
        Public Property Unique As Boolean
        Friend ReadOnly Champs As New IndexFields

        ''' <summary>The index's fields; set from a text, "a;b" names them, as DAO allows.</summary>
        Public Property Fields As Object
            Get
                Return Champs
            End Get
            Set(value As Object)
                Champs.Clear()
                For Each nom In CStr(value).Split(";"c)
                    ' A leading "+" or "-" is stripped, so descending order is lost in this stub,
                    ' unlike DAO, where "-name" makes that field descending.
                    If nom.Trim.Length > 0 Then Champs.Add(New Field(nom.Trim.TrimStart("+"c, "-"c), 0, 0))
                Next
            End Set
        End Property

        Public Function CreateField(Optional Name As String = "", Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
            Return New Field(Name, If(Type Is Nothing, 0, CType(CInt(Type), DataTypeEnum)), If(Size Is Nothing, 0, CInt(Size)))
        End Function
    End Class

    Public Class IndexFields
        Inherits List(Of Field)
        Public Sub Append([Object] As Field)
            Add([Object])
        End Sub
    End Class

    Public Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>The user-defined properties of a table, kept in a table of the file as Jet keeps them.</summary>
    Public Class Properties
        Private ReadOnly Table As String
        Private ReadOnly File As JetFile

        Friend Sub New(t As TableDef)
            Table = t.Name
            File = t.File
        End Sub

        Friend Sub New(f As JetFile, table As String)
            Me.Table = table
            File = f
        End Sub

        ''' <summary>Properties held by the object itself (the engine's), not in a table.</summary>
        Private ReadOnly Own As IList(Of [Property])

        Friend Sub New(own As IList(Of [Property]))
            Me.Own = own
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                ' Count and Item see only the rows stored for user-defined properties, unlike DAO,
                ' whose TableDef.Properties also holds built-in properties such as Name.
                If Own IsNot Nothing Then Return Own.Count
                EnsureTable()
                Using cmd = File.Command("SELECT COUNT(*) FROM " & TableDefs.PropertyTable & " WHERE tablename = @p0", New Object() {Table})
                    Return Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Get
        End Property

        Default Public ReadOnly Property Item(Name As String) As [Property]
            Get
                If Own IsNot Nothing Then
                    For Each p In Own
                        If String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return p
                    Next
                    Throw New DAOException(3270, "Propriété '" & Name & "' introuvable.")
                End If
                EnsureTable()
                Using cmd = File.Command("SELECT value FROM " & TableDefs.PropertyTable & " WHERE tablename = @p0 AND name = @p1", New Object() {Table, Name})
                    Using r = cmd.ExecuteReader()
                        If Not r.Read() Then Throw New DAOException(3270, "Propriété '" & Name & "' introuvable.")
                        Return New [Property] With {.Name = Name, .Value = r.GetValue(0)}
                    End Using
                End Using
            End Get
        End Property

        Private Sub EnsureTable()
            File.Exec("CREATE TABLE IF NOT EXISTS " & TableDefs.PropertyTable & " (tablename TEXT(255), name TEXT(255), value MEMO, PRIMARY KEY (tablename, name))")
        End Sub

        Public Sub Append([Object] As [Property])
            EnsureTable()
            ' A name that is already stored hits the primary key and raises SQLite's constraint
            ' error rather than a DAO error.
            File.Exec("INSERT INTO " & TableDefs.PropertyTable & " (tablename, name, value) VALUES (@p0, @p1, @p2)", New Object() {Table, [Object].Name, [Object].Value})
        End Sub
    End Class

End Namespace
