' Stand-in for ADODB (ActiveX Data Objects, a COM library that is not here). The Ag2035 accounting base
' that the library reads through it (Provider=Microsoft.Jet.OLEDB.4.0;Data Source=…mdb) is opened with the
' DAO stand-in, as an SQLite file, and read with its recordsets: a connection opened on the file named in
' its connection string, and a forward read of the rows of a SELECT.

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Friend Database As DAO.Database

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Database Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>
        ''' Opens the file that the connection string's Data Source names.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim source As String = Nothing
            For Each part In Me.ConnectionString.Split(";"c)
                Dim kv = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then source = kv(1).Trim()
            Next
            If String.IsNullOrEmpty(source) Then Throw New InvalidOperationException("Aucune source de données dans la chaîne de connexion.")
            Database = New DAO.DBEngine().OpenDatabase(source)
        End Sub

        Public Sub Close()
            If Database IsNot Nothing Then Database.Close()
            Database = Nothing
        End Sub
    End Class

    Public Class Recordset
        Private rs As DAO.Recordset

        Public Sub Open(Source As Object, ActiveConnection As Object)
            Dim cn As Connection = CType(ActiveConnection, Connection)
            rs = cn.Database.OpenRecordset(CStr(Source), DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return rs.EOF
            End Get
        End Property

        Public ReadOnly Property Fields As DAO.Fields
            Get
                Return rs.Fields
            End Get
        End Property

        Public Sub MoveNext()
            rs.MoveNext()
        End Sub

        Public Sub Close()
            rs.Close()
            rs = Nothing
        End Sub
    End Class

End Namespace
