' Reads configuration, opens the message and patient databases, lists received messages and
' integrates their files into the patient database, keeping the shared state these steps need in
' public fields. Settings come from the ini file named by Filenameini and from the parametres
' table of KermedDb, which OuvrirBaseKermed opens first; checkFMBd and ouvrirBaseIxraNix then open
' integ_bd through openDatabaseMdbOuSql. The two chargerListeMessages functions turn historique or
' hprim rows into infosMessage lists, and integrerMessageDeRS takes one historique row, fills the
' integ_* fields and passes the file to TraitementPieceJointeHPRIM. TraitementPieceJointeHPRIM
' copies the file, inserts the patient-side rows and updates historique. Most public fields hold
' meaningful values only after the opening routines have run, and Option Compare Text makes every
' string = and <> in this module case-insensitive.
Option Compare Text

Imports Teleservices.gereBaseSqlFISIModule
Imports Teleservices.OutilsCDA
Imports Teleservices.traiterMessage
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module OutilsCommunication

    ''' <summary>
    ''' Stored in mode_hprimnet; INACTIF is the first member, so it is the value 0 that a field of
    ''' this type holds before any assignment.
    ''' </summary>
    Public Enum MODE_HPMn
        INACTIF
        SERMENTIS
        WANADOOSANTE
        DOCTEURNET
        DOCTEURNET_HPRIM
    End Enum

    ''' <summary>
    ''' Fixed-width default header: the codes LABOFISI, CABFISI and FISI, each padded with spaces,
    ''' are the same laboratory/cabinet/doctor triple that OuvrirBaseKermed and ouvrirBaseIxraNix
    ''' look up in parametres.
    ''' </summary>
    Public Const ENTETE_HPRIM_DEFAUT As String = "LABOFISI                                CABFISI                                 FISI                                    0000                                                                                                                                    "
    Public Const FIN_HPRIM_DEFAUT As String = "****FINFICHIER****"
    Public Const titreModuleCommunication As String = "Module de communication IxraNix"

    ''' <summary>
    ''' Status labels written into historique.statut; TraitementPieceJointeHPRIM stores
    ''' LIB_PATIENT_INCONNU when it records a file without integrating it.
    ''' </summary>
    Public Const LIB_PATIENT_INCONNU As String = "Patient non trouvé"
    Public Const LIB_PATIENT_NON_SPECIFIE As String = "Patient non spécifié"
    Public Const LIB_NOLIC_SYNCHRO As String = "Pas de licence d'utilisation"

    ''' <summary>
    ''' Prefix of every resultintegration text set in this module; for example, LIB_OK &amp; "
    ''' (Courriers)" gives "OK (Courriers)".
    ''' </summary>
    Public Const LIB_OK As String = "OK"

    ''' <summary>
    ''' Titles for new document rows; callers append today's date, or the file date, formatted as
    ''' dd/MM/yyyy.
    ''' </summary>
    Public Const TITRE_FICHIER_HPRIM As String = "Résultat d'examen du "
    Public Const TITRE_FICHIER_NON_HPRIM As String = "Fichier reçu le "
    Public Const TITRE_COURRIER_HPRIM As String = "Courrier reçu le "
    Public Const TITRE_CRO_HPRIM As String = "C.R.O. reçu le "

    ''' <summary>
    ''' When a historique row's sujetmessage equals this value (in any case, under Option Compare
    ''' Text), integrerMessageDeRS also imports the attachment folder named by the row's
    ''' contenttype.
    ''' </summary>
    Public Const id_sujet_auto As String = "AUTO"

    ''' <summary>
    ''' The integ_* fields carry one message's patient data between integrerMessageDeRS and the
    ''' integ dialog it shows. integrerMessageDeRS resets integ_identifiant to 0 and
    ''' integ_nouveaupatient to False before the dialog and reads them afterwards; a zero identifier
    ''' ends the integration.
    ''' </summary>
    Public integ_sexe, integ_code_INSEE As String
    Public integ_nom, integ_prenom As String
    Public integ_dnaiss As String
    Public integ_secu, integ_ct, integ_cd As String
    Public integ_identifiant As Integer
    ''' <summary>
    ''' Patient database: checkFMBd opens it only while it is Nothing, and ouvrirBaseIxraNix closes
    ''' and reopens it; the integration and attachment routines write into it.
    ''' </summary>
    Public integ_bd As Database
    Public integ_nouveaupatient As Boolean
    ''' <summary>
    ''' Numero of the message being integrated, or "" when its historique row has no contenu.
    ''' </summary>
    Public integ_numMess As String

    ''' <summary>
    ''' Recordset returned by getRecordsetPatient for the patient matched by infosPatient.
    ''' </summary>
    Public table_pat As Recordset = Nothing

    ''' <summary>
    ''' Per-message line counts used by infosPatient: for message n with n &gt; 1, it skips lines
    ''' until the running count equals finResult(n - 1).
    ''' </summary>
    Public finResult() As Double

    ''' <summary>
    ''' Patient and sender fields parsed by infosPatient from the fixed line layout of a result
    ''' file; each call overwrites them.
    ''' </summary>
    Public datePreleve, nomPatient As String
    Public nomNaissancePatient, prenomPatient As String
    Public nirPatientHPRIM As String
    Public adrPatient, CPPatient, VillePatient As String
    Public dateNaissPatient As String

    Public laboHPRIM, medecinHPRIM As String

    ''' <summary>
    ''' System database path that reloadingEngine gives the DAO engine when the ini option sansMDA
    ''' is not 1.
    ''' </summary>
    Public chemin_nom_mda As String
    ''' <summary>
    ''' Message database holding parametres and historique; OuvrirBaseKermed opens it, and most
    ''' routines below read it, so it must be open before they run.
    ''' </summary>
    Public KermedDb As Database
    Public msg_envoyes As Integer
    Public bTraitementEC As Boolean

    ''' <summary>
    ''' OuvrirBaseKermed sets these to True only when patient.code_INSEE and
    ''' S_DonneePatient.commentaire are found in integ_bd; they stay False if that check throws
    ''' first.
    ''' </summary>
    Public avecCodeInsee As Boolean = False
    Public avecCommentaire As Boolean = False

    ''' <summary>
    ''' Resolved path of the message database file; see OuvrirBaseKermed.
    ''' </summary>
    Public cheminbase As String
    ''' <summary>
    ''' A nonzero value makes LireParametreKermed log each value it reads.
    ''' </summary>
    Public modedebug As Short
    ''' <summary>
    ''' Path of the patient database taken from parametres.bdd by checkFMBd; it is copied into
    ''' historique.baseixranix for new rows.
    ''' </summary>
    Public medbase As String
    ''' <summary>
    ''' Data folder copied into objet.chemin and historique.dataixranix;
    ''' CreerObjetIxraNixDansConsult gives it a default value when it is still Nothing.
    ''' </summary>
    Public medrep As String
    Public medPrescripteurBio As String
    ''' <summary>
    ''' Both are set by InitRepertoires; repertoiretemp ends with "Temp\" and receives copies of
    ''' files recorded without integration.
    ''' </summary>
    Public repertoiretemp As String
    Public repertoirehprim As String
    ''' <summary>
    ''' A nonzero value makes Log also append each line to FISI_HPRIMnet.log in repertoireapp.
    ''' </summary>
    Public genererlog As Short
    ''' <summary>
    ''' DirectoryPath normally has no trailing separator; InitRepertoires adds the "\" that Log
    ''' needs, because Log appends the log file name directly.
    ''' </summary>
    Public repertoireapp As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Shared helper used by KillOldFiles and the attachment routine; CreerObjetIxraNixDansConsult
    ''' declares a local variable of the same name that hides this one.
    ''' </summary>
    Public otlb As New TLB_Outils

    ''' <summary>
    ''' Dynaset over parametres that OuvrirBaseKermed opens and leaves open for other code.
    ''' </summary>
    Public crsdata2 As Recordset
    ''' <summary>
    ''' Historique number of the message being integrated. TraitementPieceJointeHPRIM sets it from
    ''' NoHistoAmodifier before folder and ZIP processing, and new historique rows store it in
    ''' associeaunumero. integrerMessageDeRS excludes this number when it deletes older rows with
    ''' the same uuid.
    ''' </summary>
    Public aj_numero_historique As Integer
    ''' <summary>
    ''' Always ends with "\" (ouvrirBaseIxraNix); FH file names are appended to it directly.
    ''' </summary>
    Public aj_repertoire_data As String
    ''' <summary>
    ''' These fields are declared without a type, so they are Object; TraitementPieceJointeHPRIM
    ''' copies them unchanged into a new historique row.
    ''' </summary>
    Public aj_emetteur
    Public aj_ldest
    Public aj_mdest
    Public aj_nom_patient, aj_prenom_patient, aj_secu_patient, aj_dnaiss_patient

    Public mode_hprimnet As MODE_HPMn

    ''' <summary>
    ''' Access right &amp;H400 (query information), which ShellSynchrone requests when it polls the
    ''' child process.
    ''' </summary>
    Public Const PROCESS_QUERY_INFORMATION As Short = &H400
    ''' <summary>
    ''' Returns a process handle, or 0 when the process cannot be opened; ShellSynchrone uses the 0
    ''' to detect that the child process has exited.
    ''' </summary>
    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwDesiredAccess As Integer, ByVal blnheritHandle As Integer, ByVal dwAppProcessId As Integer) As Integer
    ''' <summary>
    ''' ANSI entry point; findexename passes a 255-character buffer as lpResult and treats a return
    ''' value above 32 as success.
    ''' </summary>
    Public Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

    ' bases et ini du dossier patient (IxraNix, Teltarex), ouvertes par le logiciel hôte
    Public db_pat As Database
    ''' <summary>
    ''' getInfosDocumentTeltarex reads docu_data from db_docu, and dessin_data and bio_data from
    ''' db_pat; this module never opens either database.
    ''' </summary>
    Public db_docu As Database
    ''' <summary>
    ''' Bare file name used when reading the courrier and cro folders; given no path,
    ''' GetPrivateProfileString looks for the file in the Windows directory.
    ''' </summary>
    Public ixranixini As String = "ixranix.ini"

    ''' <summary>
    ''' Returns the named field of the first row of the given table, passed through videsinull. The
    ''' function has no As clause, so its result is an Object. On any error it shows a message box
    ''' and returns "". For example, table "parametres" with param "bdd" reads bdd from the first
    ''' row of [parametres].
    ''' </summary>
    Public Function LireParametreKermed(ByRef table As String, ByRef param As String)
        Dim rs As Recordset = Nothing
        On Error GoTo L0
        ' The brackets allow table names that contain spaces; there is no WHERE clause, so only
        ' the first row counts.
        rs = KermedDb.OpenRecordset("select * from [" & table & "]")
        LireParametreKermed = videsinull(rs.Fields(param))
        ' Logged only when modedebug is nonzero; the text shows the value after videsinull.
        If modedebug Then Log("[" & table & "]." & param & "=" & LireParametreKermed)
        rs.Close()
        rs = Nothing
        Exit Function
