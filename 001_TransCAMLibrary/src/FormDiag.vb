' Runs four indexed diagnostics from a form and shows each result with three overlapping
' indicators: orange while pending, green on success, red on failure. Load reads the practitioner
' identifiers from the database into DiagNoCps and DiagCleCps. Every log file name is built from
' these two fields, so the test handler, the log viewer and the archive step must build names the
' same way. Each test writes its trace to its own log under the Diag folder. Clicking any
' indicator opens that log, and the archive button reruns all tests and packs the logs and
' configuration files into one compressed file.
Imports System.Windows.Forms.Form
Imports System
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing
Partial Public Class FormDiag
    ''' <summary>
    ''' Identifier set in Load; it is embedded in every log and archive file name, e.g. "12345678"
    ''' with key "9" gives Diag123456789POP.log.
    ''' </summary>
    Public DiagNoCps As String
    Public DiagCleCps As String

    ''' <summary>
    ''' Index selects the test: 0 mailbox, 1 sending server, 2 and 3 the two local checks. The bound
    ''' of rouge is used to index btnTest, orange and vert as well, so all four control arrays must
    ''' have the same size.
    ''' </summary>
    Private Sub btnTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTest.Click
        Dim Index As Short = btnTest.GetIndex(eventSender)
        Dim okErr As Boolean
        Dim i As Short

        ' Buttons stay disabled for the whole test, so no second test can start and write to the
        ' diagnostic log at the same time.
        For i = 0 To rouge.UBound
            btnTest(i).Enabled = False
        Next

        orange(Index).Visible = True
        rouge(Index).Visible = False
        vert(Index).Visible = False
        Cursor.Current = Cursors.WaitCursor

        Dim RepDiag As String
        RepDiag = My.Application.Info.DirectoryPath
        ' Adds a trailing backslash only when it is missing, so a root folder such as "C:\" does
        ' not become "C:\\".
        If VB.Right(RepDiag, 1) <> "\" Then RepDiag = RepDiag & "\"
        RepDiag = RepDiag & "Diag\"
        ' Dir returns an empty string when the folder does not exist, and only then is it created.
        If Dir(RepDiag, FileAttribute.Directory) = vbNullString Then MkDir(RepDiag)
        ' Lets the orange indicator and the wait cursor repaint before a test that may take a
        ' while.
        System.Windows.Forms.Application.DoEvents()


        ' The log file must be set before the test call so that its trace goes to this test's
        ' file. The file name uses the untrimmed identifiers, but the tests get trimmed ones.
        Select Case Index

            Case 0

                ' diag de la boite au lettres
                interface_entree_debug.setFichierDiagnostic(RepDiag & "Diag" & DiagNoCps & DiagCleCps & "POP.log")

                okErr = mDiagnostic.DiagPOP(Trim(DiagNoCps), Trim(DiagCleCps))

            Case 1

                ' diag du serveur d'envoi de fichier
                interface_entree_debug.setFichierDiagnostic(RepDiag & "Diag" & DiagNoCps & DiagCleCps & "SMTP.log")

                okErr = mDiagnostic.DiagSMTP(Trim(DiagNoCps), Trim(DiagCleCps))

            Case 2

                interface_entree_debug.setFichierDiagnostic(RepDiag & "Diag" & DiagNoCps & DiagCleCps & "LECTEUR.log")

                okErr = mDiagnostic.DiagLecteur()

            Case 3

                interface_entree_debug.setFichierDiagnostic(RepDiag & "Diag" & DiagNoCps & DiagCleCps & "DISQUE.log")

                okErr = mDiagnostic.DiagDisque()

                ' Clears any progress text that the disk test left in Label1 through the progress
                ' callback.
                Label1.Text = ""

            ' An unknown index leaves okErr False, so that indicator turns red.
            Case Else

        End Select

            If okErr = True Then
                rouge(Index).Visible = False
                orange(Index).Visible = False
                vert(Index).Visible = True
            Else
                rouge(Index).Visible = True
                orange(Index).Visible = False
                vert(Index).Visible = False
            End If

            For i = 0 To rouge.UBound
                btnTest(i).Enabled = True
            Next i
            System.Windows.Forms.Cursor.Current = declare32.vbnormal
    End Sub

    ''' <summary>
    ''' Shows every indicator as pending first, then runs the tests one after another through
    ''' btnTest_Click. Each call re-enables the buttons at its end, so the last loop only restores
    ''' the final state.
    ''' </summary>
    Private Sub btnTestAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTestAll.Click
        Dim index As Short
        'reinit all
        For index = 0 To rouge.UBound
            orange(index).Visible = True
            rouge(index).Visible = False
            vert(index).Visible = False
            btnTest(index).Enabled = False
            System.Windows.Forms.Application.DoEvents()
        Next index

        For index = 0 To rouge.UBound
            btnTest_Click(btnTest.Item(index), New System.EventArgs())
            System.Windows.Forms.Application.DoEvents()
        Next index

        For index = 0 To rouge.UBound
            btnTest(index).Enabled = True
            System.Windows.Forms.Application.DoEvents()
        Next index

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Every error is skipped, so a missing file or a failed launch does not stop the rest of
        ' the list from being built.
        On Error Resume Next

        Dim rep_TransCAM As String
        Dim rep_windows As String
        Dim rep_box As String
        Dim repPakZIP_decomp_exe As String
        Dim zip_file As String
        Dim liste_fichiers As String = ""
        Dim repCarteGrise As New VB6.FixedLengthString(255)


        ' Reruns all tests first, so the archive holds current logs.
        Call btnTestAll_Click(btnTestAll, New System.EventArgs())

        rep_windows = GetWindowsDir
        If VB.Right(rep_windows, 1) <> "\" Then
            rep_windows = rep_windows & "\"
        End If
        GetWindowsSystemDir()

        If VB.Right(rep_windows, 1) <> "\" Then rep_windows = rep_windows & "\"

        rep_TransCAM = My.Application.Info.DirectoryPath
        If VB.Right(rep_TransCAM, 1) <> "\" Then
            rep_TransCAM = rep_TransCAM & "\"
        End If

        Dim iResult As Integer
        iResult = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", repCarteGrise.Value, 255, tcecini)
        ' GetPrivateProfileString returns the number of characters copied, and Left cuts the
        ' fixed-length buffer to that many. If the key is missing, the default path is used.
        rep_box = VB.Left(repCarteGrise.Value, iResult)


        If VB.Right(rep_box, 1) <> "\" Then
            rep_box = rep_box & "\"
        End If

        zip_file = rep_TransCAM & "Diag\Diag" & DiagNoCps & DiagCleCps & ".CAB"

        repPakZIP_decomp_exe = rep_TransCAM & "CABARC.EXE"

        ' Deletes any earlier archives in Diag so only the new one is left.
        If Dir(rep_TransCAM & "Diag\*.cab", FileAttribute.Normal) <> "" Then Kill(rep_TransCAM & "Diag\*.cab")

        ' Entries are joined with single spaces into one command line; those under the program
        ' and mailbox folders are quoted.
        liste_fichiers = liste_fichiers & """" & rep_TransCAM & "Diag\*.log"" "
        If Dir(fisisoinini, FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & fisisoinini & " "
        ' The bare name "TCSOIN.INI" refers to a file in the Windows folder, so it is prefixed
        ' with that folder. Any other value is used as a path as it stands.
        If UCase(tcecini) = "TCSOIN.INI" Then
            liste_fichiers = liste_fichiers & rep_windows & tcecini & " "
        Else
            If Dir(tcecini, FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & tcecini & " "
        End If
        If Dir(rep_windows & "galss.ini", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & rep_windows & "galss.ini" & " "
        If Dir(rep_windows & "rss.ini", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & rep_windows & "rss.ini" & " "
        If Dir(rep_TransCAM & "transcam.log", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & """" & rep_TransCAM & "transcam.log" & """ "
        If Dir(rep_TransCAM & "FISIcopy.log", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & """" & rep_TransCAM & "FISIcopy.log" & """ "
        If Dir(rep_TransCAM & "FISImaj.log", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & """" & rep_TransCAM & "FISImaj.log" & """ "
        If Dir(rep_windows & "fisisv32.ini", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & rep_windows & "fisisv32.ini" & " "
        If Dir(rep_windows & "flic32c.ini", FileAttribute.Normal) <> "" Then liste_fichiers = liste_fichiers & rep_windows & "flic32c.ini" & " "

        ' DefaultButton2 makes No the default, so the mailbox folder is only added when the user
        ' chooses Yes.
        If MsgBox("Désirez-vous inclure le répertoire des boites aux lettres TransCAM (" & rep_box & ") ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes Then liste_fichiers = liste_fichiers & """" & rep_box & "*.*"" "

        If Dir(repPakZIP_decomp_exe, FileAttribute.Normal) = "" Then
            MsgBox("Impossible de générer le dossier : outil de compression " & repPakZIP_decomp_exe & " non trouvé", MsgBoxStyle.Critical, "TransCAM")
            Exit Sub
        End If

        ' The command runs the archiver on zip_file with the collected list appended as its file
        ' arguments.
        Call Shell("""" & repPakZIP_decomp_exe & """ -p -r n """ & zip_file & """ " & liste_fichiers, AppWinStyle.NormalFocus)

        MsgBox("Le Dossier de diagnostic est stocké dans le fichier compressé suivant : " & vbCrLf & vbCrLf & zip_file & vbCrLf & vbCrLf & vbCrLf & "Vous pouvez transmettre ce fichier au Support Technique DALNERIA " & vbCrLf & "par le moyen de votre choix (Message électronique à 'assistance@logiciel.example', " & vbCrLf & "disquettes, disque ZIP, CD-ROM, ...)" & vbCrLf & vbCrLf, MsgBoxStyle.Information, "TransCAM")

    End Sub


    ''' <summary>
    ''' Callback registered in Load; diagnostic code calls it to show progress text in Label1.
    ''' </summary>
    Public Sub miseAJourProgression(ByVal texte As String)
        Label1.Text = texte
    End Sub

    Private Sub FormDiag_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Registers this form's progress method so the diagnostic routines can report into Label1.
        interface_entree_debug.setTexteProgressionMethode(New interface_entree_debug.texteProgressionCallbackMethode(AddressOf miseAJourProgression))
        Dim index As Short
        Dim recToLookFor As DAO.Recordset
    ' The query only returns a practitioner whose billing identifiers are both present. Otherwise
    ' both fields stay empty, and file names become e.g. DiagPOP.log.
    recToLookFor = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
    With recToLookFor
        If Not .EOF Then
            If iprotocole = 1 Then
                ' Under protocol 1 the national number loses its last character, e.g. "123456789"
                ' gives "12345678". Math.Max keeps the length at zero for an empty value.
                DiagNoCps = VB.Left("" & .Fields("noidentnat").Value, Math.Max(0, Len("" & .Fields("noidentnat").Value) - 1))
                    DiagCleCps = "" & .Fields("cleidentnat").Value
            Else
                DiagNoCps = .Fields("noidentfac").Value
                    DiagCleCps = .Fields("cleidentfac").Value
            End If
        Else
            DiagNoCps = ""
            DiagCleCps = ""
        End If
    End With
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Label1.BackColor = Color.Transparent

        For index = 0 To rouge.UBound
            ' All indicators are moved to the left position of rouge(1), so the three colours of
            ' each row overlap and only one is visible at a time.
            orange(index).Left = rouge(1).Left
            vert(index).Left = rouge(1).Left

            orange(index).Visible = True
            vert(index).Visible = False
            rouge(index).Visible = False
            ToolTip1.SetToolTip(btnTest(index), "Cliquez sur ce bouton pour démarrer les tests")
            ToolTip1.SetToolTip(vert(index), "Tests OK : Cliquez sur ce bouton pour visualiser le rapport de tests")
            ToolTip1.SetToolTip(rouge(index), "ERREURS : Cliquez sur ce bouton pour visualiser le rapport de tests")
            ToolTip1.SetToolTip(orange(index), "Cliquez sur ce bouton pour visualiser le dernier rapport de tests")
        Next index
        recToLookFor.Close()
        recToLookFor = Nothing
    End Sub

    ''' <summary>
    ''' Passes rouge(Index) so that rouge_Click resolves the same index from its sender.
    ''' </summary>
    Private Sub orange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles orange.Click
        Dim Index As Short = orange.GetIndex(eventSender)
        rouge_Click(rouge(Index), New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Opens the log of the clicked test. It uses the viewer in the program folder first, then a
    ''' fixed C: path, and finally Notepad. The first two open the log only if it exists.
    ''' </summary>
    Private Sub rouge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rouge.Click
        Dim Index As Short = rouge.GetIndex(eventSender)

        Dim DalneriaPADprogram As String
        Dim DiagFile As String
        Dim pathdiag As String


        DalneriaPADprogram = My.Application.Info.DirectoryPath
        If VB.Right(DalneriaPADprogram, 1) <> "\" Then
            DalneriaPADprogram = DalneriaPADprogram & "\"
        End If
        DalneriaPADprogram = DalneriaPADprogram & "FISIpad.exe"

        pathdiag = My.Application.Info.DirectoryPath
        If VB.Right(pathdiag, 1) <> "\" Then
            pathdiag = pathdiag & "\"
        End If
        pathdiag = pathdiag & "Diag\"

        DiagFile = ""

        Select Case Index

            Case 0

                ' These names must match those set in btnTest_Click, or the viewer opens a file
                ' that no test wrote.
                DiagFile = pathdiag & "Diag" & DiagNoCps & DiagCleCps & "POP.log"

            Case 1

                DiagFile = pathdiag & "Diag" & DiagNoCps & DiagCleCps & "SMTP.log"

            Case 2

                DiagFile = pathdiag & "Diag" & DiagNoCps & DiagCleCps & "LECTEUR.log"

            Case 3

                DiagFile = pathdiag & "Diag" & DiagNoCps & DiagCleCps & "DISQUE.log"

        End Select
        If Dir(DalneriaPADprogram, FileAttribute.Normal) <> "" Then
            If Dir(DiagFile, FileAttribute.Normal) <> "" Then Call Shell("""" & DalneriaPADprogram & """ """ & DiagFile & """", AppWinStyle.MaximizedFocus)
        Else
            If Dir("c:\transCAM\fisipad.exe", FileAttribute.Normal) <> "" Then
                If Dir(DiagFile, FileAttribute.Normal) <> "" Then Call Shell("c:\transCAM\fisipad.exe """ & DiagFile & """", AppWinStyle.MaximizedFocus)
            Else
                ' Create new Proceess object
                Dim myPanPdfProcess As New Process
                'Add arguments to command line
                myPanPdfProcess.StartInfo.Arguments = DiagFile
                ' Notepad is started with the log path as its argument, without checking that the
                ' file exists.
                myPanPdfProcess.StartInfo.FileName = "notepad"
                myPanPdfProcess.EnableRaisingEvents = False
                ' Start the application
                myPanPdfProcess.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes rouge(Index) so that rouge_Click opens the same test's log.
    ''' </summary>
    Private Sub vert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vert.Click
        Dim Index As Short = vert.GetIndex(eventSender)
        rouge_Click(rouge(Index), New System.EventArgs())
    End Sub

    Private Sub _btnTest_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnTest_3.Click

    End Sub
End Class
