' Helpers for DAO (Jet) databases: they set up and tear down the shared workspace g_WS, open
' databases and table-type recordsets, check and add tables and fields, wrap Seek, Edit, Update
' and AddNew, and copy records between tables. Failing DAO calls go to ErrDaoNew, which classifies
' the error, idles the engine, waits and tells the caller whether to Resume the failing statement;
' the shared counter CptErrDao, reset by each wrapper before its action, caps those retries.
' Errors that are not retried go to MssgErreur, which logs, shows a popup and usually closes the
' application. OuvrirWork must have created g_WS before OuvertureBase opens anything but
' agenda.mdb. Option Compare Text makes every = and <> string comparison in this module
' case-insensitive, including the field and table name matches.
Option Compare Text
Imports System.IO
Imports System.IO.File
Imports System.IO.Compression

Imports FonctionsShareCentre

#Region "BaseUtil"

Partial Public Module BaseUtil

    '=== Erreurs Dao
    'N° gérés:
    '3022 = 3022 index non unique / enregistrement dans une table déjà existant 
    '3045 = 3045 al: ne peut pas ouvrir BaseLocale la base de données locale est déjà ouverte
    '3160 = 3160 BaseMude: impossible d'ouvrir la base de données
    '3260 = 3260 BaseMude: impossible d'ouvrir la base de données
    '3218 = 3218 BaseMude: impossible d'ouvrir la base de données
    '3186 = 3186 BaseMude
    '3187 = 3187 al: La base de données a déjà été ouverte
    '3356 = La base de données ne peut pas être verrouillée correctement.
    '3011 = n'existe pas
    '3167 = l'enregistrement est effacé
    '3343 = impossible de lire la propriété 
    Public Const IdErrDaobaseInUse0 As Short = 3045
    ''' <summary>
    ''' ErrDaoNew treats each of these six "in use" codes as a lock conflict worth retrying,
    ''' whatever the retry count.
    ''' </summary>
    Public Const IdErrDaobaseInUse2 As Short = 3160
    Public Const IdErrDaobaseInUse5 As Short = 3186
    Public Const IdErrDaobaseInUse1 As Short = 3187
    Public Const IdErrDaobaseInUse4 As Short = 3218
    Public Const IdErrDaobaseInUse3 As Short = 3260

    ''' <summary>
    ''' Duplicate-key, missing-table, corrupt-base and unknown-format codes are not in ErrDaoNew's
    ''' lock list, so such an error gets at most the one retry granted when CptErrDao is still 0.
    ''' </summary>
    Public Const IdErrDaoDoublon As Short = 3022 'Enregistrement existe déjà (doublon dans une table)
    Public Const IdErrDaoTableNontrouvee As Short = 3011 'Impossible de trouver la table ou la requète 'nom' spécifiée
    ''' <summary>
    ''' Network error 3043 is in ErrDaoNew's lock list, so it is retried like the "in use" codes.
    ''' </summary>
    Public Const IdErrDaoErrReseau As Short = 3043
    Public Const IdErrDaoBaseCorrompue As Short = 3049 'on ne génère pas l'erreur car parfois la base est corrompue momentanément
    Public Const IdErrDaoEnrEfface As Short = 3167 'enregistrement est effacé
    Public Const IdErrDaoFormatInconnu As Short = 3343 'impossible de lire la propriété 
    Public Const IdErrDaoExclusif As Short = 3356 'la base de données ne peut pas être verrouillée correctement

    ''' <summary>
    ''' Values for the IdCopie mode of zzzCopieTable: 0 copies only records missing from the
    ''' destination, 1 adds or overwrites all but nums 0, 1 and sep_demo, 2 adds or overwrites every
    ''' record, 3 updates only the "annule" field of existing records other than those three.
    ''' </summary>
    Public Const IdCopiePasEcrase As Short = 0
    Public Const IdCopieEcraseSauf01sepdemo As Short = 1
    Public Const IdCopieEcraseTout As Short = 2
    Public Const IdCopieEcraseAnnuleSauf01sepdemo As Short = 3

    ''' <summary>
    ''' Set by zzzOuvrirWork once engine defaults are applied and cleared by zzzFermeWork after it
    ''' has closed every engine workspace; it gates that engine-wide sweep.
    ''' </summary>
    Public workspace_initialise As Boolean = False

    ' nb erreur tolérée avant remontée
    Public CptErrDao As Short
    ''' <summary>
    ''' Retry cap read by ErrDaoNew, which grants a retry while CptErrDao &lt;= MaxCptErrDao; with
    ''' MaxCptErrDao = 2 a repeating lock error is retried three times, and with the default 0 it is
    ''' retried once.
    ''' </summary>
    Public MaxCptErrDao As Short


    ''' <summary>
    ''' Scans the table's fields by name, case-insensitively; a table name not in TableDefs raises a
    ''' DAO error instead of returning False.
    ''' </summary>
    Public Function FieldExist(ByVal database As DAO.Database, ByVal table As String, ByVal field_name As String) As Boolean
        For Each field As DAO.Field In database.TableDefs(table).Fields
            If field.Name = field_name Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same scan as FieldExist but returns the DAO field itself, or Nothing when no field has that
    ''' name.
    ''' </summary>
    Public Function GetChamp(ByRef database As DAO.Database, ByVal table As String, ByVal champ As String) As DAO.Field
        For Each field As DAO.Field In database.TableDefs(table).Fields
            If field.Name = champ Then
                Return field
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ajoute le champ à la table (taille prise pour un texte seulement).
    ''' </summary>
    Public Sub CreerChampBase(ByRef database As DAO.Database, ByVal table As String, ByVal champ As String, ByVal typeChamp As DAO.DataTypeEnum, ByVal taille As Integer)
        ' Appending to the TableDef's Fields writes the new column into the table; the size is
        ' passed only for text, other types get the DAO default size.
        Dim tdf As DAO.TableDef = database.TableDefs(table)
        If typeChamp = DAO.DataTypeEnum.dbText Then
            tdf.Fields.Append(tdf.CreateField(champ, typeChamp, taille))
        Else
            tdf.Fields.Append(tdf.CreateField(champ, typeChamp))
        End If
    End Sub

    Public Enum checkChampEnum
        exist
        differentType
        notExist
        differentTaille
    End Enum
    ''' <summary>
    ''' Checks name first, then type, then size; a missing field is created with the given type and
    ''' size and notExist is returned, so a second identical call returns exist.
    ''' </summary>
    Public Function CheckChamp(ByRef database As DAO.Database, ByVal table As String, ByVal champ As String, Optional ByVal typeChamp As DAO.DataTypeEnum = DAO.DataTypeEnum.dbText, Optional taille As Integer = 255) As checkChampEnum
        Dim field As DAO.Field
        For Each field In database.TableDefs(table).Fields
            If field.Name = champ Then
                If field.Type = typeChamp Then
                    ' Size is compared only when a size other than 255 is passed: a text field of
                    ' size 50 checked with taille 100 gives differentTaille, but with the default
                    ' 255 it gives exist.
                    If taille <> 255 AndAlso field.Size <> taille Then
                        Return checkChampEnum.differentTaille
                    End If
                    Return checkChampEnum.exist
                Else
                    Return checkChampEnum.differentType
                End If
            End If
        Next
        'cree le champ si inexistant
        CreerChampBase(database, table, champ, typeChamp, taille)
        Return checkChampEnum.notExist
    End Function

    '-------------------------------------------------------
    Private Function zzzOuvrirWork( _
                            ByRef Work As DAO.Workspace, _
                            ByRef NomCompletFichierMda As String, _
                            ByRef NomUtilisateur As String, _
                            ByRef Password As String) As Boolean
        'But: Définir le moteur, les bases systèmes
        'et travailleur par defaut et tente d'y mettre un UTILISATEUR

        Dim StrLog As String
        StrLog = vbNullString

        Try
            ' The log text is built before any engine call so the Catch can report the file and
            ' user; the password value is left out.
            StrLog = "Erreur zzzOuvrirwork: " & vbCrLf
            StrLog = StrLog & "   - NomCompletFichierMda: " & NomCompletFichierMda & vbCrLf
            StrLog = StrLog & "   - NomUtilisateur: " & NomUtilisateur & vbCrLf
            StrLog = StrLog & "   - Password: " & vbCrLf
            StrLog = StrLog & vbCrLf
            ' When the Options section of the ini file has sansMDA = 1, the engine's SystemDB is
            ' not set and the current one is kept.
            If GetPrivateProfileInt("Options", "sansMDA", 0, Filenameini) = 1 Then
            Else
                DAODBEngine_definst.SystemDB = NomCompletFichierMda '.../bin/teleSvcsSqlManager.mda'
            End If

            ' Engine default user and password apply to workspaces created without explicit
            ' credentials.
            DAODBEngine_definst.DefaultUser = NomUtilisateur
            DAODBEngine_definst.DefaultPassword = Password
            ' Set before CreateWorkspace, so zzzFermeWork will sweep the engine workspaces even if
            ' the creation below throws.
            workspace_initialise = True

            ' With sansMDA = 1 or a non-empty serverFISI, the workspace uses user Admin with an
            ' empty password; otherwise it is named after the mda file, so a path ending in
            ' secu.mda gives workspace "secu", and it uses the given user and password.
            If GetPrivateProfileInt("Options", "sansMDA", 0, Filenameini) = 1 Or serverFISI.Length > 0 Then
                Work = DAODBEngine_definst.CreateWorkspace("DefaultWorkspace", "Admin", "", DAO.WorkspaceTypeEnum.dbUseJet)
            Else
                Work = DAODBEngine_definst.CreateWorkspace(System.IO.Path.GetFileNameWithoutExtension(NomCompletFichierMda), NomUtilisateur, Password, DAO.WorkspaceTypeEnum.dbUseJet)
            End If
            ' Raises the Jet lock limit per file to 15000 so large edits and copies do not run out
            ' of locks.
            DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbMaxLocksPerFile, 15000)
            zzzOuvrirWork = True
        Catch ex As Exception
            StrLog = StrLog & ex.Message & vbCrLf & ex.StackTrace
            ' The final True asks MssgErreur to close the application after logging and showing
            ' the error.
            MssgErreur(StrLog, True, True, True)
            Return False
        End Try
        ' Reached only when the block above did not throw, so the function then returns True.
        zzzOuvrirWork = True

    End Function

    '------------------------------------------------------
    Private Sub zzzFermeTable(ByRef tb As DAO.Recordset)
        Dim StrLog As String
        StrLog = vbNullString
        On Error GoTo L0
        StrLog = StrLog & "Erreur zzzFermeTable: "
        ' Reading tb.Name comes before Close, so a recordset that cannot be read also lands on L0.
        StrLog = StrLog & "   - table: = " & tb.Name & vbCrLf
        StrLog = StrLog & vbCrLf
        ' Closing removes the recordset from its database's Recordsets collection; clearing the
        ' ByRef variable releases the caller's reference.
        tb.Close()
        tb = Nothing
        Exit Sub