L0:
        MsgBox("Erreur " & Err.Number & " dans la fonction LireParametreKermed pendant la lecture du paramètre [" & table & "]." & param & vbCrLf & ErrorToString(), MsgBoxStyle.Critical, "Erreur du module de communication")
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads field nom from the parametres row for one laboratory/cabinet/doctor triple, or returns
    ''' defaut when no row matches; only the first matching row is used. Single quotes are doubled,
    ''' so a value such as L'X becomes 'L''X' in the SQL.
    ''' </summary>
    Public Function LireParametreLCMKermed(ByRef dbkermed As Database, ByRef labo As String, ByRef cab As String, ByRef med As String, ByRef nom As String, ByRef defaut As String) As String
        Dim rs As Recordset

        rs = dbkermed.OpenRecordset("SELECT * from parametres WHERE laboratoire='" & Replace(labo, "'", "''") & "' AND medecin='" & Replace(med, "'", "''") & "' AND cabinet='" & Replace(cab, "'", "''") & "'")

        If rs.EOF Then
            LireParametreLCMKermed = defaut
        Else
            LireParametreLCMKermed = rs.Fields(nom).Value
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Reads an ini value from section LCM under the key labo_cab_med_nom; for example, labo "L1",
    ''' cab "C1", med "M1" and nom "ModeObjetConsult" give the key "L1_C1_M1_ModeObjetConsult".
    ''' defaut is returned when the key is absent.
    ''' </summary>
    Public Function LireParametreLCM(ByRef labo As String, ByRef cab As String, ByRef med As String, ByRef nom As String, ByRef defaut As String) As String
        Dim i As Integer
        Dim sname As String
        Dim retour As String
        Dim prefixe As String
        Dim nomFichier As String

        prefixe = labo & "_" & cab & "_" & med & "_"

        ' Buffer of 1000 spaces that the API overwrites; Left(retour, i) keeps only the i
        ' characters it copied, so longer values come back cut at the buffer size.
        retour = Space(1000)

        sname = "LCM"
        nomFichier = prefixe & nom
        i = GetPrivateProfileString(sname, nomFichier, defaut, retour, 1000, Filenameini)
        LireParametreLCM = Left(retour, i)
    End Function

    ''' <summary>
    ''' Writes under the same key scheme as LireParametreLCM, so a value written here is read back
    ''' there; the API result is not checked.
    ''' </summary>
    Public Sub EcrireParametreLCM(ByRef labo As String, ByRef cab As String, ByRef med As String, ByRef nom As String, ByRef valeur As String)
        Dim retour As Integer
        Dim sname As String
        Dim prefixe As String
        Dim nomFichier As String

        prefixe = labo & "_" & cab & "_" & med & "_"
        sname = "LCM"
        nomFichier = prefixe & nom
        retour = WritePrivateProfileString(sname, nomFichier, valeur, Filenameini)

    End Sub

    ''' <summary>
    ''' Opens integ_bd from parametres.bdd only while integ_bd is Nothing. It takes the first
    ''' parametres row whatever its triple, whereas ouvrirBaseIxraNix filters on the default triple.
    ''' MoveFirst raises on an empty table and nothing here catches the error, so the caller handles
    ''' it; OuvrirBaseKermed swallows it.
    ''' </summary>
    Public Sub checkFMBd()
        Dim rs As Recordset

        If integ_bd Is Nothing Then
            rs = KermedDb.OpenRecordset("SELECT * from parametres")
            rs.MoveFirst()
            Dim bdd As String = rs.Fields("bdd").Value
            rs.Close()
            medbase = bdd
            Log("open bdd " & bdd)
            integ_bd = openDatabaseMdbOuSql(bdd, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Startup sequence for the message database: resolve its path from the ini, wait for the file,
    ''' open KermedDb and crsdata2, warn about an incomplete default triple, then open integ_bd and
    ''' add any missing schema. The warnings do not stop the routine; only a database file still
    ''' missing after the wait leads to fermerApplication.
    ''' </summary>
    Public Sub OuvrirBaseKermed()
        Dim lenght As Integer
        Dim nl As Integer
        Dim Fli As Recordset

        ' Fixed 255-character buffer for the API call; only the first lenght characters of its
        ' value are used.
        Dim wchemin As Compatibility.VB6.FixedLengthString = New Compatibility.VB6.FixedLengthString(255)

        wchemin.Value = Space(255)

        ' The first read uses an empty default, so a length of 0 shows the key is absent or empty;
        ' after the warning, the second read falls back to c:\Ixranix\bd.
        lenght = GetPrivateProfileString("database", "chemin", "", wchemin.Value, 255, Filenameini)

        If lenght = 0 Then

            MsgBox("Le fichier fhprim.ini passé en argument ne semble pas valide..." & vbCrLf &
                     "Vérifiez votre configuration...", MsgBoxStyle.Critical, titreModuleCommunication)
        End If

        lenght = GetPrivateProfileString("database", "chemin", "c:\Ixranix\bd", wchemin.Value, 255, Filenameini)
        cheminbase = Left(wchemin.Value, lenght)

        ' A path ending in bd (in any case) is treated as a folder: D:\base\bd becomes
        ' D:\base\bd\kermed.mdb when that file exists there; otherwise the path is kept as given.
        If Right(cheminbase, 2) = "bd" Then
            If Dir(cheminbase & "\kermed.mdb") <> "" Then
                cheminbase = cheminbase & "\kermed.mdb"
            End If
        End If

        ' Polls Dir up to 90000 times, pumping the message loop on each pass, so a file that
        ' becomes reachable shortly after start is still found; a file that already exists skips
        ' the wait.
        If Dir(cheminbase) = "" Then
            nl = 1
            Do
                Application.DoEvents()
                If Dir(cheminbase) <> "" Then Exit Do
                nl = nl + 1
            Loop While nl <= 90000
        End If

        If Dir(cheminbase) = "" Then
            MsgBox("Chemin de la base de données KERMED invalide : fichier " & cheminbase & " introuvable." & vbCrLf & vbCrLf &
                        "Vérifiez le fichier fhprim.ini utilisé...", MsgBoxStyle.Critical, titreModuleCommunication)
            teleservices_librairie.fermerApplication()
        End If

        ' Opened directly on the default engine rather than through openDatabaseMdbOuSql, so the
        ' sansMDA and SQL server settings do not apply to this database.
        KermedDb = DAODBEngine_definst.OpenDatabase(cheminbase)
        crsdata2 = KermedDb.OpenRecordset("select * from parametres", RecordsetTypeEnum.dbOpenDynaset)
        ' The three nested checks stop at the first problem found: no default row, then a bdd file
        ' that Dir cannot find, then a chemdata folder that Dir cannot find. Each problem only
        ' produces a warning.
        Fli = KermedDb.OpenRecordset("SELECT parametres.* from parametres WHERE laboratoire='LABOFISI' AND medecin='FISI' AND cabinet='CABFISI'")
        If Fli.EOF Then
            MsgBox("ATTENTION : l'association LABOFISI/CABFISI/FISI n'existe pas." & vbCrLf &
                        "Vérifiez votre configuration dans Paramètres/Paramètres du module de communication/Mots de passe." & vbCrLf & vbCrLf &
                        "Vous ne devez pas utiliser le module de communication avant d'avoir résolu ce problème...", MsgBoxStyle.Exclamation, titreModuleCommunication)
        Else
            If Dir(Fli.Fields("bdd").Value) = "" Then
                MsgBox("ATTENTION : le chemin de la base de données correspondant à LABOFISI/CABFISI/FISI est incorrect." & vbCrLf &
                            "Vérifiez votre configuration dans Paramètres/Paramètres du module de communication/Mots de passe." & vbCrLf & vbCrLf &
                            "Vous ne devez pas utiliser le module de communication avant d'avoir résolu ce problème...", MsgBoxStyle.Exclamation, titreModuleCommunication)
            Else
                ' With the Directory attribute, Dir returns "" when the chemdata folder is
                ' missing.
                If Dir(Fli.Fields("chemdata").Value, FileAttribute.Directory) = "" Then
                    MsgBox("ATTENTION : le chemin des données correspondant à LABOFISI/CABFISI/FISI est incorrect." & vbCrLf &
                                "Vérifiez votre configuration dans Paramètres/Paramètres du module de communication/Mots de passe." & vbCrLf & vbCrLf &
                                "Vous ne devez pas utiliser le module de communication avant d'avoir résolu ce problème...", MsgBoxStyle.Exclamation, titreModuleCommunication)
                End If
            End If
        End If

        ' Any exception in this block, including one raised by checkFMBd, is swallowed;
        ' avecCodeInsee and avecCommentaire then keep whatever values they had reached.
        Try
            checkFMBd()

            ' A Nothing result from GetChamp is treated as a missing column.
            If BaseUtil.GetChamp(integ_bd, "patient", "code_INSEE") Is Nothing Then
                MsgBox("Vous devez mettre à jour IxraNix pour utiliser cette version, champ patient.code_INSEE manquant")
            Else
                avecCodeInsee = True
            End If

            If BaseUtil.GetChamp(integ_bd, "S_DonneePatient", "commentaire") IsNot Nothing Then
                avecCommentaire = True
            End If

            ' Each call passes the table, column, DAO type and size for one historique column read
            ' by the listing, integration and getStrDetailsMessage code; the text columns get
            ' sizes 64, 128, 1 and 6, and the others pass 255.
            BaseUtil.CheckChamp(KermedDb, "historique", "id", DAO.DataTypeEnum.dbText, 64)
            BaseUtil.CheckChamp(KermedDb, "historique", "criticite", DAO.DataTypeEnum.dbByte, 255)
            BaseUtil.CheckChamp(KermedDb, "historique", "typeCode", DAO.DataTypeEnum.dbText, 64)
            BaseUtil.CheckChamp(KermedDb, "historique", "commentaires", DAO.DataTypeEnum.dbMemo, 255)
            BaseUtil.CheckChamp(KermedDb, "historique", "uuid", DAO.DataTypeEnum.dbText, 128)
            BaseUtil.CheckChamp(KermedDb, "historique", "date_maj", DAO.DataTypeEnum.dbDate, 255)
            BaseUtil.CheckChamp(KermedDb, "historique", "contenu", DAO.DataTypeEnum.dbMemo, 255)
            BaseUtil.CheckChamp(KermedDb, "historique", "sexe", DAO.DataTypeEnum.dbText, 1)
            BaseUtil.CheckChamp(KermedDb, "historique", "codeINSEE", DAO.DataTypeEnum.dbText, 6)
            ' Creates patientCorresp when it is absent, with an auto-increment num column, a
            ' required 100-character nom_pat_labo and a required num_pat_IxraNix long.
            If Not BaseUtil.checkExistTable(KermedDb, "patientCorresp", False) Then
                Dim tdef As TableDef = KermedDb.CreateTableDef("patientCorresp")
                Dim fld As DAO.Field
                Dim idx As DAO.Index

                fld = tdef.CreateField("num", DAO.DataTypeEnum.dbLong)
                fld.Attributes = fld.Attributes Or FieldAttributeEnum.dbAutoIncrField
                fld.Required = True
                tdef.Fields.Append(fld)

                fld = tdef.CreateField("nom_pat_labo", DAO.DataTypeEnum.dbText, 100)
                fld.Required = True
                tdef.Fields.Append(fld)

                fld = tdef.CreateField("num_pat_IxraNix", DAO.DataTypeEnum.dbLong)
                fld.Required = True
                tdef.Fields.Append(fld)

                KermedDb.TableDefs.Append(tdef)

                ' The primary, unique index on num is added after the tabledef has been appended
                ' to TableDefs.
                idx = tdef.CreateIndex("num")
                CType(idx.Fields, DAO.IndexFields).Append(idx.CreateField("num"))
                idx.Primary = True
                idx.Unique = True
                tdef.Indexes.Append(idx)

            End If

        Catch ex As Exception
            'fichier déjà existant
        End Try

    End Sub

    ''' <summary>
    ''' Builds repertoiretemp as the application folder plus Temp\ (C:\App gives C:\App\Temp\),
    ''' creates it and the hprim folder when they are missing, and normalises repertoireapp. A
    ''' failed MkDir only shows a message.
    ''' </summary>
    Public Sub InitRepertoires()
        repertoiretemp = My.Application.Info.DirectoryPath
        If Right(repertoiretemp, 1) <> "\" Then repertoiretemp = repertoiretemp & "\"
        repertoiretemp = repertoiretemp & "Temp\"
        If Not IO.Directory.Exists(repertoiretemp) Then
            Try
                MkDir(repertoiretemp)
            Catch ex As Exception
                MsgBox("impossible de creer le repertoire :  " & repertoiretemp)
            End Try
        End If

        ' Folder supplied by teleservices_dossier_patient; chargerListeMessagesTeltarex lists its
        ' subfolders, and TraitementPieceJointeHPRIM builds fallback paths inside it.
        repertoirehprim = teleservices_dossier_patient.getHprimDirectory()
        If Not IO.Directory.Exists(repertoirehprim) Then
            Try
                MkDir(repertoirehprim)
            Catch ex As Exception
                MsgBox("impossible de creer le repertoire : " & repertoirehprim)
            End Try
        End If

        repertoireapp = My.Application.Info.DirectoryPath
        If Right(repertoireapp, 1) <> "\" Then repertoireapp = repertoireapp & "\"
    End Sub

    ''' <summary>
    ''' Prefixes non-blank text with today's date and time, passes it to
    ''' teleservices_librairie.ajouteLogApplication when that object exists and, if genererlog is
    ''' nonzero, appends it to FISI_HPRIMnet.log. Because chaine is ByRef, a variable passed in
    ''' comes back with the timestamp, while expressions are passed as temporary copies. Blank text
    ''' is logged without a timestamp.
    ''' </summary>
    Public Sub Log(ByRef chaine As Object)
        If Len(Trim(chaine)) > 0 Then
            chaine = Today & " " & TimeOfDay & " : " & chaine
        End If
        If Not teleservices_librairie Is Nothing Then teleservices_librairie.ajouteLogApplication(chaine)
        If genererlog Then
            ' File number 3 is opened and closed within each call, so it is free again once Log
            ' returns.
            FileOpen(3, repertoireapp & "FISI_HPRIMnet.log", OpenMode.Append)
            PrintLine(3, chaine)
            FileClose(3)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the file cannot be opened for append, which covers a file held by another
    ''' process as well as a bad path or missing rights; otherwise returns False. Append mode
    ''' creates the file if it does not exist.
    ''' </summary>
    Public Function EnCoursUtilisation(ByRef p As Object) As Boolean
        On Error GoTo L0
        FileOpen(69, p, OpenMode.Append)
        FileClose(69)
        EnCoursUtilisation = False
        Exit Function
L0:
        EnCoursUtilisation = True
    End Function

    ''' <summary>
    ''' Replaces each ', [, ] and " with a space, so the length is kept: O'Brien [x] becomes "O
    ''' Brien  x ". The loop counter is a Short, so the input must stay within 32767 characters.
    ''' </summary>
    Public Function PreparerPourSQL(ByRef p As String) As String
        Dim i As Short
        Dim s As String

        PreparerPourSQL = ""
        For i = 1 To Len(p)
            s = Mid(p, i, 1)
            If s = "'" Then
                PreparerPourSQL = PreparerPourSQL & " "
            ElseIf s = "[" Then
                PreparerPourSQL = PreparerPourSQL & " "
            ElseIf s = "]" Then
                PreparerPourSQL = PreparerPourSQL & " "
            ElseIf s = """" Then
                PreparerPourSQL = PreparerPourSQL & " "
            Else
                PreparerPourSQL = PreparerPourSQL & Mid(p, i, 1)
            End If
        Next

    End Function

    ''' <summary>
    ''' Starts the command with Shell, waits until the process has exited, and returns its process
    ''' id. Each pass pumps the message loop and tries to open the process; a zero handle ends the
    ''' loop, and a nonzero handle is closed at once so the handles do not pile up.
    ''' </summary>
    Public Function ShellSynchrone(ByRef pathname As String, ByRef windowsstyle As Integer) As Integer
        Dim handle1, i As Integer

        handle1 = 0
        i = Shell(pathname, windowsstyle)
        Do
            Application.DoEvents()
            handle1 = OpenProcess(PROCESS_QUERY_INFORMATION, 1, i)
            If handle1 Then CloseHandle(handle1)
        Loop While handle1

        ShellSynchrone = i
    End Function

    ''' <summary>
    ''' True only when Flic32c_VerifLicence returns a positive value for these arguments.
    ''' </summary>
    Public Function LicenceSynchro() As Boolean
        If Flic32c_VerifLicence(1, 11, 0, -1) > 0 Then
            LicenceSynchro = True
        Else
            LicenceSynchro = False
        End If
    End Function

    ''' <summary>
    ''' Deletes the files derived from newfile: the .xml with the same base name in every case; the
    ''' .cab, _EXPORT.log and _IMPORT.log files unless their keep flag is set; and the
    ''' &lt;name&gt;_fichiers folder. The paths join cpart and cnom directly, so the cpart returned
    ''' by DecomposerChemin must end with a separator.
    ''' </summary>
    Public Sub KillOldFiles(ByRef newfile As String, ByRef conservercab As Boolean, ByRef conserverlogexp As Boolean _
        , ByRef conserverlogimp As Boolean)
        Dim r As String

        ' Every failure, such as a locked or missing file, is ignored and the next step runs.
        On Error Resume Next
        Dim cpart, cnom, cext As String
        otlb.DecomposerChemin(newfile, cpart, cnom, cext)
        r = cpart & cnom & ".xml"
        If Dir(r) <> "" Then Kill(r)
        If Not conservercab Then
            r = cpart & cnom & ".cab"
            If Dir(r) <> "" Then Kill(r)
        End If

        If Not conserverlogexp Then
            r = cpart & cnom & "_EXPORT.log"
            If Dir(r) <> "" Then Kill(r)
        End If

        If Not conserverlogimp Then
            r = cpart & cnom & "_IMPORT.log"
            If Dir(r) <> "" Then Kill(r)
        End If

        otlb.SuppressionDossier(cpart & cnom & "_fichiers\")

    End Sub

    ''' <summary>
    ''' Attaches correspondence document nocorres to a consultation of patient nopat according to
    ''' ModObjCons, where 0 does nothing. The new object gets identobjet equal to the current
    ''' maximum plus 1, nomfichier "cor" &amp; nocorres (42 gives cor42), and the icon path when the
    ''' icon file exists. Errors are only logged.
    ''' </summary>
    Public Sub CreerObjetIxraNixDansConsult(ByRef ModObjCons As Short, ByRef mydbf As Database, nopat As Integer, ByRef nocorres As Integer)
        Dim ret1 As Integer
        Dim ret As String
        Dim ficelec As String
        Dim idConsult As Integer
        Dim rs As Recordset
        Dim nomProt, nomAction As String
        Dim TLB_IxraNix1 As New TLB_IxraNix
        Dim otlb As New TLB_Outils

        On Error GoTo L0
        If ModObjCons = 0 Then Exit Sub
        ' The icon is looked for at the root of the drive holding mydbf: a database at
        ' D:\base\x.mdb gives D:\IxraNix\corres.ico. When that file is absent, ficelec stays
        ' unset.
        ret = Left(mydbf.Name, 1) & ":\IxraNix\corres.ico"
        If Dir(ret) <> "" Then
            ficelec = ret
        End If

        ' The last consultation is the last row of this snapshot, which has no ORDER BY, so it
        ' depends on the order in which the engine returns rows; no row gives idConsult 0.
        rs = mydbf.OpenRecordset("select * from consultation where identifiant = " & nopat, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If rs.EOF Then
            idConsult = 0
        Else
            rs.MoveLast()
            idConsult = rs.Fields("identconsultation").Value
        End If
        rs.Close()
        rs = Nothing

        nomProt = TITRE_FICHIER_HPRIM & VB6.Format(Now, "dd/mm/yyyy")
        nomAction = ""

        ' A ModObjCons value outside 1 to 3 matches no case, which leaves ret1 at 0 as the
        ' attached consultation.
        Select Case ModObjCons
            Case 1  'Placer l’objet dans la dernière consultation (sans en créer une nouvelle)
                If idConsult = 0 Then
                    Exit Sub
                Else
                    ret1 = idConsult
                End If
            Case 2  'Placer l’objet dans la dernière consultation (sans en créer une nouvelle) ou en créer une si elle n’existe pas
                If idConsult = 0 Then
                    ret1 = TLB_IxraNix1.CreerConsultation(mydbf, nopat, Today, medPrescripteurBio, nomProt, nomAction, "")
                Else
                    ret1 = idConsult
                End If
            Case 3  'Créer une nouvelle consultation pour y placer l’objet.
                ret1 = TLB_IxraNix1.CreerConsultation(mydbf, nopat, Today, medPrescripteurBio, nomProt, nomAction, "")
        End Select

        ' This recordset is opened only to call AddNew; its filter selects the rows with
        ' identobjet 0.
        rs = mydbf.OpenRecordset("select * from objet where identobjet = 0", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        rs.AddNew()
        rs.Fields("identobjet").Value = BaseUtil.RécupererIdentMax(mydbf, "objet", "identobjet", True) + 1
        rs.Fields("typeobjet").Value = "objinfo"
        rs.Fields("attachobjet").Value = "consultation"
        rs.Fields("identattach").Value = ret1
        rs.Fields("identpatient").Value = nopat
        rs.Fields("nomfichier").Value = "cor" & nocorres
        rs.Fields("dateobjet").Value = Today
        ' Falls back to c:\ixranix\data\ only when medrep was never assigned; an empty string is
        ' kept as it is.
        If medrep Is Nothing Then medrep = "c:\ixranix\data\"
        rs.Fields("chemin").Value = medrep
        rs.Fields("nomicone").Value = ficelec
        rs.Fields("datemaj").Value = Today
        ' Update(1) performs a regular update (dbUpdateRegular).
        rs.Update(1)
        rs.Close()
        Exit Sub
L0:
        Log("ERREUR " & Err.Number & " (" & ErrorToString() & ") pendant la création d'un objet dans IxraNix")
    End Sub

    ''' <summary>
    ''' Replaces DAODBEngine_definst with a new engine and creates g_WS on it. With the ini option
    ''' sansMDA = 1, the workspace uses the admin user with no password and no system database;
    ''' otherwise it uses dbuser and the system database in chemin_nom_mda.
    ''' </summary>
    Public Sub reloadingEngine()
        Dim use_sans_mda = False

        If GetPrivateProfileInt("Options", "sansMDA", 0, Filenameini) = 1 Then
            use_sans_mda = True
        End If

        Log("Reloading DAO DBEngine")
        DAODBEngine_definst = New DAO.DBEngineClass

        If use_sans_mda Then
            DAODBEngine_definst.DefaultUser = "admin"
            DAODBEngine_definst.DefaultPassword = Nothing
            g_WS = DAODBEngine_definst.CreateWorkspace("MainWS", "admin", Nothing)
        Else
            DAODBEngine_definst.DefaultUser = "dbuser"
            DAODBEngine_definst.DefaultPassword = "<MDA_PASSWORD>"

            DAODBEngine_definst.SystemDB = chemin_nom_mda
            g_WS = DAODBEngine_definst.CreateWorkspace("teltarex", "dbuser", "<MDA_PASSWORD>")
        End If

    End Sub

    ''' <summary>
    ''' Opens a database by name or connect string and first resets dbOptions, which recordset calls
    ''' in this module pass as their options. For the two nomApplication values tested, it checks
    ''' that the engine still answers, then uses connecterSQL when serverFISI is set, or otherwise
    ''' g_WS with or without the database password depending on sansMDA. For other applications, a
    ''' name starting with ODBC is opened as a connect string in a new admin workspace with
    ''' dbSeeChanges; any other name is opened on the default engine.
    ''' </summary>
    Public Function openDatabaseMdbOuSql(ByVal wname As String, Optional ByVal woptions As Boolean = False, Optional ByVal wreadonly As Boolean = False) As Database
        Dim use_sans_mda = False

        ' Reset on every call, so dbOptions reflects the last database opened, not necessarily the
        ' one a recordset is later opened on.
        dbOptions = 0

        If (nomApplication = "TELTAREX" Or nomApplication = "TALMERA") Then

            Dim f_old_engine = False
            ' Reading Version throws when the engine object can no longer be used; reloadingEngine
            ' then rebuilds the engine together with g_WS.
            Try
                Dim versionMoteur As String = DAODBEngine_definst.Version
            Catch e As Exception
                f_old_engine = True
            End Try

            If GetPrivateProfileInt("Options", "sansMDA", 0, Filenameini) = 1 Then
                use_sans_mda = True
            End If

            If f_old_engine Then reloadingEngine()

            ' g_WS must already exist at this point; in this module, only reloadingEngine and the
            ' ODBC branch below create it.
            If serverFISI.Length > 0 Then
                openDatabaseMdbOuSql = connecterSQL(wname, woptions, wreadonly)
            ElseIf use_sans_mda Then
                openDatabaseMdbOuSql = g_WS.OpenDatabase(wname, woptions, wreadonly, "MS Access;pwd=<MDB_PASSWORD>")
            Else
                openDatabaseMdbOuSql = g_WS.OpenDatabase(wname, woptions, wreadonly)
            End If

        Else
            ' The comparison ignores case, so "odbc;DSN=..." also takes this branch; the whole
            ' name is passed as the connect string, with an empty database name.
            If Left(wname, 4) = "ODBC" Then
                dbOptions = DAO.RecordsetOptionEnum.dbSeeChanges
                DAODBEngine_definst.DefaultUser = "admin"
                DAODBEngine_definst.DefaultPassword = Nothing
                g_WS = DAODBEngine_definst.CreateWorkspace("MainWS", "admin", Nothing)
                openDatabaseMdbOuSql = g_WS.OpenDatabase("", False, False, wname)
            Else
                openDatabaseMdbOuSql = DAODBEngine_definst.OpenDatabase(wname, woptions, wreadonly)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reopens integ_bd from the default LABOFISI/CABFISI/FISI row of parametres and sets
    ''' aj_repertoire_data from that row's chemdata. Without the row it only warns, leaving integ_bd
    ''' and aj_repertoire_data unchanged.
    ''' </summary>
    Public Sub ouvrirBaseIxraNix()
        Dim nomBase As String
        Dim rs As Recordset
        Dim dbChemData As String

        rs = KermedDb.OpenRecordset(
            "Select * from parametres WHERE laboratoire='LABOFISI' AND medecin='FISI' AND cabinet='CABFISI'")

        If rs.EOF Then
            MsgBox("Impossible d'obtenir les valeurs par défaut LABOFISI/CABFISI/FISI " &
                "dans la table des paramètres. Intégration impossible.", MsgBoxStyle.Critical, titreModuleCommunication)
        Else
            nomBase = rs.Fields("bdd").Value

            dbChemData = rs.Fields("chemdata").Value
            ' D:\data becomes D:\data\, while a value that already ends with "\" is kept.
            If Right(dbChemData, 1) <> "\" Then
                dbChemData = dbChemData & "\"
            End If
            aj_repertoire_data = dbChemData
            Log("aj_repertoire_data = " & dbChemData)

            Log("open bdd " & nomBase)
            ' The old connection is closed first, so each call leaves a single open integ_bd.
            If integ_bd IsNot Nothing Then integ_bd.Close()
            integ_bd = openDatabaseMdbOuSql(nomBase)
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' Imports every file in the received message's PJ folder as a correspondence of patient
    ''' nopatient, then attaches each one to a consultation through CreerObjetIxraNixDansConsult. It
    ''' runs only when the ini keys Messagerie = 0 and IntegrerPJ = 1 in that section; with their
    ''' defaults of 1 and 0, it does nothing.
    ''' </summary>
    Public Sub TraitementToutesPiecesJointesAPICRYPT(ByRef fichier As String, ByRef dbixranix As Database, ByRef nopatient As Integer _
    , ByRef ModObjCons As Short)
        Dim rep_data As String
        Dim lastnumcorres As Integer
        Dim file As String
        Dim reptrav As String
        Dim part1, nom1, ext1 As String
        Dim wchemin As Compatibility.VB6.FixedLengthString = New Compatibility.VB6.FixedLengthString(255)
        Dim rscorres As Recordset
        Dim lenght As Integer

        ' An error stops the loop: files handled before the error keep their rows, the remaining
        ' files are skipped, and the error is logged.
        On Error GoTo L0
        'on verifie si la fonction de traitement AUTO des PJ APICRYPT Doit être utilisée
        If GetPrivateProfileInt("APICRYPT", "Messagerie", 1, Filenameini) = 0 And GetPrivateProfileInt("APICRYPT", "IntegrerPJ", 0, Filenameini) = 1 Then
            Log("          Recherche des pièces jointes APICRYPT")

            'contruction du chemin du répertoire APIMAIL
            lenght = GetPrivateProfileString("APICRYPT", "DossierApimail", "", wchemin.Value, 255, Filenameini)
            ' Left(..., lenght) keeps only the characters the API copied, and Trim removes
            ' surrounding spaces.
            rep_data = Trim(Left(wchemin.Value, lenght))

            If Dir(rep_data, FileAttribute.Directory) = "" Then
                'dossier non trouvé
                Log("*********************************************************************************************************")
                Log("          ERREUR : Dossier APIMAIL non trouvé")
                Log("                   (" & rep_data & ")")
                Log("                   Impossible de vérifier les pièces jointes de ce fichier")
                Log("*********************************************************************************************************")

            Else

                If Right(rep_data, 1) <> "\" Then rep_data = rep_data & "\"
                'contruction du dossier de traitement des piéces jointes a traiter

                Dim arrayFile() As String
                ReDim arrayFile(0)
                Dim i_arfile As Integer = -1

                ' For example, DossierApimail C:\Mail and fichier abc give C:\Mail\Entree\abc\PJ\.
                reptrav = rep_data & "Entree\" & fichier & "\PJ\"

                ' All names are collected before any is processed. Dir keeps one global
                ' enumeration, and CreerObjetIxraNixDansConsult calls Dir itself, which would
                ' restart it partway through the folder.
                file = Dir(reptrav & "*.*")
                'pour chaque pièce jointe
                While file <> ""
                    ' arrayFile grows by one slot per name; with no files, i_arfile stays at -1
                    ' and the For loop below does not run.
                    i_arfile += 1
                    ReDim Preserve arrayFile(i_arfile)
                    arrayFile(i_arfile) = file
                    file = Dir()
                End While

                For i As Integer = 0 To i_arfile

                    Log("              Traitement de : " & arrayFile(i))

                    ' Reopened for each file, so the next identifier includes the row added on the
                    ' previous pass: the last identcorrespondance plus 1, or 1 on an empty table.
                    rscorres = dbixranix.OpenRecordset("select * from correspondance order by identcorrespondance", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    If rscorres.EOF() Then
                        lastnumcorres = 1
                    Else
                        rscorres.MoveLast()
                        lastnumcorres = rscorres.Fields("identcorrespondance").Value + 1
                    End If

                    'préparation des données d'insertion dans la base Ixranix
                    otlb.DecomposerChemin(reptrav & arrayFile(i), part1, nom1, ext1)

                    rscorres.AddNew()
                    ' The copy is named after the new row: identifier 57 and extension pdf give
                    ' aj_repertoire_data & "FH000057.pdf". The "." is added here, so ext1 is
                    ' expected without it.
                    Dim nomFichierCorres As String = aj_repertoire_data & "FH" & VB6.Format(lastnumcorres, "000000") & "." & ext1
                    FileCopy(reptrav & arrayFile(i), nomFichierCorres)
                    rscorres.Fields("identcorrespondance").Value = lastnumcorres
                    rscorres.Fields("identifiant").Value = nopatient
                    rscorres.Fields("nomfichier").Value = nomFichierCorres
                    ' The display name is the original file name plus today's date, cut to 50
                    ' characters.
                    rscorres.Fields("nom").Value = Left(arrayFile(i) & " - " & VB6.Format(Today, "dd/mm/yyyy"), 50)
                    rscorres.Update(1)
                    rscorres.Close()
                    rscorres = Nothing

                    ' Runs after the row is saved, because the object refers to the correspondence
                    ' number lastnumcorres.
                    CreerObjetIxraNixDansConsult(ModObjCons, dbixranix, nopatient, lastnumcorres)
                Next

                Log("          Fin de recherche des pièces jointes APICRYPT")
            End If
        End If

        Exit Sub

' Logs the error; no error is raised to the caller.
L0:
        Log("*********************************************************************************************************")
        Log("          ERREUR : " & ErrorToString() & " (" & Err.Number & ")")
        Log("*********************************************************************************************************")
    End Sub

    ''' <summary>
    ''' TALMERA keeps messages in hprim by numMess, the others in historique by numero. Returns
    ''' Nothing without a base; the caller closes the recordset.
    ''' </summary>
    Public Function getRsDeNumMess(numMess As Integer) As Recordset
        Dim rs As Recordset
        Dim db As Database = teleservices_dossier_patient.getHprimDatabase()
        If db IsNot Nothing Then
            Dim sql As String = ""
            If nomApplication = "TALMERA" Then
                ' numMess is an Integer, so it is concatenated into the SQL without quotes.
                sql = "SELECT * FROM hprim WHERE numMess = " & numMess
            Else
                sql = "SELECT * FROM historique WHERE numero = " & numMess
            End If
            rs = db.OpenRecordset(sql)
        Else
            rs = Nothing
        End If
        Return rs
    End Function

    ''' <summary>
    ''' Integrates the message with that number if its row exists; the Boolean result of
    ''' integrerMessageDeRS is not used, and the recordset is closed in either case.
    ''' </summary>
    Public Sub integrerMessageDeNumHistoriqueFMCom(numMess As Integer)
        Dim rshis As Recordset = getRsDeNumMess(numMess)
        If rshis IsNot Nothing Then
            If Not rshis.EOF Then
                Call integrerMessageDeRS(rshis)
            End If
            rshis.Close()
        End If
    End Sub

    ''' <summary>
    ''' Maps a document reference (table code and row number) to its patient, doctor, date and
    ''' title. Codes 10 and 20 read docu_data in db_docu, code 30 reads dessin_data and code 40
    ''' bio_data in db_pat, and code 60 reads nothing. Any other code, or a missing row, returns
    ''' Nothing. idPs comes from getIdPsTransCAMPourIdPSTeltarex.
    ''' </summary>
    Public Function getInfosDocumentTeltarex(id_table As Integer, id_dans_table As Integer) As infosDocument
        Dim documentInfos As New infosDocument
        Dim sqlExtractDocu As String = ""
        Dim rsExtract As Recordset = Nothing
        If id_table = 10 Then
            sqlExtractDocu = "SELECT num_patient, num_medecin, date, titre FROM docu_data WHERE num=" & id_dans_table
            rsExtract = db_docu.OpenRecordset(sqlExtractDocu)
        ElseIf id_table = 20 Then
            sqlExtractDocu = "SELECT num_patient, num_medecin, date, titre FROM docu_data WHERE num=" & id_dans_table
            rsExtract = db_docu.OpenRecordset(sqlExtractDocu)
        ElseIf id_table = 30 Then
            sqlExtractDocu = "SELECT num_patient, num_medecin, date, titre FROM dessin_data WHERE num=" & id_dans_table
            rsExtract = db_pat.OpenRecordset(sqlExtractDocu)
        ElseIf id_table = 40 Then
            sqlExtractDocu = "SELECT num_patient, num_medecin, date FROM bio_data WHERE num=" & id_dans_table
            rsExtract = db_pat.OpenRecordset(sqlExtractDocu)
            ' A missing bio_data row whose number is above 999999 is split: the first four digits
            ' go to nomMed and the rest is the patient. For example, 12345678 gives patient 5678,
            ' and 1234005 gives patient 5.
            If rsExtract.EOF And id_dans_table > 999999 Then
                rsExtract.Close()
                rsExtract = Nothing
                Dim nomMed As Integer = CInt(Left(id_dans_table, 4))
                documentInfos.idPatient = CInt(Right(id_dans_table, id_dans_table.ToString.Length() - 4))
                Return documentInfos
            End If
        ElseIf id_table = 60 Then
            ' Code 60 uses the same split without any query; numbers up to 999999 are the patient
            ' number itself.
            If id_dans_table > 999999 Then
                documentInfos.idPatient = CInt(Right(id_dans_table, id_dans_table.ToString.Length() - 4))
            Else
                documentInfos.idPatient = id_dans_table
            End If
            Return documentInfos
        End If

        If rsExtract IsNot Nothing Then
            If Not rsExtract.EOF() Then
                documentInfos.idPs = getIdPsTransCAMPourIdPSTeltarex(rsExtract.Fields("num_medecin").Value)
                documentInfos.idPatient = rsExtract.Fields("num_patient").Value
                documentInfos.dateDocument = rsExtract.Fields("date").Value
                If id_table = 40 Then
                    ' Code 40 rows have no titre column in the query, so the title is fixed.
                    documentInfos.titre = "Résultats de Biologie"
                Else
                    documentInfos.titre = rsExtract.Fields("titre").Value
                End If

                rsExtract.Close()
                rsExtract = Nothing
            Else
                rsExtract.Close()
                documentInfos = Nothing
            End If
        Else
            documentInfos = Nothing
        End If

        Return documentInfos
    End Function

    ''' <summary>
    ''' Returns 0 for every doctor number.
    ''' </summary>
    Private Function getIdPsTransCAMPourIdPSTeltarex(numMed As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Lists messages from the hprim table, filtered on read state, send date and type code, when
    ''' nonLus or lus is set. When nonIntegres is set, it also lists received folders in the hprim
    ''' directory that have no hprim row yet. The patient text filters only the hprim rows, on the
    ''' name of the linked patient. With no database, the list is empty.
    ''' </summary>
    Public Function chargerListeMessagesTeltarex(nonLus As Boolean, lus As Boolean, nonIntegres As Boolean, dateDebut As String, dateFin As String, indexTypeDoc As Integer, patient As String) As List(Of infosMessage)
        Dim lmessages As New List(Of infosMessage)
        Dim sql As String = ""
        Dim first_clause As Boolean = True
        Dim db As Database = teleservices_dossier_patient.getHprimDatabase()

        If db IsNot Nothing Then

            If nonLus Or lus Then
                Dim filtreType As String = ""
                sql = "SELECT * FROM hprim"
                ' With both nonLus and lus set, there is no read-state condition; with one of them
                ' set, it becomes the first WHERE condition.
                If nonLus And Not lus Then
                    sql = sql & " WHERE lu = False"
                    first_clause = False
                    filtreType = "AND"
                ElseIf lus And Not nonLus Then
                    sql = sql & " WHERE lu = true"
                    first_clause = False
                    filtreType = "AND"
                End If
                ' Dates are parsed with CDate and written as mm/dd/yyyy, the month-first order Jet
                ' reads between # signs; a year of 1900 or earlier adds no condition.
                If Len(dateDebut) > 0 And IsDate(dateDebut) Then
                    Dim d As Date = CDate(dateDebut)
                    If d.Year > 1900 Then
                        If first_clause Then
                            sql = sql & " WHERE "
                            first_clause = False
                        End If
                        ' filtreType is "" for the first condition and "AND" after it;
                        ' AddWhereClause receives it together with the new condition.
                        sql = AddWhereClause(sql, filtreType, "(dateEnvoi >=#" & VB6.Format(CDate(dateDebut), "mm/dd/yyyy") & "#)")
                        filtreType = "AND"
                    End If
                End If
                If Len(dateFin) > 0 And IsDate(dateFin) Then
                    Dim d As Date = CDate(dateFin)
                    If d.Year > 1900 Then
                        If first_clause Then
                            sql = sql & " WHERE "
                            first_clause = False
                        End If
                        ' The end day is made inclusive by testing against the end date plus one
                        ' day: for end date D, a message sent at 18:00 on D passes, but one sent
                        ' at 00:00 on D + 1 does not.
                        sql = AddWhereClause(sql, filtreType, "(dateEnvoi <#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "#)")
                        filtreType = "AND"
                    End If
                End If
                ' A negative index means no type filter; otherwise the code comes from typesDoc.
                If indexTypeDoc >= 0 Then
                    If first_clause Then
                        sql = sql & " WHERE "
                        first_clause = False
                    End If
                    sql = AddWhereClause(sql, filtreType, "typeCode = '" & typesDoc(indexTypeDoc).code & "'")
                    filtreType = "AND"
                End If
                Dim rshis As Recordset
                rshis = db.OpenRecordset(sql)

                While Not rshis.EOF()
                    Dim id() As String
                    ' Id holds "table.number", for example "40.1234", which getInfosDocument
                    ' resolves to a patient; any other form leaves infospatient as Nothing.
                    id = videsinull(rshis.Fields("Id")).Split(".")

                    Dim infospatient As donnpatass = Nothing

                    If id.Length = 2 Then
                        If IsNumeric(id(0)) And IsNumeric(id(1)) Then
                            Dim idPatient As Integer
                            Dim documentInfo As infosDocument = teleservices_dossier_patient.getInfosDocument(id(0), id(1))
                            If documentInfo Is Nothing Then
                                idPatient = 0
                            Else
                                idPatient = documentInfo.idPatient
                            End If
                            infospatient = teleservices_librairie.getInfosPatientBaseIdent(idPatient)
                        End If
                    End If

                    'Surtout pour TELTAREX , car seuls les messages des patients dossier ouvert sont affichés
                    If patient.Length > 0 Then
                        ' With a patient filter, rows without a resolved patient are skipped, as
                        ' are rows whose upper-cased "NOM PRENOM" does not contain the upper-cased
                        ' filter; for example, the filter "cd e" matches "ABCD EFG".
                        If infospatient Is Nothing Then
                            rshis.MoveNext()
                            Continue While
                        ElseIf Not (infospatient.nom.ToUpper() & " " & infospatient.prenom.ToUpper()).Contains(patient.ToUpper()) Then
                            rshis.MoveNext()
                            Continue While
                        End If
                    End If

                    Dim modele_infos As New infosMessage
                    modele_infos.numMess = rshis.Fields("numMess").Value
                    ' zerosinull and videsinull read possibly-Null columns; numMess and extension
                    ' are read directly.
                    modele_infos.criticite = zerosinull(rshis.Fields("criticite"))

                    modele_infos.dateMessage = videsinulldate(rshis.Fields("dateEnvoi"))
                    modele_infos.typeCodeMessage = videsinull(rshis.Fields("typeCode"))

                    'Tant que l'on mélange le dossier patient et les dossiers correspondances, pas de donnée dans ces champs
                    If infospatient Is Nothing Then
                        modele_infos.nomNaissance = ""
                        modele_infos.prenom = ""
                        modele_infos.nir = ""
                    Else
                        modele_infos.nomNaissance = infospatient.nom.ToUpper()
                        modele_infos.prenom = infospatient.prenom
                        modele_infos.nir = infospatient.numeroimm
                    End If

                    modele_infos.uuid = videsinull(rshis.Fields("uuid"))
                    modele_infos.typeMessage = rshis.Fields("extension").Value
                    modele_infos.date_maj = videsinull(rshis.Fields("date_maj"))
                    modele_infos.commentaires = videsinull(rshis.Fields("commentaires"))
                    ' Rows from hprim get the fixed statut "Ajout" and identPatient 0, and fichier
                    ' holds the MessageId.
                    modele_infos.statut = "Ajout"
                    modele_infos.fichier = videsinull(rshis.Fields("MessageId"))
                    modele_infos.identPatient = 0

                    lmessages.Add(modele_infos)

                    rshis.MoveNext()
                End While
                rshis.Close()
            End If

            If nonIntegres Then
                ' Each subfolder whose name parses as a date, falls within the date range and
                ' contains entete.txt is listed, unless an hprim row already has that folder name
                ' as MessageId.
                Dim folders As String() = IO.Directory.GetDirectories(teleservices_dossier_patient.getHprimDirectory())
                For Each folder As String In folders
                    Dim name As String = IO.Path.GetFileName(folder)
                    Dim dateDossier As Date
                    ' The pattern has no hour field: 18 digits read as year, month, day, minutes,
                    ' seconds and six fraction digits.
                    If DateTime.TryParseExact(name,
                 "yyyyMMddmmssffffff",
                 System.Globalization.CultureInfo.InvariantCulture,
                 Globalization.DateTimeStyles.None,
                 dateDossier) Then
                        'Filtre sur les dates
                        If Not (Len(dateDebut) > 0 And IsDate(dateDebut) AndAlso DateDiff(DateInterval.Day, CDate(dateDebut), dateDossier) < 0) Then
                            ' Both ends are compared in whole days, so folders dated on dateDebut
                            ' or on dateFin are kept.
                            If Not (Len(dateFin) > 0 And IsDate(dateFin) AndAlso DateDiff(DateInterval.Day, CDate(dateFin), dateDossier) > 0) Then
                                If IO.File.Exists(folder & "/entete.txt") Then
                                    'Vérification que le dossier n'est pas deja integre
                                    sql = "select * From hprim where MessageId = '" & Replace(name, "'", "''") & "'"
                                    Dim rs As Recordset = db.OpenRecordset(sql)
                                    If rs.EOF() Then
                                        Dim filestream As New IO.FileStream(folder & "/entete.txt", IO.FileMode.Open)
                                        Dim strentete As String = StreamUtil.GetStandardStringFromStream(filestream, False)
                                        ' The Replace(vbLf, "") calls below remove any line feed
                                        ' left at the start of a line by this split.
                                        Dim tabentete() As String = strentete.Split(vbCrLf)

                                        Dim infosIns As Structures_publiques_services.INDIVIDU_INS = getInformationsPatient(tabentete)
                                        If tabentete.Length > 2 Then
                                            strentete = tabentete(2).Replace(vbLf, "")
                                            Dim modele_infos As New infosMessage
                                            modele_infos.fichier = folder
                                            modele_infos.numMess = name
                                            ' Only the date part is kept, by formatting the date
                                            ' to text and parsing it back.
                                            modele_infos.dateMessage = CDate(dateDossier.ToString("dd/MM/yyyy"))
                                            modele_infos.typeCodeMessage = "Mail Simple"
                                            modele_infos.objet = strentete
                                            modele_infos.emetteur = tabentete(1).Replace(vbLf, "")
                                            modele_infos.nomNaissance = infosIns.nom_naissance.ToUpper()
                                            modele_infos.prenom = infosIns.prenom
                                            modele_infos.nir = infosIns.NirIndividu
                                            lmessages.Add(modele_infos)
                                        End If
                                        filestream.Close()
                                    End If
                                    rs.Close()
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            Return lmessages
        Else
            Return lmessages
        End If
    End Function

    ''' <summary>
    ''' Same filters as chargerListeMessagesTeltarex, on historique and its date column.
    ''' </summary>
    Public Function chargerListeMessagesIxraNix(nonLus As Boolean, lus As Boolean, nonIntegres As Boolean, dateDebut As String, dateFin As String, indexTypeDoc As Integer, patient As String) As List(Of infosMessage)
        Dim db As Database = teleservices_dossier_patient.getHprimDatabase()
        Dim lmessages As New List(Of infosMessage)
        'récupération des messages de la table historique
        Dim first_clause As Boolean = True
        Dim filtreType As String = ""

        ' Nothing is listed unless a database exists and at least one of nonLus and lus is set;
        ' nonIntegres is not used in this function.
        If db IsNot Nothing And (nonLus Or lus) Then
            Dim sql As String = "SELECT * FROM historique"
            ' With both flags set, there is no read-state condition; with one flag set, lu = False
            ' or lu = true becomes the first condition.
            If Not (nonLus And lus) Then
                If nonLus Then
                    If first_clause Then
                        sql = sql & " WHERE "
                        first_clause = False
                    End If
                    sql = sql & " lu = False"
                    first_clause = False
                    filtreType = "AND"
                End If
                If lus Then
                    If first_clause Then
                        sql = sql & " WHERE "
                        first_clause = False
                    End If
                    sql = sql & " lu = true"
                    filtreType = "AND"
                End If
            End If
            If Len(dateDebut) > 0 And IsDate(dateDebut) Then
                Dim d As Date = CDate(dateDebut)
                If d.Year > 1900 Then
                    If first_clause Then
                        sql = sql & " WHERE "
                        first_clause = False
                    End If
                    sql = AddWhereClause(sql, filtreType, "(date >=#" & VB6.Format(CDate(dateDebut), "mm/dd/yyyy") & "#)")
                    filtreType = "AND"
                End If
            End If
            If Len(dateFin) > 0 And IsDate(dateFin) Then
                Dim d As Date = CDate(dateFin)
                If d.Year > 1900 Then
                    If first_clause Then
                        sql = sql & " WHERE "
                        first_clause = False
                    End If
                    sql = AddWhereClause(sql, filtreType, "(date <#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "#)")
                    filtreType = "AND"
                End If
            End If
            If indexTypeDoc >= 0 Then
                If first_clause Then
                    sql = sql & " WHERE "
                    first_clause = False
                End If
                sql = AddWhereClause(sql, filtreType, "typeCode = '" & typesDoc(indexTypeDoc).code & "'")
                filtreType = "AND"
            End If
            Dim rshis As Recordset
            rshis = db.OpenRecordset(sql)

            While Not rshis.EOF()

                Dim id() As String
                id = videsinull(rshis.Fields("ID")).Split(".")

                Dim infospatient As donnpatass = Nothing
                If id.Length = 2 Then
                    If IsNumeric(id(0)) And IsNumeric(id(1)) Then
                        Dim documentInfo As infosDocument = teleservices_dossier_patient.getInfosDocument(id(0), id(1))
                        Dim idPatient As Integer = 0
                        If documentInfo IsNot Nothing Then
                            idPatient = documentInfo.idPatient
                        End If
                        infospatient = teleservices_librairie.getInfosPatientBaseIdent(idPatient)
                    End If
                End If
                ' When the document reference gives no patient, the name, NIR and birth date
                ' stored on the historique row are used instead, provided nompatient is not empty.
                If infospatient Is Nothing Then
                    'On doit pouvoir integrer un correspondant et ecraser les infos qu'on aurait charge dans l'historique de FM
                    If videsinull(rshis.Fields("nompatient")).Length > 0 Then
                        infospatient = New donnpatass
                        infospatient.nom = videsinull(rshis.Fields("nompatient"))
                        infospatient.prenom = videsinull(rshis.Fields("prenompatient"))
                        infospatient.numeroimm = videsinull(rshis.Fields("secupatient"))
                        infospatient.datenais = videsinull(rshis.Fields("dnaisspatient"))
                    End If
                End If

                If patient.Length > 0 Then
                    If infospatient Is Nothing Then
                        rshis.MoveNext()
                        Continue While
                    ElseIf Not (infospatient.nom.ToUpper() & " " & infospatient.prenom.ToUpper()).Contains(patient.ToUpper()) Then
                        rshis.MoveNext()
                        Continue While
                    End If
                End If

                Dim modele_infos As New infosMessage
                modele_infos.numMess = rshis.Fields("numero").Value
                ' criticite keeps the infosMessage default when the column is empty.
                If videsinull(rshis.Fields("criticite")).Length > 0 Then
                    modele_infos.criticite = rshis.Fields("criticite").Value
                End If

                ' The message time combines the day from date with the clock time from heure: day
                ' D with heure 14:05:09 gives D at 14:05:09.
                Dim d As Date = rshis.Fields("date").Value
                Dim h As Date = rshis.Fields("heure").Value
                modele_infos.dateMessage = New Date(d.Year, d.Month, d.Day, h.Hour, h.Minute, h.Second)

                modele_infos.typeCodeMessage = videsinull(rshis.Fields("typeCode"))

                'Tant que l'on mélange le dossier patient et les dossiers correspondances, pas de donnée dans ces champs
                If infospatient Is Nothing Then
                    modele_infos.nomNaissance = ""
                    modele_infos.prenom = ""
                    modele_infos.nir = ""
                Else
                    modele_infos.nomNaissance = infospatient.nom.ToUpper()
                    modele_infos.prenom = infospatient.prenom
                    modele_infos.nir = infospatient.numeroimm
                End If

                modele_infos.date_maj = videsinull(rshis.Fields("date_maj"))
                modele_infos.commentaires = videsinull(rshis.Fields("commentaires"))
                ' statut carries Mdest here, the action type that integrerMessageDeRS tests for
                ' Modification and Suppression.
                modele_infos.statut = videsinull(rshis.Fields("Mdest"))
                modele_infos.uuid = videsinull(rshis.Fields("uuid"))
                modele_infos.emetteur = videsinull(rshis.Fields("Emetteur"))
                modele_infos.objet = videsinull(rshis.Fields("sujetmessage"))
                modele_infos.fichier = videsinull(rshis.Fields("fichier"))
                modele_infos.identPatient = zerosinull(rshis.Fields("Patient"))
                modele_infos.traite = rshis.Fields("dansFM").Value
                modele_infos.lu = rshis.Fields("lu").Value
                lmessages.Add(modele_infos)

                rshis.MoveNext()
            End While
            rshis.Close()
        End If
        Return lmessages
    End Function

    ''' <summary>
    ''' Integrates one historique row into the patient database and returns True only when the row
    ''' is then updated with the patient data. It asks for confirmation on rows already marked
    ''' dansfm, reopens integ_bd, fills the integ_* fields and, when the row has no patient, shows
    ''' the integ dialog. The file goes through TraitementPieceJointeHPRIM unless Mdest is
    ''' Suppression; for Modification and Suppression, older rows with the same document uuid are
    ''' then removed together with their patient-side data.
    ''' </summary>
    Public Function integrerMessageDeRS(ByRef rshis As Recordset) As Boolean
        Dim msgErreurSaved As String = ""
        If rshis.Fields("dansfm").Value = True Then
            If MsgBox("Ce fichier a déjà été intégré dans IxraNix." & vbCrLf & vbCrLf &
                "Voulez-vous l'intégrer une nouvelle fois ?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, titreModuleCommunication) <> MsgBoxResult.Yes Then
                integrerMessageDeRS = False
                Exit Function
            End If
        End If

        Dim nomFich As String = Trim(videsinull(rshis.Fields("fichier")))

        ' Reopened on each call, so integ_bd and aj_repertoire_data follow the current default
        ' parameters.
        ouvrirBaseIxraNix()

        integ_secu = videsinull(rshis.Fields("secupatient"))
        integ_dnaiss = videsinull(rshis.Fields("dnaisspatient"))
        integ_nom = videsinull(rshis.Fields("nompatient"))
        integ_prenom = videsinull(rshis.Fields("prenompatient"))
        integ_ct = videsinull(rshis.Fields("contenttype"))
        integ_cd = videsinull(rshis.Fields("contentdescription"))
        integ_nouveaupatient = False
        integ_identifiant = 0

        ' integ_numMess is left empty when the row holds no contenu.
        If videsinull(rshis.Fields("contenu")).Length = 0 Then
            integ_numMess = ""
        Else
            integ_numMess = videsinull(rshis.Fields("numero"))
        End If

        ' A row with a nonzero patient skips the dialog; otherwise integ_identifiant stays 0
        ' unless the dialog sets it.
        If zerosinull(rshis.Fields("patient")) = 0 Then
            Dim integ1 As New integ()
            integ1.ShowDialog()
        Else
            integ_identifiant = zerosinull(rshis.Fields("patient"))
        End If
        If integ_identifiant = 0 Then
            integrerMessageDeRS = False
        Else

            Log("     Intégration dans IxraNix du fichier : " & rshis.Fields("fichier").Value)

            Dim mednum As String = Space(255)
            ' The doctor identifier from the ini is read only for the log.
            Dim len1 = GetPrivateProfileString("MsSante", "nationalId", "", mednum, 255, Filenameini)
            mednum = Left(mednum, len1)
            If mednum.Length > 0 Then
                Log("          Par Médecin num : " & mednum)
            End If

            Log("          Patient : " & integ_nom & " " & integ_prenom)
            Log("          No de Sécu : " & integ_secu)
            Log("          Date de naissance: " & integ_dnaiss)

            Dim labint As String
            Dim codebionet As String
            Dim medecin As String
            Dim nouveaupatient As Boolean
            Dim modeObjCons As Short

            Dim GenererBIO As Boolean
            Dim bintegre As Boolean

            labint = Trim(videsinull(rshis.Fields("Emetteur")))
            codebionet = Trim(videsinull(rshis.Fields("Ldest")))
            medecin = Trim(videsinull(rshis.Fields("Mdest")))

            ' The ini string is converted to Short on assignment, so a non-numeric value raises an
            ' error; the default "0" means no consultation object is created.
            modeObjCons = LireParametreLCM(labint, codebionet, medecin, "ModeObjetConsult", "0")

            ' genererbio is compared with "True" without regard to case (Option Compare Text), so
            ' "true" also enables the biology import; a missing row returns "" and gives False.
            GenererBIO = IIf(LireParametreLCMKermed(KermedDb, Trim(videsinull(rshis.Fields("Emetteur"))), Trim(videsinull(rshis.Fields("Ldest"))), Trim(videsinull(rshis.Fields("Mdest"))), "genererbio", "") = "True", True, False)

            bintegre = True

            ' For Suppression no file is integrated and bintegre stays True, so the cleanup below
            ' still runs.
            If videsinull(rshis.Fields("Mdest")) <> "Suppression" Then
                bintegre = TraitementPieceJointeHPRIM(videsinull(rshis.Fields("fichier")), integ_bd, KermedDb, True, integ_identifiant, videsinull(rshis.Fields("sujetmessage")), "", "",
                                                  videsinull(rshis.Fields("contenttype")), videsinull(rshis.Fields("contentdescription")), False, msgErreurSaved,
                                                  rshis.Fields("numero").Value, modeObjCons, GenererBIO)
            End If

            ' On failure the function ends with its default result of False.
            If Not bintegre Then
                MsgBox("Une erreur s'est produite pendant l'intégration de ce fichier dans IxraNix.", MsgBoxStyle.Critical, titreModuleCommunication)
            Else
                If videsinull(rshis.Fields("Mdest")).Length > 0 Then
                    Log("          Type d'Action : " & videsinull(rshis.Fields("Mdest")))
                End If

                If videsinull(rshis.Fields("Mdest")) = "Modification" Or videsinull(rshis.Fields("Mdest")) = "Suppression" Then
                    ' Older historique rows for the same document are those with the uuid
                    ' root.extension of CDAEnCours and a numero other than aj_numero_historique;
                    ' both are shared values read as they stand at this point.
                    Dim rsOldHisto As Recordset = KermedDb.OpenRecordset("Select * FROM historique WHERE numero <> " & aj_numero_historique & " AND uuid = '" & Replace(CDAEnCours.idCDARoot & "." & CDAEnCours.idCDAExtension, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
                    Do Until rsOldHisto.EOF()
                        Dim id_old() = videsinull(rsOldHisto.Fields("id")).Split(".")
                        If id_old.Length > 1 Then
                            ' An id of the form 40.n marks a biology exam, whose BioLigneExamen
                            ' lines and BioExamen row are deleted.
                            If id_old(0) = "40" Then
                                integ_bd.Execute("Delete * FROM BioLigneExamen WHERE id_exam = " & id_old(1))
                                Dim rsBioExame As Recordset = integ_bd.OpenRecordset("Select * FROM BioExamen WHERE id_ex = " & id_old(1))
                                If Not rsBioExame.EOF Then rsBioExame.Delete()
                                rsBioExame.Close()
                            End If
                        End If
                        ' Correspondence rows that point at the old file are deleted, followed by
                        ' the old historique row itself.
                        integ_bd.Execute("Delete * FROM correspondance WHERE nomfichier = '" & Replace(videsinull(rsOldHisto.Fields("Fichier")), "'", "''") & "'")
                        rsOldHisto.Delete()
                        rsOldHisto.MoveNext()
                    Loop
                    rsOldHisto.Close()
                End If

                ' For AUTO messages, contenttype names the message folder whose PJ subfolder
                ' TraitementToutesPiecesJointesAPICRYPT imports.
                If videsinull(rshis.Fields("sujetmessage")) = id_sujet_auto Then
                    Dim pj As String = videsinull(rshis.Fields("contenttype"))
                    TraitementToutesPiecesJointesAPICRYPT(pj, integ_bd, integ_identifiant, modeObjCons)
                End If


                ' A new patient created through the dialog updates the row without asking;
                ' otherwise the user chooses.
                If integ_nouveaupatient Then
                    nouveaupatient = True
                ElseIf MsgBox("L'intégration de ce fichier dans IxraNix a été effectuée correctement." & vbCrLf & vbCrLf &
                       "Désirez-vous mettre à jour la boite de réception avec les informations du dossier patient ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, titreModuleCommunication) = MsgBoxResult.Yes Then
                    nouveaupatient = True
                Else
                    nouveaupatient = False
                End If

                If nouveaupatient Then
                    rshis.Edit()
                    rshis.Fields("secupatient").Value = integ_secu
                    rshis.Fields("dnaisspatient").Value = NullSiVide(integ_dnaiss)
                    rshis.Fields("nompatient").Value = integ_nom
                    rshis.Fields("prenompatient").Value = integ_prenom
                    rshis.Fields("patient").Value = integ_identifiant
                    ' statut receives the resultintegration text filled by
                    ' TraitementPieceJointeHPRIM, such as "OK (Correspondances)"; etat 0 and
                    ' dansfm True mark the row as integrated.
                    rshis.Fields("statut").Value = msgErreurSaved
                    rshis.Fields("etat").Value = 0
                    rshis.Fields("dansfm").Value = True
                    rshis.Update(1)

                    integrerMessageDeRS = True
                Else
                    integrerMessageDeRS = False
                End If
            End If
            Log("     Fin de l'intégration du fichier")
        End If
    End Function

    ''' <summary>
    ''' Removes the first logical line from str and returns it without CR or LF. A line ending in
    ''' "=" continues on the next line, as in quoted-printable soft breaks. For example, "A=", CR,
    ''' LF, "B", CR, LF, "C" returns "AB" and leaves "C" in str, while "AB", CR, LF, "CD" returns
    ''' "AB" and leaves "CD".
    ''' </summary>
    Public Function lireLigneD(ByRef str As String) As String
        Dim ligne = lireLigne(str)
        Dim lu As Integer = longueurLigneLue(str)
        ' lu counts the characters up to and including the first real CR or LF; when that break is
        ' a CR followed by an LF, the LF is removed as well. A str with no break is consumed
        ' entirely.
        If str.Length > lu Then
            If str(lu - 1) = vbCr And str(lu) = vbLf Then
                str = str.Substring(lu + 1)
            Else
                str = str.Substring(lu)
            End If
        Else
            str = ""
        End If
        ligne = ligne.Replace(vbCr, "")
        ligne = ligne.Replace(vbLf, "")
        ligne = ligne.Replace(vbCrLf, "")
        Return ligne
    End Function

    ''' <summary>
    ''' Copies characters up to and including the first CR or LF not preceded by "=". At a soft
    ''' break, the "=" is removed and an LF directly after the CR is skipped, so the next line is
    ''' appended to the result.
    ''' </summary>
    Public Function lireLigne(ByVal str As String) As String
        Dim i As Integer

        lireLigne = ""
        For i = 0 To str.Length - 1
            If str(i) = vbCr Or str(i) = vbCrLf Or str(i) = vbLf Then
                Dim bToRemplace As Boolean = False
                If i > 0 Then
                    If str(i - 1) = "=" Then
                        bToRemplace = True
                        lireLigne = lireLigne.Substring(0, lireLigne.Length - 1)
                        If i < str.Length - 1 Then
                            ' Advancing the For variable here skips the LF of a CR LF pair.
                            If str(i + 1) = vbLf Then
                                i += 1
                            End If
                        End If
                    End If
                End If
                If Not bToRemplace Then
                    lireLigne = lireLigne & str(i)
                    Exit For
                End If
            Else
                lireLigne = lireLigne & str(i)
            End If
        Next i
        Return lireLigne
    End Function

    ''' <summary>
    ''' Performs the same scan as lireLigne but returns how many characters of str the line used, so
    ''' that lireLigneD can cut them off; it returns str.Length when no real break is found.
    ''' </summary>
    Private Function longueurLigneLue(ByVal str As String) As Integer
        Dim i As Integer = 0
        While i < str.Length
            If str(i) = vbCr Or str(i) = vbLf Then
                If i > 0 AndAlso str(i - 1) = "=" Then
                    If i < str.Length - 1 AndAlso str(i + 1) = vbLf Then i += 1
                Else
                    Return i + 1
                End If
            End If
            i += 1
        End While
        Return str.Length
    End Function

    ''' <summary>
    ''' Removes one leading title "Dr ", "Dr. " or "Docteur " (in any case) after trimming; for
    ''' example, "  Dr. ABC" gives "ABC". The three tests run in turn, so "Dr Docteur ABC" loses
    ''' both titles.
    ''' </summary>
    Public Function extrait_docteur(ByRef chaine As String) As String
        Dim s As String

        s = Trim(chaine)
        If UCase(Left(s, 3)) = "DR " Then s = Mid(s, 4)
        If UCase(Left(s, 4)) = "DR. " Then s = Mid(s, 5)
        If UCase(Left(s, 8)) = "DOCTEUR " Then s = Mid(s, 9)

        extrait_docteur = s

    End Function

    ''' <summary>
    ''' Parses the patient block of one message in a result file into the module's patient fields
    ''' and looks up that patient. contenuFichier is ByVal, so lireLigneD consumes a local copy and
    ''' the caller's text is unchanged. For noMess &gt; 1, lines are first skipped until the count
    ''' reaches finResult(noMess - 1); the loop stops early when finResult is too short.
    ''' </summary>
    Public Sub infosPatient(contenuFichier As String, ByRef noMess As Double)
        Dim i As String
        Dim j As Double

        If noMess > 1 Then
            Do
                If finResult.Length < noMess - 1 Then Exit Do

                Application.DoEvents()
                j = j + 1
                i = lireLigneD(contenuFichier)
            Loop Until j = finResult(noMess - 1)
        End If

        ' The first line of the block is read and discarded. The second line is the name unless it
        ' is blank, longer than 100 characters or numeric, in which case the next line is used.
        nomPatient = lireLigneD(contenuFichier)

        nomPatient = lireLigneD(contenuFichier)

        nomPatient = Trim(nomPatient)
        If nomPatient.Length = 0 Or nomPatient.Length > 100 Or IsNumeric(nomPatient) Then
            nomPatient = lireLigneD(contenuFichier)
        End If
        prenomPatient = videsinothing(lireLigneD(contenuFichier))
        adrPatient = ""
        ' The two address lines are joined with " ; ".
        i = lireLigneD(contenuFichier)
        adrPatient = adrPatient & i
        i = lireLigneD(contenuFichier)
        adrPatient = adrPatient & " ; " & i

        ' The postal code is the first 5 characters and the town starts at character 7, so "75001
        ' PARIS" gives 75001 and PARIS.
        i = lireLigneD(contenuFichier)
        CPPatient = Left(i, 5)
        VillePatient = Mid(i, 7)

        dateNaissPatient = lireLigneD(contenuFichier)

        ' Spaces are removed from the NIR line.
        nirPatientHPRIM = lireLigneD(contenuFichier).Replace(" ", "")

        ' Two lines are read, and the second is kept as the sampling date.
        datePreleve = lireLigneD(contenuFichier)
        datePreleve = lireLigneD(contenuFichier)

        ' The laboratory and doctor lines drop everything up to the first space; with no space,
        ' InStr returns 0 and the whole line is kept. For example, "MED Dr ABC" becomes "Dr ABC"
        ' and then "ABC" after extrait_docteur.
        laboHPRIM = lireLigneD(contenuFichier)
        laboHPRIM = Mid(laboHPRIM, InStr(laboHPRIM, " ") + 1)

        medecinHPRIM = lireLigneD(contenuFichier)
        medecinHPRIM = Mid(medecinHPRIM, InStr(medecinHPRIM, " ") + 1)
        medecinHPRIM = extrait_docteur(medecinHPRIM)

        nomPatient = videsinothing(nomPatient)
        nomNaissancePatient = nomPatient

        ' The lookup passes the same name as both birth name and usual name.
        Dim idPat As Integer = teleservices_dossier_patient.getNumPatient(nomNaissancePatient, nomPatient, prenomPatient, dateNaissPatient, "")
        table_pat = teleservices_dossier_patient.getRecordsetPatient(idPat)

    End Sub

    ''' <summary>
    ''' Registers one received file for patient identpatient according to its content type and keeps
    ''' historique in step. The courrier and cro types become rows in the courrier or cro table,
    ''' with the file copied into the folder read from ixranixini. Other types become a
    ''' correspondance row, except message folders and ZIP files, which are passed to
    ''' interpreteMessageDossierLoc or traiteCDAZip and return at once. Afterwards, either a new
    ''' historique row is written or row NoHistoAmodifier is marked as integrated.
    ''' </summary>
    Public Function TraitementPieceJointeHPRIM(ByVal pj_hprim As String, ByRef dbixranix As Database, ByRef dbkermed As Database, ByVal integrerdansfm As Boolean _
                                           , ByVal identpatient As Integer, ByVal sujet As String, ByVal from As String, ByVal Dest As String, ByVal ct As String _
                                           , ByVal cd As String, ByVal genererlignehistorique As Boolean, ByRef resultintegration As String _
                                           , ByVal NoHistoAmodifier As Integer, ByVal ModObjConsult As Short, ByVal GenererBIO As Boolean,
                                           Optional dateFichier As Date = Nothing) As Boolean
        Dim nomFichierCorres As String
        Dim rs, rscorres, rshis1 As Recordset
        Dim lastnumcorres As Integer
        Dim repHprim As String
        Dim action As String

        Dim rep_temp As String = ""
        Dim rep_base As String = teleservices_dossier_patient.getHprimDirectory()
        ' When the path lies under the hprim directory, a fallback name is built from the
        ' directory, "__" and the rest of the path with slashes removed; for example, base C:\H
        ' and C:\H\sub\x.hl7 give C:\H\__subx.hl7. The fallback is used only when the original
        ' path no longer exists and the fallback does.
        If pj_hprim.Contains(rep_base) Then
            rep_temp = rep_base.Substring(0, rep_base.Length)
            If rep_temp.Chars(rep_base.Length - 1) <> "\" Then
                rep_temp = rep_temp & "\"
            End If
            rep_temp = rep_temp & "__"
            rep_temp = rep_temp & pj_hprim.Substring(rep_base.Length).Replace("/", "").Replace("\", "")
        End If
        If IO.Directory.Exists(pj_hprim) = False And IO.File.Exists(pj_hprim) = False Then
            If IO.Directory.Exists(rep_temp) Or IO.File.Exists(rep_temp) Then
                pj_hprim = rep_temp
            End If
        End If

        Dim wchemin As Compatibility.VB6.FixedLengthString = New Compatibility.VB6.FixedLengthString(255)

        Dim lenght As Integer
        Dim statutIdentPat As Structures_publiques_services.statutIdentite
        Dim integAvecChangementIdPs As Boolean

        Log("Type Fichier = " & ct)

        ' Begins a transaction on the shared engine; when this option is on, every exit below
        ' either commits or rolls back.
        If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then
            Log("transaction")
            DAODBEngine_definst.BeginTrans()
        End If

        statutIdentPat = 0
        ' The identity status is the StatutINS with the latest DateVerif for the patient, or 0
        ' when dbaseDMP is Nothing or has no row.
        If Not dbaseDMP Is Nothing Then
            Dim rs1 = dbaseDMP.OpenRecordset("Select * FROM StatutINS WHERE idPatient = " & identpatient & " ORDER BY DateVerif DESC")
            If Not rs1.EOF Then
                statutIdentPat = rs1.Fields("StatutIns").Value
            End If
            rs1.Close()
        End If

        integAvecChangementIdPs = False

        Try
            Select Case LCase(ct)

                ' Nothing is integrated for this type; the transaction is rolled back and True is
                ' returned.
                Case "application/dossier-ixranix"
                    If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then DAODBEngine_definst.Rollback()
                    Return True

                Case "application/courrier-ixranix"

                    action = "Courrier IxraNix"

                    If integrerdansfm Then

                        ' The next identcourrier is the last one plus 1, or 1 on an empty table.
                        rscorres = dbixranix.OpenRecordset("select * from courrier order by identcourrier", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                        If rscorres.EOF() Then
                            lastnumcorres = 1
                        Else
                            rscorres.MoveLast()
                            lastnumcorres = rscorres.Fields("identcourrier").Value + 1
                        End If

                        rscorres.AddNew()

                        lenght = GetPrivateProfileString("path", "courrier", "c:\ixranix\courrier\", wchemin.Value, 255, ixranixini)
                        repHprim = Left(wchemin.Value, lenght)

                        If Right(repHprim, 1) <> "\" Then repHprim = repHprim & "\"

                        ' The last 4 characters of the source are kept as the suffix, so
                        ' identifier 12 with x.pdf gives FH000012.pdf in the courrier folder.
                        nomFichierCorres = repHprim & "FH" & VB6.Format(lastnumcorres, "000000") & Right(pj_hprim, 4)
                        FileCopy(pj_hprim, nomFichierCorres)
                        rscorres.Fields("identcourrier").Value = lastnumcorres
                        rscorres.Fields("identifiant").Value = identpatient
                        rscorres.Fields("nomfichier").Value = nomFichierCorres
                        rscorres.Fields("nom").Value = TITRE_COURRIER_HPRIM & Today.ToString("dd/MM/yyyy")
                        ' ttx holds the executable associated with the copy, found by findexename,
                        ' or "" when there is none.
                        rscorres.Fields("ttx").Value = findexename(nomFichierCorres)

                        rscorres.Update(1)
                        rscorres.Close()

                        resultintegration = LIB_OK & " (Courriers)"

                        Log("               Intégration dans IxraNix : " & resultintegration)

                    End If


                ' Same steps as the courrier branch, applied to the cro table and the cro folder.
                Case "application/cro-ixranix"

                    action = "C.R.O. IxraNix"

                    If integrerdansfm Then

                        Log("integration dans fm  CRO")

                        rscorres = dbixranix.OpenRecordset("select * from cro order by identcro", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                        If rscorres.EOF() Then
                            lastnumcorres = 1
                        Else
                            rscorres.MoveLast()
                            lastnumcorres = rscorres.Fields("identcro").Value + 1
                        End If

                        rscorres.AddNew()

                        lenght = GetPrivateProfileString("path", "cro", "c:\ixranix\cro\", wchemin.Value, 255, ixranixini)
                        repHprim = Left(wchemin.Value, lenght)

                        If Right(repHprim, 1) <> "\" Then repHprim = repHprim & "\"

                        nomFichierCorres = repHprim & "FH" & VB6.Format(lastnumcorres, "000000") & Right(pj_hprim, 4)

                        FileCopy(pj_hprim, nomFichierCorres)
                        rscorres.Fields("identcro").Value = lastnumcorres
                        rscorres.Fields("identifiant").Value = identpatient
                        rscorres.Fields("nomfichier").Value = nomFichierCorres
                        rscorres.Fields("nom").Value = TITRE_CRO_HPRIM & Today.ToString("dd/MM/yyyy")
                        rscorres.Fields("ttx").Value = findexename(nomFichierCorres)

                        rscorres.Update(1)
                        rscorres.Close()

                        resultintegration = LIB_OK & " (C.R.O.)"

                        Log("               Intégration dans IxraNix : " & resultintegration)

                    End If

                Case Else
                    ' action only labels the historique row; the file handling below is the same
                    ' for all of these types.
                    If LCase(ct) = "application/x-hprimnet" Then
                        action = "Résultat d'examen"
                    ElseIf LCase(ct) = "application/correspondance-ixranix" Then
                        action = "Correspondance IxraNix"
                    ElseIf Left(LCase(cd), 7) = "ixranix" Then
                        action = "Fichier IxraNix"
                    Else
                        action = "Fichier"
                    End If

                    If integrerdansfm Then

                        ' A folder is interpreted as one whole message: the patient is forced
                        ' through forcerIdentPatientCDA, the historique number is passed through
                        ' aj_numero_historique, and the function returns after committing.
                        If IO.Directory.Exists(pj_hprim) Then
                            integAvecChangementIdPs = True
                            forcerIdentPatientCDA = identpatient
                            aj_numero_historique = NoHistoAmodifier
                            interpreteMessageDossierLoc(pj_hprim, False)
                            If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then
                                DAODBEngine_definst.CommitTrans()
                            End If
                            Return True
                        ElseIf pj_hprim.Length > 3 Then
                            ' An XML file with an embedded document is replaced by a temporary
                            ' file of that document, and its title and date become the subject and
                            ' the file date; an XML file without one is registered as it is.
                            If Right(pj_hprim, 3).ToUpper() = "XML" Then
                                Dim filestream As New IO.FileStream(pj_hprim, IO.FileMode.Open)
                                Try
                                    Dim cdaFile As DMPLibrary.Tools.CDAReader.CDAFile = DMPLibrary.Tools.CDAReader.getBinaryFileFromCDA(filestream)
                                    If cdaFile IsNot Nothing Then
                                        filestream.Position = 0
                                        pj_hprim = DMPLibrary.Tools.CDAReader.createFichierTempFromCDA(StreamUtil.GetBytesFromStream(filestream))
                                        sujet = cdaFile.titre
                                        dateFichier = cdaFile.dateCDA
                                    End If
                                Finally
                                    filestream.Close()
                                End Try
                            ElseIf Right(pj_hprim, 3).ToUpper() = "ZIP" Then
                                forcerIdentPatientCDA = identpatient
                                aj_numero_historique = NoHistoAmodifier
                                Dim resultatZip As Boolean = traiteCDAZip(pj_hprim)
                                If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then
                                    DAODBEngine_definst.CommitTrans()
                                End If
                                Return resultatZip
                            End If
                        End If

                        rscorres = dbixranix.OpenRecordset("select * from correspondance order by identcorrespondance", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                        If rscorres.EOF() Then
                            lastnumcorres = 1
                        Else
                            rscorres.MoveLast()
                            lastnumcorres = rscorres.Fields("identcorrespondance").Value + 1
                        End If

                        ' Unlike the courrier branch, the suffix is the full extension including
                        ' its dot: identifier 57 with x.pdf gives aj_repertoire_data &
                        ' "FH000057.pdf".
                        nomFichierCorres = aj_repertoire_data & "FH" & VB6.Format(lastnumcorres, "000000") & IO.Path.GetExtension(pj_hprim)

                        Log("Integrer dans fm corres origine = " & pj_hprim & " , dest = " & nomFichierCorres)

                        rscorres.AddNew()

                        FileCopy(pj_hprim, nomFichierCorres)
                        rscorres.Fields("identcorrespondance").Value = lastnumcorres
                        rscorres.Fields("identifiant").Value = identpatient
                        rscorres.Fields("nomfichier").Value = nomFichierCorres
                        sujet = sujet.Replace(vbLf, "")

                        ' The XDM prefix is removed from the subject before it becomes the title.
                        sujet = sujet.Replace("XDM/1.0/DDM+", "")
                        ' An omitted dateFichier is Nothing, the minimum Date value, so the title
                        ' then uses today's date.
                        If DateTime.Compare(dateFichier, Nothing) = 0 Then
                            dateFichier = Today
                        End If
                        ' The title is "<subject> du dd/MM/yyyy", or TITRE_FICHIER_HPRIM or
                        ' TITRE_FICHIER_NON_HPRIM followed by the date when there is no subject.
                        If sujet.Length > 0 Then
                            rscorres.Fields("nom").Value = sujet & " du " & dateFichier.ToString("dd/MM/yyyy")
                        Else
                            If LCase(ct) = "application/x-hprimnet" Then
                                rscorres.Fields("nom").Value = TITRE_FICHIER_HPRIM & dateFichier.ToString("dd/MM/yyyy")
                            Else
                                rscorres.Fields("nom").Value = TITRE_FICHIER_NON_HPRIM & dateFichier.ToString("dd/MM/yyyy")
                            End If
                        End If
                        rscorres.Fields("datemaj").Value = DateTime.Now()

                        ' Type 9999 marks the row when the patient's latest identity status is
                        ' TRAIT_DONNEES_HORS_RPPS.
                        If statutIdentPat = Structures_publiques_services.statutIdentite.TRAIT_DONNEES_HORS_RPPS Then
                            rscorres.Fields("type").Value = 9999
                        End If

                        rscorres.Update(1)
                        rscorres.Close()

                        ' Called after the row is saved, because the object refers to
                        ' lastnumcorres.
                        CreerObjetIxraNixDansConsult(ModObjConsult, dbixranix, identpatient, lastnumcorres)

                        ' The biology import first links historique row NoHistoAmodifier to the
                        ' patient, then calls BioIntegerDansIxraNix with the new correspondence
                        ' number.
                        If GenererBIO Then
                            rshis1 = dbkermed.OpenRecordset("select * from historique where numero = " & NoHistoAmodifier)
                            If Not rshis1.EOF() Then
                                rshis1.Edit()
                                rshis1.Fields("patient").Value = identpatient
                                rshis1.Update(1)
                            End If
                            rshis1.Close()

                            biologie.BioIntegerDansIxraNix(dbkermed, dbixranix, NoHistoAmodifier, lastnumcorres, medPrescripteurBio)

                            resultintegration = LIB_OK & " (Biologie, Corresp.)"

                            Log("               Intégration dans IxraNix : " & resultintegration)

                        Else

                            resultintegration = LIB_OK & " (Correspondances)"

                            Log("               Intégration dans IxraNix : " & resultintegration)

                        End If

                    End If

            End Select


            ' New historique row: an integrated file points at its copy and patient; otherwise the
            ' source is copied into repertoiretemp under FH plus the new row's numero, and the row
            ' is marked as not integrated, with etat 1 and patient 0.
            If genererlignehistorique Then
                rs = dbkermed.OpenRecordset("select * from historique")
                rs.AddNew()
                rs.Fields("date").Value = Today
                rs.Fields("heure").Value = TimeOfDay
                rs.Fields("emetteur").Value = aj_emetteur
                rs.Fields("ldest").Value = aj_ldest
                rs.Fields("mdest").Value = aj_mdest
                rs.Fields("baseixranix").Value = medbase
                rs.Fields("dataixranix").Value = medrep
                If integrerdansfm Then
                    Log("generation ligne historique integration dans fm")
                    rs.Fields("statut").Value = resultintegration
                    rs.Fields("fichier").Value = nomFichierCorres
                    rs.Fields("patient").Value = identpatient
                    rs.Fields("dansfm").Value = True
                    rs.Fields("etat").Value = 0
                Else
                    ' The suffix is again the last 4 characters of the source file name.
                    repHprim = repertoiretemp & "FH" & VB6.Format(rs.Fields("numero").Value, "000000") & Right(pj_hprim, 4)
                    FileCopy(pj_hprim, repHprim)

                    Log("               Intégration dans IxraNix : Patient non trouvé, num=" & rs.Fields("numero").Value)
                    rs.Fields("statut").Value = LIB_PATIENT_INCONNU
                    rs.Fields("fichier").Value = repHprim
                    rs.Fields("patient").Value = 0
                    rs.Fields("dansfm").Value = False
                    rs.Fields("etat").Value = 1
                End If
                rs.Fields("nompatient").Value = aj_nom_patient
                rs.Fields("prenompatient").Value = aj_prenom_patient
                rs.Fields("secupatient").Value = aj_secu_patient
                rs.Fields("dnaisspatient").Value = aj_dnaiss_patient
                rs.Fields("type").Value = action
                rs.Fields("sujetmessage").Value = Left(sujet, 100)
                rs.Fields("contenttype").Value = Left(ct, 100)
                rs.Fields("contentdescription").Value = Left(cd, 100)
                rs.Fields("lu").Value = False
                rs.Fields("associeaunumero").Value = aj_numero_historique
                rs.Update(1)
                rs.Close()
            ElseIf integrerdansfm Then
                Log(" Mise à jour du fichier pointé par la ligne historique numero = " & NoHistoAmodifier)

                rs = dbkermed.OpenRecordset("select * from historique where numero = " & NoHistoAmodifier)
                If Not rs.EOF Then
                    rs.Edit()
                    ' The received file is deleted only the first time the row is integrated,
                    ' while dansfm is still False; a re-integration keeps it.
                    If rs.Fields("dansfm").Value = False Then
                        'suppression du fichier temporaire
                        If integAvecChangementIdPs Then
                            IO.Directory.Delete(pj_hprim, True)
                        Else
                            Kill(pj_hprim)
                        End If
                    End If
                    rs.Fields("statut").Value = resultintegration
                    rs.Fields("fichier").Value = nomFichierCorres
                    rs.Fields("patient").Value = identpatient
                    rs.Fields("dansfm").Value = True
                    rs.Fields("etat").Value = 0
                    rs.Update(1)
                End If
                rs.Close()
            End If

            If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then DAODBEngine_definst.CommitTrans()

            TraitementPieceJointeHPRIM = True

        Catch ex As Exception
            ' Any exception shows its message and stack trace, then otlb.AfficherErreur runs, the
            ' result is False, and the transaction is rolled back when the option is on.
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace)
            otlb.AfficherErreur()
            TraitementPieceJointeHPRIM = False
            If GetPrivateProfileInt("options", "transaction", 0, Filenameini) = 1 Then DAODBEngine_definst.Rollback()

        End Try
    End Function

    ''' <summary>
    ''' Returns the executable that Windows associates with the file, or "" when FindExecutable
    ''' returns 32 or less. The 255-space buffer is trimmed and cut at the first NUL, so
    ''' "C:\App\x.exe" followed by a NUL gives C:\App\x.exe; a result with no NUL also gives "".
    ''' </summary>
    Public Function findexename(ByVal filesource As String) As String
        Dim ret As String, filetemp As String, s As String = ""
        Dim i As Short

        findexename = ""
        ret = Space(255)
        filetemp = Trim(filesource)

        i = FindExecutable(filetemp, s, ret)
        If i > 32 Then
            s = Trim(ret)
            For j As Short = 1 To Len(s)
                ret = Mid(s, j, 1)
                If Asc(ret) = 0 Or ret = "" Then
                    findexename = Left(s, j - 1)
                    ' Setting j to Len(s) ends the loop right after the first NUL.
                    j = Len(s)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Le contenu (les métadonnées du message reçu) gardé dans la ligne d'historique de ce numéro ;
    ''' "" quand la ligne n'en a pas.
    ''' </summary>
    Public Function getStrDetailsMessage(ByVal numero As String) As String
        ' pnumero is a query parameter, so the number is passed as a Long rather than concatenated
        ' into the SQL; CLng raises an error when numero is not numeric.
        Dim qd As QueryDef = KermedDb.CreateQueryDef("", "PARAMETERS pnumero Long; SELECT contenu FROM historique WHERE numero = pnumero")
        qd.Parameters("pnumero").Value = CLng(numero)
        Dim rs As Recordset = qd.OpenRecordset(RecordsetTypeEnum.dbOpenSnapshot)
        getStrDetailsMessage = ""
        If Not rs.EOF Then getStrDetailsMessage = videsinull(rs.Fields("contenu"))
        rs.Close()
    End Function
End Module
