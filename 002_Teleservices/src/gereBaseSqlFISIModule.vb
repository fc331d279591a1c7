Option Compare Text

Imports System.Data.SqlClient
Imports System.Management
Imports Teleservices.DeclareCS32
Imports Teleservices.DeclareFISI32
Imports Teleservices.structures_publiques_generalesVB


Public Module gereBaseSqlFISIModule

    Public listeBasesFISI As List(Of String)
    ''' <summary>
    ''' ANSI profile API. The caller must pass a buffer that is already sized (see Space(255) in
    ''' verifierSQLServer). The return value is the number of characters copied, which is used with
    ''' Left to cut the result.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" _
    (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String,
    ByVal lpReturnedString As String,
    ByVal nSize As Integer,
    ByVal lpFileName As String) As Integer


    Public Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
   (ByVal lpApplicationName As String, ByVal lpKeyName As String,
    ByVal lpString As String,
    ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' These administrator credentials are used for every statement run against master: listing,
    ''' backup, restore, drop and rename.
    ''' </summary>
    Dim saUser As String = "sa"
    Dim saPwd As String = "<sa-password>"

    Public sqlServerInstanceName As String = "SQLEXPRESSFisi"

    ''' <summary>
    ''' An empty value means SQL mode is off (see g_SQL). verifierSQLServer sets it only when SQL
    ''' use is switched on.
    ''' </summary>
    Public serverFISI As String = ""
    ''' <summary>
    ''' Drive mappings used to turn a client path into a server-side path. verifierSQLServer fills
    ''' it first from the mapSQL section of the config file, keyed by a bare letter such as "X", and
    ''' may then replace it with the mapped network drives, keyed as "X:". It is Nothing until
    ''' verifierSQLServer runs, so every path lookup depends on that call coming first.
    ''' </summary>
    Private dictDrives As Dictionary(Of String, String)

    ''' <summary>
    ''' Maps an upper-cased share path to the database prefix for that folder.
    ''' chargerCheminsBaseFISI fills it from the chemins table. The Dictionary compares keys
    ''' case-sensitively, so stored paths only match if they are in upper case.
    ''' </summary>
    Public cheminsBases As New Dictionary(Of String, String)


    Public Function getUserConnectionString() As String
        Dim user As String = "<sql-user>"
        Dim pwd As String = "<sql-password>"
        Return "UID=" & user & ";PWD=" & pwd
    End Function

    ''' <summary>
    ''' Builds the same key/value string for two clients. With odbc it gets the ODBC driver prefix
    ''' that DAO needs. Without it, the plain form suits SqlClient. For example, server
    ''' ".\SQLEXPRESSFisi" and database "FISI" give "SERVER=.\SQLEXPRESSFisi;database=FISI;UID=...".
    ''' </summary>
    Public Function getSqlConnectionString(database As String, Optional odbc As Boolean = True) As String

        Dim connectionString As String = "SERVER=" & serverFISI & ";database=" & database & ";" & getUserConnectionString()

        If odbc Then
            connectionString = "ODBC;DRIVER={SQL Server Native Client 11.0};" & connectionString
        End If

        Return connectionString

    End Function
    ''' <summary>
    ''' Plain names go straight to getSqlConnectionString. Paths are mapped to a server database
    ''' name. For example, "X:\Data\Clients.mdb" gives the directory "X:\Data". If "X" or "X:" maps
    ''' to "\\SRV\PART", the folder becomes "\\SRV\PART\DATA". With prefix "P1" in cheminsBases, the
    ''' database name becomes "P1_Clients". It returns Nothing when the folder has no prefix.
    ''' </summary>
    Public Function getConnectionSqlDatabaseString(database As String, Optional odbc As Boolean = True) As String

        Dim connectionString As String = ""
        Log("ouvre database = " & database)
        If database.Contains(".mdb") Or database.Contains("/") Or database.Contains("\") Then
            Dim chemin As String = IO.Path.GetDirectoryName(database).Replace("/", "\")
            If chemin.Substring(1, 1) = ":" Then
                Dim cleLettre As String = chemin.Substring(0, 1)
                ' The bare letter is tried first because the config file stores keys that way.
                ' "X:" is the form produced by GetMappedDrives.
                If Not dictDrives.ContainsKey(cleLettre) Then cleLettre = chemin.Substring(0, 2)
                ' "." marks a local drive, so the local path is kept as it is.
                If dictDrives.ContainsKey(cleLettre) AndAlso dictDrives(cleLettre) <> "." Then
                    chemin = dictDrives(cleLettre) & chemin.Substring(2)
                End If
            End If
            chemin = chemin.ToUpper()
            Log("ouvre chemin = " & chemin)
            If Not cheminsBases.ContainsKey(chemin) Then
                Log("chemin non trouve")
                Return Nothing
            End If
            Dim prefix As String = cheminsBases(chemin)
            Log("prefix = " & prefix)
            connectionString = getSqlConnectionString(prefix & "_" & IO.Path.GetFileNameWithoutExtension(database), odbc)
        Else
            connectionString = getSqlConnectionString(database, odbc)
        End If
        Return connectionString

    End Function

    ''' <summary>
    ''' Probes the database with SqlClient first. This way a missing server or an unmapped path
    ''' returns Nothing quickly instead of failing inside DAO. Only then does it open the DAO
    ''' connection through g_WS with the ODBC form of the string. Every error is logged together
    ''' with its inner message and turned into Nothing.
    ''' </summary>
    Public Function connecterSQL(database As String, Optional woptions As Boolean = False, Optional wreadonly As Boolean = False) As DAO.Database
        connecterSQL = Nothing
        Dim connectionString As String = ""
        Try

            If Not testerSqlDatabase(database) Then
                Return Nothing
            End If

            connectionString = getConnectionSqlDatabaseString(database)

            connecterSQL = g_WS.OpenDatabase("", woptions, wreadonly, connectionString)
            Return connecterSQL
        Catch ex As Exception
            Dim msg As String = ex.Message
            If ex.InnerException IsNot Nothing Then
                msg = msg & vbCrLf & ex.InnerException.Message
            End If
            Log("Erreur connecter SQL : " & database & vbCrLf & msg)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Opens and closes one SqlClient connection. Any exception, including a Nothing connection
    ''' string from an unknown path, becomes False.
    ''' </summary>
    Public Function testerSqlDatabase(database As String) As Boolean

        Try

            Dim connectionString = getConnectionSqlDatabaseString(database, False)

            Using connection As New SqlConnection(connectionString)

                connection.Open()

            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Connects to master on the given server and returns every database name except the four
    ''' system databases, sorted by name. Any failure gives an empty list, which looks the same as a
    ''' server with no user databases.
    ''' </summary>
    Public Function testerSqlServerFISI(serverFISILoc As String) As List(Of String)
        testerSqlServerFISI = New List(Of String)
        Try

            Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", serverFISILoc, saUser, saPwd)

            Using connection As New SqlConnection(connectionString)

                connection.Open()

                Using cmd As New SqlCommand("Select name FROM sys.databases ORDER BY name;", connection)

                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim name As String = reader.GetString(0)
                            If name <> "master" And name <> "model" And name <> "msdb" And name <> "tempdb" Then
                                testerSqlServerFISI.Add(name)
                            End If
                        End While
                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return New List(Of String)
        End Try

    End Function

    ''' <summary>
    ''' Doubles "]" so the name can sit inside [ ] brackets. echapperTexte doubles the single quote
    ''' for N'...' literals. The statements below are built as text, so each value has to go through
    ''' the escape that matches where it sits.
    ''' </summary>
    Private Function echapperNom(nom As String) As String
        If String.IsNullOrEmpty(nom) Then Return nom
        Return nom.Replace("]", "]]")
    End Function

    Private Function echapperTexte(texte As String) As String
        If String.IsNullOrEmpty(texte) Then Return texte
        Return texte.Replace("'", "''")
    End Function

    ''' <summary>
    ''' INIT and FORMAT overwrite any existing backup set in the target file. The path is resolved
    ''' on the SQL Server machine, not on the client.
    ''' </summary>
    Public Sub BackupDatabase(dbName As String, backupPath As String)
        Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", serverFISI, saUser, saPwd)
        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Dim sqlBackup As String = String.Format("BACKUP DATABASE [{0}] TO DISK = N'{1}' WITH INIT, FORMAT;", echapperNom(dbName), echapperTexte(backupPath))
            Using cmd As New SqlCommand(sqlBackup, connection)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Console.WriteLine("Backup completed: " & backupPath)
    End Sub

    ''' <summary>
    ''' Asks the instance for its default data and log folders. It returns two empty strings when no
    ''' row comes back. Connection errors are not caught.
    ''' </summary>
    Public Function GetSqlDefaultPaths(server As String, user As String, pwd As String) As (dataPath As String, logPath As String)
        Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", server, user, pwd)

        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Dim sqlPaths As String = "
            SELECT 
                CAST(SERVERPROPERTY('InstanceDefaultDataPath') AS NVARCHAR(260)) AS DataPath,
                CAST(SERVERPROPERTY('InstanceDefaultLogPath')  AS NVARCHAR(260)) AS LogPath"

            Using cmd As New SqlCommand(sqlPaths, connection)
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    If reader.Read() Then
                        Return (reader("DataPath").ToString(), reader("LogPath").ToString())
                    End If
                End Using
            End Using
        End Using

        Return ("", "")
    End Function

    ''' <summary>
    ''' Assumes the backup's logical files are named dbName and dbName_log. It moves them into the
    ''' instance default folders. For example, "Compta" becomes &lt;data&gt;\Compta.mdf and
    ''' &lt;log&gt;\Compta_log.ldf. REPLACE allows an existing database of that name to be
    ''' overwritten.
    ''' </summary>
    Public Sub RestoreDatabase(dbName As String, backupPath As String)
        Dim defaultPaths = GetSqlDefaultPaths(serverFISI, saUser, saPwd)

        Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", serverFISI, saUser, saPwd)
        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Dim sqlRestore As String = String.Format("
RESTORE DATABASE [{0}]
FROM DISK = N'{1}'
WITH MOVE '{2}' TO '{3}',
     MOVE '{4}_log' TO '{5}',
     REPLACE;", echapperNom(dbName), echapperTexte(backupPath), echapperTexte(dbName), echapperTexte(IO.Path.Combine(defaultPaths.dataPath, dbName & ".mdf")), echapperTexte(dbName), echapperTexte(IO.Path.Combine(defaultPaths.logPath, dbName & "_log.ldf")))

            Using cmd As New SqlCommand(sqlRestore, connection)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Console.WriteLine("Restore completed: " & dbName)
    End Sub

    Public Sub DropDatabase(dbName As String)
        Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", serverFISI, saUser, saPwd)
        ' Switching to single-user with ROLLBACK IMMEDIATE disconnects other sessions first, so
        ' the DROP in the same batch is not blocked by open connections.
        Dim sqlDrop As String = String.Format("ALTER DATABASE [{0}] SET SINGLE_USER WITH ROLLBACK IMMEDIATE; ", echapperNom(dbName)) & String.Format("DROP DATABASE [{0}];", echapperNom(dbName))

        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Using cmd As New SqlCommand(sqlDrop, connection)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: take the database offline, repoint the logical files oldName and
    ''' oldName_log, bring it back online, and only then change the database name. The file changes
    ''' need the old name, so the rename has to come last.
    ''' </summary>
    Public Sub RenameDatabase(oldName As String, newName As String)
        Dim connectionString = String.Format("Server={0};Database=master;User Id={1};Password={2};", serverFISI, saUser, saPwd)

        Using connection As New SqlConnection(connectionString)
            connection.Open()

            Using cmd As New SqlCommand(String.Format("ALTER DATABASE [{0}] SET OFFLINE;", echapperNom(oldName)), connection)
                cmd.ExecuteNonQuery()
            End Using

            ' Rename physical DB files
            Using cmd As New SqlCommand(String.Format("
ALTER DATABASE [{0}] MODIFY FILE (NAME = [{1}], FILENAME = '{2}');
ALTER DATABASE [{3}] MODIFY FILE (NAME = [{4}_log], FILENAME = '{5}_log');",
                echapperNom(oldName), echapperNom(oldName), echapperTexte(newName), echapperNom(oldName), echapperNom(oldName), echapperTexte(newName)), connection)
                cmd.ExecuteNonQuery()
            End Using

            ' Set DB back ONLINE
            Using cmd As New SqlCommand(String.Format("ALTER DATABASE [{0}] SET ONLINE;", echapperNom(oldName)), connection)
                cmd.ExecuteNonQuery()
            End Using

            ' Rename the database
            Dim renameCmdText As String = String.Format("ALTER DATABASE [{0}] MODIFY NAME = [{1}];", echapperNom(oldName), echapperNom(newName))
            Using renameCmd As New SqlCommand(renameCmdText, connection)
                renameCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Escapes backslash and quote for the WQL string literal. It returns the DriveType of the
    ''' first matching disk, or -1 if no disk matches.
    ''' </summary>
    Public Function GetDriveType(ByVal driveName As String) As Integer
        If driveName IsNot Nothing Then driveName = driveName.Replace("\", "\\").Replace("'", "\'")
        Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk WHERE DeviceID='" & driveName & "'")

        For Each d As ManagementObject In searcher.Get
            Return Convert.ToInt32(d("DriveType"))
        Next

        Return -1 ' Not found
    End Function

    ''' <summary>
    ''' DriveType 4 selects network drives. The result maps a device id such as "Z:" to its UNC
    ''' ProviderName.
    ''' </summary>
    Public Function GetMappedDrives() As Dictionary(Of String, String)
        Dim mappedDrives As New Dictionary(Of String, String)
        Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk WHERE DriveType=4")

        For Each drive As ManagementObject In searcher.Get()
            Dim driveLetter As String = drive("DeviceID").ToString()
            Dim networkPath As String = drive("ProviderName").ToString()
            mappedDrives(driveLetter) = networkPath
        Next

        Return mappedDrives
    End Function

    ''' <summary>
    ''' Decides whether SQL Server is used. The UseSQL key or a sqlServer.ini file in the folder
    ''' turns it on. A sqlServer.log file only runs the mapping step, without setting serverFISI.
    ''' The method then loads the drive mappings and works out which server hosts the instance for
    ''' the folder's drive.
    ''' </summary>
    Public Sub verifierSQLServer(cheminTheorique As String)
        Dim utiliserSQLServer As Boolean = False
        Dim essaySQLServer As Boolean = False
        Dim ligne As String, L As Integer
        Dim Lettre As String, Chemin As String

        If GetPrivateProfileInt("path", "UseSQL", 0, Structures_Publiques_Generales.Filenameini) = 1 Then
            utiliserSQLServer = True
        ElseIf IO.File.Exists(cheminTheorique & "/sqlServer.ini") Then
            utiliserSQLServer = True
        ElseIf IO.File.Exists(cheminTheorique & "/sqlServer.log") Then
            essaySQLServer = True
        End If

        Dim sqlServerConfig As String = "c:\FISI\sqlServerConfig.ini"

        dictDrives = New Dictionary(Of String, String)


        Dim i As Integer = 0
        If IO.File.Exists(sqlServerConfig) Then
            ligne = Space(255)
            ' Reads pairs lettre0/chemin0, lettre1/chemin1 and so on, stopping at the first
            ' missing value. Afterwards i is the next free index, which is used if a new mapping
            ' is written below.
            Do

                L = GetPrivateProfileString("mapSQL", "lettre" & i, "", ligne, 255, sqlServerConfig)
                Lettre = Left(ligne, L)

                If Lettre = "" Then Exit Do

                L = GetPrivateProfileString("mapSQL", "chemin" & i, "", ligne, 255, sqlServerConfig)
                Chemin = Left(ligne, L)
                If Chemin = "" Then Exit Do

                dictDrives.Add(Lettre, Chemin)
                i += 1
            Loop
        End If

        If utiliserSQLServer Or essaySQLServer Then

            Dim lettreLocale As String = Left(cheminTheorique, 1)
            Dim lettreLocaleChemin As String = ""

            If Not dictDrives.ContainsKey(lettreLocale) Then

                If lettreLocale = "\" Then
                    ' For a UNC folder, the search starts at index 3, past the leading "\\", so
                    ' "\\SRV\PART\Data" keeps "\\SRV".
                    lettreLocaleChemin = cheminTheorique.Substring(0, cheminTheorique.IndexOf("\", 3))
                Else
                    ' This replaces the mappings read from the config file with the network
                    ' drives, keyed as "X:".
                    dictDrives = GetMappedDrives()

                    Dim lettreLocaleLetter As String = lettreLocale.ToUpper() & ":"
                    If dictDrives.ContainsKey(lettreLocaleLetter) Then
                        lettreLocaleChemin = dictDrives(lettreLocaleLetter).Substring(0, dictDrives(lettreLocaleLetter).Replace("/", "\").IndexOf("\", 3))
                    ElseIf GetDriveType(lettreLocaleLetter) >= 0 Then
                        lettreLocaleChemin = "."
                    End If
                End If

                ' The mapping is saved only when one was found, so the next start finds it under
                ' this letter without querying drives again.
                If lettreLocaleChemin.Length > 0 Then
                    WritePrivateProfileString("mapSQL", "lettre" & i, lettreLocale, sqlServerConfig)
                    WritePrivateProfileString("mapSQL", "chemin" & i, lettreLocaleChemin, sqlServerConfig)
                End If
            Else
                lettreLocaleChemin = dictDrives(lettreLocale)
            End If

            If utiliserSQLServer Then

                ' For example, "\\SRV" becomes "SRV\SQLEXPRESSFisi", and "." becomes
                ' ".\SQLEXPRESSFisi".
                serverFISI = lettreLocaleChemin & "\" & sqlServerInstanceName

                If Left(serverFISI, 2) = "\\" Then
                    serverFISI = serverFISI.Substring(2)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens the FISI database by plain name, so the lookup does not need cheminsBases, which it is
    ''' about to fill. It adds each cheminPartage → prefixBase row; a repeated path makes Add throw.
    ''' It returns False and leaves the map empty when the connection fails.
    ''' </summary>
    Public Function chargerCheminsBaseFISI() As Boolean
        cheminsBases.Clear()

        Dim db = connecterSQL("FISI")
        Log("chargerCheminsBaseFISI")
        If db IsNot Nothing Then
            Log("ok db")
            Dim rs As DAO.Recordset = db.OpenRecordset("SELECT * FROM chemins")
            While Not rs.EOF
                Log("add chemin : " & rs.Fields("cheminPartage").Value)
                cheminsBases.Add(rs.Fields("cheminPartage").Value, rs.Fields("prefixBase").Value)
                rs.MoveNext()
            End While
            rs.Close()
            db.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Les bases sont sur le serveur SQL quand verifierSQLServer en a trouvé un (serverFISI renseigné).
    ''' </summary>
    Public ReadOnly Property g_SQL As Boolean
        Get
            Return serverFISI.Length > 0
        End Get
    End Property
End Module