L0:
        ' Any failure while closing is reported and ends the program.
        StrLog = StrLog & LibelleErr()
        MssgErreur(StrLog, True, True, True)
    End Sub

    '-------------------------------------------------------
    Public Sub zzzFermeBase(ByRef db As DAO.Database)
        'But: Ferme la base

        Dim Index As Short
        Dim StrLog As String
        StrLog = vbNullString
        ' A database already set to Nothing is left alone, which makes repeated close calls
        ' harmless.
        If Not db Is Nothing Then
            Try
                StrLog = StrLog & "Erreur zzzFermeBase: "
                StrLog = StrLog & "   - Base: = " & db.Name & vbCrLf
                StrLog = StrLog & vbCrLf

                'pas forcement dans l'ordre
                For Index = db.Recordsets.Count - 1 To 0 Step -1
                    zzzFermeTable(db.Recordsets(Index))
                Next

                ' Exceptions from closing recordsets or the database are swallowed; db is cleared
                ' in every case so the caller's variable no longer points to it.
                db.Close()
            Catch ex As Exception

            End Try
            db = Nothing

        End If
    End Sub

    '---------------------------------------------------------
    Public Sub zzzFermeWork(ByRef Work As DAO.Workspace)
        'But: Ferme le travailleur

        Dim StrLog As String
        Dim Ind1 As Short, Ind2 As Integer

        StrLog = vbNullString
        On Error GoTo L0
        StrLog = StrLog & "Erreur zzzFermeWork: " & vbCrLf
        StrLog = StrLog & vbCrLf

        ' pas forcement dans l'ordre
        With Work
            If Not Work Is Nothing Then
                ' Closes the given workspace's databases last to first, for the same index reason
                ' as in zzzFermeBase.
                For Ind1 = .Databases.Count - 1 To 0 Step -1
                    zzzFermeBase(.Databases(Ind1))
                Next
            End If
        End With

        ' Only after zzzOuvrirWork has run: every engine workspace has its databases closed, last
        ' to first, and is then closed itself.
        If workspace_initialise Then
            For Ind1 = 0 To DAODBEngine_definst.Workspaces.Count - 1
                For Ind2 = DAODBEngine_definst.Workspaces.Item(Ind1).Databases.Count - 1 To 0 Step -1

                    zzzFermeBase(DAODBEngine_definst.Workspaces.Item(Ind1).Databases.Item(Ind2))

                Next Ind2
                DAODBEngine_definst.Workspaces.Item(Ind1).Close()
            Next Ind1
            ' Cleared so a later call skips this sweep until a workspace is opened again.
            workspace_initialise = False

        End If
        Work = Nothing
        Exit Sub

L0:
        ' A failure during the close sequence is reported and ends the program.
        StrLog = StrLog & LibelleErr()
        MssgErreur(StrLog, True, True, True)
    End Sub

    '-----------------------------------------------------------
    Public Sub OuvrirWork(ByRef NomCompletFichierMda As String, ByRef NomUtilisateur As String, ByRef DefaultPassword As String)

        '' on ouvre bien la classe WS
        '' sinon l'utilisateur perd ses droits d'accessibilité des sous modules

        zzzFermeWork(g_WS)
        ' A failed creation is tried exactly once more; the result of that second attempt is not
        ' checked.
        If Not zzzOuvrirWork(g_WS, NomCompletFichierMda, NomUtilisateur, DefaultPassword) Then
            'erreur mappage, si le serveur n'était pas allumé au demarrage
            'on retente une seconde fois. Du coup on retenter l'acces a l'annuaire ldap
            zzzOuvrirWork(g_WS, NomCompletFichierMda, NomUtilisateur, DefaultPassword)
        End If
    End Sub
    '
    Public Function TableExistByName(ByRef dbname As String, ByRef s_tablename As String) As Boolean
        ' Any exception, including a failed open, makes the result False.
        Try
            Dim db As DAO.Database = openDatabaseMdbOuSql(dbname, False, False)

            ' g_SQL decides whether checkExistTable looks for the "dbo." prefixed name.
            TableExistByName = checkExistTable(db, s_tablename, g_SQL)
            db.Close()
            db = Nothing
        Catch
            TableExistByName = False
        End Try
    End Function
    ' Vérifie l'existance d'une table dans la base
    Public Function checkExistTable(ByRef db1 As DAO.Database, ByVal s_tablename As String, Optional ByVal sql As Boolean = False) As Boolean

        Dim i As Short ' Compteur
        ' Starts False and only turns True on an exact name match.
        checkExistTable = False
        ' Refresh makes tables created since the database was opened visible to the loop.
        db1.TableDefs.Refresh()
        If sql = True Then
            ' For SQL sources table names carry the owner prefix, so "clients" is looked up as
            ' "dbo.clients".
            s_tablename = "dbo." & s_tablename
        End If

        For i = 0 To db1.TableDefs.Count - 1 ' Boucle pour retrouver les noms des tables
            If db1.TableDefs(i).Name = s_tablename Then
                checkExistTable = True
                Exit For
            End If
        Next i ' Passe à suivante

    End Function

    Public Sub MajProgressBar(ByRef num As Integer, ByRef ProgressBar As System.Windows.Forms.ProgressBar)
        With ProgressBar
            ' A Nothing bar is ignored; Resume Next swallows the error raised when num lies
            ' outside Minimum..Maximum, leaving the bar unchanged.
            If Not ProgressBar Is Nothing Then
                On Error Resume Next
                .Value = num
            End If
        End With
    End Sub
    ''' <summary>
    ''' Guarantees a non-empty string ends with one CrLf: "abc" becomes "abc" + CrLf, text already
    ''' ending in CrLf is unchanged, and an empty string stays empty.
    ''' </summary>
    Public Function AjouteCrLf(ByRef Chaine As String) As String
        AjouteCrLf = Chaine
        If Len(AjouteCrLf) >= 2 Then
            If Right(AjouteCrLf, 2) <> vbCrLf Then AjouteCrLf = AjouteCrLf & vbCrLf
        Else
            If Len(AjouteCrLf) > 0 Then AjouteCrLf = AjouteCrLf & vbCrLf
        End If
    End Function


    ''' <summary>
    ''' Three switches: FlgJournal writes the application log, FlgMsgBox shows an error popup, and
    ''' FlgFinPgm adds a stop notice to both and closes the application.
    ''' </summary>
    Public Sub MssgErreur(ByVal sMessageErreur As String, Optional ByVal FlgMsgBox As Boolean = True, Optional ByVal FlgJournal As Boolean = True, Optional ByVal FlgFinPgm As Boolean = False)

        'On ajoute dans le journal de log
        Dim sFichier As String
        ' Resume Next covers the whole routine, so a failure while logging or showing the popup is
        ' skipped and the next step still runs.
        On Error Resume Next ' au cas ou le répertoire soit protegé,

        If FlgJournal Then

            sFichier = ""

            Dim activeForm As String = ""
            Dim activeControl As String = ""

            ' Prefixes the log entry with the active form and focused control names, each only
            ' when present.
            If Not Windows.Forms.Form.ActiveForm Is Nothing Then
                activeForm = Windows.Forms.Form.ActiveForm.Name
            End If
            If activeForm <> "" Then
                sFichier = sFichier & "Screen.ActiveForm: " & activeForm & "  "
            End If

            If Not Windows.Forms.Form.ActiveForm Is Nothing Then
                If Not Windows.Forms.Form.ActiveForm.ActiveControl Is Nothing Then
                    activeControl = Windows.Forms.Form.ActiveForm.ActiveControl.Name
                End If
            End If

            If activeControl <> "" Then
                sFichier = sFichier & "Screen.ActiveForm.ActiveControl: " & activeControl & "  "
            End If

            If sFichier <> "" Then sFichier = sFichier & vbCrLf
            sFichier = sFichier & AjouteCrLf(sMessageErreur)
            If FlgFinPgm Then sFichier = sFichier & vbCrLf & "ARRET DU PROGRAMME" & vbCrLf
            ' Logging is skipped when teleservices_librairie is Nothing.
            If Not teleservices_librairie Is Nothing Then
                teleservices_librairie.ajouteLogApplication(sFichier)
            End If
        End If

        If FlgMsgBox Then

            ' The popup text is rebuilt from the message alone, without the form and control
            ' prefix that only the log gets.
            sFichier = AjouteCrLf(sMessageErreur)

            If FlgFinPgm Then sFichier = sFichier & vbCrLf & "ARRET DU PROGRAMME" & vbCrLf

            ' No Nothing check here; if teleservices_librairie is Nothing the call fails and
            ' Resume Next skips it.
            teleservices_librairie.afficherPopUp(sFichier, PopupErreurType.erreur, "")

        End If

        If FlgFinPgm Then
            ' Closing the application is the last step, after logging and showing the message.
            teleservices_librairie.fermerApplication()
        End If

    End Sub

    ''' <summary>
    ''' Returns whether the file exists, sets LibelleRetour to a sentence saying so and, on request,
    ''' puts the file size in TailleFichier.
    ''' </summary>
    Public Function TestPresenceFichier(ByRef NomCompletFichier As String, _
                                     Optional ByRef LibelleRetour As String = "", _
                                     Optional ByRef TailleFichier As Object = Nothing) As Boolean


        On Error GoTo L0


        TestPresenceFichier = False
        LibelleRetour = vbNullString

        ' Fso.FileExists gives the result; on a missing file the message is set and TailleFichier
        ' becomes 0.
        TestPresenceFichier = Fso.FileExists(NomCompletFichier)

        If Not TestPresenceFichier Then
            LibelleRetour = "le fichier " & NomCompletFichier & " n'existe pas"
            TailleFichier = 0
            Exit Function
        End If

        ' The size is read only when the caller passed a non-Nothing TailleFichier, so the default
        ' argument avoids the FileInfo call.
        If Not IsNothing(TailleFichier) Then
            TailleFichier = New FileInfo(NomCompletFichier).Length
        End If

        'if we have arrived here it's because the file exists and no exception was throwed
        LibelleRetour = "le fichier " & NomCompletFichier & " existe"
        Exit Function
        '
