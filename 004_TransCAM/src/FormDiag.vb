' Runs four diagnostic tests (POP mailbox, SMTP submission, card reader, and disk and file-system
' state) and writes each one's log under a Diag folder beside the executable. For each test the
' window shows an orange, green or red indicator. A test button runs one Diag* function and shows
' green on True or red on False; clicking any indicator opens that test's log. The two network
' tests share one socket held in form fields and a reply state machine. Each command sets the
' shared DiagEtat to the state it expects, SMTPSend writes the line, SMTPResponse reads one block,
' traitedata advances DiagEtat when the reply matches, and the caller then checks the new state.
' Another button runs every test and packs the logs and configuration files into a cabinet
' archive; Option Compare Text makes the plain comparisons and InStr calls here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Text
''' <summary>
''' btnTest, rouge, orange and vert are parallel control arrays with one element per test, indexed 0
''' to 3. Every loop is bounded by rouge.UBound, so the other three arrays need at least as many
''' elements as rouge.
''' </summary>
Friend Class FormDiag
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Socket state shared by DiagPOP, DiagSMTP, SMTPSend and SMTPResponse, and overwritten by each
    ''' network test. Only one test runs at a time because btnTest_Click disables every test button
    ''' while it works.
    ''' </summary>
    Private ipAddress As System.Net.IPAddress
    Private ipEndPoint As System.Net.IPEndPoint
    Private ipsocket As System.Net.Sockets.Socket


    ''' <summary>
    ''' Runs the single test whose button was clicked. Index comes from the control array, so 0 is
    ''' POP, 1 is SMTP, 2 is the reader and 3 is the disk. The Boolean the test returns decides
    ''' whether the green or the red indicator is shown.
    ''' </summary>
    Private Sub btnTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTest.Click
        Dim Index As Short = btnTest.GetIndex(eventSender)
        Dim bpt As Short
        Dim resultat As Boolean
        
		' All test buttons are disabled during a run, because the tests share the socket fields
		' and the DiagEtat state; a second click mid-test would interleave two sessions.
		For bpt = 0 To rouge.UBound
			btnTest(bpt).Enabled = False
		Next 
        ' Orange marks a test as running or not yet judged; green and red are hidden until the
        ' result is known.
        orange(Index).Visible = True
        rouge(Index).Visible = False
        vert(Index).Visible = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim d1 As String = My.Application.Info.DirectoryPath
        ' DirectoryPath normally has no trailing backslash, but a root such as "C:\" does, so one
        ' is added only when missing; "C:\App" becomes "C:\App\" and then "C:\App\Diag\".
        If VB.Right(d1, 1) <> "\" Then d1 = d1 & "\"
		d1 = d1 & "Diag\"
		' Dir with the Directory attribute returns an empty string when the folder is absent.
		' MkDir then creates only that last level, which is enough since the application folder
		' exists.
		If Dir(d1, FileAttribute.Directory) = "" Then
			MkDir(d1)
		End If

        ' Lets the window repaint the orange indicator and wait cursor before the test blocks the
        ' UI thread.
        System.Windows.Forms.Application.DoEvents()
		Select Case Index
			Case 0
				' DiagFichier is set before each test so the log path matches the one rouge_Click
				' rebuilds. With DiagNoCps "12345678" and DiagCleCps "9" the name is
				' Diag123456789POP.log; the file name uses the untrimmed values while the tests
				' receive trimmed ones.
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "POP.log"
				resultat = DiagPOP(VB.Trim(DiagNoCps), VB.Trim(DiagCleCps))
			Case 1
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "SMTP.log"
				resultat = DiagSMTP(VB.Trim(DiagNoCps), VB.Trim(DiagCleCps))
			Case 2
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "LECTEUR.log"
				resultat = DiagLecteur()
			Case 3
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "DISQUE.log"
				resultat = DiagDisque()
				' Label1 is emptied only after the disk test, not after the other three.
				Label1.Text = ""
        End Select
        ' Exactly one of the three indicators ends visible: green for True, red for False.
        If resultat Then
            rouge(Index).Visible = False
            orange(Index).Visible = False
            vert(Index).Visible = True
        Else
            rouge(Index).Visible = True
            orange(Index).Visible = False
            vert(Index).Visible = False
        End If
        ' Re-enables every button at the end of each single test, including when it is called in
        ' sequence from btnTestAll_Click.
        For bpt = 0 To rouge.UBound
            btnTest(bpt).Enabled = True
		Next 
        System.Windows.Forms.Cursor.Current = declare32.vbnormal
	End Sub


    ''' <summary>
    ''' Runs all tests in order. It first shows every indicator as orange and disables all buttons
    ''' so the whole set reads as pending, then calls the single-test handler for each index.
    ''' </summary>
    Private Sub btnTestAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTestAll.Click
        Dim bpt As Short
        For bpt = 0 To rouge.UBound
            orange(bpt).Visible = True
            rouge(bpt).Visible = False
            vert(bpt).Visible = False
            btnTest(bpt).Enabled = False
			System.Windows.Forms.Application.DoEvents()
		Next 
		
		For bpt = 0 To rouge.UBound
			' Calling the handler directly with the button itself as sender lets btnTest.GetIndex
			' resolve the same index a real click would give.
			btnTest_Click(btnTest(bpt), New System.EventArgs())
			System.Windows.Forms.Application.DoEvents()
		Next 
        ' Each btnTest_Click call already re-enables the buttons when it ends, so this final loop
        ' leaves them enabled whatever the last test returned.
        For bpt = 0 To rouge.UBound
            btnTest(bpt).Enabled = True
            System.Windows.Forms.Application.DoEvents()
		Next 
	End Sub
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a diagnostic bundle. It reruns every test so the logs are current, gathers the logs
    ''' and known configuration files into one space-separated argument list, optionally adds the
    ''' mailbox directory, and hands the list to the compression tool next to the executable.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' With this error mode any failing step, such as a missing file for Kill or an unreadable
        ' INI value, is skipped and the method carries on with the next statement.
        On Error Resume Next
		Dim chemin As String
        Dim nomfichier As String
		Dim nret As Integer
		Dim s As String
        Dim listefichiers As String = ""
		' A 255-character fixed buffer for the INI API. GetPrivateProfileString returns the number
		' of characters copied, and Left(buffer, count) cuts the padding; a value "D:\BAL" gives
		' 6, and the result becomes "D:\BAL\".
		Dim Tcep As New VB6.FixedLengthString(255)
        ' Runs every test first so the archive holds logs from this session rather than earlier
        ' runs.
        btnTestAll_Click(btnTestAll, New System.EventArgs())
		Dim wd As String = GetWindowsDir
        If VB.Right(wd, 1) <> "\" Then wd = wd & "\"
		Dim wds As String = GetWindowsSystemDir
        If VB.Right(wd, 1) <> "\" Then wd = wd & "\"
		Dim tcam As String = My.Application.Info.DirectoryPath
        If VB.Right(tcam, 1) <> "\" Then tcam = tcam & "\"
        ' When the balpath key is missing the default path is used, so chemin is never empty.
        nret = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", Tcep.Value, 255, tcecini)
        chemin = VB.Left(Tcep.Value, nret)
        If VB.Right(chemin, 1) <> "\" Then chemin = chemin & "\"
		' The archive name follows the same Diag<no><key> pattern as the logs but with a .CAB
		' extension, inside the Diag folder.
		nomfichier = tcam & "Diag\Diag" & DiagNoCps & DiagCleCps & ".CAB"
		s = tcam & "CABARC.EXE"
		' Previous archives are deleted so the Diag folder holds at most the one about to be
		' built.
		If Dir(tcam & "Diag\*.cab") <> "" Then
			Kill(tcam & "Diag\*.cab")
		End If
        ' Entries are joined with single spaces; the ones that can contain spaces in the
        ' application path are wrapped in Chr(34) quotes, and the *.log wildcard is passed through
        ' for the tool to expand.
        listefichiers = listefichiers & Chr(34) & tcam & "Diag\*.log" & Chr(34) & " "
        If Dir(fisisoinini) <> "" Then listefichiers = listefichiers & fisisoinini & " "
        ' When the INI name is TCSOIN.INI it is taken from the Windows directory and added without
        ' an existence check; any other name is used as given and added only if Dir finds it.
        If UCase(tcecini) = "TCSOIN.INI" Then
            listefichiers = listefichiers & wd & tcecini & " "
        Else
            If Dir(tcecini) <> "" Then listefichiers = listefichiers & tcecini & " "
        End If
        If Dir(wd & "galss.ini") <> "" Then listefichiers = listefichiers & wd & "galss.ini "
        If Dir(wd & "rss.ini") <> "" Then listefichiers = listefichiers & wd & "rss.ini "
        If Dir(tcam & "transcam.log") <> "" Then listefichiers = listefichiers & Chr(34) & tcam & "transcam.log" & Chr(34) & " "
        If Dir(tcam & "FISIcopy.log") <> "" Then listefichiers = listefichiers & Chr(34) & tcam & "FISIcopy.log" & Chr(34) & " "
        If Dir(tcam & "FISImaj.log") <> "" Then listefichiers = listefichiers & Chr(34) & tcam & "FISImaj.log" & Chr(34) & " "
        If Dir(wd & "fisisv32.ini") <> "" Then listefichiers = listefichiers & wd & "fisisv32.ini "
        If Dir(wd & "flic32c.ini") <> "" Then listefichiers = listefichiers & wd & "flic32c.ini "
		Dim respfich As Boolean
		' The default button is No, so pressing Enter leaves the mailbox directory out of the
		' archive.
		respfich = (MsgBox("Désirez-vous inclure le répertoire des boites aux lettres TransCAM (" & chemin & ") ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes)
        ' The mailbox directory is added as a quoted "*.*" wildcard under the path read from
        ' balpath.
        If respfich Then listefichiers = listefichiers & Chr(34) & chemin & "*.*" & Chr(34) & " "
        ' Without the compression tool the method stops here; the tests have already run and their
        ' logs stay in the Diag folder.
        If Dir(s) = "" Then
			MsgBox("Impossible de générer le dossier : outil de compression " & s & " non trouvé", MsgBoxStyle.Critical, "TransCAM")
			Exit Sub
        Else
            ' Shell starts the tool and returns at once without waiting, so the confirmation below
            ' can appear while the archive is still being written.
            Shell(Chr(34) & s & Chr(34) & " -p -r n " & Chr(34) & nomfichier & Chr(34) & " " & listefichiers, AppWinStyle.NormalFocus)
            MsgBox("Le Dossier de diagnostic est stocké dans le fichier compressé suivant : " & vbCrLf & vbCrLf & nomfichier & vbCrLf & vbCrLf & vbCrLf & "Vous pouvez transmettre ce fichier au Support Technique DALNERIA " & vbCrLf & "par le moyen de votre choix (Message électronique à 'support@support.example', " & vbCrLf & "disquettes, disque ZIP, CD-ROM, ...)" & vbCrLf & vbCrLf, MsgBoxStyle.Information, "TransCAM")
		End If
    End Sub

    ''' <summary>
    ''' Loads the identifiers used in log names and INI section names, then lays out the indicators.
    ''' The row is looked up by identtableprat, and which pair of columns is used depends on
    ''' iprotocole.
    ''' </summary>
    Private Sub FormDiag_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Rs As DAO.Recordset
		Dim Index As Short
		' The query requires noidentfac and cleidentfac to be non-null even when protocol 1 reads
		' the noidentnat and cleidentnat columns instead.
		Rs = bdd.OpenRecordset("select * from praticien where idps = " & CStr(identtableprat) & " and noidentfac is not null and cleidentfac is not null")
		If Not Rs.EOF Then
			If iprotocole = 1 Then
				' For protocol 1 the last character of noidentnat is dropped: "123456789" becomes
				' "12345678", and the key comes from its own column.
				DiagNoCps = VB.Left(Rs.Fields("noidentnat").Value, Len(Rs.Fields("noidentnat").Value) - 1)
				DiagCleCps = Rs.Fields("cleidentnat").Value
			Else
				DiagNoCps = Rs.Fields("noidentfac").Value
				DiagCleCps = Rs.Fields("cleidentfac").Value
			End If
		Else
            ' With no matching row both parts are empty, so log names shrink to forms such as
            ' DiagPOP.log and INI sections to a bare "0" or "8" plus any prefix.
            DiagNoCps = ""
            DiagCleCps = ""
		End If
        ' Allows Label1 to be drawn with a transparent background over the form.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Label1.BackColor = Color.Transparent
        ' Orange and green are moved onto the horizontal position of rouge(1), so the three
        ' indicators of each row overlap and the visibility switches make exactly one of them
        ' show.
        For Index = 0 To rouge.UBound
			orange(Index).Left = rouge(1).Left
			vert(Index).Left = rouge(1).Left
            orange(Index).Visible = True
			vert(Index).Visible = False
			rouge(Index).Visible = False
			ToolTip1.SetToolTip(btnTest(Index), "Cliquez sur ce bouton pour démarrer les tests")
            ToolTip1.SetToolTip(vert(Index), "Tests OK : Cliquez sur ce bouton pour visualiser le rapport de tests")
            ToolTip1.SetToolTip(rouge(Index), "ERREURS : Cliquez sur ce bouton pour visualiser le rapport de tests")
            ToolTip1.SetToolTip(orange(Index), "Cliquez sur ce bouton pour visualiser le dernier rapport de tests")
		Next 
        Rs.Close()
        Rs = Nothing
	End Sub


    ''' <summary>
    ''' Forwards to rouge_Click with the rouge control of the same index, so all three indicators
    ''' open the same log.
    ''' </summary>
    Private Sub orange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles orange.Click
        Dim Index As Short = orange.GetIndex(eventSender)
        rouge_Click(rouge(Index), New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Opens the log of the test matching the clicked indicator. It rebuilds the same file name
    ''' that btnTest_Click sets and starts the viewer on it maximized.
    ''' </summary>
    Private Sub rouge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rouge.Click
        Dim Index As Short = rouge.GetIndex(eventSender)
        Dim FISIpad As String
        Dim d1 As String = My.Application.Info.DirectoryPath
        If VB.Right(d1, 1) <> "\" Then d1 = d1 & "\"
		FISIpad = d1 & "FISIpad.exe"
		d1 = d1 & "Diag\"
		Select Case Index
			Case 0 'pop (boite aux lettres rss )
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "POP.log"
			Case 1 'smtp (dépot rss )
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "SMTP.log"
			Case 2 'lecteur ssv
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "LECTEUR.log"
			Case 3 ' disque
				DiagFichier = d1 & "Diag" & DiagNoCps & DiagCleCps & "DISQUE.log"
        End Select
        ' The viewer next to the executable is preferred, then the fixed fallback path. Nothing is
        ' opened when neither viewer exists or the test has not yet produced its log.
        If Dir(FISIpad) <> "" Then
            If Dir(DiagFichier) <> "" Then
                Shell(FISIpad & " " & DiagFichier, AppWinStyle.MaximizedFocus)
            End If
        Else
            If Dir("c:\transCAM\fisipad.exe") <> "" Then
                If Dir(DiagFichier) <> "" Then Shell("c:\transCAM\fisipad.exe " & DiagFichier, AppWinStyle.MaximizedFocus)
            End If
        End If
	End Sub
	
	
    ''' <summary>
    ''' Same forwarding as orange_Click: the green indicator opens the log of its row.
    ''' </summary>
    Private Sub vert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vert.Click
        Dim Index As Short = vert.GetIndex(eventSender)
        rouge_Click(rouge(Index), New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Tests mail submission. It resolves and connects to the configured SMTP server, then walks
    ''' greeting, optional EHLO and AUTH LOGIN, MAIL FROM and RCPT TO, logging each exchange. The
    ''' result starts True; early connection problems return False at once, while a later rejected
    ''' step only sets False and the session continues so the log shows every step.
    ''' </summary>
    Public Function DiagSMTP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Dim cmdl As String
        Dim serveurmel As String
        Dim dom As String
        Dim domainedefaut As String
        Dim Res As Integer
        Dim tcep As New VB6.FixedLengthString(255)
        Dim INIFile As String = ""
        Dim prefixe As String = ""
        DiagSMTP = True
        ' The protocol picks the INI file and section prefix. Protocol 1 reads rss.ini; protocols
        ' 2 and 3 read fisisv32.ini, and protocol 3 prefixes sections with "WS_".
        Select Case iprotocole
            Case 1 ' TCS
                INIFile = "rss.ini" : prefixe = ""
            Case 2 ' SV32
                INIFile = "fisisv32.ini" : prefixe = ""
            Case 3 ' SV32
                INIFile = "fisisv32.ini" : prefixe = "WS_"
        End Select
        'verifier si serveur pop general (sans cle) ou serveur pop par cps

        If iprotocole = 1 Then ' pour TCS, ns prevoyons pas de serveur smtp général... que le receipient a ete spécifié
            ' The section name is prefix, a digit, the number and the key: protocol 3 with
            ' "12345678" and "9" gives "WS_0123456789". Under protocol 1, when the "0" section has
            ' no SmtpServer value, the "8" section is used instead.
            cmdl = prefixe & "0" & codeps & cleps
            If GetPrivateProfileString(cmdl, "SmtpServer", "", tcep.Value, 255, INIFile) = 0 Then
                cmdl = prefixe & "8" & codeps & cleps
            End If
        Else
            cmdl = prefixe & "0" & codeps & cleps
        End If

        Res = GetPrivateProfileString(cmdl, "SmtpServer", "", tcep.Value, 255, INIFile)
		serveurmel = VB.Left(tcep.Value, Res)
        
        ' The MailAddr value becomes the MAIL FROM sender for every MAIL FROM sent below.
        Res = GetPrivateProfileString(cmdl, "MailAddr", "", tcep.Value, 255, INIFile)
		dom = VB.Left(tcep.Value, Res)
		' The first reply, the server greeting, moves state -1 to 0 in traitedata whatever its
		' text. A later check for 0 therefore means some data arrived, not that it was a positive
		' greeting.
		DiagEtat = -1
		DiagLog(True, "Connexion au serveur : " & serveurmel, True)
		
		' Whitespace-only or missing server names stop the test before any network activity.
		If Len(Trim(serveurmel)) = 0 Then
			DiagLog(False, "ERREUR : serveur non défini", True)
			DiagSMTP = False
			Exit Function
		End If
        Try
            ' GetHostEntry throws when the name cannot be resolved, so a resolution problem is
            ' reported through the Catch branch.
            If System.Net.Dns.GetHostEntry(serveurmel) Is Nothing Then
                DiagLog(False, "ERREUR : Impossible de se connecter au serveur (non connecte) " & serveurmel, True)
                DiagSMTP = False
                Exit Function
            End If
        Catch ex As Exception
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur : " & ex.Message & " pour " & serveurmel, True)
            DiagSMTP = False
            Exit Function
        End Try

        ' The name is resolved again here and only the first address returned is tried.
        ipAddress = System.Net.Dns.GetHostEntry(serveurmel).AddressList(0)
        ' The port defaults to 25 when smtpport is absent; this value is always looked up in
        ' fisisv32.ini under the chosen section.
        ipEndPoint = New System.Net.IPEndPoint(ipAddress, GetPrivateProfileint(cmdl, "smtpport", 25, "fisisv32.ini"))
        ipsocket = New System.Net.Sockets.Socket(ipAddress.AddressFamily, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
        ' Receive gives up after 10 000 ms without data. SMTPResponse catches that timeout, so a
        ' silent server leaves DiagEtat unchanged and the following state check reports the step
        ' as failed.
        ipsocket.ReceiveTimeout = 10000
        Try
            ipsocket.Connect(ipEndPoint)
        Catch ex As Exception
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur " & serveurmel & vbCrLf & ex.Message, True)
            ipsocket.Close()
            DiagSMTP = False
            Exit Function
        End Try
        System.Windows.Forms.Application.DoEvents()
        If Not ipsocket.Connected Then
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur (non connecte) " & serveurmel, True)
            DiagSMTP = False
            Exit Function
        End If
        ' Reads the greeting; with DiagEtat at -1 this only confirms that a reply arrived.
        SMTPResponse()
        'attendre la reponse à la connexion
        If DiagEtat <> 0 Then 'étape de la connexion 
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur " & serveurmel, True)
            If ipsocket.Connected Then
                ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
                ipsocket.Close()
            End If
            DiagSMTP = False
            Exit Function
        End If
        ' The three named hosts skip this whole extended branch and get the plain HELO sequence
        ' further down.
        If UCase(serveurmel) <> "SMTP.SANTE.WANADOO.FR" And UCase(serveurmel) <> "SMTP.SANTE.ORANGE.FR" And UCase(serveurmel) <> "MFSE.LIBERALIS.ORG" Then
            ' EHLO is sent unless Internet/EHLO in fisisv32.ini is 0; its default is 1.
            If GetPrivateProfileint("Internet", "EHLO", 1, "fisisv32.ini") <> 0 Then
                DiagEtat = 10
                tcep.Value = Space(255)
                ' The EHLO domain comes from the section's Domain key, "localhost" when absent,
                ' and is reused to build the test recipient below.
                Res = GetPrivateProfileString(cmdl, "Domain", "localhost", tcep.Value, 255, "fisisv32.ini")
                If Res > 0 Then
                    domainedefaut = VB.Left(tcep.Value, Res)
                Else
                    domainedefaut = "localhost"
                End If
                DiagLog(False, "EHLO " & domainedefaut, True)
                SMTPSend("EHLO " & domainedefaut & vbCrLf)
                SMTPResponse()
                ' State 10 reaches 11 only when the EHLO reply mentions DSN. The lack of it counts
                ' against the result only while Internet/NOTIFY is enabled.
                If DiagEtat <> 11 Then 'étape de la connexion 
                    'si on a une erreur
                    If GetPrivateProfileint("Internet", "NOTIFY", 1, "fisisv32.ini") <> 0 Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas les avis de non remise (DSN - Delivery Status Notification)", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If
            ' Any exception from the connected check or the shutdown is ignored here and the
            ' sequence continues.
            Try
                If Not ipsocket.Connected Then
                    DiagSMTP = False
                    ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
                    ipsocket.Close()
                    Exit Function
                End If
            Catch ex As Exception
            End Try

            ' Only protocol 2 with a non-zero smtplogin value sends AUTH LOGIN. The three replies
            ' must contain 334, 334 and then 235 for states 20, 21 and 22 to reach 21, 22 and 23.
            If iprotocole = 2 Then ' amsmtplogin
                If GetPrivateProfileint(cmdl, "smtplogin", 0, INIFile) <> 0 Then
                    Dim smtplogin64 As String
                    Dim smtppassword64 As String
                    DiagEtat = 20
                    DiagLog(False, "AUTH LOGIN", True)
                    SMTPSend("AUTH LOGIN" & vbCrLf)
                    SMTPResponse()
                    If DiagEtat <> 21 Then 'étape de la connexion 
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                    ' The state is forced to the next stage even after a rejected step, so the
                    ' remaining AUTH lines are still sent and logged.
                    DiagEtat = 21
                    Res = GetPrivateProfileString(cmdl, "Smtpuser", "", tcep.Value, 255, INIFile)
                    smtplogin64 = VB.Left(tcep.Value, Res)
                    ' Smtpuser and Smtppassword are sent exactly as stored. The log shows the
                    ' login decoded with Internet.Base64Decode and masks the password as
                    ' asterisks.
                    DiagLog(False, Internet.Base64Decode(smtplogin64), True)
                    SMTPSend(smtplogin64 & vbCrLf)
                    SMTPResponse()
                    If DiagEtat <> 22 Then 'étape de la connexion 
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                    DiagEtat = 22
                    Res = GetPrivateProfileString(cmdl, "Smtppassword", "", tcep.Value, 255, INIFile)
                    smtppassword64 = VB.Left(tcep.Value, Res)

                    DiagLog(False, "********", True)
                    SMTPSend(smtppassword64 & vbCrLf)
                    SMTPResponse()
                    If DiagEtat <> 23 Then 'étape de la connexion 
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If
            ' State 11 expects a reply containing OK or exactly "250 " to move to 12. ENVID=TEST
            ' is appended unless Internet/ENVID is 0.
            DiagEtat = 11
            If GetPrivateProfileint("Internet", "ENVID", 1, "fisisv32.ini") <> 0 Then
                DiagLog(False, "MAIL FROM: <" & dom & "> ENVID=TEST", True)
                SMTPSend("MAIL FROM: <" & dom & "> ENVID=TEST" & vbCrLf)
            Else
                DiagLog(False, "MAIL FROM: <" & dom & ">", True)
                SMTPSend("MAIL FROM: <" & dom & ">" & vbCrLf)
            End If
            SMTPResponse()
            ' When the sender with ENVID is refused, a warning is logged and the same MAIL FROM is
            ' retried without the ENVID option; only the retry's refusal is logged as an error.
            If DiagEtat <> 12 Then 'étape de la connexion 
                If GetPrivateProfileint("Internet", "ENVID", 1, "fisisv32.ini") <> 0 Then
                    DiagLog(False, "", True)
                    DiagLog(False, "*** ATTENTION *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                    DiagLog(False, "*** ATTENTION *** ou ce serveur ne supporte pas l'option ENVID - Modifiez vos paramètres SMTP avancés", True)
                    DiagLog(False, "", True)
                    DiagSMTP = False
                End If
                If GetPrivateProfileint("Internet", "ENVID", 1, "fisisv32.ini") <> 0 Then
                    DiagEtat = 11
                    DiagLog(False, "MAIL FROM: <" & dom & ">", True)
                    SMTPSend("MAIL FROM: <" & dom & ">" & vbCrLf)
                    SMTPResponse()
                    If DiagEtat <> 12 Then 'étape de la connexion 
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                        DiagLog(False, "*** ERREUR *** Vérifiez votre adresse de retour", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If
            ' A server that dropped the connection after MAIL FROM ends the test here with False.
            If Not ipsocket.Connected Then
                DiagLog(False, "Connexion Fermée", True)
                DiagSMTP = False
                Exit Function
            End If
            ' The recipient is a fixed local part on the EHLO domain, so the test only checks that
            ' the server accepts relaying to it; no message data is ever sent.
            DiagEtat = 11
            If GetPrivateProfileint("Internet", "NOTIFY", 1, "fisisv32.ini") <> 0 Then
                DiagLog(False, "RCPT TO: <01349@349.01." & domainedefaut & "> NOTIFY=FAILURE", True)
                SMTPSend("RCPT TO: <01349@349.01." & domainedefaut & "> NOTIFY=FAILURE" & vbCrLf)
            Else
                DiagLog(False, "RCPT TO: <01349@349.01." & domainedefaut & ">", True)
                SMTPSend("RCPT TO: <01349@349.01." & domainedefaut & ">" & vbCrLf)
            End If
            SMTPResponse()
            ' A refused recipient with NOTIFY=FAILURE is retried without the option, after making
            ' sure the connection is still open.
            If DiagEtat <> 12 Then 'étape de la connexion 
                If GetPrivateProfileint("Internet", "NOTIFY", 1, "fisisv32.ini") <> 0 Then
                    DiagLog(False, "", True)
                    DiagLog(False, "*** ATTENTION *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                    DiagLog(False, "*** ATTENTION *** ou ce serveur ne supporte pas l'option NOTIFY - Modifiez vos paramètres SMTP avancés", True)
                    DiagLog(False, "", True)
                    DiagSMTP = False
                End If
                If Not ipsocket.Connected Then
                    DiagLog(False, "Connexion Fermée", True)
                    DiagSMTP = False
                    Exit Function
                End If
                If GetPrivateProfileint("Internet", "NOTIFY", 1, "fisisv32.ini") <> 0 Then
                    DiagEtat = 11
                    DiagLog(False, "RCPT TO: <01349@349.01." & domainedefaut & ">", True)
                    SMTPSend("RCPT TO: <01349@349.01." & domainedefaut & ">" & vbCrLf)
                    SMTPResponse()
                    If DiagEtat <> 12 Then 'étape de la connexion 
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If
        End If
        ' HELO path for the three named hosts. HELO is checked from state 12, where a reply
        ' containing 250 gives 13, followed by plain MAIL FROM and RCPT TO with the same 11-to-12
        ' checks.
        If UCase(serveurmel) = "SMTP.SANTE.WANADOO.FR" Or UCase(serveurmel) = "SMTP.SANTE.ORANGE.FR" Or UCase(serveurmel) = "MFSE.LIBERALIS.ORG" Then
            DiagEtat = 12
            DiagLog(False, "HELO localhost", True)
            SMTPSend("HELO localhost" & vbCrLf)
            SMTPResponse()
            If DiagEtat <> 13 Then 'étape de la connexion 
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Réponse du serveur incorrecte", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If
            DiagEtat = 11
            DiagLog(False, "MAIL FROM: <" & dom & ">", True)
            SMTPSend("MAIL FROM: <" & dom & ">" & vbCrLf)
            SMTPResponse()
            If DiagEtat <> 12 Then 'étape de la connexion 
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                DiagLog(False, "*** ERREUR *** Vérifiez votre adresse de retour", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If
            DiagEtat = 11
            DiagLog(False, "RCPT TO: <01349@349.01." & domainedefaut & ">", True)
            SMTPSend("RCPT TO: <01349@349.01." & domainedefaut & ">" & vbCrLf)
            SMTPResponse()
            If DiagEtat <> 12 Then 'étape de la connexion 
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If
        End If
        ' The session ends by shutting and closing the socket without sending any further command;
        ' a socket already dropped is only logged.
        If Not ipsocket.Connected Then
            DiagLog(False, "Connexion Fermée", True)
            DiagSMTP = False
        Else
            ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
        End If
    End Function

    ''' <summary>
    ''' Tests the mailbox. It resolves and connects to the POP3 server on port 110, then sends USER,
    ''' PASS, LIST and one RETR per message reported, checking DiagEtat after each reply. Unlike
    ''' DiagSMTP, any failed step closes the socket and returns False at once, and True is returned
    ''' only when every step succeeds.
    ''' </summary>
    Public Function DiagPOP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Dim popserveur As String
        Dim poplogin As String
        Dim poppassword As String
        Dim resultat As Boolean
        Dim i As Integer
        Dim cmdl As String
        Dim res As Integer
        Dim tcep As New VB6.FixedLengthString(255)
        Dim INIFile As String = ""
        Dim prefixe As String = ""
        Select Case iprotocole
            Case 1 ' TCS
                INIFile = "rss.ini" : prefixe = ""
            Case 2 ' SV32
                INIFile = "fisisv32.ini" : prefixe = ""
            Case 3 ' SV32
                INIFile = "fisisv32.ini" : prefixe = "WS_"
        End Select
        'verifier si serveur pop general (sans cle) ou serveur pop par cps
        If iprotocole = 1 Then
            ' Same section rule as DiagSMTP, keyed on Pop3Server: under protocol 1 the "8" section
            ' replaces the "0" one when the latter has no server.
            cmdl = prefixe & "0" & codeps & cleps
            If GetPrivateProfileString(cmdl, "Pop3Server", "", tcep.Value, 255, INIFile) = 0 Then
                cmdl = prefixe & "8" & codeps & cleps
            End If
        Else
            cmdl = prefixe & "0" & codeps & cleps
        End If

        res = GetPrivateProfileString(cmdl, "Pop3Server", "", tcep.Value, 255, INIFile)
		popserveur = VB.Left(tcep.Value, res)
		' When Pop3Login is empty or missing, the value under Pop3Login.Inactif is used as the
		' login.
		res = GetPrivateProfileString(cmdl, "Pop3Login", "", tcep.Value, 255, INIFile)
		If res = 0 Then
			res = GetPrivateProfileString(cmdl, "Pop3Login.Inactif", "", tcep.Value, 255, INIFile)
		End If
		poplogin = VB.Left(tcep.Value, res)
        res = GetPrivateProfileString(cmdl, "Pop3Password", "", tcep.Value, 255, INIFile)
        poppassword = VB.Left(tcep.Value, res)

		' Starting at -1 lets the greeting read below move the state to 0 whatever the greeting
		' says.
		DiagEtat = -1
		DiagLog(True, "Connexion au serveur : " & popserveur, True)
		
		If Len(Trim(popserveur)) = 0 Then
			DiagLog(False, "ERREUR : serveur non défini", True)
			DiagPOP = False
			Exit Function
        End If

        ' Resolution failure is caught and logged; on success only the first address is used.
        Try
            ipAddress = System.Net.Dns.GetHostEntry(popserveur).AddressList(0)
        Catch ex As Exception
            DiagLog(False, "ERREUR : serveur invalide " & ex.Message, True)
            DiagPOP = False
            Exit Function
        End Try
        ' The POP port is fixed at 110 and is not read from the INI file.
        ipEndPoint = New System.Net.IPEndPoint(ipAddress, 110)
        ' The socket family follows the resolved address, IPv4 or IPv6.
        If ipAddress.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
            ipsocket = New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
        ElseIf ipAddress.AddressFamily = Net.Sockets.AddressFamily.InterNetworkV6 Then
            ipsocket = New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetworkV6, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
        End If
        ipsocket.ReceiveTimeout = 10000
        Try
            ipsocket.Connect(ipEndPoint)
        Catch ex As Exception
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur " & popserveur & vbCrLf & ex.Message, True)
            ipsocket.Close()
            DiagPOP = False
            Exit Function
        End Try
        System.Windows.Forms.Application.DoEvents()
        If Not ipsocket.Connected Then
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur (non connecte) " & popserveur, True)
            DiagPOP = False
            Exit Function
        End If
        ' SMTPResponse is reused for POP3; it only reads one block and feeds it to traitedata.
        SMTPResponse()
        If DiagEtat <> 0 Then 'étape de la connexion 
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur " & popserveur, True)
            If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            DiagPOP = False
            Exit Function
        End If

        ' In state 0 a "+OK" reply to USER gives state 1. Under protocol 1 that same reply also
        ' sets DiagNbMsg from the text after "+OK ".
        DiagLog(False, "USER " & poplogin, True)
        SMTPSend("USER " & poplogin & vbCrLf)
        SMTPResponse() 'attendre la reponse à la commande 'USER'
        If DiagEtat <> 1 Then 'étape de la connexion 
            If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            DiagPOP = False
            Exit Function
        End If

        ' The password is sent in clear over the socket but only a masked form goes to the log. A
        ' "+OK" reply moves state 1 to 2.
        DiagLog(False, "PASS ********", True)
        SMTPSend("PASS " & poppassword & vbCrLf)
        SMTPResponse()
        If DiagEtat <> 2 Then 'étape de la connexion 
            If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            DiagPOP = False
            Exit Function
        End If
        ' The LIST reply may arrive in several blocks. State 2 reaches 3 only when a block, after
        ' trailing CR and LF are stripped, ends with ".".
        DiagLog(False, "LIST", True)
        SMTPSend("LIST" & vbCrLf)
        SMTPResponse()
        i = 0
        ' Up to 10 more reads are attempted while the list terminator is still missing. With the
        ' 10-second receive timeout, a stalled list gives up after roughly 110 seconds at most.
        Do While DiagEtat = 2 And i < 10
            SMTPResponse()
            i = i + 1
        Loop
        If DiagEtat <> 3 Then 'étape de la connexion
            If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            DiagPOP = False
            Exit Function
        End If
        ' Each message from 1 to DiagNbMsg is fetched with RETR, and no DELE is sent, so messages
        ' stay on the server. DiagNbMsg of 0 skips the loop and the test passes.
        For i = 1 To DiagNbMsg

            ' Reset to 3 before every RETR. State 4 is reached only when the block read by that
            ' single receive ends with the "." terminator.
            DiagEtat = 3
            DiagLog(False, "RETR " & i, True)
            SMTPSend("RETR " & i & vbCrLf)
            SMTPResponse()
            If DiagEtat <> 4 Then 'étape de la connexion
                If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
                ipsocket.Close()
                DiagPOP = False
                Exit Function
            End If
        Next i
        ' Normal end of the POP session: the socket is shut and released before returning True.
        ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
        ipsocket.Close()
        ipsocket = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Pumps window messages until nsec seconds have passed or DiagEtat equals etat, whichever
    ''' comes first; a state already equal to etat still runs the loop body once.
    ''' </summary>
    Public Sub DiagWait(ByRef nsec As Short, ByRef etat As Short)
        Dim Tt As Date
        Tt = DateAdd(DateInterval.Second, nsec, Now)
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While Now < Tt And DiagEtat <> etat
    End Sub
	
	''' <summary>
	''' Checks the card-reader stack. It reads the API versions from structure 0, lists the reader
	''' hardware and its software from structures 1 onwards, checks the reader software version, and
	''' compares the reader clock with the computer's date. Every check logs its result; failures
	''' only set the return value to False and the remaining checks still run.
	''' </summary>
	Public Function DiagLecteur() As Boolean
		Dim bCasTLA As Boolean
		Dim bLecteurOK As Boolean
		Dim lVER As Integer
		Dim Frame1 As String
		Dim res As Integer
		Dim ssvbloc As InterfaceSSV.SSVBloc
		Dim Fields() As String
        Dim sTemp3 As New VB6.FixedLengthString(32000)
        Dim NomLeci As New VB6.FixedLengthString(255)
        Dim nActe As Integer
		Dim nActeCamp As Integer
		Dim nActeTLA As Integer
		Dim nActeVIT As Integer
		Dim nActePSS As Integer
		Dim LoginActeur As String
		Dim nFiChpT2 As Integer
		Dim nFiChpT2Camp As Integer
		Dim nFiChpT2TLA As Integer
		Dim nFiChpT2SV As Integer
		Dim nFiChpT2PSS As Integer
		Dim nFoChp As Integer
		'lecteur generation 3 carte tla
		Dim nbSCTLAfield As Integer ' nombre de champ pour une carte tla
		Dim nFiSCTLA As Integer ' numeros des champs des cartes tla
		Dim nFiChpT2VIT As Integer
		Dim nSCTLA As Integer ' numeros des champs des cartes tla
		Dim VitaleSupportSWI As Boolean ' vrai pasur Vitale 001
		Dim VERLecteur As Integer
		Dim VERActe As Integer
		Dim sInfo As String
		Dim V_IDPS As String
		Dim V_etab As String
		Dim i As Integer
		' Vérifier la version du logiciel lecteur
		bCasTLA = False
		' Vérifier la version des API
		On Error Resume Next
		' Under On Error Resume Next any runtime error, such as a missing field index or a failed
		' conversion, skips its statement and the checks continue.
		DiagLecteur = True
		System.Windows.Forms.Application.DoEvents()
        DiagLog(True, "Vérification du lecteur SESAM-Vitale", True)

		' Minimum values the versions are compared with: 318 for the first API value, 310 for the
		' next two, 330 for ordinary reader software and 210 when a TLA software is present.
		nFiChpT2 = 318
		nFiChpT2TLA = 310
		nFiChpT2SV = 310
		nFoChp = 210
		nFiChpT2Camp = 330
		
		' A non-zero return here skips every structure read, leaving VERActe, nActe and nActeCamp
		' at 0 and all version checks below reporting incorrect versions.
		VERLecteur = FISISV_LireConfiguration()
		If VERLecteur = 0 Then
			sTemp3.Value = New String(" "c, 32000)
            ' Structure 0 is accepted only when the call returns 60. Its first three fields are
            ' turned into numbers with Val, which gives 0 for non-numeric text.
            res = FISISV_RecupStruct(0, sTemp3.Value, 32000)
			If res = 60 Then
				ssvbloc = InterfaceSSV.SSVBuffer2Bloc(sTemp3.Value)
				VERActe = Val(ssvbloc.Fields(0))
				nActe = Val(ssvbloc.Fields(1))
				nActeCamp = Val(ssvbloc.Fields(2))
            Else
                DiagLog(False, "     Impossible de vérifier la version des API (erreur " & res & ")", True)
                DiagLecteur = False
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la version des API (erreur " & VERLecteur & ")", True)
            DiagLecteur = False
        End If


        'Test the version of the API interface '2006-Avril-05 FSE V2
        If VERActe < nFiChpT2 Then
            ' Each of the three values is compared with its own threshold, and each comparison can
            ' independently mark the test as failed.
            DiagLog(False, "     Bibliothèque SSV : " & VERActe & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque SSV : " & VERActe & " (OK)", True)
        End If
        If nActe < nFiChpT2TLA Then
            DiagLog(False, "     Bibliothèque GALSS : " & nActe & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque GALSS : " & nActe & " (OK)", True)
        End If
        If nActeCamp < nFiChpT2SV Then
            DiagLog(False, "     Bibliothèque PSS : " & nActeCamp & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque PSS : " & nActeCamp & " (OK)", True)
        End If
        ' Lire la configuration de toutes les applications
        If VERLecteur = 0 Then
            ' Structures are read from index 1 upwards for as long as the call returns 61. Each
            ' block is parsed and logged as one reader with its list of software.
            i = 0
            V_IDPS = ""
            Do
                i = i + 1
                sTemp3.Value = New String(" "c, 32000)
                res = FISISV_RecupStruct(i, sTemp3.Value, 32000)
                If res = 61 Then
                    ssvbloc = InterfaceSSV.SSVBuffer2Bloc(sTemp3.Value)
                    Dim j As Integer
                    Dim LeIndex As Integer
                    If i = 1 Then V_IDPS = ssvbloc.Fields(0)
                    DiagLog(False, "Constructeur : " & ssvbloc.Fields(0), True)
                    DiagLog(False, "Type de lecteur : " & ssvbloc.Fields(1), True)
                    DiagLog(False, "Numéro de série : " & ssvbloc.Fields(2), True)
                    DiagLog(False, "OS lecteur : " & ssvbloc.Fields(3), True)
                    DiagLog(False, "Nombre de logiciels : " & ssvbloc.Fields(4), True)
                    Dim nbsoft As Integer
                    nbsoft = CShort(VB.Trim(ssvbloc.Fields(4)))
                    ' After five reader fields, each software takes four fields: name, version,
                    ' creation date and checksum. With two programs the fields are 5 to 8 and 9 to
                    ' 12.
                    LeIndex = 5
                    For j = 1 To nbsoft
                        DiagLog(False, "Logiciel numéro " & j & " : ", True)
                        DiagLog(False, "     Nom du logiciel : " & ssvbloc.Fields(LeIndex), True)
                        DiagLog(False, "     Numéro de version du logiciel : " & ssvbloc.Fields(LeIndex + 1), True)
                        DiagLog(False, "     Date de création du logiciel : " & SpecDate(VB.Trim(ssvbloc.Fields(LeIndex + 2))), True)
                        DiagLog(False, "     Checksum du logiciel : " & ssvbloc.Fields(LeIndex + 3), True)
                        ' A software name containing TLA or EI96 supplies nActeVIT, the version
                        ' checked below, and TLA also switches the check to the lower TLA
                        ' threshold.
                        If InStr(ssvbloc.Fields(LeIndex), "TLA", CompareMethod.Text) <> 0 Then
                            nActeVIT = Val(ssvbloc.Fields(LeIndex + 1))
                            bCasTLA = True
                        End If
                        If InStr(ssvbloc.Fields(LeIndex), "EI96", CompareMethod.Text) <> 0 Then
                            nActeVIT = Val(ssvbloc.Fields(LeIndex + 1))
                        End If
                        LeIndex = LeIndex + 4
                    Next j
                    DiagLog(False, "**********", True)
                End If
            Loop While res = 61
            ' Leaving the loop with i still 1 means the very first call did not return 61, so no
            ' reader information was found.
            If i = 1 Then
                DiagLog(False, "     Impossible de vérifier la version du logiciel lecteur", True)
                DiagLecteur = False
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la version du logiciel lecteur", True)
            DiagLecteur = False
        End If
        'Test the version of the reader firmware l'étape suivante ne fonctionne pas avec les lecteurs multi-application (car il risque de chercher des infos protégé)
        If VERLecteur = 0 Then
            sTemp3.Value = New String(" "c, 32000)
            res = FISISV_RecupStruct(1, sTemp3.Value, 32000)
            ' Uses the fields of ssvbloc as last parsed, where field 4 is the software count and
            ' field 5 the first name. A single non-TLA software is compared against 330.
            If UCase(VB.Left(ssvbloc.Fields(5), 3)) <> "TLA" And Val(ssvbloc.Fields(4)) = 1 Then
                If nActeVIT < nFiChpT2Camp Then
                    DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (Version incorrecte)", True)
                    DiagLecteur = False
                Else
                    DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (OK)", True)
                End If
            Else
                ' When no TLA or EI96 software supplied a version, nActeVIT is still 0. The log
                ' then asks for a manual check, and the result is not set to False.
                If nActeVIT = 0 Then
                    DiagLog(False, "     Logiciel lecteur : impossible de vérifier le logiciel lecteur", True)
                    DiagLog(False, "                        sur un lecteur TLA ou multi-applicatif.", True)
                    DiagLog(False, "                        Vous devez vérifier manuellement les numéros de", True)
                    DiagLog(False, "                        versions des logiciels installés dans le lecteur.", True)
                Else
                    If bCasTLA Then
                        If nActeVIT < nFoChp Then
                            DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (Version incorrecte)", True)
                            DiagLecteur = False
                        Else
                            DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (OK)", True)
                        End If
                    Else
                        If nActeVIT < nFiChpT2Camp Then
                            DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (Version incorrecte)", True)
                            DiagLecteur = False
                        Else
                            DiagLog(False, "     Logiciel lecteur : " & nActeVIT & " (OK)", True)
                        End If
                    End If
                End If
            End If
        End If

        DiagLog(False, "Vérification de la date et de l'heure du lecteur", True)
        DiagLog(False, "     Ordinateur : " & SpecDate(VB6.Format(Now, "YYYYMMDDhhnn")), True)
        ' The reader date comes back as text in the same YYYYMMDDhhnn layout as the computer date
        ' formatted above it.
        res = FISISV_LireDateLecteur(G_resVitale, NomLeci.Value, 255)
        If res = 0 Then
            DiagLog(False, "     Lecteur : " & SpecDate(VB.Trim(NomLeci.Value)), True)
            ' Only the first 8 characters, the YYYYMMDD part, are compared, so any time difference
            ' within the same calendar day passes.
            If VB.Left(NomLeci.Value, 8) <> VB.Left(VB6.Format(Now, "YYYYMMDDhhnn"), 8) Then
                DiagLog(False, "     Il y a trop une trop grande différence entre la date de votre lecteur et la date de votre ordinateur.", True)
                DiagLecteur = False
            Else
                DiagLog(False, "     (OK)", True)
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la date et l'heure du lecteur", True)
            DiagLecteur = False
        End If


    End Function


    ''' <summary>
    ''' Reformats a YYYYMMDDhhnn string as DD/MM/YYYY hh:nn by slicing fixed positions. A shorter
    ''' string yields empty pieces, because Mid returns "" past the end of the string.
    ''' </summary>
    Function SpecDate(ByRef P As String) As String

        SpecDate = Mid(P, 7, 2) & "/" & Mid(P, 5, 2) & "/" & Mid(P, 1, 4) & " " & Mid(P, 9, 2) & ":" & Mid(P, 11, 2)

        Exit Function


    End Function

    ''' <summary>
    ''' Checks the file system. It counts files in the mailbox directory, in each of its subfolders
    ''' and in the Windows temp folder, then reports free and total space on the drives holding the
    ''' mailboxes, the databases, Windows and the temp folder. Each warning sets False, but every
    ''' section still runs.
    ''' </summary>
    Public Function DiagDisque() As Boolean
        Dim VITALE_PATH As String
        Dim x As String
        Dim EspLibre, EspTotal As Double
        Dim EspLibreBrut, EspTotalBrut As Double
        Dim NBO, nrb As Integer

        Dim EspLibreGo, EspTotalGo As Double
        Dim f, d As String
        Dim kz As Integer
        Dim nboi As Integer
        Dim rep() As String


        Dim nret As Integer
        Dim tcepini As New VB6.FixedLengthString(1000)

        On Error Resume Next
        DiagDisque = True
        System.Windows.Forms.Application.DoEvents()

        DiagLog(True, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Vérification du système de fichiers", True)
        ' The mailbox root is read with a 1000-character buffer and always ends with a backslash
        ' before use.
        nret = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", tcepini.Value, 1000, tcecini)
        VITALE_PATH = VB.Left(tcepini.Value, nret)
        If VB.Right(VITALE_PATH, 1) <> "\" Then VITALE_PATH = VITALE_PATH & "\"

        Dim NbFichiers, NbRep, NbSousFichiers, NbSousRep As Integer
        NbFichiers = 0 : NbRep = 0
        ' CompterFichiers fills both counters through ByRef arguments, which is why they are reset
        ' to 0 before every call.
        CompterFichiers(VITALE_PATH, NbFichiers, NbRep)
        DiagLog(False, " ", True)
		DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire " & VITALE_PATH & " : " & CStr(NbFichiers) & " fichier(s), " & CStr(NbRep) & " dossier(s)", True)
		'Obtenir une liste de tous les sous repertoires dans le répertoire de travail


        f = Dir(VITALE_PATH, FileAttribute.Directory)
        ' The full list of entries is collected before CompterFichiers is called on any of them.
        ' Dir() keeps one enumeration, so a nested Dir call during the loop would restart it.
        kz = 0
        Do While Len(f) > 0
            If f <> "." And f <> ".." Then
                kz = kz + 1
                ' rep is grown one slot at a time and used from index 1, leaving element 0 empty,
                ' so the loop below runs 1 to kz.
                ReDim Preserve rep(kz)
                rep(kz) = f
            End If
            f = Dir()
        Loop
        For nboi = 1 To kz
            NbFichiers = 0 : NbRep = 0
            CompterFichiers(VITALE_PATH & rep(nboi), NbFichiers, NbRep)
            ' Entries for which CompterFichiers leaves NbRep at -1 are not logged.
            If NbRep <> -1 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "    Boîte aux lettres " & rep(nboi) & " : " & CStr(NbFichiers) & " fichier(s)", True)
            End If
        Next nboi
        ' GetTempPath writes the temp folder into the same buffer reused for the INI reads;
        ' StringFromBuffer extracts the path from it.
        GetTempPath(1000, tcepini.Value)
        NbFichiers = 0 : NbRep = 0
        CompterFichiers(StringFromBuffer(tcepini.Value), NbFichiers, NbRep)
        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire temporaire " & StringFromBuffer(tcepini.Value) & " : " & CStr(NbFichiers) & " fichier(s), " & CStr(NbRep) & " dossier(s)", True)

        ' More than 1000 files or more than 50 folders in the temp folder is reported as needing
        ' cleanup and marks the test as failed.
        If NbFichiers > 1000 Or NbRep > 50 Then
            DiagLog(False, "    ATTENTION : le répertoire temporaire de Windows contient trop de fichiers", True)
            DiagLog(False, "                ce qui risque de diminuer les performances du système.", True)
            DiagLog(False, "                Ce répertoire doit être nettoyé.", True)
            DiagDisque = False
        End If

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire " & VITALE_PATH, True)
        ' Only the first character of the path, the drive letter, is passed to
        ' CalculerEspaceLibre, which fills the free and total figures through its arguments.
        nret = CalculerEspaceLibre(VB.Left(VITALE_PATH, 1), EspLibreBrut, EspLibre, EspLibreGo, EspTotalBrut, EspTotal, EspTotalGo)
        ' A total of 2 in the Go figure is shown as "more than 2 Go" instead of exact numbers, and
        ' the free figure is shown the same way when it is also 2.
        If EspTotalGo = 2 Then
            If EspLibreGo = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & EspTotal & " Mo (" & EspTotalGo & " Go)", True)
            ' Free share rounded to a whole percent: 512 free of 2048 gives 25%.
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(EspLibre * 100 / EspTotal, "0") & "%", True)
        End If
        ' Below 100 in the EspLibre figure (the unit the log prints as Mo), the drive is flagged
        ' as short of space.
        If EspLibre < 100 Then
            DiagLog(False, "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        'vitale
        nret = GetPrivateProfileString("general", "basefactu", "c:\TransCAM\bd\sesam32.mdb", tcepini.Value, 1000, tcecini)
        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire des bases de données TransCAM", True)
        ' Only the drive letter of the database path from the basefactu key matters here; the file
        ' itself is not checked.
        nret = CalculerEspaceLibre(VB.Left(tcepini.Value, 1), EspLibreBrut, EspLibre, EspLibreGo, EspTotalBrut, EspTotal, EspTotalGo)
        If EspTotalGo = 2 Then
            If EspLibreGo = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & EspTotal & " Mo (" & EspTotalGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(EspLibre * 100 / EspTotal, "0") & "%", True)
        End If
        If EspLibre < 100 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        'windows
        nret = GetWindowsDirectory(tcepini.Value, 100)
        DiagLog(False, " ", True)
        ' The first character returned by GetWindowsDirectory is taken as the system drive letter.
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Disque SYSTEME " & VB.Left(tcepini.Value, 1) & ": ", True)
        nret = CalculerEspaceLibre(VB.Left(tcepini.Value, 1), EspLibreBrut, EspLibre, EspLibreGo, EspTotalBrut, EspTotal, EspTotalGo)
        If EspTotalGo = 2 Then
            If EspLibreGo = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & EspTotal & " Mo (" & EspTotalGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(EspLibre * 100 / EspTotal, "0") & "%", True)
        End If
        ' The system drive uses a higher limit of 200 where the other three drives use 100.
        If EspLibre < 200 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : l'espace libre sur votre disque système est insuffisant", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "                  ce qui risque de diminuer les performances du système.", True)
            DiagDisque = False
        End If
        ' The temp path is fetched again because the buffer was overwritten by the previous calls.
        GetTempPath(1000, tcepini.Value)
        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire temporaire " & Mmain.StringFromBuffer(tcepini.Value), True)
        nret = CalculerEspaceLibre(VB.Left(tcepini.Value, 1), EspLibreBrut, EspLibre, EspLibreGo, EspTotalBrut, EspTotal, EspTotalGo)
        If EspTotalGo = 2 Then
            If EspLibreGo = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & EspLibre & " Mo (" & EspLibreGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & EspTotal & " Mo (" & EspTotalGo & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(EspLibre * 100 / EspTotal, "0") & "%", True)
        End If

        If EspLibre < 100 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Fin vérification du système de fichiers", True)

    End Function

    ''' <summary>
    ''' Sends one command line as ASCII, so characters outside ASCII are replaced by "?". On an
    ''' exception the socket is shut and closed; the callers ignore the Boolean and notice the
    ''' problem through DiagEtat on the next read.
    ''' </summary>
    Private Function SMTPSend(ByVal strMsg As String) As Boolean
        Dim sData() As Byte
        Try
            sData = System.Text.Encoding.ASCII.GetBytes(strMsg.ToCharArray)
            ipsocket.Send(sData, sData.Length, 0)
            SMTPSend = True
        Catch ex As Exception
            ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            SMTPSend = False
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Reads one block from the socket and hands it to traitedata. A timeout or closed socket is
    ''' logged and the socket closed, leaving DiagEtat as it was so the caller's state check reports
    ''' the step as failed.
    ''' </summary>
    Private Sub SMTPResponse()
        Dim ret As Integer
        ' New [Byte](20000) allocates 20 001 bytes; a reply longer than that needs further reads.
        Dim buffer As Byte() = New [Byte](20000) {}
        Dim resp As String = Nothing
        Try
            ret = ipsocket.Receive(buffer, buffer.Length, 0)
            resp = System.Text.Encoding.ASCII.GetString(buffer, 0, ret)
            traitedata(resp, Len(resp))
        Catch ex As Exception
            DiagLog(False, "SMTPResponse Error: " & ex.ToString, True)
            If ipsocket.Connected Then ipsocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            ipsocket.Close()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Logs the raw reply and advances DiagEtat according to the current state and the reply text.
    ''' States 0 to 4 follow the POP3 session, 10 to 13 the SMTP commands, and 20 to 23 the AUTH
    ''' LOGIN exchange.
    ''' </summary>
    Sub traitedata(ByVal buffer As String, ByVal size As Integer)

        If size > 65000 Then
            size = 65000
        End If
        Dim temp As String
        ' VB Trim removes only spaces, so trailing CR and LF characters still need the loop below.
        temp = Trim(buffer)
        DiagLog(False, temp, False)
        Dim index As Integer
        ' Strips CR and LF from the end one character at a time: "+OK 2\r\n" becomes "+OK 2".
        ' Lines inside a multi-line reply keep their line breaks.
        For index = Len(temp) To 1 Step -1
            Select Case Asc(VB.Right(temp, 1))
                Case 13 ' retour cariot
                    temp = VB.Left(temp, Len(temp) - 1)
                Case 10 ' saut ligne
                    temp = VB.Left(temp, Len(temp) - 1)

                Case Else
                    Exit For
            End Select
        Next index
        Select Case DiagEtat

            ' **************** serveur smtp ou pop 
            Case -1
                ' Any first reply moves -1 to 0, even an empty one; an empty block changes no
                ' other state.
                DiagEtat = 0 ' pour ne pas avoir de messages erreurs
                ' connexion au serveur
            Case 0
                ' A "+OK" reply to USER moves 0 to 1; anything else leaves the state at 0, and
                ' DiagPOP then stops.
                If VB.Left(temp, 3) = "+OK" Then DiagEtat = 1
                ' attendre la reponse de 'USER '
            Case 1
                If VB.Left(temp, 3) = "+OK" Then
                    If iprotocole = 1 Then
                        ' Under protocol 1 the count is read from the USER reply: "+OK 3" gives 3,
                        ' and non-numeric text after "+OK " gives 0 through Val.
                        DiagNbMsg = Val(Mid(temp, 5))
                    End If
                    DiagEtat = 2
                End If
                ' attendre la reponse de 'PASS '
            Case 2
                If VB.Left(temp, 3) = "+OK" Then
                    If iprotocole <> 1 Then
                        ' For the other protocols the count comes from the PASS reply, and only
                        ' when everything after "+OK " is numeric: "+OK 3" gives 3, while "+OK 3
                        ' messages" gives 0.
                        If IsNumeric(Mid(temp, 5)) Then
                            DiagNbMsg = Val(Mid(temp, 5))
                        Else
                            DiagNbMsg = 0
                        End If
                    End If
                End If
                ' A reply ending with "." moves 2 to 3. After PASS this happens only if the block
                ' also contains the LIST terminator, otherwise LIST's own reply does it.
                If VB.Right(temp, 1) = "." Then DiagEtat = 3
                ' attendre la reponse de 'LIST '
            Case 3
                ' State 3 moves to 4 when the RETR block ends with the multi-line terminator ".".
                If VB.Right(temp, 1) = "." Then DiagEtat = 4

                ' ******************** serveur smtp

                ' reponse à la commande 'EHLO '
            Case 10
                ' A non-zero InStr result counts as True here, so any EHLO reply mentioning DSN in
                ' any position moves 10 to 11.
                If InStr(UCase(temp), "DSN", CompareMethod.Text) Then DiagEtat = 11
                ' attendre la reponse de 'MAIL ' ou 'RCPT '

            Case 11
                ' State 11 accepts any reply containing OK, in any letter case, as acceptance of
                ' MAIL FROM or RCPT TO.
                If InStr(UCase(temp), "OK", CompareMethod.Text) Or temp = "250 " Then DiagEtat = 12
                ' reponse à la commande 'HELO '
            Case 12
                ' The HELO reply only needs to contain 250 anywhere to move 12 to 13.
                If InStr(UCase(temp), "250", CompareMethod.Text) Then DiagEtat = 13

                ' *************** smtp pour apop

            Case 20
                '334 XXXXXXXXXXXXXXXXXXXXXXXXXX
                If InStr(UCase(temp), "334", CompareMethod.Text) Then DiagEtat = 21
                ' reponse à la commande smtplogin
            Case 21
                '334 XXXXXXXXXXXXXXXXXXXXXXXXXXX
                If InStr(UCase(temp), "334", CompareMethod.Text) Then DiagEtat = 22
                ' reponse à la commande smtppassword
            Case 22
                '235 XXXXXXXXXXXXXXXXXXXXXXXXXXX
                If InStr(UCase(temp), "235", CompareMethod.Text) Then DiagEtat = 23

        End Select

    End Sub

    Private Sub _btnTest_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnTest_3.Click

    End Sub
End Class
