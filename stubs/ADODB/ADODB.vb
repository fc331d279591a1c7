' Stand-in for ADO (ADODB), the COM data library that is not here. The Ag2035 export opens the accounting
' base with a Jet OLE DB connection string and reads it through recordsets: the connection opens the file
' named by Data Source through the DAO stand-in (an SQLite file), and a recordset is a snapshot of the query.
Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Friend Db As DAO.Database

        Public ReadOnly Property State As Integer
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>Opens the file that the connection string names by Data Source.</summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim source As String = ""
            For Each part In Me.ConnectionString.Split(";"c)
                Dim k = part.IndexOf("="c)
                If k > 0 AndAlso part.Substring(0, k).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then source = part.Substring(k + 1).Trim()
            Next
            Db = New DAO.DBEngine().OpenDatabase(source)
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Close()
            Db = Nothing
        End Sub
    End Class

    Public Class Recordset
        Private Rs As DAO.Recordset

        Public ReadOnly Property State As Integer
            Get
                Return If(Rs Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As Integer = -1, Optional LockType As Integer = -1, Optional Options As Integer = -1)
            Rs = DirectCast(ActiveConnection, Connection).Db.OpenRecordset(CStr(Source), DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Rs.EOF
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return Rs.BOF
            End Get
        End Property

        Public ReadOnly Property Fields As DAO.Fields
            Get
                Return Rs.Fields
            End Get
        End Property

        Public Sub MoveNext()
            Rs.MoveNext()
        End Sub

        Public Sub Close()
            Rs.Close()
            Rs = Nothing
        End Sub
    End Class

End Namespace