L0:
        ' Any error is reported with its number and description and ends the program.
        Dim StrLog As String = Err.Number & " - " & Err.Description
        StrLog = "Erreur n° " & StrLog
        StrLog = "zzzTestPresenceFichier   " & NomCompletFichier & vbCrLf & AjouteCrLf(StrLog)
        MssgErreur(StrLog, True, True, True)
    End Function


    '-------------------------------------------------------              
    Public Function OuvertureBase( _
                        ByRef db As DAO.Database, _
                        ByRef NomCompletBase As String, _
                        Optional ByRef FlgOuvertureEnExclusif As Boolean = False, _
                        Optional ByRef FlgOuvertureLectureSeulement As Boolean = False, _
                        Optional ByRef FlgRetourSiErreur As Boolean = False, _
                        Optional ByRef LibelleErreur As String = "") As Boolean
        'But: ouvertude base
        '     _Test de la presence du fichier avant appel d'ouverture 
        '     _l'erreur est mise à jour dans la variable LibelleErreur

        ' paramètre optionnels: FlgOuvertureEnExclusif
        '                       FlgOuvertureLectureSeulement
        '                       FlgRetourSiErreur
        '                       LibelleErreur               

        Dim curs As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        ' The wait cursor is shown during the open and the previous cursor is put back at the end.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        OuvertureBase = False
        Dim StrLog As String

        StrLog = "Erreur OuvertureBase: " & vbCrLf
        StrLog = StrLog & "   - NomCompletBase: " & NomCompletBase & vbCrLf
        StrLog = StrLog & "   - FlgOuvertureEnExclusif: " & FlgOuvertureEnExclusif & vbCrLf
        StrLog = StrLog & "   - FlgOuvertureLectureSeulement: " & FlgOuvertureLectureSeulement & vbCrLf
        StrLog = StrLog & "   - FlgRetourSiErreur: " & FlgRetourSiErreur & vbCrLf
        StrLog = StrLog & vbCrLf

        'test de l'existance du fichier
        If Not TestPresenceFichier(NomCompletBase) Then
            StrLog = StrLog & "   Le fichier " & NomCompletBase & " n'existe pas"
        Else
            ' StrLog is passed as the inner LibelleErreur, so the inner error text is appended to
            ' this log.
            OuvertureBase = zzzOuvertureBase(db, NomCompletBase, FlgOuvertureEnExclusif, FlgOuvertureLectureSeulement, FlgRetourSiErreur, StrLog)

        End If

        ' On failure without FlgRetourSiErreur the error is shown and the program ends; with it
        ' the caller only gets the text.
        If Not OuvertureBase And Not FlgRetourSiErreur Then MssgErreur(StrLog, True, True, True)

        'mise a jour des variables
        If Not OuvertureBase Then
            ' On failure the log is added to the caller's LibelleErreur through
            ' AjouteLibelleErreurPrecedent.
            LibelleErreur = AjouteLibelleErreurPrecedent(LibelleErreur, StrLog)
        End If

        System.Windows.Forms.Cursor.Current = curs

    End Function


    '-------------------------------------------------------              
    Public Function zzzOuvertureBase( _
                            ByRef db As DAO.Database, _
                            ByRef NomCompletBase As String, _
                            Optional ByRef FlgOuvertureEnExclusif As Boolean = False, _
                            Optional ByRef FlgOuvertureLectureSeulement As Boolean = False, _
                            Optional ByRef FlgRetourSiErreur As Boolean = False, _
                            Optional ByRef LibelleErreur As String = "") As Boolean

        ' paramètre optionnels: FlgOuvertureEnExclusif
        '                       FlgOuvertureLectureSeulement
        '                       FlgRetourSiErreur
        '                       LibelleErreur
        zzzOuvertureBase = False
        Dim StrLog As String

        StrLog = "Erreur zzzOuvertureBase: " & vbCrLf
        StrLog = StrLog & "   - NomCompletBase: " & NomCompletBase & vbCrLf
        StrLog = StrLog & "   - FlgOuvertureEnExclusif: " & FlgOuvertureEnExclusif & vbCrLf
        StrLog = StrLog & "   - FlgOuvertureLectureSeulement: " & FlgOuvertureLectureSeulement & vbCrLf
        StrLog = StrLog & vbCrLf


        Try

            ' sécurité
            If Not db Is Nothing Then
                ' Any database already held in db is closed first so the ByRef variable can be
                ' reused; errors from that close are ignored.
                db.Close()
                db = Nothing
            End If

        Catch ex As Exception

        End Try

        ' ouverture base
        Try
            ' Paths containing agenda.mdb, matched case-insensitively, skip g_WS and open through
            ' the engine's default workspace with their own connect string.
            If InStr(NomCompletBase, "agenda.mdb", CompareMethod.Text) = 0 Then

                ' With sansMDA = 1 the database is opened in g_WS with an Access password connect
                ' string; otherwise g_WS opens it with the exclusive and read-only flags only.
                If GetPrivateProfileInt("Options", "sansMDA", 0, Filenameini) = 1 Then

                    db = g_WS.OpenDatabase(NomCompletBase, FlgOuvertureEnExclusif, FlgOuvertureLectureSeulement, "MS Access;pwd=YOUR_DATABASE_PASSWORD")
                ElseIf FlgOuvertureEnExclusif Then
                    db = g_WS.OpenDatabase(NomCompletBase, True, FlgOuvertureLectureSeulement)

                Else
                    db = g_WS.OpenDatabase(NomCompletBase, FlgOuvertureEnExclusif, FlgOuvertureLectureSeulement)

                End If
            Else
                ' pour remplacer sendagenda 
                db = DAODBEngine_definst.OpenDatabase(NomCompletBase, False, False, ";pwd=YOUR_AGENDA_PASSWORD")
            End If

            zzzOuvertureBase = True
        Catch ex As Exception
            ' The raw exception text is shown in a message box before the error is classified.
            MsgBox(ex.Message)
            ' Resetting the counter makes ErrDaoNew treat this first error as retryable, but here
            ' its result only decides whether the exception message is appended; the open is not
            ' retried.
            CptErrDao = 0
            If ErrDaoNew(StrLog) Then
                StrLog = StrLog & vbCrLf & ex.Message
            End If
            ' Without FlgRetourSiErreur the error is shown and the program ends; with it the error
            ' is only logged.
            MssgErreur(StrLog, Not FlgRetourSiErreur, True, Not FlgRetourSiErreur)
        End Try

        'mise àjour des variables
        If Not zzzOuvertureBase Then
            ' On failure the log text is added to the caller's LibelleErreur.
            LibelleErreur = AjouteLibelleErreurPrecedent(LibelleErreur, StrLog)
        End If

    End Function

    '---------------------------------------------------------
    Public Function LibelleErr() As String
        ' Formats the current Err object, so it is meaningful only while an error is pending.
        LibelleErr = "Erreur n° " & Err.Number & "   " & Err.Description
    End Function

    ' Vérifie l'existance d'une table dans la base
    Public Function TestPresenceTable(ByRef db As DAO.Database, ByVal NomTable As String) As Boolean

        On Error GoTo L0
        Dim StrLog As String
        Dim Ind As Short  ' Compteur
        ' Starts False; the loop decides found or not-found from where it stops.
        TestPresenceTable = False
        StrLog = vbNullString
        StrLog = StrLog & "Erreur TestPresenceTable: " & vbCrLf
        StrLog = StrLog & "   - Base: = " & db.Name & vbCrLf
        StrLog = StrLog & "   - Table: = " & NomTable & vbCrLf
        StrLog = StrLog & vbCrLf
        For Ind = 0 To db.TableDefs.Count - 1 ' Boucle pour retrouver les noms des tables

            ' Names are compared in lower case.
            If LCase(db.TableDefs(Ind).Name) = LCase(NomTable) Then
                Exit For
            End If
        Next Ind ' Passe à suivante
        ' When no table matches, the loop runs to the end and Ind equals Count: with three tables
        ' and no match Ind is 3, and with no tables at all Ind is 0, both giving False.
        If Ind >= db.TableDefs.Count Then
            Exit Function
        End If
        TestPresenceTable = True
        Exit Function
