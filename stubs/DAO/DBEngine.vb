' Stand-in for DAO (the Jet database engine, a COM library that is not here). The engine, its workspaces
' and their transactions. A database file named by the parts (…\sesam32.mdb) is an SQLite file, opened
' through Mono's own Mono.Data.Sqlite; every Database object on one file shares one connection, as Jet
' shares one session, so transactions span them.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace DAO

    ''' <summary>An SQLite file opened by the engine, with its connection and transaction depth.</summary>
    Friend Class JetFile
        Public Location As String
        Public Conn As SqliteConnection
        Public Users As Integer
        Public TransLevel As Integer

        Friend Shared ReadOnly Opened As New Dictionary(Of String, JetFile)

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetUCase))
            SqliteFunction.RegisterFunction(GetType(JetCDate))
            SqliteFunction.RegisterFunction(GetType(JetDateValue))
            SqliteFunction.RegisterFunction(GetType(JetLike))
        End Sub

        ''' <summary>
        ''' The local path of a file named the Windows way: backslashes, a drive letter and any letter case,
        ''' found as the program's own file calls find it under MONO_IOMAP=all.
        ''' </summary>
        Friend Shared Function LocalPath(name As String) As String
            Dim p = name.Trim().Replace("\"c, "/"c)
            If p.Length >= 2 AndAlso p(1) = ":"c Then p = p.Substring(2)
            If File.Exists(p) OrElse p = "" Then Return Path.GetFullPath(If(p = "", ".", p))
            Dim full = Path.GetFullPath(p)
            Dim parts = full.Split("/"c)
            Dim cur = "/"
            For k = 1 To parts.Length - 1
                If parts(k) = "" Then Continue For
                Dim nextPath = Path.Combine(cur, parts(k))
                If Not File.Exists(nextPath) AndAlso Not Directory.Exists(nextPath) AndAlso Directory.Exists(cur) Then
                    For Each e In Directory.EnumerateFileSystemEntries(cur)
                        If String.Equals(Path.GetFileName(e), parts(k), StringComparison.OrdinalIgnoreCase) Then
                            nextPath = e
                            Exit For
                        End If
                    Next
                End If
                cur = nextPath
            Next
            Return cur
        End Function

        Friend Shared Function Open(name As String, mustExist As Boolean) As JetFile
            Dim p = LocalPath(name)
            If mustExist AndAlso Not File.Exists(p) Then Throw New DAOException(3024, "Fichier '" & name & "' introuvable.")
            Dim f As JetFile = Nothing
            If Not Opened.TryGetValue(p, f) Then
                f = New JetFile With {.Location = p}
                ' Jet takes no part in the thread's System.Transactions transaction (one left current on
                ' the thread after a teleservice call would hold every base's writes until it ended).
                f.Conn = New SqliteConnection("Data Source=" & p & ";Version=3;Default Timeout=30;Enlist=False")
                f.Conn.Open()
                Opened(p) = f
            End If
            f.Users += 1
            Return f
        End Function

        Friend Sub Release()
            Users -= 1
            If Users > 0 Then Return
            While TransLevel > 0
                EndTrans(False)
            End While
            Conn.Close()
            Opened.Remove(Location)
        End Sub

        Friend Sub BeginTrans()
            TransLevel += 1
            Exec("SAVEPOINT dao" & TransLevel)
        End Sub

        Friend Sub EndTrans(commit As Boolean)
            If Not commit Then Exec("ROLLBACK TO dao" & TransLevel)
            Exec("RELEASE dao" & TransLevel)
            TransLevel -= 1
        End Sub

        Friend Function Exec(sql As String, Optional pars As IList(Of Object) = Nothing) As Integer
            Using cmd = Command(sql, pars)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Function Command(sql As String, Optional pars As IList(Of Object) = Nothing) As SqliteCommand
            Dim cmd = Conn.CreateCommand()
            cmd.CommandText = sql
            If pars IsNot Nothing Then
                For k = 0 To pars.Count - 1
                    cmd.Parameters.Add(New SqliteParameter("@p" & k, JetSql.ToStore(pars(k))))
                Next
            End If
            Return cmd
        End Function
    End Class

    ''' <summary>An error of the engine, with Jet's number.</summary>
    Public Class DAOException
        Inherits Exception
        Public ReadOnly Number As Integer
        Public Sub New(number As Integer, message As String)
            MyBase.New(message)
            Me.Number = number
            HResult = &H800A0000 Or number
        End Sub
    End Class

    ''' <summary>
    ''' The engine. There is one per process, as with Jet: every instance shares the same workspaces.
    ''' </summary>
    Public Class DBEngine
        Private Shared ReadOnly AllWorkspaces As New Workspaces

        Public Property DefaultUser As String = "admin"
        Public Property DefaultPassword As String = ""
        Public Property SystemDB As String = ""

        Public ReadOnly Property Workspaces As Workspaces
            Get
                If AllWorkspaces.Count = 0 Then AllWorkspaces.Add(New Workspace)
                Return AllWorkspaces
            End Get
        End Property

        ''' <summary>The engine's own properties, by name: its version and default user.</summary>
        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(New [Property]() {
                    New [Property] With {.Name = "Version", .Value = Version},
                    New [Property] With {.Name = "DefaultUser", .Value = DefaultUser},
                    New [Property] With {.Name = "SystemDB", .Value = SystemDB}})
            End Get
        End Property

        ''' <summary>The version of the engine underneath: SQLite's.</summary>
        Public ReadOnly Property Version As String
            Get
                Return SqliteConnection.SQLiteVersion
            End Get
        End Property

        Public Function CreateWorkspace(Name As String, UserName As String, Password As String, Optional UseType As Object = Nothing) As Workspace
            Dim ws As New Workspace
            Workspaces.Add(ws)
            Return ws
        End Function

        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Connect As Object = Nothing) As Database
            Return Workspaces(0).OpenDatabase(Name, Options, [ReadOnly], Connect)
        End Function

        Public Sub BeginTrans()
            Workspaces(0).BeginTrans()
        End Sub

        Public Sub CommitTrans(Optional [Option] As Integer = 0)
            Workspaces(0).CommitTrans([Option])
        End Sub

        Public Sub Rollback()
            Workspaces(0).Rollback()
        End Sub

        ''' <summary>Jet's background tasks and cache: SQLite reads the file as it is, so there is nothing to do.</summary>
        Public Sub Idle(Optional Action As Object = Nothing)
        End Sub

        ''' <summary>Jet's tuning of locks and buffers, which SQLite has no use for.</summary>
        Public Sub SetOption([Option] As Integer, Value As Object)
        End Sub

        ''' <summary>Writes a compacted copy of a closed database file.</summary>
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing, Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            Dim dst = JetFile.LocalPath(DstName)
            If File.Exists(dst) Then Throw New DAOException(3204, "Base de données existante.")
            Dim f = JetFile.Open(SrcName, True)
            Try
                f.Exec("VACUUM INTO " & JetSql.Quote(dst))
            Finally
                f.Release()
            End Try
        End Sub
    End Class

    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspace
        Public ReadOnly Property Databases As New Databases
        Private Level As Integer

        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Connect As Object = Nothing) As Database
            Dim c = If(Connect Is Nothing, "", CStr(Connect)).Trim()
            If c.StartsWith("MS Access", StringComparison.OrdinalIgnoreCase) Then c = c.Substring(9)
            If c <> "" AndAlso Not c.StartsWith(";") Then Throw New DAOException(3170, "Pilote ISAM introuvable (" & c & ").")
            Dim f = JetFile.Open(Name, True)
            While f.TransLevel < Level
                f.BeginTrans()
            End While
            Dim db As New Database(Me, f, Name)
            Databases.Add(db)
            Return db
        End Function

        Private Iterator Function Files() As IEnumerable(Of JetFile)
            Dim seen As New HashSet(Of JetFile)
            For Each db In Databases
                If seen.Add(db.File) Then Yield db.File
            Next
        End Function

        Public Sub BeginTrans()
            Level += 1
            For Each f In Files()
                While f.TransLevel < Level
                    f.BeginTrans()
                End While
            Next
        End Sub

        Public Sub CommitTrans(Optional [Option] As Integer = 0)
            EndTrans(True)
        End Sub

        Public Sub Rollback()
            EndTrans(False)
        End Sub

        Private Sub EndTrans(commit As Boolean)
            If Level = 0 Then Throw New DAOException(3034, "Vous avez tenté de valider ou d'annuler une transaction sans l'avoir commencée.")
            For Each f In Files()
                While f.TransLevel >= Level
                    f.EndTrans(commit)
                End While
            Next
            Level -= 1
        End Sub

        Public Sub Close()
            For k = Databases.Count - 1 To 0 Step -1
                Databases(k).Close()
            Next
        End Sub
    End Class

    Public Class Workspaces
        Inherits List(Of Workspace)
    End Class

    Public Class Databases
        Inherits List(Of Database)
    End Class

End Namespace
