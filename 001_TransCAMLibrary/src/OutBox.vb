' Shows the departure box's lots in a grid and lets the user change a lot's sending state,
' retransmit, delete, accept, refuse or open its details and errors. LoadLot queries the lots that
' match the five state check boxes and the cPrat and cNoLot fields into the shared rsListeLot
' recordset and fills the grid row by row; PositionnerBoutons then enables the buttons that fit
' the selected lot's ENV_ETAT. Filter edits only set bSelectChange, and Timer1 rebuilds the grid
' on its next tick. Action handlers find the selected lot in rsListeLot by env_code, write to it
' and usually reload at once. Window bounds and column widths are read from tcecini on load and
' written back on close.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Drawing
Imports TransCAM_Library.Interface_Entree_Cps
Imports System.ComponentModel

Public Class OutBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reload flag: filter controls set it to -1, LoadLot sets it back to 0, and Timer1_Tick
    ''' reloads while it is non-zero, so several quick filter edits cost at most one reload per
    ''' tick.
    ''' </summary>
    Dim bSelectChange As Short
    ''' <summary>
    ''' Set when the box is opened from the Scor departure menu (MnuDepartScor_Click); the box shows
    ''' and sends the same lots either way.
    ''' </summary>
    Public pourScor As Boolean

    ''' <summary>
    ''' Open recordset behind the grid, replaced by every LoadLot. Grid row N was filled from record
    ''' N, but lookups go by env_code because the grid can be sorted again by the user.
    ''' </summary>
    Dim rsListeLot As DAO.Recordset

    Private Sub bDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDetail.Click
        ' Reuses the double-click handler for column 0 of the selected row. PositionnerBoutons
        ' enables this button only after a row click, so a row is normally selected.
        Me.Listelot_CellDoubleClick(Me.Listelot, New DataGridViewCellEventArgs(0, Me.Listelot.SelectedRows(0).Index))
    End Sub

    Private Sub bDifférer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDifférer.Click
        Dim li As Short

        On Error GoTo 10

        If Listelot.SelectedRows.Count = 0 Then
            GoTo 10
        End If
        li = Listelot.SelectedRows(0).Index
        ' The grid's lot cell holds text such as "125/7". Val reads only the leading digits (125),
        ' and Format writes them without decimals, so the criterion becomes "env_code = 125".
        rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
        ' Toggles between the two states: a lot waiting to be sent becomes deferred, and a
        ' deferred lot becomes sendable again. Lots in any other state are left unchanged.
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER Then
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_DIFFERE
            rsListeLot.Update()
            Listelot.Rows(li).Cells(3).Value = "A envoyer"
        ElseIf rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_DIFFERE Then
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
            rsListeLot.Update()
            Listelot.Rows(li).Cells(3).Value = "Différé"
        End If
        bSelectChange = -1
        ' LoadLot rebuilds every row from the stored ENV_ETAT values, so the grid ends up showing
        ' the state just written. PositionnerBoutons(0) returns the buttons to their no-selection
        ' layout until the next row click.
        LoadLot()
        PositionnerBoutons(0)
10:
    End Sub

    Private Sub bParamètres_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bParamètres.Click
        interface_librairie.afficherParametresTransmission()
    End Sub

    Private Sub bPurge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bPurge.Click
        ' After the purge the grid is reloaded so that purged lots drop out of the list.
        AutoPurge(3)
        bSelectChange = -1
        LoadLot()
        PositionnerBoutons(0)
    End Sub

    Private Sub bRetFichier_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRetFichier.Click
        Dim result As Short
        Dim rsLot As DAO.Recordset
        Dim wrefsujet As String
        Dim li As Short

        On Error GoTo err_bretfich_click

        result = MsgBox("Voulez-vous vraiment retransmettre le fichier d'envoi contenant ce lot (l'ensemble des lots contenus dans ce fichier seront retransmis) ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Transcam")
        If result = MsgBoxResult.Yes Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            wrefsujet = rsListeLot.Fields("ENV_RSS_SUJET").Value

            ' Selects every lot that shares the selected lot's message subject, i.e. the same send
            ' file. Apostrophes are doubled so that a subject such as L'envoi becomes 'L''envoi'
            ' inside the SQL literal.
            rsLot = base_envoi.OpenRecordset("SELECT DISTINCTROW ENVOI_LOT.* From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_RSS_SUJET)='" & Replace(wrefsujet, "'", "''") & "'));")

            ' Each lot in the file is set to ETATLOT_ENVOIEC, which LoadLot shows as "A envoyer",
            ' so the whole file is picked up by the next transmission.
            Do While rsLot.EOF = False
                rsLot.Edit()
                rsLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOIEC
                rsLot.Update()
                rsLot.MoveNext()
            Loop
            rsLot.Close()
            bSelectChange = -1
            LoadLot()
            PositionnerBoutons(0)
        End If
' Any error, including having no selected row, jumps here and skips the reload.
err_bretfich_click:
    End Sub

    Private Sub bRetransmettre_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRetransmettre.Click
        Dim result As Short
        Dim li As Short

        On Error GoTo err_bretrans_click

        result = MsgBox("Voulez-vous vraiment retransmettre ce lot ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Transcam")

        If result = MsgBoxResult.Yes Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            ' This is the same condition PositionnerBoutons uses to enable this button: the lot
            ' was sent, or its ARL came back with ENV_ACCEPTE false.
            If (rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOYE) Or (rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU And Not (rsListeLot.Fields("ENV_ACCEPTE").Value)) Then
                rsListeLot.Edit()
                rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
                rsListeLot.Update()
                ' Only this cell is updated here and no LoadLot follows, so the other rows and the
                ' button states stay as they were.
                Listelot.Rows(li).Cells(3).Value = "A envoyer"
            End If
        End If
err_bretrans_click:
    End Sub

    Private Sub bSupprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bSupprimer.Click
        Dim li As Short
        li = Listelot.SelectedRows(0).Index
        ' mGestionLot receives the lot code and the shared recordset. The grid is reloaded only
        ' when the call returns True.
        If mGestionLot.supprimerLot(Val(Listelot.Rows(li).Cells(0).Value), rsListeLot) Then
            bSelectChange = -1
            LoadLot()
            PositionnerBoutons(0)
        End If
    End Sub

    Private Sub BtnAccepter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnAccepter.Click
        Dim li As Short
        li = Listelot.SelectedRows(0).Index
        ' Same pattern as bSupprimer: reload and reset the buttons only when mGestionLot reports
        ' success.
        If mGestionLot.accepter_manuellementLot(Val(Listelot.Rows(li).Cells(0).Value), rsListeLot) Then
            bSelectChange = -1
            LoadLot()
            PositionnerBoutons(0)
        End If
    End Sub

    Private Sub btnRefuser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnRefuser.Click
        Dim li As Short
        li = Listelot.SelectedRows(0).Index
        If mGestionLot.refuser_manuellementLot(Val(Listelot.Rows(li).Cells(0).Value), rsListeLot) Then
            bSelectChange = -1
            LoadLot()
            PositionnerBoutons(0)
        End If
    End Sub

    Private Sub BtnTraite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnTraite.Click
        Dim li As Short
        li = Listelot.SelectedRows(0).Index
        If mGestionLot.traitementManuelLot(Val(Listelot.Rows(li).Cells(0).Value), rsListeLot) Then
            bSelectChange = -1
            LoadLot()
            PositionnerBoutons(0)
        End If

    End Sub

    Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
        Me.Close()
    End Sub

    Private Sub bVisuErreur_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bVisuErreur.Click
        Dim Lotcorbeille As ErreursTrans
        Dim li As Short

        If Listelot.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        On Error Resume Next
        System.Windows.Forms.Application.DoEvents()
        ' Under On Error Resume Next, a failing step is skipped and the following steps still run.
        Lotcorbeille = New ErreursTrans

        If Not rsListeLot.EOF Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            With Lotcorbeille

                .CKNCORN.CheckState = System.Windows.Forms.CheckState.Unchecked
                .NoLotInterneUniquement = True
                ' The error form is limited to this lot's internal number. Its other filters are
                ' blanked before InitGrid and LoadErreur fill it, then it is shown modally.
                .cLot.Text = rsListeLot.Fields("ENV_CODE").Value
                .cFSE.Text = ""
                .cDateErr.Text = ""
                .InitGrid()
                .LoadErreur()
                .ShowDialog()
            End With
            Lotcorbeille = Nothing
        End If

    End Sub

    Private Sub ckLot_Click(ByRef Index As Short, ByRef Value As Short)
        bSelectChange = -1
    End Sub

    Private Sub ckLot_MouseDown(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim Selection As paramSelections

        Selection = New paramSelections
        If Button = 2 Then
            Selection.Mode = paramSelections.e_Mode.CORB_DEPART
            Selection.ShowDialog()
            Selection = Nothing
            InitSelection()
        End If
    End Sub

    Private Sub CkLot1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkLot1.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub CkLot1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkLot1.MouseDown
        ' MouseButtons values are multiples of &H100000: Left &H100000 gives 1, Right &H200000
        ' gives 2 and Middle &H400000 gives 4. The Button = 2 test below therefore means a right
        ' click.
        Dim Button As Short = eventArgs.Button \ &H100000
        ' Modifier keys divided by &H10000 give Shift 1, Control 2 and Alt 4, summed when several
        ' are held.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
        Dim Selection As paramSelections

        Selection = New paramSelections
        If Button = 2 Then
            Selection.Mode = paramSelections.e_Mode.CORB_DEPART
            Selection.ShowDialog()
            ' InitSelection then reapplies the Check1Def to Check5Def values from tcecini. Any box
            ' whose state changes raises CheckStateChanged, which sets bSelectChange so the next
            ' tick reloads.
            Selection.Dispose()
            InitSelection()
        End If
    End Sub

    Private Sub ckLot2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot2.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
        ' Forwards the right click to CkLot1's handler by rebuilding MouseEventArgs with Button *
        ' &H100000 (2 becomes &H200000, Right), so a right click on any of the five boxes opens
        ' the same selection dialog.
        CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckLot3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot3.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot3.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
        CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckLot4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot4.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot4.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
        CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckLot5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot5.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot5.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
        CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
        ' Each keystroke only sets the flag; the query runs on the next Timer1 tick, not once per
        ' character.
        bSelectChange = -1
    End Sub

    Private Sub cPrat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPrat.TextChanged
        bSelectChange = -1
    End Sub

    Private Sub OutBox_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.GotFocus
        ' These shared flags are False while this box has focus and set back to True when it loses
        ' focus.
        oklirevitale = False
        oklirecps = False
    End Sub

    Private Sub OutBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Nomsection As String
        Dim nomproprio As String
        Dim infosMot As String
        Dim Lginfosmot As Short

        ' The 255-space buffer receives the profile value; 250 is the size passed, and the
        ' returned count is the number of characters actually copied.
        infosMot = Space(255)
        Nomsection = "specia" & wspecia
        nomproprio = "couleurpl"
        Lginfosmot = GetPrivateProfileString(Nomsection, nomproprio, "0", infosMot, 250, fisisoinini)

        ' Only the copied characters are kept, and they must be numeric for CInt. With the default
        ' "0", FromOle gives black.
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(VB.Left(infosMot, Lginfosmot)))

        ' Sizes and position are stored in tcecini as twips and converted to pixels here.
        ' FormClosed writes them back through the inverse calls, with defaults of 629 × 404 at
        ' 0,0.
        Me.Width = mimpgrid._TwipsToPixelsX(GetPrivateProfileint("outbox", "widthn", 629, tcecini))
        Me.Height = mimpgrid._TwipsToPixelsY(GetPrivateProfileint("outbox", "heightn", 404, tcecini))
        Me.Top = mimpgrid._TwipsToPixelsY(GetPrivateProfileint("outbox", "topn", 0, tcecini))
        Me.Left = mimpgrid._TwipsToPixelsX(GetPrivateProfileint("outbox", "leftn", 0, tcecini))

        Nomsection = "specia" & wspecia
        nomproprio = "couleurpg"
        Lginfosmot = GetPrivateProfileString(Nomsection, nomproprio, "0", infosMot, 250, fisisoinini)
        Listelot.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(VB.Left(infosMot, Lginfosmot)))
        ' Sets the reload polling period, 1000 ms unless tcecini says otherwise.
        Timer1.Interval = GetPrivateProfileint("outbox", "timer", 1000, tcecini)

        ' The filter boxes are set before the grid's first load, so the first query already uses
        ' the saved defaults.
        InitSelection()

        InitGrid()
        bSelectChange = -1
        LoadLot()
        ' LoadLot selected row 0; clearing it keeps the grid consistent with
        ' PositionnerBoutons(0), which leaves the selection-dependent buttons disabled.
        Listelot.ClearSelection()
        PositionnerBoutons(0)
    End Sub

    Private Sub OutBox_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.LostFocus
        oklirevitale = True
        oklirecps = True
    End Sub

    Private Sub OutBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim dformw As Short
        Dim dformh As Short

        ' Layout is skipped while minimized, when the client size is too small to give usable
        ' sizes.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
        Else
            dformw = Me.ClientSize.Width
            dformh = Me.ClientSize.Height - 2


            Frame1.Width = dformw - 4
            Listelot.Width = dformw - 4
            ' For a 640 × 480 client area, dformh is 478, the grid's height becomes 426 minus its
            ' Top, the upper button row sits at 429 and the lower row at 453.
            Listelot.Height = dformh - Listelot.Top - 52

            bEnvoyer.Top = dformh - 49
            bRetFichier.Top = dformh - 49
            bVisuErreur.Top = dformh - 49
            btnRefuser.Top = dformh - 49
            BtnAccepter.Top = dformh - 49
            bPurge.Top = dformh - 49
            bParamètres.Top = dformh - 49

            bDifférer.Top = dformh - 25
            bRetransmettre.Top = dformh - 25
            BtnTraite.Top = dformh - 25
            bSupprimer.Top = dformh - 25
            bDetail.Top = dformh - 25

            btok.Left = dformw - btok.Width - 9
            btok.Top = dformh - 25
            ' On a wide form bDetail keeps the width of bParamètres; on a narrow one it stretches
            ' to reach btok's left edge.
            If Me.Width > CInt(639 + btok.Width + 4) Then
                bDetail.Width = bParamètres.Width
            Else
                bDetail.Width = btok.Left - bParamètres.Left
            End If
        End If
    End Sub

    Private Sub OutBox_FormClosed(ByVal eventSender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim Nstd As String
        Dim Nsection As String
        Dim Nproprio As String

        ' Bounds are saved only in the Normal state, so maximized or minimized bounds never
        ' replace the last normal size.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before non-negative numbers, and Trim removes it before the
            ' value is written.
            Nstd = Trim(Str(mimpgrid._PixelsToTwipsX(Me.Width)))
            Nsection = "outbox"
            Nproprio = "widthn"
            WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

            Nstd = Trim(Str(mimpgrid._PixelsToTwipsY(Me.Height)))
            Nsection = "outbox"
            Nproprio = "heightn"
            WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

            Nstd = Trim(Str(mimpgrid._PixelsToTwipsY(Me.Top)))
            Nsection = "outbox"
            Nproprio = "topn"
            WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

            Nstd = Trim(Str(mimpgrid._PixelsToTwipsX(Me.Left)))
            Nsection = "outbox"
            Nproprio = "leftn"
            WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)
        End If
        ' Ecriture des largeurs des colonnes
        Nstd = Trim(Str(Listelot.Get_Colwidth(0)))
        Nsection = "outbox"
        Nproprio = "col1widthn"
        ' Column n is saved under key col(n+1)widthn, the same keys InitGrid reads back with its
        ' defaults. Widths are saved whatever the window state.
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(1)))
        Nsection = "outbox"
        Nproprio = "col2widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(2)))
        Nsection = "outbox"
        Nproprio = "col3widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(3)))
        Nsection = "outbox"
        Nproprio = "col4widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(4)))
        Nsection = "outbox"
        Nproprio = "col5widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(5)))
        Nsection = "outbox"
        Nproprio = "col6widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(6)))
        Nsection = "outbox"
        Nproprio = "col7widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

        Nstd = Trim(Str(Listelot.Get_Colwidth(7)))
        Nsection = "outbox"
        Nproprio = "col8widthn"
        WritePrivateProfileString(Nsection, Nproprio, Nstd, tcecini)

    End Sub

    Private Sub InitGrid()
        Dim compt As Short

        ' Under Resume Next, a failing column step is skipped without stopping the rest of the
        ' setup.
        On Error Resume Next
        Listelot.Columns.Clear()
        Listelot.Rows.Clear()

        compt = 0
        ' Columns are named col0 to col7 and are addressed by index elsewhere: 0 lot, 3 state
        ' text, 4 date and so on.
        Listelot.Columns.Add("col" & Trim(Str(compt)), "N° Lot")

        compt = 1
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Praticien")

        compt = 2
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Nbre FSE")

        compt = 3
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Etat")

        compt = 4
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Date dernier envoi")

        compt = 5
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Description du traitement")

        compt = 6
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Sujet du message")

        compt = 7
        Listelot.Columns.Add("col" & Trim(Str(compt)), "Destinataire")

        ' A missing key falls back to the width shown, for example 34 for the lot column.
        Listelot.Set_Colwidth(0, GetPrivateProfileint("outbox", "col1widthn", 34, tcecini))
        Listelot.Set_Colwidth(1, GetPrivateProfileint("outbox", "col2widthn", 66, tcecini))
        Listelot.Set_Colwidth(2, GetPrivateProfileint("outbox", "col3widthn", 31, tcecini))
        Listelot.Set_Colwidth(3, GetPrivateProfileint("outbox", "col4widthn", 66, tcecini))
        Listelot.Set_Colwidth(4, GetPrivateProfileint("outbox", "col5widthn", 113, tcecini))
        Listelot.Set_Colwidth(5, GetPrivateProfileint("outbox", "col6widthn", 267, tcecini))
        Listelot.Set_Colwidth(6, GetPrivateProfileint("outbox", "col7widthn", 307, tcecini))
        Listelot.Set_Colwidth(7, GetPrivateProfileint("outbox", "col8widthn", 240, tcecini))

        ' Applies only to cells holding a date; LoadLot writes "" for lots never sent.
        Listelot.Columns(4).DefaultCellStyle.Format = "dd/MM/yyyy"

    End Sub

    Sub InitSelection()

        ' The integer becomes a CheckState: 0 Unchecked, 1 Checked, 2 Indeterminate. LoadLot tests
        ' only for Checked, so a stored 2 leaves that state out of the filter.
        CkLot1.CheckState = GetPrivateProfileint("outbox", "Check1Def", 1, tcecini)
        ckLot2.CheckState = GetPrivateProfileint("outbox", "Check2Def", 1, tcecini)
        ckLot3.CheckState = GetPrivateProfileint("outbox", "Check3Def", 1, tcecini)
        ' décocher par défaut la case pour ne pas avoir de ralentissement
        ckLot4.CheckState = GetPrivateProfileint("outbox", "Check4Def", 0, tcecini)
        ckLot5.CheckState = GetPrivateProfileint("outbox", "Check5Def", 0, tcecini)
    End Sub

    Sub LoadLot()
        Dim rsSuperv As DAO.Recordset
        Dim rsError As DAO.Recordset
        Dim li As Integer
        Dim col As Short
        Dim nblot As Short
        Dim code As String
        code = ""

        Listelot.Rows.Clear()
        Listelot.ClearSelection()

        ' The previous recordset is closed before being replaced, since rsListeLot is the one
        ' every handler searches.
        If rsListeLot IsNot Nothing Then
            rsListeLot.Close()
            rsListeLot = Nothing
        End If

        Dim ListeFiltreLot As List(Of EtatLot) = New List(Of EtatLot)
        If CkLot1.CheckState = CheckState.Checked Then
            ListeFiltreLot.Add(EtatLot.ETATLOT_AENVOYER)
        End If
        If ckLot2.CheckState = CheckState.Checked Then
            ListeFiltreLot.Add(EtatLot.ETATLOT_DIFFERE)
        End If
        ' One box covers two states, so sent lots and lots queued for resending are listed
        ' together.
        If ckLot3.CheckState = CheckState.Checked Then ' intégration du pointage dans le choix
            ListeFiltreLot.Add(EtatLot.ETATLOT_ENVOYE)
            ListeFiltreLot.Add(EtatLot.ETATLOT_ENVOIEC)
        End If
        Dim FiltreAffichageRecu As Boolean = False
        ' Boxes 4 and 5 add their state to the list and also pass a flag to getLots.
        If ckLot4.CheckState = CheckState.Checked Then
            FiltreAffichageRecu = True
            ListeFiltreLot.Add(EtatLot.ETATLOT_TRAITEMANUELLEMENT)
        End If
        Dim FiltreAffichageEnErreur As Boolean = False
        If ckLot5.CheckState = CheckState.Checked Then
            FiltreAffichageEnErreur = True
            ListeFiltreLot.Add(EtatLot.ETATLOT_ATRAITERMANUELLEMENT)
        End If

        ' cPrat and cNoLot are passed as they are, so a partly typed value is used as soon as the
        ' timer reloads.
        rsListeLot = getLots(ListeFiltreLot, FiltreAffichageRecu, FiltreAffichageEnErreur, Me.cPrat.Text, "", Me.cNoLot.Text)

        ' nblot counts from 1, and the row written is nblot - 1, which always matches the row just
        ' added because the grid was cleared above.
        nblot = 1
        Do While rsListeLot.EOF = False
            ' ORDER BY ERSP_IDENT DESC puts the highest-numbered message first, so the description
            ' column below reads the newest supervision text for this lot.
            rsSuperv = base_envoi.OpenRecordset("select ERSP_LIBELLE from ERREURS_RSP where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' ORDER BY ERSP_IDENT DESC")
            rsError = base_envoi.OpenRecordset("select ERSP_CORRIGEE from ERREURS_RSP where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' AND ERSP_CORRIGEE = False ORDER BY ERSP_IDENT DESC")
            code = getModeLot(rsListeLot)

            Listelot.Rows.Add()

            li = nblot - 1
            col = 0
            ' The lot cell joins ENV_CODE, the mode text and an ARL lot number, falling back to
            ' ENV_ARL_NO_LOT_DRE when ENV_ARL_NO_LOT is 0. For example, code 125, an empty mode
            ' and DRE 7 give "125/7".
            If NullDonneZero(rsListeLot.Fields("ENV_ARL_NO_LOT")) = 0 Then
                Listelot.Rows.Item(li).Cells(col).Value = rsListeLot.Fields("ENV_CODE").Value & code & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT_DRE"))
            Else
                Listelot.Rows.Item(li).Cells(col).Value = rsListeLot.Fields("ENV_CODE").Value & code & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT"))
            End If
            Listelot.Rows.Item(li).Cells(col).Style.BackColor = Color.LightGray

            col = 1

            Listelot.Rows.Item(li).Cells(col).Value = rsListeLot.Fields("ENV_NOM_PRAT").Value

            col = 2

            Listelot.Rows.Item(li).Cells(col).Value = rsListeLot.Fields("ENV_NBRE_FSE").Value

            col = 3
            ' Turns ENV_ETAT into the text shown; ENCOURS and ENVOIEC both display as "A envoyer".
            ' A state not listed leaves the cell empty.
            Select Case rsListeLot.Fields("ENV_ETAT").Value
                Case EtatLot.ETATLOT_ENCOURS
                    Listelot.Rows.Item(li).Cells(col).Value = "A envoyer"
                Case EtatLot.ETATLOT_AENVOYER
                    'lot à envoyer, mais déjà envoyé
                    If NullDonneZero(rsListeLot.Fields("NB_TRANS")) = 0 Then
                        Listelot.Rows.Item(li).Cells(col).Value = "A envoyer"
                    Else
                        Listelot.Rows.Item(li).Cells(col).Value = "A réenvoyer"
                    End If
                Case EtatLot.ETATLOT_ENVOIEC
                    Listelot.Rows.Item(li).Cells(col).Value = "A envoyer"
                Case EtatLot.ETATLOT_DIFFERE
                    Listelot.Rows.Item(li).Cells(col).Value = "Différé"
                Case EtatLot.ETATLOT_ENVOYE
                    ' A provisional ARL shows "En attente"; otherwise NB_TRANS 1 means "Envoyé"
                    ' and any other count means "Réenvoyé".
                    If rsListeLot.Fields("ENV_ARL_PROV").Value = True Then
                        Listelot.Rows.Item(li).Cells(col).Value = "En attente"
                    ElseIf NullDonneZero((rsListeLot.Fields("NB_TRANS"))) = 1 Then
                        Listelot.Rows.Item(li).Cells(col).Value = "Envoyé"
                    Else
                        Listelot.Rows.Item(li).Cells(col).Value = "Réenvoyé"
                    End If
                Case EtatLot.ETATLOT_ARLRECU
                    If rsListeLot.Fields("ENV_ACCEPTE").Value Then
                        Listelot.Rows.Item(li).Cells(col).Value = "Accepté"
                    Else
                        Listelot.Rows.Item(li).Cells(col).Value = "Refusé"
                    End If
                Case EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                    Listelot.Rows.Item(li).Cells(col).Value = "A traiter manuellement"
                Case EtatLot.ETATLOT_TRAITEMANUELLEMENT
                    Listelot.Rows.Item(li).Cells(col).Value = "Traité manuellement"
            End Select


            ' Dernier envoi
            col = 4

            If IsDBNull(rsListeLot.Fields("ENV_DATE_ENVOI").Value) Then
                Listelot.Rows.Item(li).Cells(col).Value = ""
            Else
                Listelot.Rows.Item(li).Cells(col).Value = rsListeLot.Fields("ENV_DATE_ENVOI").Value
            End If

            col = 5
            ' An ARL with no ARL_CODE gets a generated accept or refuse text with the long date.
            ' Otherwise the ARL processing text is shown in lower case, or, failing that, the
            ' newest supervision message.
            If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU And IsDBNull(rsListeLot.Fields("ARL_CODE").Value) Then
                If rsListeLot.Fields("ENV_ACCEPTE").Value = True Then
                    Listelot.Rows.Item(li).Cells(col).Value = "Lot accepté le " & VB6.Format(rsListeLot.Fields("ENV_DATE_ARL").Value, "Long Date")
                Else
                    Listelot.Rows.Item(li).Cells(col).Value = "Lot refusé le " & VB6.Format(rsListeLot.Fields("ENV_DATE_ARL").Value, "Long Date") & " suite à un message de service (code 3xxx)"
                End If
            Else
                If IsDBNull(rsListeLot.Fields("ARL_LIBELLE_TRAIT").Value) Then
                    If Not rsSuperv.EOF Then
                        Listelot.Rows.Item(li).Cells(col).Value = rsSuperv.Fields("ERSP_LIBELLE").Value
                    End If
                Else
                    Listelot.Rows.Item(li).Cells(col).Value = LCase(NullDonneVide(rsListeLot.Fields("ARL_LIBELLE_TRAIT")))
                End If
            End If

            col = 6
            Listelot.Rows.Item(li).Cells(col).Value = NullDonneVide(rsListeLot.Fields("ENV_RSS_SUJET"))
            col = 7
            ' Without ENV_RSS_DEST the cell joins the recipient and the file group, for example
            ' "ABC/F1", or just "F1" when the recipient is empty.
            If NullDonneVide(rsListeLot.Fields("ENV_RSS_DEST")) = "" Then
                Listelot.Rows.Item(li).Cells(col).Value = IIf(NullDonneVide(rsListeLot.Fields("ENV_DESTINATAIRE")) <> "", NullDonneVide(rsListeLot.Fields("ENV_DESTINATAIRE")) & "/", "") & NullDonneVide(rsListeLot.Fields("ENV_REGROUP_FIC"))
            Else
                Listelot.Rows.Item(li).Cells(col).Value = NullDonneVide(rsListeLot.Fields("ENV_RSS_DEST"))
            End If

            ' MoveNext comes before the per-lot recordsets are closed, and the loop stops once EOF
            ' is reached.
            rsListeLot.MoveNext()
            nblot = nblot + 1
            rsSuperv.Close()
            rsSuperv = Nothing
            rsError.Close()
            rsError = Nothing
        Loop


        ' After the loop has walked to EOF, RecordCount covers every lot, so the title count
        ' matches the number of grid rows.
        If rsListeLot.RecordCount = 0 Then
            Me.Text = "Corbeille départ [aucun lot]"
        Else
            ' Row 0 exists whenever RecordCount is non-zero, because each record added a row.
            Listelot.Rows(0).Selected = True
            Me.Text = "Corbeille départ [" & rsListeLot.RecordCount & " lot(s)]"
        End If
        ' Cleared last, so flags set by the check boxes while loading do not trigger another
        ' reload on the next tick.
        bSelectChange = 0
    End Sub

    ''' <summary>
    ''' Called with 0, it only applies the default layout. Called with any other value, it also
    ''' reads the selected row's lot from rsListeLot and enables the buttons that fit its state.
    ''' </summary>
    Sub PositionnerBoutons(ByRef bClickOnListe As Short)
        Dim rssupervision As DAO.Recordset
        Dim li As Short

        On Error GoTo err_ppositionbouton

        bDetail.Enabled = False
        bEnvoyer.Enabled = True
        bDifférer.Enabled = False
        bSupprimer.Enabled = False
        bRetransmettre.Enabled = False
        BtnTraite.Enabled = False
        bRetFichier.Enabled = False
        bPurge.Enabled = True
        bParamètres.Enabled = True

        bDifférer.Text = "Différer l'envoi du lot"
        ' Refuse is enabled only when encoursagrement is non-zero and a row is selected. On the
        ' selected-row path it is forced off again further down.
        If (encoursagrement) = 0 Or Listelot.SelectedRows.Count = 0 Then
            btnRefuser.Enabled = False
        Else
            btnRefuser.Enabled = True
        End If
        BtnAccepter.Enabled = False
        bVisuErreur.Enabled = False

        ' The lot-specific steps below need a selected row. When there is none, SelectedRows(0)
        ' raises and control goes to the handler at the end.
        If bClickOnListe = 0 Then
            Exit Sub
        End If



        li = Listelot.SelectedRows(0).Index
        rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))


        ' bVisuErreur is enabled only when at least one ERREURS_RSP row exists for this lot.
        rssupervision = base_envoi.OpenRecordset("select ERSP_LIBELLE from ERREURS_RSP where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' ORDER BY ERSP_IDENT DESC", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rssupervision.EOF Then
            bVisuErreur.Enabled = False
        Else
            bVisuErreur.Enabled = True
        End If
        rssupervision.Close()

        bDetail.Enabled = True
        ' The defer button's caption follows the toggle bDifférer_Click performs; it stays
        ' disabled in every other state.
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER Then
            bDifférer.Text = "Différer l'envoi du lot"
            bDifférer.Enabled = True
        ElseIf rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_DIFFERE Then
            bDifférer.Text = "Réactiver l'envoi du lot"
            bDifférer.Enabled = True
        End If
        BtnAccepter.Text = "Accepter manuellement"
        ' Delete is allowed for lots never sent: empty ENV_DATE_ENVOI for the waiting, deferred or
        ' queued states, plus ENCOURS and ARLRECU. It is blocked once a lot has been sent and
        ' while it awaits manual handling.
        Select Case rsListeLot.Fields("ENV_ETAT").Value
            Case EtatLot.ETATLOT_ENCOURS
                bSupprimer.Enabled = True
                BtnAccepter.Enabled = False
            Case EtatLot.ETATLOT_AENVOYER 'lot non envoye

                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    bSupprimer.Enabled = False
                Else
                    BtnAccepter.Enabled = False
                    bSupprimer.Enabled = True
                End If

            Case EtatLot.ETATLOT_DIFFERE 'lot differe, mais deja envoyé
                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    bSupprimer.Enabled = False
                Else
                    BtnAccepter.Enabled = False
                    bSupprimer.Enabled = True

                End If

            Case EtatLot.ETATLOT_ENVOYE
                bSupprimer.Enabled = False
            Case EtatLot.ETATLOT_ARLRECU
                bSupprimer.Enabled = True
                BtnAccepter.Enabled = False
                ' For a refused ARL, BtnAccepter is relabelled "A traiter manuellement" and
                ' enabled.
                If Not rsListeLot.Fields("ENV_ACCEPTE").Value Then
                    BtnAccepter.Enabled = True
                    BtnAccepter.Text = "A traiter manuellement"
                End If


            Case EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                bSupprimer.Enabled = False
                BtnAccepter.Enabled = False
            Case EtatLot.ETATLOT_ENVOIEC
                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    bSupprimer.Enabled = False
                Else
                    bSupprimer.Enabled = True
                    BtnAccepter.Enabled = False
                End If
        End Select

        btnRefuser.Enabled = False

        ' This condition is the one bRetransmettre_Click checks again before writing, so both
        ' retransmit buttons follow the same rule.
        If (rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOYE) Or (rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU And Not (rsListeLot.Fields("ENV_ACCEPTE").Value)) Then
            bRetransmettre.Enabled = True
            bRetFichier.Enabled = True
            If encoursagrement <> 0 Then
            End If
        Else
            bRetransmettre.Enabled = False
            bRetFichier.Enabled = False
        End If

        BtnTraite.Text = "Traitement manuel du lot"
        ' In the manual-handling state the button starts handling; once a lot has been handled,
        ' the same button prints it.
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT Then
            BtnTraite.Enabled = True
        ElseIf rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_TRAITEMANUELLEMENT Then
            BtnTraite.Text = "Imprimer le lot"
            BtnTraite.Enabled = True
        Else
            BtnTraite.Enabled = False
        End If

        Exit Sub

' Restores the default layout when any step fails, for example no selected row or a lot not found.
err_ppositionbouton:
        bDetail.Enabled = False
        bEnvoyer.Enabled = True
        bDifférer.Enabled = False
        bSupprimer.Enabled = False
        bRetransmettre.Enabled = False
        BtnTraite.Enabled = False
        bRetFichier.Enabled = False
        bPurge.Enabled = True
        bParamètres.Enabled = True
    End Sub

    Private Sub listeLot_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub listeLot_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Reloads only when a filter changed since the last load, with the wait cursor shown
        ' during the query.
        If bSelectChange <> 0 Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            LoadLot()
            Cursor = System.Windows.Forms.Cursors.Default
            PositionnerBoutons(0)
            bSelectChange = 0
        End If
    End Sub

    Private Sub Timerconnexion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerconnexion.Tick
        ' Counts attenteconnexion down once per tick and stops its own timer when it reaches 0 or
        ' below.
        attenteconnexion = attenteconnexion - 1
        If attenteconnexion <= 0 Then Timerconnexion.Enabled = False
    End Sub

    Private Sub Listelot_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listelot.CellDoubleClick
        Dim li As Short
        Dim signfse As SignFSE

        ' RowIndex -1 is the header row, which has no lot.
        If e.RowIndex = -1 Then Exit Sub
        On Error Resume Next
        System.Windows.Forms.Application.DoEvents()
        If Not rsListeLot.EOF Then
            li = e.RowIndex
            ' The grid can be re-sorted, so the lot is looked up by the code in the row's first
            ' cell rather than by row position.
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(e.RowIndex).Cells(0).Value), "0"))
            signfse = New SignFSE
            ' The fields are set before ShowDialog loads the form; its Load ticks Ckfs1 in this
            ' mode.
            signfse.ModeRechercheLot = 1
            signfse.cNoLot.Text = rsListeLot.Fields("ENV_CODE").Value
            signfse.cDateFSE.Text = ""
            signfse.cNoFSE.Text = ""
            signfse.cNoSS.Text = ""
            signfse.cPatient.Text = ""

            signfse.ShowDialog()
            signfse = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Keeps the last characters typed in the grid so the keyboard codes below can be recognised
    ''' across several KeyPress events.
    ''' </summary>
    Dim ac As String
    Private Sub Listelot_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Listelot.KeyPress
        Dim li As Short

        On Error GoTo 100
        If Listelot.SelectedRows.Count = 0 Then
            GoTo 100
        End If

        ' Only the last 10 characters are kept, so ac always holds the most recent keystrokes.
        ac = ac & e.KeyChar
        ac = VB.Right(ac, 10)
        ' Typing /differer* (10 characters, any case) while a row is selected defers that lot and
        ' clears ENV_ARL_PROV. No reload follows, so the grid text changes only at the next
        ' LoadLot.
        If UCase(ac) = "/DIFFERER*" Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_DIFFERE
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()

        End If
        If UCase(ac) = "/AENVOYER*" Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        If UCase(ac) = "/ATRAITER*" Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        ' /REFUSER* is 9 characters, so it is compared with the rightmost 9 of the 10-character
        ' buffer instead of the whole buffer.
        If VB.Right(UCase(ac), 9) = "/REFUSER*" Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
            rsListeLot.Fields("ENV_ACCEPTE").Value = False
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        If UCase(ac) = "/ACCEPTER*" Then
            li = Listelot.SelectedRows(0).Index
            rsListeLot.FindFirst("env_code = " + Format(Val(Listelot.Rows(li).Cells(0).Value), "0"))
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
            rsListeLot.Fields("ENV_ACCEPTE").Value = True
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
100:
    End Sub

    Private Sub CkLot1_CheckedChanged(sender As Object, e As EventArgs) Handles CkLot1.CheckedChanged

    End Sub

    Private Sub Listelot_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listelot.CellClick
        On Error Resume Next
        ' Header clicks give a negative row index and are ignored; a cell click selects its whole
        ' row before the buttons are recalculated.
        If e.RowIndex < 0 Then Exit Sub
        Listelot.Rows(e.RowIndex).Selected = True
        PositionnerBoutons(-1)
    End Sub

    Private Sub bEnvoyer_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles bEnvoyer.Click
        Dim result As Short

        ' Only a station whose posteenvoi is non-zero transmits; other stations get the warning
        ' below.
        If GetPrivateProfileint("ParamEnv", "posteenvoi", 0, tcecini) <> 0 Then
            ' The timer is stopped during the transmission so that no reload runs while the lots
            ' are being sent; it is turned back on below on every path.
            Timer1.Enabled = False
            result = MsgBox("Voulez-vous commencer maintenant la télétransmission des feuilles de soins et la récupération des accusés de réception ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "TransCAM")
            If result = MsgBoxResult.Yes Then
                Transmit.RASconnexion(Timerconnexion)
                ' With logfenetre 1 the form is hidden while the transmission runs. With 0 a wait
                ' message is shown instead. Any other value, for example 2, skips both and
                ' transmits directly.
                If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 1 Then
                    Me.Hide()
                    interface_entree_Transmission.Transmission(True)
                    Me.Show()
                Else
                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        interface_librairie.montrerMessageAttente(True)
                        interface_librairie.afficherMessageAttente("Transmission en cours")
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    End If
                    interface_entree_Transmission.Transmission(True)
                End If
                ' After transmitting, the grid is rebuilt so that the lots' new states appear.
                bSelectChange = -1
                LoadLot()
                PositionnerBoutons(0)
            End If
        Else
            MsgBox("Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille départ est assurée par un autre poste du réseau.", MsgBoxStyle.Exclamation, "TransCAM")
        End If
        Timer1.Enabled = True

        ' When the library reports its transmission-return flag as True, the box closes itself
        ' after the run.
        If interface_librairie.retourTransmission() = True Then
            Me.Close()
        End If
    End Sub

End Class