L0:
        StrLog = StrLog & LibelleErr()
        ' An error while reading TableDefs is reported and ends the program.
        MssgErreur(StrLog, True, True, True)
    End Function

    '--------------------------------------------------------
    Public Function Ajoute2CrLf(ByRef Chaine As String) As String

        ' Makes non-empty text end with a blank line: "abc" becomes "abc" plus two CrLf, text
        ' already ending in two CrLf is unchanged, and an empty string stays empty.
        Ajoute2CrLf = AjouteCrLf(Chaine)

        If Len(Ajoute2CrLf) >= 4 Then
            If Right(Ajoute2CrLf, 4) <> vbCrLf & vbCrLf Then
                Ajoute2CrLf = Ajoute2CrLf & vbCrLf
            End If
        Else
            If Len(Ajoute2CrLf) > 0 Then Ajoute2CrLf = Ajoute2CrLf & vbCrLf
        End If
    End Function

    '------------------------------------------------------------
    Public Function LibelleErrDao() As String
        ' Same as LibelleErr but labelled as a DAO error; ErrDaoNew appends it to the caller's
        ' log.
        LibelleErrDao = "Erreur Dao n° " & Err.Number & "   " & Err.Description
    End Function

    '-----------------------------------------------------
    Public FlgBeepAttenteReseau As Boolean
    '
    Public Sub AttenteReseauErrDao(ByRef DureeEnMs As Integer)
        'ùdonne par defaut au libererssource une chance de liberer une ressource
        'cette sa fonction
        'elle interviens lors d'un conflit réseau

        Dim t1 As Decimal
        Dim t2 As Decimal

        If FlgBeepAttenteReseau Then
            Beep()
        End If

        t1 = 0
        ' The start time is read from the performance counter; each loop pass reads it again and
        ' CalculTempsEnMs converts the difference for comparison with DureeEnMs.
        QueryPerformanceCounter(t1)

        ' Busy wait on the calling thread with no DoEvents, so the UI is frozen for the whole
        ' wait.
        While True

            t2 = 0
            QueryPerformanceCounter(t2)

            If CalculTempsEnMs(t2 - t1) > DureeEnMs Then

                Exit Sub

            End If

            ' While waiting, the engine refreshes its cache and releases read locks on each pass
            ' so the conflicting resource can be freed.
            DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
            DAODBEngine_definst.Idle(DAO.IdleEnum.dbFreeLocks)


        End While

    End Sub

    '------------------------------------------------------

    Public Function ErrDaoNew(ByRef LibelleErreur As String, Optional ByRef FlgRollback As Boolean = False) As Boolean
        'But: Détection erreur de lock
        ' paramètre optionnels: FlgRollback

        Static NumErr As Integer ' Numéro de l'erreur.
        ' Returns True when the caller should Resume the failing statement; each True costs a 100
        ' ms wait and one step of CptErrDao.
        Dim FlgErreurLock As Boolean

        ' The DAO error text is appended to the caller's log before the On Error lines below,
        ' because any On Error statement clears Err.
        LibelleErreur = AjouteCrLf(LibelleErreur) & "   " & AjouteCrLf(LibelleErrDao())
        ' The error number is captured here for the same reason, before On Error GoTo L0 resets
        ' Err.
        NumErr = Err.Number
        On Error GoTo L0

        ErrDaoNew = False

        Dim cur As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' les lignes suivantes
        ' permettent d'evacuer
        ' les memoires temporaires
        ' liberent les processus dao lockés
        On Error Resume Next

        ' comme on se trouve en erreur
        ' le rollback seulement doit
        ' avoir lieu si nécessaire
        If FlgRollback Then

            DAODBEngine_definst.Rollback()

        End If

        ' Refreshing the cache and freeing locks gives another user's lock a chance to clear
        ' before the retry.
        DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
        DAODBEngine_definst.Idle(DAO.IdleEnum.dbFreeLocks)

        ' test numéro erreur
        On Error GoTo L0

        ' The first error after a caller resets CptErrDao is always treated as retryable, whatever
        ' its number.
        If CptErrDao = 0 Then
            FlgErreurLock = True
        Else
            FlgErreurLock = False
        End If

        ' test si erreur Ldb
        If NumErr = IdErrDaobaseInUse0 Then
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaobaseInUse1 Then
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaobaseInUse2 Then
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaobaseInUse3 Then    'BaseMude: impossible d'ouvrir la base de données
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaobaseInUse4 Then
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaobaseInUse5 Then
            FlgErreurLock = True

        ElseIf NumErr = IdErrDaoExclusif Then
            FlgErreurLock = True
        ElseIf NumErr = IdErrDaoEnrEfface Then
            FlgErreurLock = True

        ElseIf NumErr = IdErrDaoErrReseau Then
            FlgErreurLock = True
        End If

        '
        If FlgErreurLock And CptErrDao <= MaxCptErrDao Then
            CptErrDao = CptErrDao + 1
            AttenteReseauErrDao(100)
            ErrDaoNew = True
        Else
            ErrDaoNew = False
        End If
        ' Every classified error is written to the log without a popup, whether or not a retry is
        ' granted.
        MssgErreur(LibelleErreur, False)
        GoTo L1
        '
L0:
        ' An error inside this routine itself is shown and ends the program.
        LibelleErreur = Ajoute2CrLf(LibelleErreur) & AjouteCrLf(LibelleErr())
        MssgErreur(LibelleErreur, True, True, True)
