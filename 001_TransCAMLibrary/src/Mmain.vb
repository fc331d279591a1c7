' Starts the card-reading billing library and holds the settings it shares. initialiser_librairie
' tunes the DAO engine, applies pending reference-file updates, then calls
' charger_donnees_initiales. That call reads the ini files into module and library globals, runs
' VerificationSysteme to check the FISISV32 DLL, the SRT and STS libraries and the card reader,
' opens the three databases and asks the CPS PIN. Each step returns False to stop startup, and the
' order matters because later steps read globals that earlier ones set, such as tcecini,
' pasdelecteur and the reader resource names. The rest are helpers: tariff lookups in the
' prixprest tables keyed on the current CPS situation situcps(situec), first-run choices kept in
' ini keys, process and shell utilities over Win32 declarations, and small string and file
' conversions.
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module Mmain
    ' The readers' resources stand once, in the teleservices' ServiceCommon, which reads the cards
    ' for the PIN and the signature: the library's module hands them on.
    Public Property G_resCPS As String
        Get
            ' Nothing is stored in this module: reading returns whatever ServiceCommon holds at
            ' that moment.
            Return Teleservices.ServiceCommon.G_resCPS
        End Get
        Set(value As String)
            ' Assigning here writes straight into ServiceCommon, so the library and the
            ' teleservices can never disagree on the CPS reader name.
            Teleservices.ServiceCommon.G_resCPS = value
        End Set
    End Property
    Public Property G_resVitale As String
        Get
            Return Teleservices.ServiceCommon.G_resVitale
        End Get
        Set(value As String)
            Teleservices.ServiceCommon.G_resVitale = value
        End Set
    End Property
    ''' <summary>
    ''' Second CPS reader resource, from general/rescps2 in tcecini; when that key is absent it
    ''' takes G_resCPS, so one reader serves both roles.
    ''' </summary>
    Public G_resCPS2 As String
    ''' <summary>
    ''' Path of the SESAM ini named in fisisv32.ini [Options] sesamini; VerificationSysteme reads
    ''' its [SRT] RepertoireTable to find the SRT table folder.
    ''' </summary>
    Public sesamini As String
    Public sesamini2 As String
    Public parentRect As Rectangle
    ''' <summary>
    ''' Configuration block 0 returned by FISISV_RecupStruct after FISISV_LireConfiguration; filled
    ''' in VerificationSysteme whether or not a reader is expected.
    ''' </summary>
    Public Configuration1 As SSVBloc
    ''' <summary>
    ''' Configuration block 1, filled only when RecupStruct(1) answers 61; otherwise it keeps its
    ''' previous value.
    ''' </summary>
    Public Configuration2 As SSVBloc
    ''' <summary>
    ''' Read from general/normeretour with default "580"; it becomes empty only when the key is
    ''' present with an empty value.
    ''' </summary>
    Public psnormeretour As String

    ''' <summary>
    ''' The payment terminal link that the program's mnuCB drives (iModeCB, set from the ini's
    ''' general/lienascomcb): none, or the TC_AscCB program; mnuCB does nothing for modeCBSes.
    ''' </summary>
    Public Enum CtModeCB
        modeCBAucun = 0
        modeCBAsc = 1
        ''' <summary>
        ''' charger_donnees_initiales only ever sets iModeCB to 0 or 1, from general/lienascomcb, so
        ''' modeCBSes is never chosen by the startup code.
        ''' </summary>
        modeCBSes = 2
    End Enum

    ' The program's folder (App.Path), where its working files go (the draft list's repdbk.tmp).
    Public ReadOnly Net_Path As String = My.Application.Info.DirectoryPath

    '***************************************************************
    '                       declarations hors visual-basic
    '***************************************************************

    'containers de la message queue active x
    Declare Function ProcessFirst Lib "kernel32.dll" Alias "Process32First" (ByVal hSnapshot As Integer, ByRef uProcess As PROCESSENTRY32) As Integer
    ''' <summary>
    ''' Toolhelp process enumeration entry points; the handle and ids are passed as 32-bit Integer,
    ''' and PROCESSENTRY32 below is the record they fill.
    ''' </summary>
    Declare Function ProcessNext Lib "kernel32.dll" Alias "Process32Next" (ByVal hSnapshot As Integer, ByRef uProcess As PROCESSENTRY32) As Integer
    ''' <summary>
    ''' Takes a snapshot of the running processes; the result is the hSnapshot handle that
    ''' ProcessFirst and ProcessNext walk.
    ''' </summary>
    Declare Function CreateToolhelpSnapshot Lib "kernel32.dll" Alias "CreateToolhelp32Snapshot" (ByVal lFlags As Integer, ByRef lProcessID As Integer) As Integer
    ''' <summary>
    ''' Ends a process by handle, as obtained from OpenProcess, with the given exit code.
    ''' </summary>
    Declare Function TerminateProcess Lib "kernel32.dll" (ByVal ApphProcess As Integer, ByVal uExitCode As Integer) As Integer
    ''' <summary>
    ''' ANSI SendMessage; lParam is declared ByRef String, so the marshaller passes a pointer to an
    ''' ANSI copy of the text.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" _
        Alias "SendMessageA" (ByVal hwnd As Integer, _
        ByVal wMsg As Integer, ByVal wParam As Integer, _
        ByRef lParam As String) As Integer

    ''' <summary>
    ''' ANSI FindWindow; shellactivate passes a class and a caption taken from the task list to get
    ''' the window handle.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" _
        Alias "FindWindowA" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Integer

    ''' <summary>
    ''' nCmdShow takes the standard ShowWindow codes, such as 0 to hide and 5 to show, which
    ''' shellactivate uses.
    ''' </summary>
    Public Declare Function ShowWindow Lib "user32" _
        (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer

    ''' <summary>
    ''' OpenProcess returns 0 when the process id can no longer be opened, which ShellSynchrone uses
    ''' to detect that the launched program has ended.
    ''' </summary>
    Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' Window message number for closing a window, for use with SendMessage.
    ''' </summary>
    Public Const WM_CLOSE = 16

    ''' <summary>
    ''' Fills lpBuffer with the Windows directory and returns its length; the caller must pass a
    ''' buffer of at least nSize characters.
    ''' </summary>
    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' dwFileAttributes takes the FILE_ATTRIBUTE_* flags below, combined with Or.
    ''' </summary>
    Public Declare Function SetFileAttributes Lib "kernel32" Alias "SetFileAttributesA" (ByVal lpFileName As String, ByVal dwFileAttributes As Integer) As Integer

    ''' <summary>
    ''' Bit flags: each constant is a single bit, so several attributes combine by Or, for example
    ''' READONLY Or HIDDEN gives 3.
    ''' </summary>
    Public Const FILE_ATTRIBUTE_ARCHIVE = &H20
    Public Const FILE_ATTRIBUTE_COMPRESSED = &H800
    Public Const FILE_ATTRIBUTE_DIRECTORY = &H10
    Public Const FILE_ATTRIBUTE_HIDDEN = &H2
    Public Const FILE_ATTRIBUTE_READONLY = &H1
    Public Const FILE_ATTRIBUTE_SYSTEM = &H4
    Public Const FILE_ATTRIBUTE_TEMPORARY = &H100

    '**********************************************************************
    '                   initialisation parametres global au demarrage 
    '**********************************************************************
    Public Function initialiser_librairie(ByVal interfaceParente As Formsoin_interface) As Boolean
        ' Must come first: every later step, including the PIN prompt and the waiting messages
        ' inside charger_donnees_initiales, calls interface_librairie.
        interface_librairie = interfaceParente ' on precise l'interface parente

        ' The waiting message stays visible through the database and reader checks;
        ' charger_donnees_initiales hides it just before the PIN prompt.
        interface_librairie.montrerMessageAttente(True)
        interface_librairie.afficherMessageAttente("Démarrage en cours")
        ' DoEvents lets the waiting message paint before the long blocking calls that follow.
        Application.DoEvents()

        Cursor.Current = Cursors.WaitCursor

        ' The DAO engine options are set before any database is opened;
        ' miseajour_manuelle_autres_fichiers, called next, may already open bdd through
        ' open_bddration.
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbPageTimeout, 120000)
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbSharedAsyncDelay, 0)
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbExclusiveAsyncDelay, 2000)
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbLockRetry, 100)
        'autres choix
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbUserCommitSync, "Yes")
        ' User commits are synchronous while implicit commits are not, so only explicit
        ' transactions wait for the write to finish.
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbImplicitCommitSync, "No")
        'fin des autres choix
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbMaxBufferSize, 0)
        ' Lock count, lock delay and flush timeout apply to every database this engine opens
        ' afterwards, including the three opened in charger_donnees_initiales.
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbMaxLocksPerFile, 30000)
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbLockDelay, 2000)
        DAODBEngine_definst.SetOption(DAO.SetOptionEnum.dbFlushTransactionTimeout, 20000)

        ' Runs before charger_donnees_initiales, so it sets tcecini itself from the command line
        ' and may reload baseFactu and bdd on its own.
        miseajour_manuelle_autres_fichiers()

        Dim ir As Integer

        ' Indices 0 to 19 give the 20 patient slots; each gets a fresh donnpatass so later code
        ' never meets an empty slot.
        For ir = 0 To 19
            structures_publiques_cartevitale.patient(ir) = New structures_publiques_cartevitale.donnpatass ' 20 patients
        Next ir

        ' The online services, and through them the SESAM-Vitale library that reads the CPS, are
        ' started before charger_donnees_initiales asks the CPS PIN.
        Teleservices.interface_entree_TLSI.initialiser_librairie(New Interface_teleservices_entree)

        ' A False here stops startup at once: no automatic updates, no startup message and no
        ' alignment date.
        If Not charger_donnees_initiales() Then Return False

        interface_librairie.afficherMessageAttente("Lancement des MAJ automatiques")
        Application.DoEvents()

        Lancement_FISImaj()

        ' The 500-character buffer is filled by GetPrivateProfileString, which returns the number
        ' of characters copied; Left(chaine, i1) drops the padding.
        Dim chaine As String = New String(" ", 500)
        Dim destination As String = "general"
        Dim cle As String = "message"
        Dim defaut As String = ""
        Dim i1 As Integer
        i1 = declare32.GetPrivateProfileString(destination, cle, defaut, chaine, 500, structures_publiques_librairie.tcecini)
        ' The message box appears only when general/message holds text; with the empty default
        ' nothing is shown.
        If i1 > 0 Then
            MsgBox(Microsoft.VisualBasic.Left(chaine, i1), MsgBoxStyle.Information, "TransCAM")
        End If

        ' Compares the program file's timestamp with the clock: a file dated later than now means
        ' the system date is behind, and the user is warned but startup goes on.
        If Dir$(My.Application.Info.DirectoryPath & "\transcam.exe") <> "" Then
            If IsDate(FileDateTime(My.Application.Info.DirectoryPath & "\transcam.exe")) Then
                If FileDateTime(My.Application.Info.DirectoryPath & "\transcam.exe") > Now Then
                    MsgBox("Attention la date du jour est antérieure à la date du programme !" & Microsoft.VisualBasic.Chr(10) & Microsoft.VisualBasic.Chr(13) & "Date du jour : " & VB6.Format(Now, "dd/mm/yyyy"))
                End If
            End If
        End If


        Dim dresultatchoa As String
        Dim yy As Integer

        dresultatchoa = Space(250)
        ' Default is the lower bound itself, so a missing key gives a valid date that takes the
        ' middle branch below.
        yy = declare32.GetPrivateProfileString("options", "datealignementampi", "01/01/2001", dresultatchoa, 250, structures_publiques_librairie.tcecini)

        ' yy is the copied length, so dateString is the ini value without the buffer padding.
        Dim dateString As String = Microsoft.VisualBasic.Left(dresultatchoa, yy)
        ' Four outcomes: unparsable text silently takes the default; a date after the upper bound
        ' is replaced by the default with a warning; a date up to the upper bound and after the
        ' lower one is kept; a date not after the lower bound is kept but flagged as early.
        If IsDate(dateString) Then
            If CDate(dateString) > CDate("31/12/2000") Then
                If CDate(dateString) > CDate("31/12/2001") Then
                    MsgBox("La date d'alignement AMPI semble incorrecte : on prend 01/01/2001")
                    datealignementampi = CDate("01/01/2001")
                Else
                    datealignementampi = CDate(dateString)
                End If
            Else
                datealignementampi = CDate(dateString)
                MsgBox("Attention la date d'alignement de l'AMPI semble précoce")
            End If
        Else
            ' Unreadable dates fall back to the default with no message.
            datealignementampi = CDate("01/01/2001")
        End If

        ' Returning True means every step above succeeded, including the reader and database
        ' checks done inside charger_donnees_initiales.
        Return True

    End Function

    ''' <summary>
    ''' Writes valmem into rs.Fields(Champ) only when it differs from the stored value, reading a
    ''' null field through a type-matched helper: Short against zerosinull, Double against
    ''' zerorsinull, anything else against videsinull. The recordset must already be in Edit or
    ''' AddNew mode, as DAO requires before a field is set.
    ''' </summary>
    Public Sub majchampbdd(ByRef rs, ByRef Champ, ByRef valmem)
        ' Only Short and Double get numeric comparison; an Integer, Decimal or Date value goes to
        ' the last branch and is compared with the text reader.
        If TypeOf valmem Is Short Then
            If accesbd32.zerosinull(rs.Fields(Champ)) <> valmem Then
                rs.Fields(Champ).Value = valmem
            End If
        ElseIf TypeOf valmem Is Double Then
            If accesbd32.zerorsinull(rs.Fields(Champ)) <> valmem Then
                rs.Fields(Champ).Value = valmem
            End If
        Else
            If accesbd32.videsinull(rs.Fields(Champ)) <> valmem Then
                rs.Fields(Champ).Value = valmem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the SESAM ini paths in fisisv32.ini, the FISISV32 DLL version, the SRT and STS
    ''' libraries and the card reader, and fills Configuration1 and Configuration2. Returns False
    ''' after a message and LibererResourcesAvantFermeture whenever a version is below its minimum
    ''' or the reader protocol fails; several other reader errors only show a message and let
    ''' startup continue.
    ''' </summary>
    Public Function VerificationSysteme() As Boolean
        'Verification si tcsoin.ini correct


        Dim i1 As Integer
        Dim ii As Integer
        Dim chaine As String
        Dim strcle As String
        Dim strsect As String
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim iconfig As Integer
        Dim SSVMASTER As SSVBloc

        Dim mem80 As Integer
        Dim mem81 As Short

        ' mem81 is passed as the mode to FISISV_SRT_InitLIB; 0 here, while trtccammultiples
        ' re-initialises with 0 or 2.
        mem81 = 0
        Dim cptini As Integer
        Dim cptini2 As Integer

        Dim deda As String

        cptini = 0
        cptini2 = 0
        chaine = Space(255)
        ' A bare file name such as fisisv32.ini is looked up by the profile API in the Windows
        ' directory; charger_donnees_initiales reads the same file through an explicit path.
        cptini = GetPrivateProfileString("options", "sesamini", "", chaine, 255, "fisisv32.ini")
        deda = Microsoft.VisualBasic.Left(chaine, cptini)

        chaine = Space(255)
        ' Only the count matters here; the text of sesamini2 is not kept.
        cptini2 = GetPrivateProfileString("options", "sesamini2", "", chaine, 255, "fisisv32.ini")

        ' When only sesamini exists, its value is copied into sesamini2 so both keys are present
        ' for the next run.
        If (cptini > 0) And (cptini2 = 0) Then
            cptini2 = WritePrivateProfileString("options", "sesamini2", deda, "fisisv32.ini")
        End If

        ' conv1 and conv2 are the flags trtccammultiples writes once each SRT mode has been used;
        ' this block only re-reads the two paths into locals and writes nothing.
        If GetPrivateProfileint("options", "pasmsgconv", 0, "fisisv32.ini") = 0 Then
            If GetPrivateProfileint("options", "conv1", 0, "fisisv32.ini") = 1 Then
                If GetPrivateProfileint("options", "conv2", 0, "fisisv32.ini") = 1 Then
                    ' cptini and cptini2 are the lengths read above, both 0 only when neither path
                    ' is set.
                    If cptini = 0 And cptini2 = 0 Then
                        Cursor.Current = Cursors.Default
                    Else
                        'toucher sesam.ini ?
                        chaine = Space(255)
                        ' The defaults are used only when the key is missing; the results stay in
                        ' local variables.
                        cptini = GetPrivateProfileString("options", "sesamini", "c:\windows\sesam.ini", chaine, 255, "fisisv32.ini")
                        deda = Microsoft.VisualBasic.Left(chaine, cptini)

                        chaine = Space(255)
                        cptini2 = GetPrivateProfileString("options", "sesamini2", "c:\windows\sesam.ini", chaine, 255, "fisisv32.ini")
                        deda = Microsoft.VisualBasic.Left(chaine, cptini2)
                    End If
                End If
            End If
        End If

        ' Any nonzero desactiververifsysteme skips every check below, so Configuration1 and
        ' Configuration2 are not filled and the fisisv32.ini display keys are not created.
        If GetPrivateProfileint("general", "desactiververifsysteme", 0, structures_publiques_librairie.tcecini) Then Return True

        ' From here until On Error GoTo 0, a failure to load or call the DLL jumps to
        ' erreur_chargement_fisisv32_dll, where error 53 gets the file-not-found message.
        On Error GoTo erreur_chargement_fisisv32_dll

        Cursor.Current = Cursors.WaitCursor
        ' Reading the version number is the first call into the DLL, so a missing DLL raises here
        ' and lands in the handler.
        ii = Fisisv32.FISISV_VersionNumber
        ' Two thresholds: a version below the first is refused with a message that has no number;
        ' a version from 33360 to 33369 passes this test but is refused below with the number
        ' shown.
        If ii < 33360 Then
            Cursor.Current = Cursors.Default
            MsgBox("DEMARRAGE IMPOSSIBLE :  " & Microsoft.VisualBasic.Chr(13) + Microsoft.VisualBasic.Chr(10) + Microsoft.VisualBasic.Chr(13) + Microsoft.VisualBasic.Chr(10) + "Le fichier FISISV32.DLL installé sur votre système n'est pas de la bonne version." + Chr(13) + Chr(10) + "Une version 3.70/32 bits (ou supérieure) est nécessaire au bon fonctionnement" + Chr(13) + Chr(10) + "de votre version de TransCAM.")
            Fisisv32.LibererResourcesAvantFermeture()
            Return False
        Else
            Cursor.Current = Cursors.WaitCursor

        End If

        ' Anything below 33360 has already returned above, so only versions from 33360 to 33369
        ' reach this message.
        If ii < 33370 Then
            Cursor.Current = Cursors.Default
            MsgBox("DEMARRAGE IMPOSSIBLE : " & Microsoft.VisualBasic.Chr(13) + Microsoft.VisualBasic.Chr(10) + Microsoft.VisualBasic.Chr(13) + Microsoft.VisualBasic.Chr(10) + "Le fichier FISISV32.DLL installé sur votre système n'est pas de la bonne version. (" & ii & ")" + Chr(13) + Chr(10) + "Une version 3.70/32 bits (ou supérieure) est nécessaire au bon fonctionnement" + Chr(13) + Chr(10) + "de votre version de TransCAM.")
            Fisisv32.LibererResourcesAvantFermeture()
            Return False
        End If

        interface_librairie.afficherMessageAttente("Chargement des SRT")
        Application.DoEvents()

        ' The result is compared with fixed codes below; only 54817 triggers the offer to delete
        ' the manual CCAM changes.
        i1 = Fisisv32.FISISV_SRT_InitLIB(mem81)

        Cursor.Current = Cursors.WaitCursor

        ' The existing comment names this code; answering No leaves i1 unchanged, so it is then
        ' logged and trapped like any other init error.
        If i1 = 54817 Then
            'erreur_srt  MODRFSRT_ISSUE_LIST_INVALID

            chaine = ""
            chaine = chaine & "Les modifications que vous avez apportées manuellement" & Chr(13) + Chr(10)
            chaine = chaine & "dans le référentiel CCAM ne sont plus compatibles avec" & Chr(13) + Chr(10)
            chaine = chaine & "le nouveau référentiel installé." & Chr(13) + Chr(10) + Chr(13) + Chr(10)
            chaine = chaine & "Voulez-vous que TransCAM supprime ces modifications ?" & Chr(13) + Chr(10) + Chr(13) + Chr(10)
            chaine = chaine & "ATTENTION : si vous répondez non à cette question, le" & Chr(13) + Chr(10)
            chaine = chaine & "nouveau référentiel ne pourra pas être utilisé..."

            Cursor.Current = Cursors.Default
            ' Yes deletes modrefv2.srt from the SRT table folder, then the library is initialised
            ' a second time.
            If MsgBox(chaine, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, Nothing) = MsgBoxResult.Yes Then
                'supprimer les fichiers modifs

                chaine = New String(" ", 255)
                strsect = "SRT"
                strcle = "RepertoireTable"
                ' The folder comes from [SRT] RepertoireTable in the SESAM ini named by sesamini;
                ' the default path is used only when the key is absent.
                cptini = GetPrivateProfileString(strsect, strcle, "C:\Program Files\sesam\srt", chaine, 255, sesamini)
                chaine = Microsoft.VisualBasic.Left(chaine, cptini)
                ' A trailing backslash is added so the file name can be appended directly, for
                ' example "C:\x\srt" becomes "C:\x\srt\".
                If Microsoft.VisualBasic.Right(chaine, 1) <> "\" Then _
                chaine = chaine & "\"

                ' Kill runs only when the file exists, so deleting an absent file raises no error.
                If Dir$(chaine & "modrefv2.srt") <> "" Then _
                Kill(chaine & "modrefv2.srt")

                Cursor.Current = Cursors.WaitCursor

                ' Retries with the same mode, now without the manual modification file.
                i1 = Fisisv32.FISISV_SRT_InitLIB(mem81)

            End If
        End If
        ' Any result other than 54784, including a failed retry, is logged and shown through
        ' TrapSSVError, but startup continues.
        If i1 <> 54784 Then
            Log("Erreur retournée par init lib SRT : " & Trim(Str$(i1)))
            Fisisv32.TrapSSVError(i1, -1, "")
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Same pattern for the STS library: any value other than 54896 is logged and trapped
        ' without stopping startup.
        i1 = Fisisv32.FISISV_STS_InitLIB()
        If i1 <> 54896 Then
            Log("Erreur retournée par init lib STS : " & Trim(Str$(i1)))
            Fisisv32.TrapSSVError(i1, -1, "")
        End If
        ' Error handling returns to the default, so later failures raise to the caller instead of
        ' reaching the DLL-loading message.
        On Error GoTo 0

        ' This is only an initial value: the reader firmware checks below may set
        ' lecteurunquarante again.
        If GetPrivateProfileint("general", "paslect", 0, structures_publiques_librairie.tcecini) = 0 Then lecteurunquarante = True

        Dim ban As Boolean
        Dim vV, vW As Integer

        'fixe la taille du buffer de réception
        Const buffersize As Integer = 32000

        'buffer de réception du lecteur SV
        Dim sbuffer As New VB6.FixedLengthString(buffersize)

        interface_librairie.afficherMessageAttente("Lecture configuration du lecteur SV")
        Application.DoEvents()
        ' pasdelecteur False means a reader is expected, so full checks run; otherwise the Else
        ' branch below only reads the configuration blocks.
        If pasdelecteur = 0 Then
            Cursor.Current = Cursors.WaitCursor

            ' iconfig 0 means the configuration was read; &H800C is tolerated only when ban is
            ' set.
            iconfig = Fisisv32.FISISV_LireConfiguration()
            ban = False

            ' ban is set by general/autoriserErreurDoubleLecteur = 1 and makes the &H800C result
            ' acceptable in the tests below.
            If GetPrivateProfileint("general", "autoriserErreurDoubleLecteur", 0, structures_publiques_librairie.tcecini) = 1 Then ban = True

            If i1 = &HF004 And ban Then i1 = 0

            ' Any other error is logged, followed by a short pause and one retry; a second failure
            ' is only logged, and the branches below decide what to show.
            If (iconfig <> 0) And Not (iconfig = &H800C And ban) Then
                Log("Erreur retournée par lire configuration : " & Trim(Str(iconfig)))
                iconfig = 0
                i1 = 0
                ' About a thousand DoEvents passes act as a pause that keeps the window responsive
                ' while the reader settles.
                Do While i1 <= 1000
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                    i1 = i1 + 1
                Loop
                ' The retry's result replaces iconfig, so a success on the second try follows the
                ' normal path.
                iconfig = Fisisv32.FISISV_LireConfiguration()
                If iconfig <> 0 Then
                    Log("Erreur retournée par lire configuration 2eme essai : " & Trim(Str(iconfig)))
                End If
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Blocks are read only when the configuration call succeeded or returned the tolerated
            ' &H800C; the ElseIf branches handle the rest.
            If ((iconfig = 0) Or (iconfig = &H800C And ban)) Then
                sbuffer.Value = New String(" ", buffersize)
                ' The call fills the fixed-length buffer; block 0 is accepted only when it returns
                ' 60.
                i1 = Fisisv32.FISISV_RecupStruct(0, sbuffer.Value, buffersize)
                If i1 = 60 Then
                    ' Block 0 is parsed twice: SSVMASTER for the checks below and Configuration1
                    ' to keep.
                    SSVMASTER = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                    Configuration1 = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                    ' Fields 0, 1 and 2 hold the three component versions compared with minimums;
                    ' they stay 0 when block 0 cannot be read.
                    i2 = Val(SSVMASTER.Fields(0))
                    i3 = Val(SSVMASTER.Fields(1))
                    i4 = Val(SSVMASTER.Fields(2))
                    'recupération 2eme ssv
                    sbuffer.Value = New String(" ", buffersize)
                    ' Block 1 is read here for Configuration2; SSVMASTER then holds block 1, and
                    ' it is read again after the version checks.
                    i1 = Fisisv32.FISISV_RecupStruct(1, sbuffer.Value, buffersize)
                    If i1 = 61 Then
                        SSVMASTER = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                        Configuration2 = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                        mem80 = Val(SSVMASTER.Fields(6))
                    End If
                    ' The DLL version ii chooses the table of minimums: from 33320 the program
                    ' must be at least major 2; from 32300 the minimums depend on program minor
                    ' version; from 32270 and below fixed lower minimums apply.
                    If ii >= 33320 Then
                        ' Major below 2 with a DLL at or above 33320 is refused outright in the
                        ' Else branch.
                        If (My.Application.Info.Version.Major >= 2) And (My.Application.Info.Version.Minor >= 0) Then
                            vV = 711
                            vW = 343
                            ' A zero in the second or third version counts as absent and passes;
                            ' example i2 = 720, i3 = 0, i4 = 330 passes, while i2 = 700 is refused
                            ' whatever the others are.
                            If (i2 < vV) Or (i3 < vW And i3 <> 0) Or (i4 < 325 And i4 <> 0) Then
                                Cursor.Current = Cursors.Default
                                MsgBox("Votre machine ne contient pas la bonne version du Socle Technique de Référence Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & ":" & vV & " / " & Str(i3) & ":" & vW & " / " & Str(i4) & ":325)", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        Else
                            Cursor.Current = Cursors.Default
                            MsgBox("Votre machine ne contient pas la bonne version du Socle Technique de Référence Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                            Fisisv32.LibererResourcesAvantFermeture()
                            Return False
                        End If
                    ElseIf ii >= 32300 Then
                        ' Major and minor are compared as numbers, so 1.10 is minor 10, not 1.1.
                        If My.Application.Info.Version.Major = 1 And (My.Application.Info.Version.Minor = 9 Or My.Application.Info.Version.Minor = 10) Then
                            If (i2 < 430 Or i3 < 320 Or i4 < 310) Then
                                Cursor.Current = Cursors.Default
                                MsgBox("Votre machine ne contient pas la bonne version du Socle Technique de Référence Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        ElseIf My.Application.Info.Version.Major = 1 And My.Application.Info.Version.Minor = 8 Then
                            If (i2 < 407 Or i3 < 320 Or i4 < 310) Then
                                MsgBox("Votre machine ne contient pas la bonne version du Socle Technique de Référence Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        Else
                            If (i2 < 318 Or i3 < 310 Or i4 < 310) Then
                                MsgBox("Votre machine ne contient pas la bonne version du Socle Technique de Référence Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        End If
                    ElseIf ii >= 32270 Then
                        ' Here zero versions are not excused: any of the three below its minimum
                        ' refuses startup.
                        If (i2 < 211 Or i3 < 204 Or i4 < 202) Then
                            Cursor.Current = Cursors.Default
                            MsgBox("Votre machine ne contient pas la bonne version des API Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                            Fisisv32.LibererResourcesAvantFermeture()
                            Return False
                        End If
                        If Val(SSVMASTER.Fields(4)) = 1 Then
                        End If
                    Else
                        ' DLLs below 32270 get the lowest set of minimums.
                        If (i2 < 120 Or i3 < 145 Or i4 < 144) Then
                            Cursor.Current = Cursors.Default
                            MsgBox("Votre machine ne contient pas la bonne version des API Sesam-Vitale. Vous devez réinstaller TransCAM." & Chr(13) + Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                            Fisisv32.LibererResourcesAvantFermeture()
                            Return False
                        End If
                    End If
                End If
                ' Block 1 is read again for the reader firmware checks; without a 61 answer no
                ' firmware check is made and startup continues.
                sbuffer.Value = New String(" ", buffersize)
                i1 = Fisisv32.FISISV_RecupStruct(1, sbuffer.Value, buffersize)
                If i1 = 61 Then
                    SSVMASTER = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                    mem80 = Val(SSVMASTER.Fields(6))
                    ' Field 5 names the reader type and field 6 its firmware version; DLLs below
                    ' 32300 skip this check entirely.
                    If ii >= 33300 Then
                        ' A reader whose type starts with TELEMISE takes its version from field 10
                        ' instead of field 6 and is never refused; the version only sets
                        ' lecteurunquarante.
                        If UCase(Microsoft.VisualBasic.Left(SSVMASTER.Fields(5), 8)) = "TELEMISE" Then
                            mem80 = Val(SSVMASTER.Fields(10))
                            If mem80 > 299 Then
                                lecteurunquarante = True
                            Else
                                lecteurunquarante = False
                            End If
                        ElseIf UCase(Microsoft.VisualBasic.Left(SSVMASTER.Fields(5), 3)) <> "TLA" Then
                            ' Other non-TLA readers need more than 299: example 310 passes with
                            ' lecteurunquarante True, 250 is refused.
                            If mem80 > 299 Then
                                lecteurunquarante = True
                            Else
                                lecteurunquarante = False
                                MsgBox("Votre lecteur ne contient pas la bonne version du logiciel lecteur. Vous devez exécuter l'assistant d'installation TransCAM ou mettre à jour manuellement votre lecteur.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        Else
                            ' TLA readers need at least 200 with these DLLs; example 200 passes.
                            If mem80 >= 200 Then
                                lecteurunquarante = True
                            Else
                                lecteurunquarante = False
                                MsgBox("Votre lecteur ne contient pas la bonne version du logiciel lecteur. Vous devez exécuter l'assistant d'installation TransCAM ou mettre à jour manuellement votre lecteur.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                Fisisv32.LibererResourcesAvantFermeture()
                                Return False
                            End If
                        End If
                    ElseIf ii >= 32300 Then
                        ' With DLLs from 32300 to 33299 the rules are looser: a non-TLA reader
                        ' from 200 to 299 is accepted with lecteurunquarante False, and only below
                        ' 200 is it refused.
                        If UCase(Microsoft.VisualBasic.Left(SSVMASTER.Fields(5), 3)) <> "TLA" Then
                            If mem80 > 299 Then
                                lecteurunquarante = True
                            Else
                                lecteurunquarante = False
                                ' Example: firmware 250 is accepted here but marks
                                ' lecteurunquarante False; 150 is refused.
                                If mem80 < 200 Then
                                    MsgBox("Votre lecteur ne contient pas la bonne version du logiciel lecteur. Vous devez exécuter l'assistant d'installation TransCAM ou mettre à jour manuellement votre lecteur.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                    Fisisv32.LibererResourcesAvantFermeture()
                                    Return False
                                End If
                            End If
                        Else
                            If mem80 >= 200 Then
                                lecteurunquarante = True
                            Else
                                lecteurunquarante = False
                                ' TLA readers from 111 to 199 are accepted with lecteurunquarante
                                ' False; only below 111 is startup refused.
                                If mem80 < 111 Then
                                    MsgBox("Votre lecteur ne contient pas la bonne version du logiciel lecteur. Vous devez exécuter l'assistant d'installation TransCAM ou mettre à jour manuellement votre lecteur.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                                    Fisisv32.LibererResourcesAvantFermeture()
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf iconfig = 36863 Then ' erreur acces galss
                Cursor.Current = Cursors.Default
                MsgBox("Fonctionnalites du galss inaccessibles" & Chr(13) & Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
            ElseIf iconfig = &H800C And Trim(Str(i2)) = "0" And Trim(Str(i3)) = "0" And Trim(Str(i4)) = "0" Then
                Cursor.Current = Cursors.Default
                MsgBox("Pas de réponse du lecteur : " & Str(iconfig) & Chr(13) & Chr(10) & "Vous devez vérifier le lecteur de carte et son branchement" & Chr(13) & Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                '26/12/2008 : terminer les process Galss qui peuvent rester rémanents
                ' lors de la résolution définitive, ces lignes pourront être supprimées
                KillProcess("Galsvw32", "", "")
                ' Both the 32-bit and 64-bit process names are killed; KillProcess ignores names
                ' that are not running.
                KillProcess("Galsvw64", "", "")
                ' The pause gives the killed processes time to go before startup continues; this
                ' branch does not return False.
                i1 = 0
                Do While i1 <= 1000
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                    i1 = i1 + 1
                Loop

            ElseIf iconfig = &H200 And Trim(Str(i2)) = "0" And Trim(Str(i3)) = "0" And Trim(Str(i4)) = "0" Then
                'FISIERR_PROTOCOLE
                MsgBox("Erreur de protocole pendant un échange avec le lecteur : " & Str(iconfig) & Chr(13) & Chr(10) & "Vous devez relancer TransCAM" & Chr(13) & Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
                ' The processes are killed before and after the pause, then startup is refused,
                ' since this code ends with Return False.
                KillProcess("Galsvw32", "", "")
                KillProcess("Galsvw64", "", "")
                i1 = 0
                Do While i1 <= 1000
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                    i1 = i1 + 1
                Loop
                ' A second kill catches any process that started again during the pause.
                KillProcess("Galsvw32", "", "")
                KillProcess("Galsvw64", "", "")
                Fisisv32.LibererResourcesAvantFermeture()
                Return False
            Else
                ' Two messages for any other code, then startup continues without reader checks.
                MsgBox("Erreur acces galss : " & Str(iconfig))
                MsgBox("Votre machine ne contient pas la bonne version des API Sesam-Vitale ou votre lecteur n'est pas installé." & Chr(13) & Chr(10) & "Vous devez vérifier le lecteur ou réinstaller TransCAM." & Chr(13) & Chr(10) & "TransCAM V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & Str(i2) & " / " & Str(i3) & " / " & Str(i4) & ")", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
            End If


        Else
            ' Without a reader the blocks are still read, if available, so Configuration1 and
            ' Configuration2 are filled, but no version or firmware rule applies.
            Cursor.Current = Cursors.WaitCursor
            iconfig = Fisisv32.FISISV_LireConfiguration()
            If iconfig = 0 Then
                sbuffer.Value = New String(" ", buffersize)
                i1 = Fisisv32.FISISV_RecupStruct(0, sbuffer.Value, buffersize)
                If i1 = 60 Then
                    Configuration1 = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                    sbuffer.Value = New String(" ", buffersize)
                    i1 = Fisisv32.FISISV_RecupStruct(1, sbuffer.Value, buffersize)
                    If i1 = 61 Then
                        Configuration2 = InterfaceSSV.SSVBuffer2Bloc(sbuffer.Value)
                    End If
                End If
            End If
        End If

        ' Reached only when the checks passed or were tolerated; it guarantees the debug display
        ' keys exist in fisisv32.ini.
        CreationLignesAffichageFISISV32INI()
        Return True

' Reached only from errors raised before On Error GoTo 0; both cases release the DLL's resources
' and stop startup.
erreur_chargement_fisisv32_dll:
        ' Error 53 is the runtime's file-not-found, raised when the DLL cannot be loaded; anything
        ' else goes to the general erreur handler.
        Select Case Err.Number
            Case 53
                MsgBox("Le fichier FISISV32.DLL nécessaire au fonctionnement de TransCAM n'a pas pu être chargé." & Chr(13) & Chr(10) & "Les causes possibles sont les suivantes :" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "1) Le fichier FISISV32.DLL n'existe sur votre système : réinstallez TransCAM en mise à jour pour corriger le problème." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "2) Une bibliothèque nécessaire au fonctionnement de FISISV32.DLL n'existe pas sur votre système ou n'est pas de la bonne version : " & "exécutez le programme FISISV32.exe par la commande Démarrer/Exécuter/FISISV32.EXE pour obtenir plus d'informations sur le problème rencontré." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Fin de l'exécution de TransCAM", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "TransCAM")
            Case Else
                erreur("Erreur dans la fonction VerificationSysteme")
        End Select

        ' Resources are released on every error path, so the caller only has to stop.
        Fisisv32.LibererResourcesAvantFermeture()
        Return False

    End Function

    ''' <summary>
    ''' Reads tcecini and the other ini files into globals, fixes the reader resource names, runs
    ''' VerificationSysteme, opens the databases and asks the CPS PIN. Returns False when the system
    ''' check fails, a database does not open or the date format does not work; most other settings
    ''' fall back to defaults.
    ''' </summary>
    Public Function charger_donnees_initiales() As Boolean

        Dim rs1 As DAO.Recordset
        Dim strreq As String
        Dim bidon As String
        Dim chaine As String
        Dim lon As Integer
        Dim i1 As Integer


        ' The whole command line is taken as the ini name; without arguments tcsoin.ini is used,
        ' found in the Windows directory since it has no path.
        If Command() = "" Then
            tcecini = "tcsoin.ini"
        Else
            tcecini = Command()
        End If

        'temps d'attente avant long apres lecteur
        tempsattentelongapreslecteur = GetPrivateProfileint("Options", "tempsattentelongapreslecteur", 0, tcecini)

        chaine = Space(255)
        ' The default is copied when the key is missing, so lon is 0 only when the key is present
        ' but empty; sesamini then keeps its previous value.
        lon = GetPrivateProfileString("Options", "sesamini", "sesam.ini", chaine, 255, "c:\windows\fisisv32.ini")
        ' The empty Then branch leaves sesamini untouched.
        If lon = 0 Then
        Else
            sesamini = Microsoft.VisualBasic.Left(chaine, lon)
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("Options", "sesamini2", "sesam.ini", chaine, 255, "c:\windows\fisisv32.ini")
        If lon = 0 Then 'pb pas de sesam.ini dans le dossier de windows
        Else
            sesamini2 = Microsoft.VisualBasic.Left(chaine, lon)
        End If

        ' extraction repertoire des dll dans fisisv32.ini
        chaine = Space(255)
        ' repdll has no default: a missing or empty key shows a message, but startup continues.
        lon = GetPrivateProfileString("Options", "repdll", "", chaine, 255, "c:\windows\fisisv32.ini")
        Log("repdll=" & Microsoft.VisualBasic.Left(chaine, lon))
        ' The value is logged before the test, so an empty repdll leaves "repdll=" in the log.
        If lon = 0 Then
            Cursor.Current = Cursors.Default
            MsgBox("Le repdll manque dans fisisv32.ini (vérifier dans Windows et Virtualstore)")
        End If

        ' extraction log_sv dans galss
        chaine = Space(255)
        '        3eme cadre
        lon = GetPrivateProfileString("CANAL1.PAD1.LAD3", "NomLAD", "", chaine, 255, "c:\windows\galss.ini")
        ' Only a value equal to Log_SV when case is ignored, but with other case, is reported;
        ' other names are left alone.
        If lon <> 0 Then
            ' Example: LOG_SV gets the message, Log_SV and Other do not.
            If UCase(Microsoft.VisualBasic.Left(chaine, lon)) = "LOG_SV" Then
                If Not Microsoft.VisualBasic.Left(chaine, lon) = "Log_SV" Then
                    Cursor.Current = Cursors.Default
                    MsgBox("Vous devez effectuer la correction NomLAD=Log_SV dans galss.ini")
                End If
            End If
        End If
        ' REM=CAR POUR DEVELOPPEMENT LANCE SOUS NT ENCORE
        lon = GetPrivateProfileString("CANAL1.PAD1.LAD3", "NomLAD", "", chaine, 255, "c:\winnt\galss.ini")
        ' Same test on the winnt galss.ini, but here the value is corrected in the file instead of
        ' only reported.
        If lon <> 0 Then
            If UCase(Microsoft.VisualBasic.Left(chaine, lon)) = "LOG_SV" Then
                If Not Microsoft.VisualBasic.Left(chaine, lon) = "Log_SV" Then
                    ' Writes the exact Log_SV spelling back into the winnt galss.ini, then tells
                    ' the user.
                    i1 = WritePrivateProfileString("CANAL1.PAD1.LAD3", "NomLAD", "Log_SV", "c:\winnt\galss.ini")
                    Cursor.Current = Cursors.Default
                    MsgBox("Correction LAD LOG_SV dans galss.ini")
                End If
            End If
        End If

        ' Loaded before the reader names are read, ahead of the card counter read below.
        vbcartevitale.chargerconstcommelirevitale()

        ' The default CPS is copied when the key is missing, so i1 = 0 only for an empty key,
        ' which also gives CPS.
        i1 = GetPrivateProfileString("general", "rescps", "CPS", chaine, 250, tcecini)
        If i1 = 0 Then
            G_resCPS = "CPS"
        Else
            G_resCPS = Microsoft.VisualBasic.Left(chaine, i1)
        End If

        i1 = GetPrivateProfileString("general", "resvitale", "Log_SV", chaine, 250, tcecini)
        If i1 = 0 Then
            G_resVitale = "Log_SV"
        Else
            G_resVitale = Microsoft.VisualBasic.Left(chaine, i1)
        End If
        ' The teleservices read the cards in the same readers (their CPS PIN and signature session).
        Teleservices.ServiceCommon.G_resCPS = G_resCPS
        Teleservices.ServiceCommon.G_resVitale = G_resVitale


        ' G_resVitale must already be set: the Vitale card counter and its presence and voltage
        ' states are read from that reader.
        If GetPrivateProfileint("general", "teleservices", 0, tcecini) = 1 Then
            'récupérer la valeur du compteur de la carte Vitale s'il existe
            bidon = "LireCompteurCarte"
            Log(bidon)
            ' The return code is not checked; CVcompteur, CVetatpresence and CVetattension hold
            ' whatever the call leaves.
            i1 = LireCompteurCarte(G_resVitale, 2, CVcompteur, CVetatpresence, CVetattension)
        End If

        ' Passing G_resCPS as the default makes the second reader fall back to the first when
        ' rescps2 is absent.
        i1 = GetPrivateProfileString("general", "rescps2", G_resCPS, chaine, 250, tcecini)
        If i1 = 0 Then
            G_resCPS2 = G_resCPS
        Else
            G_resCPS2 = Microsoft.VisualBasic.Left(chaine, i1)
        End If

        ' frfeuro starts at -1 and is then set from general/frfeuro: 0 when that key is nonzero,
        ' -1 otherwise.
        chgconvc()
        frfeuro = -1

        ' devisetarif comes from general/devisetarif but is forced to 1 below when
        ' options/devisetrans is 2, its default.
        declare32.devisetarif = GetPrivateProfileint("general", "devisetarif", 0, tcecini)
        ' Example: frfeuro = 1 in the ini gives frfeuro 0 here, unless devisetrans = 2 resets it
        ' to -1.
        If GetPrivateProfileint("general", "frfeuro", 0, tcecini) = 0 Then
            frfeuro = -1
        Else
            frfeuro = 0
        End If

        ' A missing devisetrans reads as 2, so by default devisetarif becomes 1 and posteuro
        ' becomes "e".
        If GetPrivateProfileint("options", "devisetrans", 2, tcecini) = 2 Then
            '26/10/2012 deviseacquisfrancasymetrique supprimé
            declare32.devisetarif = 1
            frfeuro = -1
        End If

        ' posteuro is appended to the table name in every prixprest query, so devisetarif 1 sends
        ' the tariff lookups to prixpreste.
        If declare32.devisetarif = 1 Then
            posteuro = "e"
        Else
            posteuro = ""
        End If

        ' Fixed values here, not read from the ini.
        ractable = "brouillon"
        timercourtcps = 3000
        timerlongcps = 50000
        timercourtvit = 5000
        timerlongvit = 50000

        bidon = Space(255)
        ' paslect is read as text and only the exact value 1 disables the reader;
        ' VerificationSysteme reads the same key as a number to set lecteurunquarante.
        lon = GetPrivateProfileString("general", "paslect", "0", bidon, 250, tcecini)
        ' Example: paslect=1 sets pasdelecteur, while paslect=2 or yes leaves a reader expected.
        If Microsoft.VisualBasic.UCase(Microsoft.VisualBasic.Left(bidon, lon)) = "1" Then
            pasdelecteur = True
        Else
            pasdelecteur = False
        End If

        modeTLA = False
        ' Any nonzero integer enables TLA mode.
        If GetPrivateProfileint("general", "TLA", 0, tcecini) Then
            modeTLA = True
        End If
        Cursor.Current = Cursors.WaitCursor

        interface_librairie.afficherMessageAttente("Vérifications système")
        Application.DoEvents()

        ' VerificationSysteme reads pasdelecteur, so it must run after pasdelecteur is set; its
        ' failure stops startup before any database is opened.
        If Not VerificationSysteme() Then Return False

        ' Integer flags with defaults: draft handling off and CMU handling on when the keys are
        ' absent.
        gestionbrouillon = GetPrivateProfileint("general", "gestionbrouillon", 0, tcecini)

        ' gestionCMU defaults to 1, so CMU handling is on unless the ini sets it to 0.
        gestionCMU = GetPrivateProfileint("general", "gestionCMU", 1, tcecini)

        declare32.gestiontopm = True


        If GetPrivateProfileint("general", "TestCNDA", 0, tcecini) = 1 Then
            declare32.testCNDA = True
        Else
            declare32.testCNDA = False
        End If

        chaine = Space(255)
        ' The default is transcam.ini; the Else covers only a key that is present but empty.
        lon = GetPrivateProfileString("general", "transcamini", "transcam.ini", chaine, 250, tcecini)
        If lon > 0 Then
            fisisoinini = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            fisisoinini = "transcam.ini"
        End If

        chaine = Space(255)
        ' No default: an absent or empty key gives the fixed path in the Else.
        lon = GetPrivateProfileString("general", "basebrouillon", "", chaine, 250, tcecini)
        If lon > 0 Then
            baseBrouillon = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            ' Drafts, invoicing and sending default to the same database file; only medicines and
            ' detail have their own.
            baseBrouillon = "c:\Transcam\bd\sesam32.mdb"
        End If
        chaine = Space(255)
        lon = GetPrivateProfileString("general", "basemedic", "", chaine, 250, tcecini)
        If lon > 0 Then
            baseMedic = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            baseMedic = "c:\transcam\bd\medic.mdb"
        End If
        chaine = Space(255)
        lon = GetPrivateProfileString("general", "basedetail", "", chaine, 250, tcecini)
        If lon > 0 Then
            baseTnb = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            baseTnb = "c:\transcam\bd\detail.mdb"
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("general", "basefactu", "", chaine, 250, tcecini)
        If lon > 0 Then
            baseFactu = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            baseFactu = "c:\transcam\bd\sesam32.mdb"
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("general", "baseenvoi", "", chaine, 250, tcecini)
        If lon > 0 Then
            baseEnvoi = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            baseEnvoi = "c:\transcam\bd\sesam32.mdb"
        End If

        chaine = Space(255)
        ' The default is copied when the key is missing, so the Else is reached only for an empty
        ' key and gives the same number.
        lon = GetPrivateProfileString("general", "contratcmu", "99999997", chaine, 250, tcecini)
        If lon > 0 Then
            NO_CONTRAT_CMU = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            NO_CONTRAT_CMU = "99999997" ' contrat de l'exemple Sesam Vitale 3.1 (Assurance Maladie)
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("general", "contratcmubis", "88888888", chaine, 250, tcecini)
        If lon > 0 Then
            NO_CONTRAT_CMU_BIS = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            NO_CONTRAT_CMU_BIS = "88888888" ' contrat de l'exemple Sesam Vitale 3.1 (Assurance Maladie)
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("general", "contratcmuter", "55555551", chaine, 250, tcecini)
        If lon > 0 Then
            NO_CONTRAT_CMU_TER = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            NO_CONTRAT_CMU_TER = "55555551" ' contrat de l'exemple Sesam Vitale 3.1 (Assurance Maladie)
        End If

        chaine = Space(255)
        lon = GetPrivateProfileString("general", "contratAME", "75500017", chaine, 250, tcecini)
        If lon > 0 Then
            NO_CONTRAT_AME = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            NO_CONTRAT_AME = "75500017"
        End If

        ' Unlike the contracts above, getjcprivateprofilestring returns an empty string for a key
        ' present but empty instead of the default.
        NO_CONTRAT_ACS_A = getjcprivateprofilestring("general", "contratacsa", "11111119", 250, tcecini)
        NO_CONTRAT_ACS_B = getjcprivateprofilestring("general", "contratacsb", "22222228", 250, tcecini)
        NO_CONTRAT_ACS_C = getjcprivateprofilestring("general", "contratacsc", "33333337", 250, tcecini)


        ' The test ignores case and matches the file name anywhere in the path of the sending or
        ' invoicing database.
        If InStr(UCase(baseEnvoi), "SESAM32RF.MDB") <> 0 Or InStr(UCase(baseFactu), "SESAM32RF.MDB") <> 0 Then
            MsgBox("ATTENTION : vous utilisez une base de référence !! Soyez prudent !!", MsgBoxStyle.Information)
        End If


        If DAODBEngine_definst.Properties.Count Then
        Else
        End If

        Cursor.Current = Cursors.WaitCursor



        ' All three databases are opened before any is checked; a failure leaves the matching
        ' global as Nothing.
        open_bddration()
        open_base_brouillon()
        open_base_envoi()
        ' Or evaluates all three tests, and any database missing stops startup after releasing the
        ' DLL's resources.
        If bdd Is Nothing Or base_brouillon Is Nothing Or base_envoi Is Nothing Then
            MsgBox("Lancement de TransCAM impossible")
            Fisisv32.LibererResourcesAvantFermeture()
            Return False
        End If


        Cursor.Current = Cursors.WaitCursor

        ' A single null character marks that no PIN has been entered yet.
        codepin = Chr(0)

        encoursagrement = GetPrivateProfileint("general", "encoursagrement", 0, tcecini)

        'MODIFICATION TRANSMISSION
        iprotocole = GetPrivateProfileint("ParamEnv", "protocole", 1, tcecini)
        ' Called after iprotocole is read, since the send parameters depend on it.
        majParamsEnvoi()

        suffixe_compression = ""
        ' Any nonzero compression value adds the /Z suffix; 0 leaves it empty.
        icompression = GetPrivateProfileint("ParamEnv", "compression", 0, tcecini)
        If icompression Then
            suffixe_compression = "/Z"
        End If

        chaine = Space(255)
        ' Default 580 when absent; empty when the key is present but empty.
        lon = GetPrivateProfileString("general", "normeretour", "580", chaine, 250, tcecini)
        If lon > 0 Then
            psnormeretour = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            psnormeretour = ""
        End If

        ' The waiting message is hidden before the PIN dialog below.
        interface_librairie.montrerMessageAttente(False)

        ' codepinlecteur = 1 means no PIN is asked at startup.
        codepinlecteur = GetPrivateProfileint("general", "codepinlecteur", 0, tcecini)
        ' charger le code pin
        If codepinlecteur <> 1 And Not pasdelecteur Then
            ' A PIN that the card refuses is asked again, until the card takes it or the holder cancels.
            Do
                ' The loop only ends when lectureOK or annuleCPS becomes true; nothing in this
                ' method resets them, so the prompt must set one of them.
                interface_librairie.demanderCodePinDemarrage()
            Loop Until lectureOK Or annuleCPS
        ElseIf pasdelecteur = 0 Then 'pas de code demandé et lecteur présent
            ' With no PIN asked and a reader present, the CPS is taken as present; without a
            ' reader neither branch runs and cpspresente is left unchanged.
            cpspresente = True
        End If
        chaine = Space(255)
        lon = GetPrivateProfileString("general", "sigleeuro", "", chaine, 250, tcecini)
        If lon > 0 Then
            sigleeuro = Microsoft.VisualBasic.Left(chaine, lon)
        Else
            sigleeuro = "E"
        End If

        ' Values below 2, including 0 from a bad key, are raised to 2.
        iNbMaxTransLot = GetPrivateProfileint("ParamEnv", "nbmaxtranslot", 2, tcecini)
        If iNbMaxTransLot < 2 Then
            iNbMaxTransLot = 2
        End If

        ' Only exactly 1 selects the payment terminal link; any other value gives 0.
        If GetPrivateProfileint("general", "lienascomcb", 0, tcecini) = 1 Then
            iModeCB = 1
        Else
            iModeCB = 0
        End If

        ' A nonzero debug key replaces the database setting with a typed answer; otherwise the
        ' CENTREDESANTE parameter in bdd is used.
        If GetPrivateProfileint("FORCAGE_DEBUG", "forcage_cs", 0, tcecini) Then
            modecentredesante = InputBox("Mode centre de santé (0/1) [0] :", , "0")
        Else
            ' recuperer mode centre de sante dans la table parmq
            If interface_entree_generale_librairie.LireParametre(bdd, "CENTREDESANTE", "") = "1" Then modecentredesante = True
        End If

        chaine = Space(255)
        ' Default rss.fr; lon is used without a test, so an empty key gives an empty domain.
        lon = GetPrivateProfileString("general", "domainedefaut", "rss.fr", chaine, 250, tcecini)
        domainedefaut = Microsoft.VisualBasic.Left(chaine, lon)

        ' forcer l'utilisation de $localcam lorsqu'on a un $ccam dans fisiccam.ini
        chaine = Space(255)
        ' Only when forcefisiccam is nonzero and fisiccam.ini already has a baseccam is that value
        ' overwritten with baseccam from tcecini.
        If GetPrivateProfileint("general", "forcefisiccam", 0, tcecini) Then


            chaine = Space(255)
            ' An empty or absent baseccam in fisiccam.ini leaves the file untouched.
            lon = GetPrivateProfileString("general", "baseccam", "", chaine, 250, "fisiccam.ini")
            If lon > 0 Then

                chaine = Space(255)
                ' The tcecini value must also be non-empty, otherwise nothing is written.
                lon = GetPrivateProfileString("general", "baseccam", "", chaine, 250, tcecini)
                If lon > 0 Then
                    lon = WritePrivateProfileString("general", "baseccam", Microsoft.VisualBasic.Left(chaine, lon), "fisiccam.ini")
                End If
            End If
        End If
        ' The last check: formatting today's date in day/month/year must not raise, or startup is
        ' refused with a message.
        On Error GoTo Erreur_format_date_systeme
        ' The result is discarded; only whether the conversion raises matters.
        VB6.Format(DateValue(Now), "dd/mm/yyyy")
        Return True

Erreur_format_date_systeme:

        Cursor.Current = Cursors.Default
        MsgBox("Attention le format de date/heure est incompatible avec TransCAM." & Chr(13) + Chr(10) & "Corrigez votre systeme")
        Return False

    End Function

    '*******************************************************
    '  Transforme un soi-disant string en nombre
    '  ie on verifie avant affectation que le type
    '  convient, le programme lance une erreur sinon
    '  en general pas, ie on arrete, pas de debug
    Public Function Text2Currency(ByRef p As String) As System.Decimal
        ' p is ByRef, so the caller's string is trimmed as well.
        p = Trim(p)
        ' An empty or blank string gives 0 instead of a conversion error.
        If Len(p) = 0 Then
            Return 0
        End If
        ' One trailing non-digit, such as a currency sign, is dropped: "150F" gives 150. Only one
        ' character is removed, so "12 EU" still reaches CDec with text left and raises.
        If Not IsNumeric(Microsoft.VisualBasic.Right(p, 1)) Then
            Return CDec(Microsoft.VisualBasic.Left(p, Len(p) - 1))
        End If
        ' CDec follows the current culture's decimal separator, and any non-numeric text raises an
        ' error that this method does not catch.
        Return CDec(p)
    End Function

    ''' <summary>
    ''' Brings an already-open window whose caption contains vnameapp back on screen, or launches
    ''' vpathexe when none is found. For exetype 1 the current drive and folder are moved to the
    ''' program's folder for the launch, and then to the root. Errors show a message and resume at
    ''' the next line.
    ''' </summary>
    Public Sub shellactivate(ByRef vpathexe As String, ByRef vnameapp As String, _
                                 ByRef exetype As Short, ByRef vstate As Short)
        Dim kk As Integer, hwnd As Integer, insiv As Integer
        Dim iclass1 As String, iname1 As String
        Dim indexi As Integer
        Dim classi As String, namei As String, proci As Integer

        '19/04/00 : utiliser gestion centrale erreur
        On Error GoTo ERREUR_PROGRAMME

        '     insertion 24/08/2004 shell qui annule si pas d'app
        iclass1 = ""
        iname1 = ""

        ' An empty path returns at once, before the task list is built.
        If vpathexe = "" Then Exit Sub

        classi = ""

        ' rechercher les applications ouvertes pour retrouver le numero de processus
        indexi = fu32_TaskList()

        ' Walks the task list from 1 up to the count fu32_TaskList returned, keeping the first
        ' window whose caption contains vnameapp.
        For iTache = 1 To indexi

            ' Windows whose class contains tooltips are skipped, since their caption can also
            ' contain the application name.
            If InStr(fu32_TabTaskList(iTache).pAppCaption, vnameapp) <> 0 And _
                    InStr(fu32_TabTaskList(iTache).pAppClass, "tooltips") = 0 Then
                ' si application déjà ouverte la reactiver
                classi = Trim(fu32_TabTaskList(iTache).pAppClass)
                namei = Trim(fu32_TabTaskList(iTache).pAppCaption)

                Exit For

            End If
        Next iTache

        ' An empty classi means no matching window, so the program is launched below.
        If classi = "" Then

        Else
            ' The window is found again by class and caption, so two windows sharing both resolve
            ' to the first one found.
            hwnd = FindWindow(classi, namei)
            ' Hiding then showing the window before applying vstate brings it back even when it
            ' was minimised or hidden.
            insiv = ShowWindow(hwnd, 0) ' cacher
            insiv = ShowWindow(hwnd, 5) ' montrer (faire bugguer XP)
            insiv = ShowWindow(hwnd, vstate) ' montrer
            Exit Sub
        End If


        ' With exetype 1 the working drive and folder become the program's own, for programs that
        ' read files relative to the current folder.
        If exetype = 1 Then
            ChDrivechrdir((vpathexe))
        End If

        ' vstate is the Shell window style; the returned process id is not used.
        indexi = Shell(vpathexe, vstate)

        ' After the launch the current folder goes back to the root of the current drive, not to
        ' the previous folder.
        If exetype = 1 Then
            ChDir("\")
        End If

        Exit Sub

' Any runtime error in this method shows the cancellation message with vnameapp.
ERREUR_PROGRAMME:
        MsgBox("Une erreur s'est produite." & Microsoft.VisualBasic.Chr(10) & Microsoft.VisualBasic.Chr(13) & "Chargement de" & vnameapp & " annulée.", MsgBoxStyle.Exclamation, "Attention")
        ' Resume Next goes back to the statement after the one that failed, so the method carries
        ' on from there.
        Resume Next
        Cursor.Current = Cursors.WaitCursor


        On Error GoTo ERREUR_PROGRAMME

        '21/03/2001 correction erreur execution, AppActivate si shell impossible
        AppActivate(vnameapp)

        Cursor.Current = Cursors.Default


    End Sub


    '****************************************************
    '  rendre un path executable
    '****************************************************
    Public Sub ChDrivechrdir(ByRef pathexe As String)

        ' Keeps the program path up to the first space, changes to its drive, then to the folder
        ' before its last backslash. pathexe is ByRef, so the caller's value is cut to that first
        ' word.
        Dim path As String
        Dim ip, ig, ndp As Integer

        path = ""

        pathexe = Trim(pathexe)

        ' Copying stops at the first space, so arguments are dropped: "c:\prog\app.exe -x" becomes
        ' "c:\prog\app.exe". A path that itself contains spaces is cut too.
        For ip = 1 To Len(pathexe)
            If Mid(pathexe, ip, 1) <> " " Then
                path = path & Mid(pathexe, ip, 1)
            Else
                Exit For
            End If
        Next ip
        pathexe = path

        ' changer d'unite
        '28/07/00 le chdrive crashe sur un pathexe en serveur WIN2K, comme d'ailleurs le chdir
        If Microsoft.VisualBasic.Left(pathexe, 2) <> "\\" Then
            ' Skipped for network paths starting with \\, which have no drive letter; ChDir below
            ' still runs.
            ChDrive(Microsoft.VisualBasic.Left(pathexe, 2))
        End If
        ' path starts as the whole string, so a name with no backslash is passed whole to ChDir.
        path = pathexe
        ' Scans from the end for the last backslash: for "c:\prog\app.exe" (15 characters) it is
        ' found at position 8 when ig = 7, and Left(pathexe, 15 - 1 - 7) gives "c:\prog".
        For ig = 0 To Len(pathexe)
            If Mid(pathexe, Len(pathexe) - ig, 1) = "\" Then
                path = Left(pathexe, Len(pathexe) - 1 - ig)
                Exit For
            End If
        Next ig
        ' Changes the working folder on the drive chosen above.
        ChDir(path)
        Exit Sub
ne_plus_arreter_programme_chdriveumpc: Resume Next
    End Sub

    ''' <summary>
    ''' Rearranges a "dd/mm/yyyy hh:nn" text by fixed positions into "yyyymmddhhnn", twelve
    ''' characters with no separators.
    ''' </summary>
    Public Function DateDBToDateSSV(ByRef pDateDB As String) As String
        Dim resultat As String

        ' Positions 7 to 10 give the year, 4 to 5 the month, 1 to 2 the day, 12 to 13 the hour and
        ' 15 to 16 the minutes; a shorter input, such as a date without time, just loses the
        ' missing parts.
        resultat = Mid(pDateDB, 7, 4) & Mid(pDateDB, 4, 2) & Mid(pDateDB, 1, 2) & Mid(pDateDB, 12, 2) & Mid(pDateDB, 15, 2)
        Return resultat
    End Function
    ''' <summary>
    ''' Turns Nothing into an empty string; any other value, including an empty one, is returned as
    ''' it is.
    ''' </summary>
    Public Function videsinothing(ByVal entree As String) As String
        Dim empty As String = ""
        If Not entree Is Nothing Then
            Return entree
        Else
            Return empty
        End If

    End Function

    '''' Transformer une chaine BDC en valeur numerique
    ' chaine passee en reference
    '**********************************************************************

    Public Function Bcd2Long(ByRef p As String) As Integer
        Dim i As Integer
        Dim ii As Short
        Dim code As Byte
        Dim pascii As String

        pascii = ""
        ' Each character's code is written as two hex digits, so every byte contributes two BCD
        ' digits.
        For ii = 1 To Len(p)
            code = Asc(Mid(p, ii, 1))
            ' A single hex digit gets a leading 0: the byte 5 becomes "05", which keeps the digit
            ' places aligned.
            If Len(Hex(code)) = 1 Then
                pascii = pascii & "0" & Hex(code)
            Else
                pascii = pascii & Hex(code)
            End If
        Next ii
        ' Example: the bytes 12h and 34h give "1234" and the number 1234. Val stops at the first
        ' non-digit, so a nibble above 9 cuts the number there.
        i = Val(pascii)
        Return i
    End Function
    '**********************************************************************
    '''' Taille d'un fichier donné son nom complet "p"

    Public Function TailleFichier(ByRef p As String) As Integer
        ' Opens the file by name and asks its size through the Win32 handle; any runtime error
        ' returns -1.
        Dim lpFileSize As Integer
        Dim ip2 As SECURITY_ATTRIBUTES
        Dim iDupliqueSessionTuteur As Integer

        '19/04/00 : utiliser gestion centrale erreur
        On Error GoTo ERREUR_PROGRAMME
        ' The handle is opened for reading an existing file with read sharing, so a file already
        ' open for reading elsewhere can still be measured.
        iDupliqueSessionTuteur = CreateFile(p, &H80000000, 1, ip2, 3, 128, 0)
        ' GetFileSize returns the low 32 bits of the size; the high part it writes into lpFileSize
        ' is not used.
        TailleFichier = GetFileSize(iDupliqueSessionTuteur, lpFileSize)
        CloseHandle(iDupliqueSessionTuteur)

        Exit Function


' Reached only when a runtime error is raised in this method; the result is then -1.
ERREUR_PROGRAMME:
        TailleFichier = -1
        Exit Function

    End Function

    '**********************************************************************
    '''' Effacer le fichier "p"
    Public Function DetruireFichier(ByRef p As String)

        ' Errors are ignored, so a missing or locked file is silently left in place.
        On Error Resume Next
        Kill(p)

    End Function

    '''' ShellSynchrone

    Public Function ShellSynchrone(ByRef pathname As String, ByRef windowsstyle As Integer) As Integer

        Dim taskid As Integer
        Dim cr As Integer
        Dim ir As Integer
        Dim prochandle As Integer


        ' Shell returns the process id of the launched program, which the loop below polls.
        taskid = Shell(pathname, windowsstyle)
        ' The loop ends when OpenProcess returns 0 for that id, which is taken as the program
        ' having ended.
        Do
            Application.DoEvents() ' Evite de figer totalement l'application
            ' Each successful handle is closed at once, so the polling does not build up open
            ' handles.
            prochandle = OpenProcess(0, 1, taskid)
            If (prochandle <> 0) Then cr = CloseHandle(prochandle)
        Loop Until prochandle = 0

        ' Returns the process id, not an exit code.
        ShellSynchrone = taskid

    End Function
    '**********************************************************************

    '''' Extraire la partie utile d'une chaine provenant d'un buffer C
    Public Function StringFromBuffer(ByRef Buffer As String) As String
        Dim iIndex As Integer

        ' Cuts at the first null character that C code leaves after the text: "abc" followed by
        ' nulls gives "abc"; a buffer with no null is returned whole.
        iIndex = InStr(Buffer, Chr(0))
        If (iIndex > 0) Then
            StringFromBuffer = Microsoft.VisualBasic.Left(Buffer, iIndex - 1)
        Else
            StringFromBuffer = Buffer
        End If

    End Function

    ''' <summary>
    ''' Each debug display key of fisisv32.ini [Options] is written as 0 only when it is absent or
    ''' empty; an existing value, even 1, is kept.
    ''' </summary>
    Public Sub CreationLignesAffichageFISISV32INI()
        Dim chaine As String

        '   Automatisation 02/09/2004 Pour affichage debug simplifie
        'il faut verifier si les lignes existent dans fisisv32.ini, sinon les créer

        chaine = Space(255)
        ' With an empty default the read returns 0 both for a missing key and for an empty value,
        ' and either case writes "0".
        If GetPrivateProfileString("Options", "AffichageBlocsSSV", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSSV", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageMessages", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageMessages", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsFSE", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsFSE", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsLot", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsLot", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsTLA", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsTLA", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTControleComplet", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTControleComplet", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTConsulterDonnee", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTConsulterDonnee", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTModifierDonnee", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTModifierDonnee", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTAnnulerModification", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTAnnulerModification", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTAppliquerRegle", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTAppliquerRegle", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSRTControlerDonnees", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSRTControlerDonnees", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSTSAssistance", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSTSAssistance", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsSTSTarification", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsSTSTarification", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "AffichageBlocsDebug", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "AffichageBlocsDebug", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "FichierSeul", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "FichierSeul", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "LogErreurSV", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "LogErreurSV", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "DumpAll", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "DumpAll", "0", "fisisv32.ini")

        chaine = Space(255)
        If GetPrivateProfileString("Options", "DumpLast", "", chaine, 255, "fisisv32.ini") = 0 Then _
            WritePrivateProfileString("Options", "DumpLast", "0", "fisisv32.ini")

    End Sub

    ''' <summary>
    ''' Crée et retourne un PARAM_DBGRID_ligne
    ''' </summary>
    ''' <remarks>à utiliser pour construire un tableau de paramètres envoyé à "dessinergridparam"</remarks>
    Public Function getParametre(ByVal parametre As PARAMETRES_GENERAUX) As PARAM_DBGRID_ligne
        ' Fills the grid row for one general parameter with its label, table name, default, type
        ' and length limits, then replaces the value with the one stored in the parameters table.
        Dim paramdbgrid1 As New PARAM_DBGRID_ligne

        ' Only the listed cases are filled; another enum value leaves the row's fields unset
        ' except the value and initial value set after the Select.
        Select Case parametre
            Case PARAMETRES_GENERAUX.PMSS
                paramdbgrid1.nom = "Plafond Mensuel de la Sécurité Sociale (en centimes d'€)"
                paramdbgrid1.NomDansTable = "PMSS"
                paramdbgrid1.valeurDefaut = "294600"
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 8
                paramdbgrid1.Obligatoire = True
            Case PARAMETRES_GENERAUX.TAUX_DA
                paramdbgrid1.nom = "Taux Conventionnel du DA (en millièmes)"
                paramdbgrid1.NomDansTable = "TAUX_DA"
                paramdbgrid1.valeurDefaut = "1750"
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 5
                paramdbgrid1.Obligatoire = True
            Case PARAMETRES_GENERAUX.TAUX_DM
                paramdbgrid1.nom = "Taux Conventionnel du DM (en millièmes)"
                paramdbgrid1.NomDansTable = "TAUX_DM"
                paramdbgrid1.valeurDefaut = "1500"
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 5
                paramdbgrid1.Obligatoire = True
            Case PARAMETRES_GENERAUX.VAL_CS
                paramdbgrid1.nom = "Valeur de la CS en métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_CS"
                ' The defaults of CS, MPC and MCS come from the tariff tables for the current
                ' practitioner's situation, with the literal as fallback; a CPS situation must
                ' therefore be selected before these three are built.
                paramdbgrid1.valeurDefaut = LireTarifStandard("CS", "2300")
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MPC
                paramdbgrid1.nom = "Valeur de la MPC en métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MPC"
                paramdbgrid1.valeurDefaut = LireTarifStandard("MPC", "200")
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MCS
                paramdbgrid1.nom = "Valeur de la MCS en métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MCS"
                paramdbgrid1.valeurDefaut = LireTarifStandard("MCS", "300")
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MCC
                paramdbgrid1.nom = "Valeur de la MCC en métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MCC"
                paramdbgrid1.valeurDefaut = "327"
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MPC_HM
                paramdbgrid1.nom = "Valeur de la MPC hors métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MPC_HM"
                paramdbgrid1.valeurDefaut = ""
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MCS_HM
                paramdbgrid1.nom = "Valeur de la MCS hors métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MCS_HM"
                paramdbgrid1.valeurDefaut = ""
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.VAL_MCC_HM
                paramdbgrid1.nom = "Valeur de la MCC hors métropole (en centimes d'€)"
                paramdbgrid1.NomDansTable = "VAL_MCC_HM"
                paramdbgrid1.valeurDefaut = ""
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 7
                paramdbgrid1.Obligatoire = False
            Case PARAMETRES_GENERAUX.ACTE_HP
                paramdbgrid1.nom = "Acte de référence pour le calcul du plafond hors parcours"
                paramdbgrid1.NomDansTable = "ACTE_HP"
                paramdbgrid1.valeurDefaut = "CS+MPC"
                paramdbgrid1.Type = "A"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 1
                paramdbgrid1.longueurmax = 15
                paramdbgrid1.Obligatoire = True
                paramdbgrid1.ForcerMajuscule = True
            Case PARAMETRES_GENERAUX.TAUX_UNCAM
                paramdbgrid1.nom = "Taux UNCAM pour le calcul du plafond hors parcours (en millièmes)"
                paramdbgrid1.NomDansTable = "TAUX_UNCAM"
                ' The integer 1000 is assigned to the default where the other cases use strings.
                paramdbgrid1.valeurDefaut = 1000
                paramdbgrid1.Type = "N"
                paramdbgrid1.modifiable = True
                paramdbgrid1.LongueurMin = 4
                paramdbgrid1.longueurmax = 6
                paramdbgrid1.Obligatoire = True
                paramdbgrid1.ForcerMajuscule = True

        End Select


        '21/05/2018 forcer la valeur avec celle de la table parmq
        paramdbgrid1.valeur = LireParametre(bdd, paramdbgrid1.NomDansTable, paramdbgrid1.valeurDefaut)
        ' The initial value keeps the loaded value next to valeur, which the grid may change
        ' later.
        paramdbgrid1.ValeurInitiale = paramdbgrid1.valeur
        Return paramdbgrid1
    End Function

    ''' <summary>
    ''' Writes the program name, folder, version and active ini into FISImaj.ini, then starts
    ''' FISImaj.exe from the program folder in download or check mode. Any error is ignored.
    ''' </summary>
    Public Sub Lancement_FISImaj()
        Dim i1 As Integer
        On Error Resume Next
        ' FISImaj.ini has no path, so the profile API writes it in the Windows directory.
        i1 = WritePrivateProfileString("arguments", "logiciel", "TransCAM", "FISImaj.ini")
        i1 = WritePrivateProfileString("arguments", "cheminlogiciel", Microsoft.VisualBasic.Trim(My.Application.Info.DirectoryPath), "FISImaj.ini")
        ' The version is zero-padded: major 2, minor 5, revision 123 gives "02.05.00123".
        Dim dversion As String = VB6.Format(My.Application.Info.Version.Major, "00") & "." & VB6.Format(My.Application.Info.Version.Minor, "00") & "." & VB6.Format(My.Application.Info.Version.Revision, "00000")
        i1 = WritePrivateProfileString("arguments", "version", dversion, "FISImaj.ini")
        i1 = WritePrivateProfileString("arguments", "fichierini", tcecini, "FISImaj.ini")
        ' Nothing is launched when FISImaj.exe is not in the program folder, but the arguments are
        ' still written.
        If Dir$(My.Application.Info.DirectoryPath & "\FISImaj.exe") <> "" Then
            ' Download takes precedence over Verif; with both keys 0 the arguments are written but
            ' nothing runs.
            If GetPrivateProfileint("FISImaj", "Download", 0, tcecini) Then
                Shell(My.Application.Info.DirectoryPath & "\FISImaj.exe -download", 2)
            Else
                If GetPrivateProfileint("FISImaj", "Verif", 0, tcecini) Then
                    Shell(My.Application.Info.DirectoryPath & "\FISImaj.exe -verif", 2)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the list of saved entries affected by a reference change and shows the majSaisies
    ''' dialog only when the list is not empty.
    ''' </summary>
    Public Sub verifierSaisiesEnregistrees(dateOldCCAM As Date)
        Dim saisiesModifiees As New majSaisies
        saisiesModifiees.dateOldCCAM = dateOldCCAM
        Dim listeSaisiesModifiees As Dictionary(Of Integer, String) = saisiesModifiees.getListeSaisiesModifiees
        ' The list is handed to the form only when it has entries, so an empty check shows
        ' nothing.
        If listeSaisiesModifiees.Count > 0 Then
            saisiesModifiees.listeSaisiesModifiees = listeSaisiesModifiees

            ' Modal: startup waits until the user closes the dialog.
            saisiesModifiees.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Applies a table_v2.srt left in the program folder to the SRT table folder, checks saved
    ''' entries after a reference change, and loads every orgadest CSV of high enough version into
    ''' the invoicing database. Runs before charger_donnees_initiales, so it sets tcecini and
    ''' baseFactu itself.
    ''' </summary>
    Public Sub miseajour_manuelle_autres_fichiers()

        '01092017 mise à jour manuelle de la CCAM, migration avec saisies enregistrées
        Dim miseajour_ccam_faite As Boolean = False
        Dim dresultatsesamini As String
        Dim dresultatchoa As String
        Dim e1 As Integer
        ' The work happens only when a new table_v2.srt has been placed in the program folder;
        ' that file is deleted afterwards whether or not it was copied.
        If Dir$(My.Application.Info.DirectoryPath & "\table_v2.srt") <> "" Then
            dresultatsesamini = Space(255)
            ' The SESAM ini path comes from fisisv32.ini; the default sesam.ini is used when the
            ' key is absent.
            e1 = GetPrivateProfileString("options", "sesamini", "sesam.ini", dresultatsesamini, 255, "fisisv32.ini")
            If e1 > 0 Then
                dresultatsesamini = Microsoft.VisualBasic.Left(dresultatsesamini, e1)
                dresultatchoa = Space(255)
                ' The SRT table folder has no default, so an empty value skips the copy.
                e1 = GetPrivateProfileString("SRT", "RepertoireTable", "", dresultatchoa, 255, dresultatsesamini)
                If e1 > 0 Then
                    dresultatchoa = Microsoft.VisualBasic.Left(dresultatchoa, e1)
                    ' The copy is made only when the target folder already has a table_v2.srt to
                    ' replace.
                    If Dir$(dresultatchoa & "\table_v2.srt") <> "" Then
                        ' Dates are compared as yyyymmdd strings, so text order matches date
                        ' order, and a file of the same day is copied as well.
                        If VB6.Format(FileDateTime(My.Application.Info.DirectoryPath & "\table_v2.srt"), "yyyymmdd") >= VB6.Format(FileDateTime(dresultatchoa & "\table_v2.srt"), "yyyymmdd") Then
                            Try
                                ' The old table's date is taken before it is replaced, so the
                                ' check below can compare entries against the previous reference.
                                Dim oldCCAMdate As Date = FileDateTime(dresultatchoa & "\table_v2.srt")
                                ' The current table is first kept as table_v2.srt.old, then
                                ' overwritten with the program folder's copy.
                                FileCopy(dresultatchoa & "\table_v2.srt", dresultatchoa & "\table_v2.srt.old")
                                FileCopy(My.Application.Info.DirectoryPath & "\table_v2.srt", dresultatchoa & "\table_v2.srt")
                                MsgBox("Mise a jour de la CCAM V2 par la version du : " & FileDateTime(My.Application.Info.DirectoryPath & "\table_v2.srt"))
                                miseajour_ccam_faite = True
                                ' Only a successful copy triggers the check of saved entries; a
                                ' copy error is reported and the check is skipped.
                                verifierSaisiesEnregistrees(oldCCAMdate)
                            Catch ex As Exception
                                MsgBox("Erreur " & ex.Message & " lors de la copie fichier : " & My.Application.Info.DirectoryPath & "\table_v2.srt")
                            End Try
                        End If
                    End If
                End If
            End If
            ' The program folder copy is always removed, so the update is tried once per file.
            Try
                Kill(My.Application.Info.DirectoryPath & "\table_v2.srt")
            Catch ex As Exception
                MsgBox("Erreur " & ex.Message & " lors de la suppression du fichier : " & My.Application.Info.DirectoryPath & "\table_v2.srt")
            End Try
        End If

        ' Same rule as charger_donnees_initiales: the command line, or tcsoin.ini without
        ' arguments.
        If Command() = "" Then
            tcecini = "tcsoin.ini"
        Else
            tcecini = Command()
        End If
        ' When no table was copied, a non-empty actesNGAPModifies key also triggers the check,
        ' with no old date.
        If Not miseajour_ccam_faite Then
            'verification si sesam Vitale mis à jour
            Dim mem80 As String = Space(255)
            ' The value's content is not used; only whether it has text after trimming.
            e1 = GetPrivateProfileString("general", "actesNGAPModifies", "", mem80, 255, tcecini)
            If Trim(Microsoft.VisualBasic.Left(mem80, e1)).Length > 0 Then
                ' Nothing is passed as the date, so the form receives the default Date value.
                verifierSaisiesEnregistrees(Nothing)
                miseajour_ccam_faite = True
            End If
        End If

        ' The key is emptied on every run, so the check it triggers happens only once.
        e1 = WritePrivateProfileString("general", "actesNGAPModifies", "", tcecini)


        ' Only files matching orgadest*.csv directly in the program folder are considered.
        Dim tabFiles() As String = Directory.GetFiles(My.Application.Info.DirectoryPath, "orgadest*.csv", SearchOption.TopDirectoryOnly)
        For j As Integer = 0 To tabFiles.Length - 1

            Dim filename As String = Path.GetFileName(tabFiles(j))
            ' The six characters after orgadest give the version: "orgadestV3.60.csv" gives
            ' "V3.60.", and after removing V and the dots, "360".
            Dim majorminorfichier As String = Trim(Mid(filename, 9, 6))
            majorminorfichier = majorminorfichier.Replace("V", "")
            majorminorfichier = majorminorfichier.Replace(".", "")
            ' A non-numeric version, such as letters in those six characters, skips the file
            ' without a message.
            If IsNumeric(majorminorfichier) Then
                ' Only versions of 360 and above are loaded: "360" passes, "350" is left in place.
                If Convert.ToUInt32(majorminorfichier) >= 360 Then
                    Dim chaine As String = Space(255)
                    e1 = GetPrivateProfileString("general", "basefactu", "", chaine, 250, tcecini)
                    If e1 > 0 Then
                        baseFactu = Microsoft.VisualBasic.Left(chaine, e1)
                    Else
                        baseFactu = "c:\transcam\bd\sesam32.mdb"
                    End If
                    ' baseFactu is read and bdd is opened again for each file, since tcecini may
                    ' differ from what charger_donnees_initiales will use.
                    open_bddration()
                    Try
                        ' On success the file goes to the orgadest subfolder, or is deleted when a
                        ' file of that name is already there.
                        chargerFichierOrgadest(My.Application.Info.DirectoryPath & "\" & filename)
                        ' The subfolder must exist, otherwise File.Move raises and the file stays
                        ' where it is.
                        If File.Exists(My.Application.Info.DirectoryPath & "\orgadest\" & filename) Then
                            File.Delete(My.Application.Info.DirectoryPath & "\" & filename)
                        Else
                            File.Move(My.Application.Info.DirectoryPath & "\" & filename, My.Application.Info.DirectoryPath & "\orgadest\" & filename)
                        End If
                    Catch ex As Exception
                        ' Errors are only logged with their stack, and the CSV stays in the
                        ' program folder to be tried on the next start.
                        dresultatchoa = ex.Message & vbCrLf & ex.StackTrace
                        Log(dresultatchoa)
                    End Try
                End If
            End If
        Next

    End Sub

    Public Function LibelleSpecialite(ByVal codespecia As Integer) As String
        Dim rs As DAO.Recordset
        Dim strreq As String

        ' The code is concatenated as a number into the SQL.
        strreq = "select libelle from specialites where code=" & codespecia
        rs = bdd.OpenRecordset(strreq)
        ' An unknown code gives an empty label.
        If rs.EOF Then
            LibelleSpecialite = ""
        Else
            LibelleSpecialite = rs.Fields("libelle").Value
        End If
        rs.Close()

    End Function

    ''' <summary>
    ''' Récupérer la spécialité du Prat serveur connecté à la CPS
    ''' </summary>
    Public Function RecupererSpecialitePratEC() As String

        Dim specia As String
        ' Field 13 of the current CPS situation is formatted on two digits: a value of 1 gives
        ' "01".
        specia = VB6.Format(situcps(situec).Fields(13), "00")
        Return specia

    End Function

    ''' <summary>
    ''' Récupérer la catégorie tarifaire du Prat serveur connecté à la CPS
    ''' </summary>
    Public Function RecupererCategoriePratEC() As String

        ' A health centre always gets category 0, whatever the specialty.
        If modecentredesante = True Then
            Return "0"
        End If

        ' The specialty is the two-digit form, so "1" compares as "01" and falls to the default
        ' category 1.
        Dim specialite As String = RecupererSpecialitePratEC()

        ' Example: specialty 19 or 36 gives category 4; any code not listed gives 1.
        If specialite = "50" Then
            Return "2" 'chir dentiste
        ElseIf specialite = "39" Or specialite = "40" Then
            Return "3" 'Sage femme ou podo/ortho
        ElseIf specialite = "19" Or specialite = "36" Then
            Return "4" 'infirmier ou masseur kiné
        ElseIf specialite = "21" Then
            Return "5" 'orthophoniste/orthoptist
        ElseIf specialite = "24" Then
            Return "6" 'pedicure podologue
        ElseIf specialite = "26" Then
            Return "7" 'laboratoire
        ElseIf specialite = "27" Then
            Return "8" 'centre radiologique
        ElseIf specialite = "28" Or specialite = "29" Then
            Return "9" 'lab d'analyse medical ou transport d'handicapés
        Else
            Return "1" 'medecin
        End If

    End Function

    ''' <summary>
    ''' Cette fonction renvoie le tarif de l'acte envoyé pour le prat logué dans la carte CPS dans la même monnaie que la table prixprest
    ''' </summary>
    Public Function LireTarifStandard(ByRef acte As String, ByRef ValeurDefaut As String) As String
        ' Returns the act's tariff in centimes as text: first for the practitioner's specialty,
        ' zone and convention, then for the act alone, and ValeurDefaut when neither query finds a
        ' row.
        Dim rs As DAO.Recordset
        Dim strreqtarifspe As String
        Dim strreqdefaut As String

        Dim zonetarif As Short
        Dim specia As Short
        Dim convention As Short
        'acquisition des donnees carte de professionnel
        specia = VB6.Format(situcps(situec).Fields(13), "00")
        ' Field 14 is the tariff zone and field 12 the convention; the formatted text is converted
        ' back to Short for the SQL.
        zonetarif = VB6.Format(situcps(situec).Fields(14), "00")
        convention = VB6.Format(situcps(situec).Fields(12), "0")
        ' Single quotes in the act code are doubled, and posteuro picks the table: "" gives
        ' prixprest, "e" gives prixpreste.
        strreqtarifspe = "select * from prixprest" & posteuro & " where specia=" & specia & " and zonetarif=" & zonetarif & " and convention=" & convention & " and prestation='" & Replace(acte, "'", "''") & "' order by debutvalid desc"
        strreqdefaut = "select * from prixprest" & posteuro & " where prestation='" & Replace(acte, "'", "''") & "' order by debutvalid desc"

        ' The specific query runs first; when it is empty it is closed and the act-only query
        ' replaces it.
        rs = bdd.OpenRecordset(strreqtarifspe)
        If rs.EOF = True Then
            rs.Close()
            rs = bdd.OpenRecordset(strreqdefaut)
        End If
        ' Both queries sort by debutvalid descending, so the first row is the most recent start
        ' date, even if it is not yet valid.
        If rs.EOF = True Then
            LireTarifStandard = ValeurDefaut
        Else
            ' The price is multiplied by 100 and rounded to a whole number: a prixconv of 23 gives
            ' "2300".
            LireTarifStandard = VB6.Format(rs.Fields("prixconv").Value * 100, "0") 'en centimes
        End If
        rs.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' Same lookup as LireTarifStandard, but the price comes back as stored, in the table's unit,
    ''' and not multiplied by 100.
    ''' </summary>
    Public Function LireTarifSSStandard(ByVal acte As String, ByVal ValeurDefaut As Single) As Single
        Dim rs As DAO.Recordset
        Dim strreqtarifspe As String
        Dim strreqdefaut As String

        Dim zonetarif As Short
        Dim specia As Short
        Dim convention As Short

        'acquisition des donnees carte de professionnel
        specia = VB6.Format(situcps(situec).Fields(13), "00")
        zonetarif = VB6.Format(situcps(situec).Fields(14), "00")
        convention = VB6.Format(situcps(situec).Fields(12), "0")
        ' Same fallback order: the practitioner's specialty, zone and convention first, then the
        ' act alone.
        strreqtarifspe = "select * from prixprest" & posteuro & " where specia=" & specia & " and zonetarif=" & zonetarif & " and convention=" & convention & " and prestation='" & Replace(acte, "'", "''") & "' order by debutvalid desc"
        strreqdefaut = "select * from prixprest" & posteuro & " where prestation='" & Replace(acte, "'", "''") & "' order by debutvalid desc"

        rs = bdd.OpenRecordset(strreqtarifspe)
        If rs.EOF = True Then
            rs.Close()
            rs = bdd.OpenRecordset(strreqdefaut)
        End If
        If rs.EOF = True Then
            LireTarifSSStandard = ValeurDefaut
        Else
            ' Example: a prixconv of 23 returns 23, where LireTarifStandard would give "2300".
            LireTarifSSStandard = rs.Fields("prixconv").Value
        End If
        rs.Close()
        rs = Nothing

    End Function

    '******************************************************************************************************
    '!!! KillProcess
    ' Attention si on veut un message en cas de Kill positif, il faut aussi un exetoshellifcantkill
    ' sinon il y aura un message "Message attaché" qui traine et plante le process dans TransCAM
    '******************************************************************************************************
    Public Sub KillProcess(ByRef NameProcess As String, ByRef ExeToShellIfCantKill As String, ByRef MessageIfKillOK As String)

        ' Every exception, including access denied while killing, is swallowed, so the caller is
        ' never told of a failure.
        Try
            If NameProcess <> "" Then
                Dim i As Integer
                ' Process names are given without the .exe extension, as GetProcessesByName
                ' expects; no match gives an empty array and nothing happens.
                Dim RunningProc As Process() = Process.GetProcessesByName(NameProcess)
                For i = 0 To RunningProc.Count - 1

                    ' now we can iterate through our process list and close the process with the given name
                    RunningProc(i).Kill()
                    ' With a message given, the method waits for each process to end, which blocks
                    ' the calling thread until it has exited.
                    If Len(Trim(MessageIfKillOK)) > 0 Then
                        RunningProc(i).WaitForExit()
                        ' The message is shown only when the killed process's exit code is not 0.
                        If RunningProc(i).ExitCode <> 0 Then
                            MsgBox(Trim(MessageIfKillOK), MsgBoxStyle.Information)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes the SRT library and opens it again in mode 0 or 2 according to the current
    ''' practitioner's convention, marking the mode used with conv1 or conv2 in fisisv32.ini.
    ''' </summary>
    Public Sub trtccammultiples()
        Dim i1 As Integer

        ' The library is closed in every case; it is opened again only when a CPS situation is
        ' selected.
        i1 = Fisisv32.FISISV_SRT_TermLIB()
        ' situec 0 means no situation is selected, so no mode is chosen.
        If situec > 0 Then
            ' And binds tighter than Or: convention 1 always gives mode 0, conventions 2 and 3
            ' give mode 0 only when the coordination option is O, and all others give mode 2.
            If situcps(situec).Fields(12) = "1" Or _
               (situcps(situec).Fields(12) = "2" Or _
               situcps(situec).Fields(12) = "3") And _
               vbcartecps.optioncoordination.Value = "O" Then
                ' conv1 is written only once, when it is still 0; VerificationSysteme reads it
                ' back at the next start.
                i1 = Fisisv32.FISISV_SRT_InitLIB(0)
                ' Reads from the Windows directory copy of fisisv32.ini, since the name has no
                ' path.
                If GetPrivateProfileint("options", "conv1", 0, "fisisv32.ini") = 0 Then _
                i1 = WritePrivateProfileString("options", "conv1", "1", "fisisv32.ini")
            Else
                ' conv2 is the mark for mode 2, written once like conv1.
                i1 = Fisisv32.FISISV_SRT_InitLIB(2)
                If GetPrivateProfileint("options", "conv2", 0, "fisisv32.ini") = 0 Then _
                i1 = WritePrivateProfileString("options", "conv2", "1", "fisisv32.ini")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks each practitioner once for the supplementary coverage option and stores it under a key
    ''' prefixed with field 8 of the CPS situation.
    ''' </summary>
    Public Sub trtpremierchoixACS()

        If situec > 0 Then
            ' The key is prefixed with field 8, so each practitioner has their own choice; -1
            ' means not chosen yet.
            optionTPACS = GetPrivateProfileint("options", situcps(situec).Fields(8) & "optionTPACS", -1, tcecini)

            ' Values outside 0 and 1, including a missing key, start the choice.
            If optionTPACS < 0 Or optionTPACS > 1 Then
                Dim rep As DialogResult = DialogResult.Cancel
                'Ce prat n'a encore rien choisi on lui demande donc de choisir sinon on le bloquera 
                'sur le cancel
                While rep = DialogResult.Cancel
                    ' The dialog comes back as long as the user cancels, so the loop only ends on
                    ' another result.
                    Dim choix As New frmchoixtypetpamosocial
                    rep = choix.ShowDialog
                    choix.Close()
                End While
                ' OK stores 0; any other result that left the loop stores 1.
                If rep = DialogResult.OK Then 'OK
                    'SET au choix TO Off(default)
                    WritePrivateProfileString("options", situcps(situec).Fields(8) & "optionTPACS", "0", tcecini)
                    ' The ini and the global are set together, so the dialog is not shown again on
                    ' the next start.
                    optionTPACS = 0
                Else 'Cancel
                    'SET au choix TO On
                    WritePrivateProfileString("options", situcps(situec).Fields(8) & "optionTPACS", "1", tcecini)
                    ' Reached for any result other than OK or Cancel.
                    optionTPACS = 1

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the tiersPayantAMO option on first use: it is copied from the older tpamo key, forced
    ''' on in a health centre, or asked through ChoixModeTiersPayant.
    ''' </summary>
    Public Sub trtPremierChoixTiersPayantAMO()

        ' -1 means the key is absent; any stored value, even 0, skips the whole choice.
        If GetPrivateProfileint("options", "tiersPayantAMO", -1, tcecini) = -1 Then
            ' The older tpamo = 1 is carried over to tiersPayantAMO = 1 without a dialog.
            If GetPrivateProfileint("options", "tpamo", 0, tcecini) = 1 Then
                WritePrivateProfileString("options", "tiersPayantAMO", Str(1), tcecini)
            Else
                ' A health centre gets it on with a message, and applicationTPGFaite is marked so
                ' the automatic switch does not run again.
                If modecentredesante Then
                    WritePrivateProfileString("options", "tiersPayantAMO", Str(1), tcecini)

                    MessageBox.Show("Selon l'application de la loi sur le Tiers Payant Généralisé, le Tiers Payant sur la part Obligatoire est Maintenant Activé par Défaut")

                    WritePrivateProfileString("general", "applicationTPGFaite", Str(1), tcecini)
                Else

                    ' The dialog decides the value; this method does not write the key itself.
                    Dim choixmodetierspayant As New ChoixModeTiersPayant
                    choixmodetierspayant.ShowDialog()
                    choixmodetierspayant.Close()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the opening date in general/dateOuvertureTPG, tiersPayantAMO is switched on once when
    ''' it is absent or 0 and the switch was not already applied.
    ''' </summary>
    Public Sub trtActivationAutoTiersPayantAMO()
        Dim chaine As String = New String(" ", 256)
        ' The default is a far date, so without the key the switch never happens.
        GetPrivateProfileString("general", "dateOuvertureTPG", "31/12/2999", chaine, 255, tcecini)

        ' Only the first 10 characters are converted, which fits a dd/mm/yyyy value; the
        ' conversion follows the current culture.
        Dim dateouverture As Date = Left(chaine, 10)

        ' Strictly after the opening day: the switch happens from the next day on.
        If Date.Today > dateouverture Then
            Dim choixmodetierspayant As Integer = GetPrivateProfileint("options", "tiersPayantAMO", -1, tcecini)
            ' Only absent or 0 is switched; a value already at 1 is left alone.
            If choixmodetierspayant = -1 Or choixmodetierspayant = 0 Then
                Dim applicationTPGFaite As Integer = GetPrivateProfileint("general", "applicationTPGFaite", -1, tcecini)
                ' applicationTPGFaite is absent or 0 until one of the switches has run.
                If applicationTPGFaite = -1 Or applicationTPGFaite = 0 Then

                    WritePrivateProfileString("options", "tiersPayantAMO", Str(1), tcecini)

                    MessageBox.Show("Selon l'application de la loi sur le Tiers Payant Généralisé, le Tiers Payant sur la part Obligatoire est Maintenant Activé par Défaut")

                    ' The mark is written after the switch, so a user who sets tiersPayantAMO back
                    ' to 0 is not switched again.
                    WritePrivateProfileString("general", "applicationTPGFaite", Str(1), tcecini)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the region dialog while reclamation/codeRegion is still absent or 00.
    ''' </summary>
    Public Sub trtPremierChoixRegion()

        Dim chaine As String = New String(" ", 256)
        ' The default 00 stands for no region chosen yet.
        GetPrivateProfileString("reclamation", "codeRegion", "00", chaine, 255, tcecini)

        ' Only the first two characters are compared, so a stored 00 also shows the dialog.
        If Microsoft.VisualBasic.Left(chaine, 2) = "00" Then
            Dim regionfrmtx As New ChoixRegion

            regionfrmtx.ShowDialog()
            regionfrmtx.Close()

        End If

    End Sub

    'même usage que GetPrivateProfileString mais
    ' pour le repertoire de l'application avec valeur par defaut limitation à 250
    Function getjcprivateprofilestring(ByVal appname As String, ByVal keyname As String, ByVal defaut As String, ByVal longueur As Integer, ByVal pointini As String) As String
        ' Reads a key with a default and returns the text without the buffer padding, at most
        ' longueur - 1 characters.
        Dim lg As Integer
        Dim chaine As String
        Dim resultat As String = defaut

        chaine = Space(longueur)
        ' When the key is absent the profile API copies the default, so the default is returned;
        ' pointini without a path is looked up in the Windows directory.
        lg = GetPrivateProfileString(appname, keyname, defaut, chaine, longueur, pointini)
        ' lg = 0 only when the value and the default are both empty, or the key is present but
        ' empty; the result is then "".
        If lg > 0 Then
            resultat = Mid(chaine, 1, lg)
        Else
            resultat = ""
        End If
        Return resultat
    End Function

    ' Ouverture process enfant
    Structure PROCESSENTRY32
        ''' <summary>
        ''' Toolhelp reads dwSize to know the record layout, so it must hold the structure's size
        ''' before the first call.
        ''' </summary>
        Dim dwSize As Integer
        Dim cntUsage As Integer
        Dim th32ProcessID As Integer
        Dim th32DefaultHeapID As Integer
        Dim th32ModuleID As Integer
        Dim cntThreads As Integer
        Dim th32ParentProcessID As Integer
        Dim pcPriClassBase As Integer
        Dim dwFlags As Integer
        ''' <summary>
        ''' The executable name is a fixed 260-character array, marshalled inline like a C array;
        ''' the name ends at the first null character.
        ''' </summary>
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)> Public szexeFile() As Char
    End Structure

    ''' <summary>
    ''' The prices (prixprest) of an act valid at a date, for the specialty, zone and convention of
    ''' the current practitioner's situation (any specialty with toutesSpecialites); newest first.
    ''' </summary>
    Public Function getRecordsetTarifSecu(ByVal dateReference As Date, ByVal acte As String, ByVal toutesSpecialites As Boolean) As DAO.Recordset
        ' A temporary parameterised query, given no name, so the act code and date are passed as
        ' parameters instead of being joined into the SQL; only rows whose validity window
        ' contains the date are kept.
        Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pprest Text ( 255 ), pspecia Long, pzone Long, pconv Long, pdate DateTime; select * from prixprest" & posteuro &
            " where prestation=[pprest] and zonetarif=[pzone] and convention=[pconv] and debutvalid<=[pdate] and finvalid>=[pdate]" & IIf(toutesSpecialites, "", " and specia=[pspecia]") & " order by debutvalid desc")
        ' pspecia is declared in every case, and gets a value below even when toutesSpecialites
        ' leaves it out of the WHERE clause.
        qdf.Parameters("pprest").Value = acte
        ' Specialty, zone and convention come from fields 13, 14 and 12 of the current situation,
        ' through Val, so non-numeric text gives 0.
        qdf.Parameters("pspecia").Value = Val(situcps(situec).Fields(13))
        qdf.Parameters("pzone").Value = Val(situcps(situec).Fields(14))
        qdf.Parameters("pconv").Value = Val(situcps(situec).Fields(12))
        qdf.Parameters("pdate").Value = dateReference
        ' A snapshot is a read-only copy of the rows, and the caller must close it.
        Return qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
    End Function

End Module
