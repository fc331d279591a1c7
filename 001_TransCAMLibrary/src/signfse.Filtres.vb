' Handles the SignFSE form's filter controls, its news panel, its layout and its load and close
' steps. Each filter edit raises the shared bSelectChange flag, and some edits also start Timer1.
' A right-click on any state check box is routed to one handler that opens the paramSelections
' dialog and then rebuilds the selection. Load restores colours, geometry, timer and default
' button from INI files, runs a one-time layout migration, then loads practitioners and the list,
' and sets LoadOK only at the end. FormClosed writes the geometry and column widths back, may flag
' a purge, and closes the shared recordset.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Class SignFSE
    Inherits System.Windows.Forms.Form

    Private Sub cDateFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateFSE.KeyPress
        ' The text box is overwritten with whatever Strfse.trtpmdate returns for this key press,
        ' so the date formatting rule lives entirely in that routine and not in this handler.
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
    End Sub

    Private Sub ckFS_Click(ByRef Index As Short, ByRef Value As Short)
        MsgBox("Erreur CKFS_CLIQK")
    End Sub

    Private Sub ckFS_MouseDown(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)

    End Sub

    ''' <summary>
    ''' Check box 1 acts as a master switch: while it is checked, the other eight state boxes are
    ''' disabled and only it counts. Unchecking it re-enables all eight. Their checked states are
    ''' left untouched either way.
    ''' </summary>
    Private Sub Ckfs1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs1.CheckStateChanged
        If Ckfs1.Checked Then
            Me.CkFS2.Enabled = False
            Me.CkFS3.Enabled = False
            Me.CkFS4.Enabled = False
            Me.ckFS5.Enabled = False
            Me.Ckfs6.Enabled = False
            Me.CkFS7.Enabled = False
            Me.CkFS8.Enabled = False
            Me.CkFS9.Enabled = False
        Else
            Me.CkFS2.Enabled = True
            Me.CkFS3.Enabled = True
            Me.CkFS4.Enabled = True
            Me.ckFS5.Enabled = True
            Me.Ckfs6.Enabled = True
            Me.CkFS7.Enabled = True
            Me.CkFS8.Enabled = True
            Me.CkFS9.Enabled = True
        End If
        ' Any change to the state filters marks the selection as dirty, so that code reading
        ' bSelectChange knows the list must be rebuilt.
        Me.bSelectChange = True
    End Sub

    Private Sub Ckfs1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs1.MouseDown
        ' Integer division turns the MouseButtons flag into a small code: Left (&H100000) gives 1
        ' and Right (&H200000) gives 2. The same trick on ModifierKeys gives Shift 1, Control 2
        ' and Alt 4.
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))

        ' Only a right-click opens the selection settings. A left-click falls through and the
        ' check box toggles as usual.
        If Button = 2 Then
            Dim Dialog As New paramSelections
            ' The dialog mode follows the selected tab: any tab whose caption contains "TLA" opens
            ' the TLA settings, and every other tab opens the PDT settings.
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") Then
                Dialog.Mode = paramSelections.e_Mode.FACT_TLA
            Else
                Dialog.Mode = paramSelections.e_Mode.FACT_PDT
            End If
            Dialog.ShowDialog()
            Dialog.Dispose()
            Dialog = Nothing
            ' Both first-init flags are cleared before Initselect runs. Without this, new settings
            ' made in the dialog would not be picked up for either tab.
            Me.pdt_premiereinitok = False
            Me.tla_premiereinitok = False
            Call Me.Initselect()
        End If
    End Sub


    Private Sub CkFS2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS2.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS2.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        ' The button code is multiplied back by 1048576 to rebuild a MouseButtons value, so a
        ' right-click here (2 becomes &H200000) reaches Ckfs1_MouseDown as a right-click. The
        ' coordinates make a round trip through twips and are not used by the target.
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS3.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS3.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS4.CheckStateChanged
        bSelectChange = True
    End Sub


    Private Sub CkFS4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS4.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckFS5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS5.CheckStateChanged
        bSelectChange = True
        ' Besides marking the selection dirty, this box restarts Timer1, whose interval Load reads
        ' from the INI file (1000 ms by default).
        Timer1.Enabled = True
    End Sub

    Private Sub ckFS5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckFS5.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub Ckfs6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs6.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub Ckfs6_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs6.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS7.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS7_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS7.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS8.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS8_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS8.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS9.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS9_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS9.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(mimpgrid._PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(mimpgrid._PixelsToTwipsY(eventArgs.Y))
        Call Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * 1048576, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub cNoFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoFSE.TextChanged
        bSelectChange = True
    End Sub

    Private Sub cNoFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoFSE.KeyPress
        ' Each key press is passed to conv_keyascii before the control sees it. The three number
        ' fields (FSE, lot and SS) share this filtering.
        Call Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
        bSelectChange = True
    End Sub

    Private Sub cNoLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoLot.KeyPress
        Call Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    Private Sub cNoSS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoSS.TextChanged
        ' Typing in this field restarts Timer1 in the same way as check box 5 and the patient
        ' field.
        Timer1.Enabled = True
        bSelectChange = True
    End Sub

    Private Sub cNoSS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoSS.KeyPress
        Call Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub


    Private Sub comboPrat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboPrat.SelectedIndexChanged
        ' -1 is the numeric value of True in VB, so this has the same effect as the True
        ' assignments in the other handlers.
        bSelectChange = -1
        ' On the TLA tab, a practitioner change also drops the current row selection and resets
        ' the action buttons, so no button stays active for a row that may no longer apply.
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") Then
            ListeFS.ClearSelection()
            Call PositionnerBoutons(False)
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' CheckState 1 is Checked. The first box stores the current year-and-week stamp under
        ' "dejavu", and the second stores "aucune" = 1. The panel is hidden in both cases.
        If Check1.CheckState = 1 Then
            Call declare32.WritePrivateProfileString("actualites", "dejavu", VB6.Format(Now, "yyyyww"), tcecini)
        End If
        If Check2.CheckState = 1 Then
            Call declare32.WritePrivateProfileString("actualites", "aucune", "1", tcecini)
        End If
        Frameactualites.Visible = False

    End Sub


    Private Sub cPatient_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPatient.TextChanged
        Timer1.Enabled = True
        bSelectChange = True
    End Sub

    ' Ramène un tampon annee+semaine sur six chiffres (semaine sur deux chiffres).
    Private Function SemaineNormalisee(ByVal tampon As Integer) As Integer
        ' For example, 12345 gives 1234 * 100 + 5 = 123405, so the last digit becomes a two-digit
        ' week. A value of 100000 or more is returned unchanged.
        If tampon < 100000 Then Return (tampon \ 10) * 100 + (tampon Mod 10)
        Return tampon
    End Function

    Private Sub SignFSE_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
        ' The page name is built from the same year-and-week stamp that the news panel stores
        ' under "dejavu".
        Call WebBrowser1.Navigate(New System.Uri("http://www.actualites.example/" & VB6.Format(Now, "yyyyww") & ".htm"))
    End Sub


    Public Sub SignFSE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iRetVal As Short
        Dim sBoutonDef As Short
        Dim stposte As String


        Frameactualites.Visible = False
        ' LoadOK stays False for the whole load and is set True only as the last step, so it marks
        ' a fully initialised form.
        LoadOK = False
        ' Outside TLA mode, the second tab page is removed, leaving a single tab.
        If Not modeTLA Then
            If Tabstrip1.TabPages.Count > 1 Then
                Tabstrip1.TabPages.Remove(Tabstrip1.TabPages.Item(1))
            End If
        End If

        bTabChanged = False

        bSelectChange = 0

        Call PositionnerPDT_TLA()

        oklirevitale = 0
        oklirecps = 0

        stposte = Space(255)
        ' GetPrivateProfileString returns the number of characters copied, so Left(stposte,
        ' iRetVal) strips the space padding of the 255-character buffer. The string is then read
        ' as an OLE colour. A missing key yields "0", which FromOle turns into black.
        iRetVal = declare32.GetPrivateProfileString("specia" & wspecia, "couleurpl", "0", stposte, 250, fisisoinini)
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(VB.Left(stposte, iRetVal))
        iRetVal = declare32.GetPrivateProfileString("specia" & wspecia, "couleurpg", "0", stposte, 250, fisisoinini)
        ListeFS.BackColor = System.Drawing.ColorTranslator.FromOle(VB.Left(stposte, iRetVal))

        ' Defaults are a 637 x 404 window at 0,0 when the INI file has no saved geometry.
        Me.Width = declare32.GetPrivateProfileint("signfse", "widthn", 637, tcecini)
        Me.Height = declare32.GetPrivateProfileint("signfse", "heightn", 404, tcecini)
        Me.Top = declare32.GetPrivateProfileint("signfse", "topn", 0, tcecini)
        Me.Left = declare32.GetPrivateProfileint("signfse", "leftn", 0, tcecini)

        ' Both sides go through the same pixel-to-twip scale, so this is really a pixel test. A
        ' window saved below or to the right of the primary screen is moved back to its top or
        ' left edge.
        If mimpgrid._PixelsToTwipsY(Me.Top) > mimpgrid._PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) Then
            Me.Top = 0
        End If
        If mimpgrid._PixelsToTwipsX(Me.Left) > mimpgrid._PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) Then
            Me.Left = 0
        End If
        Timer1.Interval = declare32.GetPrivateProfileint("signfse", "timer", 1000, tcecini)

        ' BoutonDef picks the default button further down: 2 makes bSigner the default, and any
        ' other value, including the default 1, makes bEnvoi the default.
        sBoutonDef = CShort(declare32.GetPrivateProfileint("signfse", "BoutonDef", 1, tcecini))

        ' The flag is cleared after the settings are read, so the initial selection starts clean
        ' before Initselect builds it.
        bSelectChange = False

        Call Initselect()

        Call InitGrid()

        ' This is a one-time layout migration. The flag defaults to 1, the block runs once, and
        ' then the flag is written as 0 so it never runs again for this INI file.
        If declare32.GetPrivateProfileint("signfse", "premierlancement140", 1, tcecini) = 1 Then
            Call declare32.WritePrivateProfileString("signfse", "Check5Def", "0", tcecini)
            ckFS5.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' At 15 twips per pixel, 9435 twips is 629 pixels and 9555 twips is 637 pixels. This
            ' widens only a window left at the exact old width to match the new default.
            If mimpgrid._PixelsToTwipsX(Me.Width) = 9435 Then
                Me.Width = mimpgrid._TwipsToPixelsX(9555)
            End If
            If ListeFS.Columns(0).Width < 47 Then
                ListeFS.Columns(0).Width = 47
            End If
            If ListeFS.Columns(1).Width < 33 Then
                ListeFS.Columns(1).Width = 33
            End If
            ListeFS.Columns(4).Width = 83
            ListeFS.Columns(5).Width = 60
            ' Columns 3 and 7 are resized only when column 6 is below its minimum, so a user who
            ' already widened column 6 keeps their other widths.
            If ListeFS.Columns(6).Width < 153 Then
                ListeFS.Columns(3).Width = 78
                ListeFS.Columns(6).Width = 153
                ListeFS.Columns(7).Width = 24
            End If
            Call declare32.WritePrivateProfileString("signfse", "premierlancement140", "0", tcecini)
        End If

        ' Practitioners are loaded before the list, and both are loaded after Initselect and
        ' InitGrid, which this order relies on.
        Call LoadPraticien()
        Call LoadFS()

        ' In batch search mode the first practitioner entry is selected and every state shown.
        If ModeRechercheLot = 1 Then
            comboPrat.SelectedIndex = 0
            Ckfs1.Checked = True
        End If

        iSelectAuto = CShort(declare32.GetPrivateProfileint("signfse", "selectauto", 1, tcecini))
        ' The selectauto setting defaults to 1. A non-zero value runs the bAuto click handler
        ' directly, as if the user had pressed it.
        If iSelectAuto Then
            bAuto_Click(bAuto, New System.EventArgs())
        End If

        ' Any row selection left by the load or by the auto step is dropped, so the buttons below
        ' are set up for an empty selection.
        If ListeFS.RowCount > 0 Then
            ListeFS.ClearSelection()
        End If

        Call PositionnerBoutons(False)

        If sBoutonDef = 2 Then
            VB6.SetDefault(bSigner, True)
        Else
            VB6.SetDefault(bEnvoi, True)
        End If

        LoadOK = True
    End Sub

    Private Sub SignFSE_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim Width As Short
        Dim Height As Short

        ' While the window is very small or minimised, sizes such as ListeFS.Height can come out
        ' negative and raise errors. On Error Resume Next skips each failing assignment and keeps
        ' going.
        On Error Resume Next
        Width = CShort(Me.ClientRectangle.Width)
        ' Two pixels are kept back from the client height. The buttons sit in two rows, 49 and 25
        ' pixels above that reduced height.
        Height = CShort(Me.ClientRectangle.Height - 2)

        Frame1.Width = (Width - 4)
        ListeFS.Width = (Width - 4)
        ListeFS.Height = (Height - ListeFS.Top - 50)
        Tabstrip1.Width = (Width - 4)

        bAuto.Top = (Height - 49)
        bSigner.Top = (Height - 49)

        bImpARL.Top = (Height - 49)
        bTrans.Top = (Height - 25)
        bDelete.Top = (Height - 25)

        bRien.Top = (Height - 25)
        bEnvoi.Top = (Height - 25)
        bARL.Top = (Height - 49)

        ' btok is anchored 10 pixels from the right edge.
        btok.Left = (Width - btok.Width - 10)
        btok.Top = (Height - 25)
        ' If the form is wider than 639 pixels plus btok and a 4-pixel margin, bDelete keeps
        ' bARL's width. Otherwise it stretches up to btok's left edge. For example, a 75-pixel
        ' btok puts the threshold at 718 pixels.
        If Width > 639 + btok.Width + 4 Then
            bDelete.Width = bARL.Width
        Else
            bDelete.Width = (btok.Left - bARL.Left)
        End If
        Call PositionnerPDT_TLA()

    End Sub

    Private Sub SignFSE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim sPos As String
        Dim dEbut As Date
        Dim maselect As DAO.Recordset

        ' Geometry is saved only in the Normal state, so maximised or minimised bounds never
        ' overwrite the restore size that Load reads back.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            sPos = Trim(Str(Me.Width))
            Call declare32.WritePrivateProfileString("signfse", "widthn", sPos, tcecini)
            sPos = Trim(Str(Me.Height))
            Call declare32.WritePrivateProfileString("signfse", "heightn", sPos, tcecini)
            sPos = Trim(Str(Me.Top))
            Call declare32.WritePrivateProfileString("signfse", "topn", sPos, tcecini)
            sPos = Trim(Str(Me.Left))
            Call declare32.WritePrivateProfileString("signfse", "leftn", sPos, tcecini)
        End If

        ' Columns 0 to 7 are stored under the 1-based keys col1widthn to col8widthn.
        sPos = Trim(Str(ListeFS.Columns(0).Width))
        Call declare32.WritePrivateProfileString("signfse", "col1widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(1).Width))
        Call declare32.WritePrivateProfileString("signfse", "col2widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(2).Width))
        Call declare32.WritePrivateProfileString("signfse", "col3widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(3).Width))
        Call declare32.WritePrivateProfileString("signfse", "col4widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(4).Width))
        Call declare32.WritePrivateProfileString("signfse", "col5widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(5).Width))
        Call declare32.WritePrivateProfileString("signfse", "col6widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(6).Width))
        Call declare32.WritePrivateProfileString("signfse", "col7widthn", sPos, tcecini)
        sPos = Trim(Str(ListeFS.Columns(7).Width))
        Call declare32.WritePrivateProfileString("signfse", "col8widthn", sPos, tcecini)

        ' Clearing both first-init flags makes the next opening of the form rebuild both
        ' selections from scratch.
        pdt_premiereinitok = False : tla_premiereinitok = False


        ' The purge check runs only while purgeafaire is 0. Once either test sets it to 1, later
        ' closes skip the query until the value is reset elsewhere.
        If declare32.GetPrivateProfileint("purge", "purgeafaire", 0, tcecini) = 0 Then
            dEbut = Now
            Dim SQL_str As String = "select count(*) as nomb from stockage_DES"
            ' The row count of stockage_DES is compared against nombresel (default 20000). The
            ' elapsed time of the query, in whole seconds, is compared against dureesel (default
            ' 20). Either test can set the purge flag on its own.
            maselect = bdd.OpenRecordset(SQL_str, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If maselect.EOF And maselect.EOF Then
            Else
                If maselect.Fields("nomb").Value > declare32.GetPrivateProfileint("purge", "nombresel", 20000, tcecini) Then
                    Log("Nombre de selection max dépassée ... proposition de purge")
                    Call declare32.WritePrivateProfileString("purge", "purgeafaire", "1", tcecini)
                End If
            End If
            If DateDiff(DateInterval.Second, dEbut, Now) > declare32.GetPrivateProfileint("purge", "dureesel", 20, tcecini) Then
                Log("Durée de selection max dépassée ... proposition de purge")
                Call declare32.WritePrivateProfileString("purge", "purgeafaire", "1", tcecini)
            End If
            maselect.Close() : maselect = Nothing
        End If

        ' The shared recordset is closed and released before fermer_gestion_fse runs, which is the
        ' last step of closing.
        If Not rsfse Is Nothing Then
            rsfse.Close() : rsfse = Nothing
        End If
        Call fermer_gestion_fse()
    End Sub

End Class