L1:
        ' The cursor saved on entry is restored on both exits.
        System.Windows.Forms.Cursor.Current = cur


    End Function
    Private Function zzzOuvertureTable( _
                            ByRef db As DAO.Database, _
                            ByRef tb As DAO.Recordset, _
                            ByRef NomTable As String, _
                            Optional ByRef Options As Short = 0, _
                            Optional ByRef FlgRetourSiErreur As Boolean = False, _
                            Optional ByRef LibelleErreur As String = "") As Boolean

        'But: Ouverture de table
        '     En cas d'erreur, l'erreur est stockée dans la variable LibelleErreur
        ' paramètre optionnels:
        '                  Options = 0                 (default)
        '                            DAO.DatabaseOption.dbSeeChanges
        '                            DAO.DatabaseOption.dbRunAsync
        '                            DAO.DatabaseOption.dbExecSQL
        '                  FlgRetourSiErreur = True
        '                  LibelleErreur = ""

        Dim StrLog As String
        Dim FlgNum As Boolean

        zzzOuvertureTable = False
        StrLog = vbNullString
        ' Errors while building the log text, for example a db of Nothing, go to L1 and are not
        ' retried.
        On Error GoTo L1
        StrLog = StrLog & "Erreur zzzOuvertureTable: " & vbCrLf
        StrLog = StrLog & " - Base: " & db.Name & vbCrLf
        StrLog = StrLog & " - Table: " & NomTable & vbCrLf
        StrLog = StrLog & " - Options: " & Options & vbCrLf
        StrLog = StrLog & vbCrLf
        On Error GoTo L0

        ' Counter reset so this open gets its own retry budget in ErrDaoNew.
        CptErrDao = 0 ' on reinitialise le compteur pour chaque action nouvelle
        ' Without the dbReadOnly bit the table is opened with optimistic locking and LockEdits is
        ' expected False; read-only opens use the default lock and are expected to have LockEdits
        ' True; StopDev is called otherwise.
        If (Options And DAO.RecordsetOptionEnum.dbReadOnly) = 0 Then
            tb = db.OpenRecordset(NomTable, DAO.RecordsetTypeEnum.dbOpenTable, Options, DAO.LockTypeEnum.dbOptimistic)
            If tb.LockEdits Then
                StopDev(StrLog & "   tb.LockEdits <> False")
            End If
        Else
            tb = db.OpenRecordset(NomTable, DAO.RecordsetTypeEnum.dbOpenTable, Options)

            If Not tb.LockEdits Then
                StopDev(StrLog & "   tb.LockEdits <> True")
            End If
        End If

        ' verifie si il y a un champs numerique
        Dim i As Short
        ' From here on errors are skipped, so a table without a "num" field or index keeps its
        ' default index.
        On Error Resume Next
        For i = 0 To (tb.Fields.Count - 1)
            If tb.Fields(i).Name = "num" Then
                FlgNum = True
            End If
        Next i

        ' LockEdits is set True after the open, so later edits through this recordset use
        ' pessimistic locking whichever branch opened it.
        tb.LockEdits = True
        If FlgNum Then
            'systematiquement cherche d'abord le champ num
            tb.Index = "num"
        End If

        If Not tb.EOF Or Not tb.BOF Then
            'essentiel sinon plante le debordement de capacité ram et généralise une erreur sur la table
            tb.MoveLast()
            tb.MoveFirst()
        End If
        ' Also reached when steps above failed under Resume Next; only errors before this point
        ' make the function fail.
        zzzOuvertureTable = True
        Exit Function
L0:
        'ex: Table introuvable !!
        If ErrDaoNew(StrLog) Then
            ' Resume repeats the statement that failed, usually the OpenRecordset call, after
            ' ErrDaoNew's wait.
            Resume
        Else
            GoTo L2
        End If
L1:
        StrLog = StrLog & LibelleErr()
L2:
        ' Without FlgRetourSiErreur the error is shown and the program ends; with it the error is
        ' only logged.
        MssgErreur(StrLog, Not FlgRetourSiErreur, True, Not FlgRetourSiErreur)

L3:
        'mise àjour des variables
        If Not zzzOuvertureTable Then
            ' Only the failure path reaches here; the log is appended after a blank line.
            LibelleErreur = Ajoute2CrLf(LibelleErreur) & Ajoute2CrLf(StrLog)
        End If
    End Function
    '-------------------------------------------------
    Public Function OuvertureTable( _
                         ByRef db As DAO.Database, _
                         ByRef tb As DAO.Recordset, _
                         ByVal NomTable As String, _
                         Optional ByRef Options As Short = 0, _
                         Optional ByRef FlgRetourSiErreur As Boolean = False, _
                         Optional ByRef LibelleErreur As String = "") As Boolean
        ' The wait cursor is shown for the check and open, and the previous cursor is restored at
        ' the end.
        Dim curs As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        'But: Ouverture de table
        '     En cas d'erreur, l'erreur est stockée dans la variable LibelleErreur
        ' paramètre optionnels:
        '                  Options = 0                 (default)
        '                            DAO.DatabaseOption.dbReadOnly
        '                            DAO.DatabaseOption.dbSeeChanges
        '                            DAO.DatabaseOption.dbRunAsync
        '                            DAO.DatabaseOption.dbExecSQL
        '                  FlgRetourSiErreur = True
        '                  LibelleErreur = ""

        Dim StrLog As String
        OuvertureTable = False

        StrLog = vbNullString
        StrLog = StrLog & "Erreur OuvertureTable: " & vbCrLf
        StrLog = StrLog & "   - Base: " & db.Name & vbCrLf
        StrLog = StrLog & "   - Table: " & NomTable & vbCrLf
        StrLog = StrLog & "   - Options: " & Options & vbCrLf
        StrLog = StrLog & "   - FlgRetourSiErreur: " & FlgRetourSiErreur & vbCrLf
        StrLog = StrLog & vbCrLf
        'Test de la presence de la Table a l'ouverture de la base
        If Not TestPresenceTable(db, NomTable) Then
            StrLog = StrLog & "   La Table n'existe pas dans la Base"
        Else
            ' StrLog is passed as the inner LibelleErreur so the inner failure text joins this
            ' log.
            OuvertureTable = zzzOuvertureTable(db, tb, NomTable, Options, FlgRetourSiErreur, StrLog)
        End If

        ' Same failure handling as OuvertureBase: end the program unless FlgRetourSiErreur, and on
        ' failure add the log to LibelleErreur.
        If Not OuvertureTable And Not FlgRetourSiErreur Then MssgErreur(StrLog, True, True, True)

        If Not OuvertureTable Then
            LibelleErreur = AjouteLibelleErreurPrecedent(LibelleErreur, StrLog)
        End If

        System.Windows.Forms.Cursor.Current = curs


    End Function

    '---------------------------------------------------------------------------
    Public Function CopieTable( _
                            ByRef NomBaseOrigine As String, _
                            ByRef NomTableOrigine As String, _
                            ByRef NomBaseDestination As String, _
                            ByRef NomTableDestination As String, _
                            Optional ByRef IdEcrase As Short = 0, _
                            Optional ByRef NumMin As Integer = 0, _
                            Optional ByRef NumMax As Integer = 2147483647, _
                            Optional ByRef AfficheNomTable As System.Windows.Forms.TextBox = Nothing, _
                            Optional ByRef ProgressBar As System.Windows.Forms.ProgressBar = Nothing) As Short


        Dim DbOrigine As DAO.Database
        Dim DbDestination As DAO.Database

        Dim TbOrigine As DAO.Recordset
        Dim TbDestination As DAO.Recordset

        DbOrigine = Nothing
        DbDestination = Nothing

        TbOrigine = Nothing
        TbDestination = Nothing
        ' The bar is reset and the table name shown before anything is opened.
        MajProgressBar(0, ProgressBar)
        If Not AfficheNomTable Is Nothing Then AfficheNomTable.Text = NomTableOrigine
        'Sources
        OuvertureBase(DbOrigine, NomBaseOrigine)
        OuvertureBase(DbDestination, NomBaseDestination)
        OuvertureTable(DbOrigine, TbOrigine, NomTableOrigine)
        OuvertureTable(DbDestination, TbDestination, NomTableDestination)

        ' The text box is left out here because this routine already sets and clears it.
        zzzCopieTable(TbOrigine, TbDestination, IdEcrase, NumMin, NumMax, , ProgressBar)

        ' Recordsets are closed before their databases.
        TbOrigine.Close()
        TbDestination.Close()

        DbOrigine.Close()
        DbDestination.Close()
        MajProgressBar(0, ProgressBar)

        If Not AfficheNomTable Is Nothing Then AfficheNomTable.Text = ""

    End Function

    '---------------------------------------------------------------------               
    Public Function SeekEnr(ByRef tb As DAO.Recordset, _
                            ByVal Scomparator As String, _
                            ByVal Value1 As Object, _
                            Optional ByVal Value2 As Object = Nothing, _
                            Optional ByVal Value3 As Object = Nothing, _
                            Optional ByVal Value4 As Object = Nothing, _
                            Optional ByVal Value5 As Object = Nothing) As Boolean
        ' paramètre optionnels: Value2
        '                       Value3
        '                       Value4
        '                       Value5
        Dim StrLog As String = ""
        ' Returns True only when the seek finds a match; on errors not retried it stays False and
        ' the error ends the program.
        Dim FlgError As Boolean = False
        SeekEnr = False
        Try

            ' Err is cleared so ErrDaoNew reads only the number of an error raised by the seek.
            Err.Clear()
            StrLog = StrLog & "SeekEnr: " & vbCrLf
            StrLog = StrLog & "   - Table = " & tb.Name & vbCrLf
            StrLog = StrLog & "   - Index = " & tb.Index & vbCrLf
            StrLog = StrLog & "   - Scomparator = " & Scomparator & vbCrLf
            StrLog = StrLog & "   - Value1 = " & CStr(Value1) & vbCrLf
            If Not IsNothing(Value2) Then StrLog = StrLog & "   - Value2 = " & CStr(Value2) & vbCrLf
            If Not IsNothing(Value3) Then StrLog = StrLog & "   - Value3 = " & CStr(Value3) & vbCrLf
            If Not IsNothing(Value4) Then StrLog = StrLog & "   - Value4 = " & CStr(Value4) & vbCrLf
            If Not IsNothing(Value5) Then StrLog = StrLog & "   - Value5 = " & CStr(Value5) & vbCrLf
            StrLog = StrLog & vbCrLf

            ' One retry budget for the whole seek, kept across the repeats through RepriseSeek.
            CptErrDao = 0 ' on reinitialise le compteur pour chaque action nouvelle
RepriseSeek:
            Try
                ' The first optional key left as Nothing sets the key count: SeekEnr(tb, "=", 12,
                ' "A") runs Seek("=", 12, "A"), and a Nothing Value3 drops Value4 and Value5 even
                ' if given.
                If Value2 Is Nothing Then
                    tb.Seek(Scomparator, Value1)
                ElseIf Value3 Is Nothing Then
                    tb.Seek(Scomparator, Value1, Value2)
                ElseIf Value4 Is Nothing Then
                    tb.Seek(Scomparator, Value1, Value2, Value3)
                ElseIf Value5 Is Nothing Then
                    tb.Seek(Scomparator, Value1, Value2, Value3, Value4)
                Else
                    tb.Seek(Scomparator, Value1, Value2, Value3, Value4, Value5)
                End If
                ' NoMatch reflects this seek, and callers such as zzzCopieTable read it again
                ' after the call.
                Return Not tb.NoMatch

            Catch ex As Exception
                Dim erreur As String = Err.Number
                ' When a retry is granted the seek is repeated.
                If ErrDaoNew(StrLog) Then 'bug trouve jamais creer accepte par un rollback 27072023t144028
                    GoTo RepriseSeek
                Else
                    FlgError = True
                End If

            End Try

        Catch ex As Exception
            ' The outer handler catches failures while building the log, such as a key value CStr
            ' cannot convert.
            StrLog = StrLog & LibelleErr() & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
            FlgError = True
        End Try
        If FlgError Then
            MssgErreur(StrLog, True, True, True)
        End If

    End Function

    '-------------------------------------------------------------------------------
    Public Sub IndexEnr(ByRef tb As DAO.Recordset, ByRef NomIndex As String)
        'But: Changement d'index et lecture du premier enregistrement

        Dim StrLog As String
        StrLog = vbNullString
        On Error GoTo L0
        StrLog = StrLog & "Erreur zzzIndexEnr: " & vbCrLf
        StrLog = StrLog & "   - Table = " & tb.Name & vbCrLf
        StrLog = StrLog & "   - Index = " & NomIndex & vbCrLf
        ' Setting the index is the only step whose failure is reported; it ends the program.
        tb.Index = NomIndex
        On Error Resume Next
        ' An empty recordset is left as is; otherwise the current record becomes the first in the
        ' new index order, and errors there are skipped.
        If tb.EOF And tb.BOF Then
        Else
            tb.MoveFirst()
        End If
        Exit Sub
L0:
        StrLog = StrLog & LibelleErr()
        MssgErreur(StrLog, True, True, True)
    End Sub
    Public Sub IncProgressBar(ByRef ProgressBar As System.Windows.Forms.ProgressBar)
        'But: Incrémeter une ProgressBar
        'incrémente avec la flèche la valeur de la ProgressBar si elle existe

        With ProgressBar
            If Not ProgressBar Is Nothing Then
                On Error Resume Next
                ' The bar stops at Maximum instead of raising an error, and a Nothing bar is
                ' ignored.
                If .Value < .Maximum Then .Value = .Value + 1
            End If
        End With
    End Sub
    '------------------------------------------------------
    Public Sub EditEnr(ByRef tb As DAO.Recordset, Optional ByVal NumEdit As Object = Nothing)

        'But: Edition enregistrement ajout et/ou modification
        ' paramètre optionnels: NumEdit
        Dim N As Integer
        Dim StrLog As String

        ' Errors while building the log go to L1 and are not retried.
        On Error GoTo L1
        StrLog = vbNullString
        StrLog = StrLog & "zzzEditEnr: " & vbCrLf
        StrLog = StrLog & "   - Table: = " & tb.Name & vbCrLf
        If Not IsNothing(NumEdit) Then
            StrLog = StrLog & "   - NumEdit: = " & CStr(NumEdit) & vbCrLf
        End If
        StrLog = StrLog & vbCrLf
        On Error GoTo L0

        ' Counter reset so the Edit call gets its own retry budget.
        CptErrDao = 0 ' on reinitialise le compteur pour chaque action nouvelle
        'ex: début essentiel
        tb.Edit()

        On Error GoTo L1

        ' When NumEdit is given, the "num" field of the current record must equal it; without
        ' NumEdit the edit is done with no check.
        If Not IsNothing(NumEdit) Then
            ' A table without "num" calls StopDev and returns, leaving the record in edit mode.
            On Error Resume Next ' au cas ou le champ numéro n'existe pas
            N = tb.Fields("num").Value
            If Err.Number <> 0 Then
                StrLog = StrLog & "Impossible de controler Numedit" & vbCrLf
                StrLog = StrLog & "   - le champ('Num') n'existe pas" & vbCrLf
                StopDev(StrLog)
                Exit Sub
            End If
            ' Example: NumEdit 12 while the current record has num 15 sends the mismatch to L2,
            ' which shows it and ends the program.
            If N <> CInt(NumEdit) Then
                StrLog = StrLog & "NumEdit est différent de Champ('num') " _
                                & "( " & CStr(NumEdit) & " <> " & CStr(tb.Fields("num").Value) & " )"
                GoTo L2
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
L0: '''''''''''''''''''''''''''''''''''''
        ' A granted retry repeats the statement that failed, normally tb.Edit.
        If ErrDaoNew(StrLog) Then
            'ex: sans resume, pas de remise à jour des données
            'ex: ne pas oublier d'où Vient l'erreur et aprés son traitement, au travail!!
            Resume
        Else
            GoTo L2
        End If
L1: ''''''''''''''''''''''''''''''''''''''
        StrLog = StrLog & LibelleErr()
L2: ''''''''''''''''''''''''''''''''''''''
        MssgErreur(StrLog, True, True, True)

    End Sub
    ''' <summary>
    ''' Writes the pending Edit or AddNew record; returns 0 on success and -1 after an error that
    ''' was not retried, which MssgErreur reports with the end-program flag.
    ''' </summary>
    Public Function zzzUpdateEnr(ByRef tb As DAO.Recordset) As Integer

        'But: Mise à jour de l'enregistrement en cours d'ajout ou de modification
        ' retour : 0 une fois l'enregistrement écrit
        Dim StrLog As String

        On Error GoTo L1
        StrLog = vbNullString
        StrLog = StrLog & "zzzUpdateEnr: " & vbCrLf
        StrLog = StrLog & "   - Table: = " & tb.Name & vbCrLf
        StrLog = StrLog & vbCrLf
        On Error GoTo L0

        ' Counter reset so the Update gets its own retry budget.
        CptErrDao = 0
        tb.Update()
        Return 0
L0: '''''''''''''''''''''''''''''''''''''
        If ErrDaoNew(StrLog) Then
            ' Resume repeats tb.Update after ErrDaoNew's wait.
            Resume
        Else
            GoTo L2
        End If
L1: ''''''''''''''''''''''''''''''''''''''
        StrLog = StrLog & LibelleErr()
L2: ''''''''''''''''''''''''''''''''''''''
        MssgErreur(StrLog, True, True, True)
        Return -1
    End Function
    ''' <summary>
    ''' FlgNonUtilise is ignored; the call goes straight to zzzUpdateEnr.
    ''' </summary>
    Public Function UpdateEnr(ByRef tb As DAO.Recordset, Optional ByRef FlgNonUtilise As Boolean = False) As Integer
        Return zzzUpdateEnr(tb)

    End Function

    ''' <summary>
    ''' Returns one more than the highest "num" in the table, or 0 when the table is empty.
    ''' </summary>
    Public Function zzzAutoNum(ByRef tb As DAO.Recordset) As Integer

        'Fonction mode table en ouverture : en lecture et écriture
        'But: Trouver le dernier Numéro d'auto = +1

        Dim tbTmp As DAO.Recordset
        Dim StrLog As String
        zzzAutoNum = 0
        StrLog = vbNullString
        On Error GoTo L2

        StrLog = StrLog & "Erreur zzzAutoNum: " & vbCrLf
        StrLog = StrLog & "   - Table = " & tb.Name & vbCrLf

        ' A clone is used so the caller's current record and index are not moved.
        tbTmp = tb.Clone
        ' The clone must have an index named "num"; without it the error goes to L2 and ends the
        ' program.
        tbTmp.Index = "num" ' version du 6 Avril 1999: index différent de num inutile
        '   car la longueur du champ num est differente sur les tables
        On Error GoTo L1

        ' recup le numéro
        CptErrDao = 0
L0:
        ' In "num" order the last record holds the largest number: a last num of 41 gives 42.
        If Not (tbTmp.BOF And tbTmp.EOF) Then

            If Not tbTmp.BOF Then
                tbTmp.MoveFirst()
            End If
            If Not tbTmp.EOF Then
                tbTmp.MoveLast()
            End If
            zzzAutoNum = tbTmp.Fields("num").Value + 1
        Else

            ' An empty table is reported through StopDev and yields 0.
            StrLog = StrLog & "Impossible de trouver le dernier n° - la table est vide" & vbCrLf
            StopDev(StrLog)
            zzzAutoNum = 0
        End If
        On Error GoTo L2
        tbTmp.Close()
        tbTmp = Nothing
        Exit Function
L1:
        If ErrDaoNew(StrLog) Then
            ' A granted retry restarts the whole read at L0 instead of the single failing
            ' statement.
            Resume L0
        Else
            GoTo L3
        End If
L2:
        StrLog = StrLog & LibelleErr()
L3:
        MssgErreur(StrLog, True, True, True)
    End Function
    ''' <summary>
    ''' Public entry point; the work is done by zzzAddNewEnr with the same arguments.
    ''' </summary>
    Public Sub AddNewEnr(ByRef tb As DAO.Recordset, Optional ByVal NumEnrCopie As Integer = 0)
        zzzAddNewEnr(tb, NumEnrCopie)
    End Sub
    Private Sub zzzAddNewEnr(ByRef tb As DAO.Recordset, Optional ByVal NumEnrCopie As Integer = 0)

        'Ajoute un enregistrement avec ou sans copie [Buffer TmpTb]
        'par defaut [permanent/persistant]
        'on controle la màj par rapport au 6 décembre 1999
        'But: Ajout

        Dim tbTmp As DAO.Recordset
        Dim StrLog As String
        StrLog = vbNullString
        On Error GoTo L1

        StrLog = StrLog & "Erreur zzzAddNewEnr: " & vbCrLf
        StrLog = StrLog & "   - Table: = " & tb.Name & vbCrLf
        StrLog = StrLog & "   - NumEnrCopie: = " & NumEnrCopie & vbCrLf
        StrLog = StrLog & vbCrLf
        On Error GoTo L0
        ' debut de copie de l'enregsitrement existant

        'ex: debut essentiel car non terminal
        CptErrDao = 0
        ' AddNew is the step that can be retried; after it the recordset holds a new pending
        ' record.
        tb.AddNew()

        On Error GoTo L1
        ' And binds tighter than Or, so nothing is copied when the table has no records in either
        ' sense.
        If tb.EOF And tb.BOF Or tb.RecordCount = 0 Then
            StrLog = StrLog & "Impossible de copier " & _
                     "l'enregistrement n° " & NumEnrCopie & " - la table est vide" & vbCrLf
        Else
            ' The source record is looked up in a clone so the pending new record in tb is not
            ' disturbed.
            tbTmp = tb.Clone
            tbTmp.MoveFirst()
            On Error Resume Next ' car l'index num ne peut pas exister
            'aussi le clonage des tables a alourdi considerablement le temps d'execution
            ' Basemude
            tbTmp.Index = "num"
            On Error GoTo L1
            ' Setting the index may have failed silently above, so the index name is checked
            ' before seeking.
            If tbTmp.Index <> "num" Then
                StrLog = StrLog & "Impossible de copier " & _
                         "l'enregistrement n° " & NumEnrCopie & _
                         " - Index 'Num' n'existe pas dans la table" & vbCrLf
                StopDev(StrLog)
            Else
                ' The record whose num equals NumEnrCopie is the template; with the default 0 the
                ' record numbered 0, if any, is copied into the new record.
                tbTmp.Seek("=", NumEnrCopie)
                If tbTmp.NoMatch Then
                    StrLog = StrLog & "Impossible de copier " & _
                             "l'enregistrement n° " & NumEnrCopie & _
                             " - l'enregistrement n'existe pas dans la table" & vbCrLf
                Else
                    ' recopie champs
                    CopieChamps(tbTmp, tb)
                End If
            End If
            tbTmp.Close()
            tbTmp = Nothing
        End If

        ' recup le numéro
        On Error Resume Next
        ' The copied "num" is cleared so the new record does not repeat the template's number;
        ' tables without "num" skip this silently.
        tb.Fields("num").Value = System.DBNull.Value
        On Error GoTo L1

        Exit Sub
L0:
        If ErrDaoNew(StrLog) Then
            ' Resume repeats the statement that failed, normally tb.AddNew.
            Resume
        Else
            GoTo L2
        End If
L1:
        StrLog = StrLog & LibelleErr()
L2:
        MssgErreur(StrLog, True, True, True)

    End Sub
    Private Sub CopieChamp(ByRef fOrigine As DAO.Field, ByRef fDestination As DAO.Field)

        ' A non-null source value is copied to a long binary field, or to any updatable,
        ' non-auto-increment field; otherwise nothing is written.
        If Not IsDBNull(fOrigine.Value) Then

            ' la valeur n'est pas vide
            Select Case fDestination.Type
                Case DAO.DataTypeEnum.dbLongBinary
                    fDestination.Value = fOrigine.Value
                    Exit Sub

                Case Else
                    ' le champ n'appartient pas a la table principale
                    ' et la valeur donné ne doit pas etre une clé primaire
                    If fDestination.DataUpdatable And (fDestination.Attributes And DAO.FieldAttributeEnum.dbAutoIncrField) = 0 Then
                        fDestination.Value = fOrigine.Value
                        Exit Sub
                    End If

            End Select

        Else
            ' le valeur est vide

            Select Case fDestination.Type
                Case DAO.DataTypeEnum.dbDate
                    ' For a date field other than "date_preleve" a fixed default date is written;
                    ' for "date_preleve" StopDev is called.
                    If fDestination.Name <> "date_preleve" Then
                        fDestination.Value = CDate("1/1/1900")
                    Else
                        Dim txt As String = ""
                        StopDev(txt)
                    End If
                    ' The source is always Null in this branch, so a date field that is not
                    ' Required ends up Null, and a Required one keeps the fixed date.
                    If IsDBNull(fOrigine.Value) And Not fDestination.Required Then
                        fDestination.Value = System.DBNull.Value
                        Exit Sub
                    End If

                Case DAO.DataTypeEnum.dbText, DAO.DataTypeEnum.dbMemo
                    ' Text and memo get a single space; numeric and boolean types get 0.
                    fDestination.Value = " "
                    Exit Sub

                Case DAO.DataTypeEnum.dbBoolean, _
                     DAO.DataTypeEnum.dbByte, _
                     DAO.DataTypeEnum.dbInteger, _
                     DAO.DataTypeEnum.dbLong, _
                     DAO.DataTypeEnum.dbSingle, _
                     DAO.DataTypeEnum.dbDouble
                    fDestination.Value = 0
                    Exit Sub
                Case DAO.DataTypeEnum.dbLongBinary
                    fDestination.Value = System.DBNull.Value
                    Exit Sub
                Case Else
                    ' Any other field type is logged with its type number and the application is
                    ' closed.
                    teleservices_librairie.ajouteLogApplication("copy_champ" & vbCrLf & fDestination.Type & vbCrLf)
                    teleservices_librairie.fermerApplication()
            End Select

        End If

    End Sub
    '# Fin copiechamp
    Public Sub CopieChamps(ByRef tbOrigine As DAO.Recordset, ByRef tbDestination As DAO.Recordset)
        'But: copie les champs
        Dim Ind As Short  ' Compteur
        ' Each destination field is filled from the origin field with the same name; Resume Next
        ' skips fields absent from the origin or not writable, such as a forced number.
        On Error Resume Next ' car le cas de la croix force le numéro a etre remplit
        For Ind = 0 To tbDestination.Fields.Count - 1

            tbDestination.Fields(Ind).Value = tbOrigine.Fields(tbDestination.Fields(Ind).Name).Value
        Next Ind

    End Sub
    Public Sub zzzCopieTable( _
                            ByRef tbOrigine As DAO.Recordset, _
                            ByRef tbDestination As DAO.Recordset, _
                            Optional ByRef IdCopie As Short = 0, _
                            Optional ByRef NumMin As Integer = 0, _
                            Optional ByRef NumMax As Integer = 2147483647, _
                            Optional ByRef AfficheNomTable As System.Windows.Forms.TextBox = Nothing, _
                            Optional ByRef ProgressBar As System.Windows.Forms.ProgressBar = Nothing)

        Dim StrLog As String

        StrLog = vbNullString
        On Error GoTo L0
        StrLog = StrLog & "zzzCopieTable: " & vbCrLf
        StrLog = StrLog & "   - tbOrigine: " & tbOrigine.Name & vbCrLf
        StrLog = StrLog & "   - tbDestination: " & tbDestination.Name & vbCrLf
        StrLog = StrLog & "   - IdCopie: " & IdCopie & vbCrLf
        StrLog = StrLog & "   - NumMin: " & NumMin & vbCrLf
        StrLog = StrLog & "   - NumMax: " & NumMax & vbCrLf
        StrLog = StrLog & vbCrLf

        Dim IndDes As Short
        Dim IndOrigin As Short ' Compteur
        Dim Num As Integer
        Dim ChampNum As Boolean
        Dim Egal As Boolean
        Dim SepDemo As Integer


        ' The destination's "sep_demo" property gives the record number kept aside in modes 1 and
        ' 3; if it cannot be read, the error ends the program.
        SepDemo = tbDestination.Properties("sep_demo").Value

        If Not AfficheNomTable Is Nothing Then AfficheNomTable.Text = tbOrigine.Name
        ' The bar's range follows the origin's record count, one step per origin record.
        InitProgressBar(tbOrigine.RecordCount, ProgressBar)
        Dim ChampExiste() As Short


        ' ChampExiste maps each destination field index to the matching origin field index, or -1:
        ' destination num, nom, ville against origin num, ville gives 0, -1, 1.
        ReDim ChampExiste(tbDestination.Fields.Count - 1)
        ChampNum = False
        For IndDes = 0 To tbDestination.Fields.Count - 1
            ChampExiste(IndDes) = -1
            If tbDestination.Fields(IndDes).Name = "num" Then
                ChampNum = True
            End If
            For IndOrigin = 0 To tbOrigine.Fields.Count - 1
                If tbDestination.Fields(IndDes).Name = tbOrigine.Fields(IndOrigin).Name Then
                    ChampExiste(IndDes) = IndOrigin
                    Exit For
                End If
            Next IndOrigin
        Next IndDes


        ' Records are matched on "num", so a destination without it is reported and the program
        ' ends.
        If Not ChampNum Then
            StrLog = StrLog & "Erreur: Pas de champ Num dans la destination" & vbCrLf
            GoTo L1
        End If
        ' Both tables are put in "num" order, so origin records are read in ascending number.
        IndexEnr(tbOrigine, "num")
        IndexEnr(tbDestination, "num")
        Do Until tbOrigine.EOF Or tbOrigine.NoMatch

            'on recupere le numero de la table origine : tbOrigine
            If IsDBNull(tbOrigine.Fields("num").Value) Then
                ' A Null num becomes -1, which the default NumMin of 0 excludes.
                Num = -1
            Else
                'necessaire pour la translation du résultat si existe suppression des cts
                Dim t As Object
                t = tbOrigine.Fields("num").Value
                Dim tmp As Short = 0
                ' The number used for matching is Val of what Reduc returns for the origin value.
                Num = Val(Reduc(t, tmp))
            End If

            ' Both bounds are inclusive.
            If Num >= NumMin And Num <= NumMax Then

                'seek pour la copie
                SeekEnr(tbDestination, "=", Num)

                Select Case IdCopie
                    Case 0

                        ' Mode 0 copies only when the destination has no record with this number.
                        Egal = tbDestination.NoMatch 'copie que les champs manquants

                    Case 1
                        ' si numEnr dans la table destination identique a 0 1 ou champs sepdemo alors
                        'on ne copie pas tous les champs vides
                        'si l'enregsitrement existe dejà dans le fichier destination on ne le copie pas
                        Egal = Num <> 0 And Num <> 1 And Num <> SepDemo

                    Case 3

                        'on copie tout sauf le 1er enregistrement
                        'Copie annule tout sauf cet evenement
                        Egal = Num <> 0 And Num <> 1 And Num <> SepDemo And Not tbDestination.NoMatch

                    Case 2

                        ' tous les champs sont copiés
                        Egal = True

                    Case Else

                        Egal = False
                        StopDev("")
                End Select


                If Egal Then
                    ' si on copie le champ annule alors on evite
                    ' l'effet dominant du isdbnull
                    ' basename et Subdbname sont laissés
                    ' pour rappel, un fichier barre
                    ' a qui on n'a pas attribué un nom
                    ' absorbe les champs du précédent

                    If IdCopie = 3 Then

                        ' Mode 3 only updates "annule"; EditEnr checks that the current
                        ' destination record carries this number.
                        EditEnr(tbDestination, Num)
                        tbDestination.Fields("annule").Value = tbOrigine.Fields("annule").Value
                        zzzUpdateEnr(tbDestination)
                    Else
                        If tbDestination.NoMatch Then
                            ' A new destination record starts as a copy of the destination record
                            ' numbered 0, if any, before the origin fields are written over it.
                            zzzAddNewEnr(tbDestination, 0)
                        Else
                            EditEnr(tbDestination, Num)
                        End If

                        ' lorsque les fichiers sont incompatibles
                        'ex: renomage de champs ( voir traitement sepdemo)
                        For IndDes = 0 To tbDestination.Fields.Count - 1

                            If ChampExiste(IndDes) >= 0 Then
                                ' Null origin values are skipped, so the destination keeps its
                                ' existing or template value for those fields.
                                If Not IsDBNull(tbOrigine.Fields(ChampExiste(IndDes)).Value) Then

                                    CopieChamp(tbOrigine.Fields(ChampExiste(IndDes)), tbDestination.Fields(IndDes))

                                End If
                            End If
                        Next IndDes
                        zzzUpdateEnr(tbDestination)
                    End If
                End If
            End If

            IncProgressBar(ProgressBar)
            ' DoEvents lets the form repaint the bar and stay responsive during long copies.
            System.Windows.Forms.Application.DoEvents()
            tbOrigine.MoveNext()
        Loop
        If Not AfficheNomTable Is Nothing Then AfficheNomTable.Text = ""
        ' Initialise la progress bar
        MajProgressBar(0, ProgressBar)

        Exit Sub
L0:
        StrLog = StrLog & LibelleErr()
L1:
        MssgErreur(StrLog, True, True, True)
    End Sub
    Public Function RécupererIdentMax(ByRef db As DAO.Database, ByRef table As String, ByRef colonne As String, ByRef numerique As Boolean) As String
        Dim tb As DAO.Recordset

        ' Table and column names are inserted into the SQL text as given; sorting descending puts
        ' the largest value on the first row.
        tb = db.OpenRecordset("select " & colonne & " from " & table & " order by " & colonne & " desc")
        ' An empty result gives 0 for numeric columns and an empty string otherwise; as the return
        ' type is String, the 0 comes back as "0".
        If tb.EOF Then
            If numerique Then
                RécupererIdentMax = 0
            Else
                RécupererIdentMax = ""
            End If
        Else
            RécupererIdentMax = tb.Fields(colonne).Value
        End If
        tb.Close()
    End Function
    Public Function SqlCtrlDate(ByVal sDateIn As String) As String
        ' Reformats the date text as month/day/year, the order Jet SQL uses for date literals.
        SqlCtrlDate = Microsoft.VisualBasic.Compatibility.VB6.Format(sDateIn, "mm/dd/yyyy")
    End Function

End Module
'---------------------------------------------------------------------               
#End Region
