''' <summary>
''' A Windows form that lists processing errors in a grid, filtered by a "not corrected only" box, a
''' date range, and FSE and lot fields. Filter edits only raise the bSelectChange flag; Timer1 polls
''' that flag and calls LoadErreur, which asks interface_entree_Transmission.charger_liste_erreurs
''' for the rows and fills the grid. The hidden eighth column holds each error's identifier, which
''' the detail button, the correction dialog and PositionnerBoutons rely on. Colours, window
''' geometry and column widths are read from ini files on load, and geometry and widths are written
''' back on close.
''' </summary>
Public Class ErreursTrans
    ''' <summary>
    ''' Dirty flag kept as a Short: True converts to -1, and Timer1_Tick treats any nonzero value as
    ''' "reload needed". LoadErreur and the timer reset it to False (0).
    ''' </summary>
    Dim bSelectChange As Short

    ''' <summary>
    ''' Passed to charger_liste_erreurs on every load. A value set before the form loads therefore
    ''' affects the first load, and typing in the lot field clears it.
    ''' </summary>
    Public NoLotInterneUniquement As Boolean
    ''' <summary>
    ''' Hands out the grid control itself, so the caller sees the live rows and selection.
    ''' </summary>
    Public Function getListeErreur() As Fisigrille.Fisigrille
        getListeErreur = Listeerreur
    End Function
    Private Sub cDate_Change()
        bSelectChange = True
    End Sub
    Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click

        ' With no selected row there is nothing to show.
        If Listeerreur.SelectedRows.Count = 0 Then Exit Sub

        ' Only the first selected row is used, and its identifier is read from hidden column 7
        ' rather than from any visible column.
        interface_entree_Transmission.visualiserDetail_Erreur(Listeerreur.Rows(Listeerreur.SelectedRows(0).Index).Cells(7).Value)

    End Sub
    ''' <summary>
    ''' Passing Me lets the modal dialog call back into this form. On Error Resume Next means any
    ''' error while creating or showing the dialog is silently ignored.
    ''' </summary>
    Private Sub bCorrection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bCorrection.Click
        On Error Resume Next
        Dim fErreurCorrectionER As New ErreurCorrection
        fErreurCorrectionER.erreurstrans = Me
        fErreurCorrectionER.ShowDialog()
        fErreurCorrectionER = Nothing
    End Sub
    Private Sub bimprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimer.Click

        ' impression de la grille

        Listeerreur.imprimergrille(New String() {"Liste erreurs de traitement"}, 60, 45, "Arial", 10.0F, Fisigrille.Fisigrille.typeselectionexport.Selection_Positionnee, Nothing)

    End Sub

    ''' <summary>
    ''' Marks the filters dirty, then normalises the typed text through trtdatechange. Assigning
    ''' Text raises TextChanged again whenever the value changes, so the normalised form must stay
    ''' unchanged when processed a second time. The colours are OLE values: &amp;H80000008 is the
    ''' system window-text colour, and &amp;HFF is red in OLE's BGR order, flagging an invalid date.
    ''' </summary>
    Private Sub cDateErr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateErr.TextChanged
        bSelectChange = -1
        cDateErr.Text = trtdatechange(cDateErr)
        If IsDate(cDateErr.Text) Then
            cDateErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            cDateErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub
    ''' <summary>
    ''' KeyDown fires before KeyPress, so the shared moinsnumerique flag already tells whether the
    ''' keypad minus was pressed when cDateErr_KeyPress runs.
    ''' </summary>
    Private Sub cDateErr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cDateErr.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = System.Windows.Forms.Keys.Subtract Then
            moinsnumerique = True
        Else
            moinsnumerique = False
        End If

    End Sub
    Private Sub cDateErr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateErr.KeyPress

        ' The key is converted first, then trtpmdate computes the whole new text of the box from
        ' the current text and that key.
        conv_keyascii(eventArgs)

        eventSender.text = trtpmdate(eventSender, eventArgs)

    End Sub
    ''' <summary>
    ''' Same handling as the start-date box, applied to the end date.
    ''' </summary>
    Private Sub cdatefinErr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cdatefinErr.TextChanged

        bSelectChange = -1
        cdatefinErr.Text = trtdatechange(cdatefinErr)
        If IsDate(cdatefinErr.Text) Then
            cdatefinErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            cdatefinErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub
    ''' <summary>
    ''' Same keypad-minus detection as for the start date.
    ''' </summary>
    Private Sub cdatefinErr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cdatefinErr.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = System.Windows.Forms.Keys.Subtract Then
            moinsnumerique = True
        Else
            moinsnumerique = False
        End If

    End Sub

    ''' <summary>
    ''' Same conversion order as cDateErr_KeyPress.
    ''' </summary>
    Private Sub cdatefinErr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cdatefinErr.KeyPress

        conv_keyascii(eventArgs)

        eventSender.text = trtpmdate(eventSender, eventArgs)

    End Sub

    Private Sub cFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cFSE.TextChanged
        bSelectChange = True
    End Sub
    Private Sub ckNCOR_Click(ByRef Value As Short)
    End Sub
    ''' <summary>
    ''' The "mark all as processed" button is available only while uncorrected errors are shown.
    ''' LoadErreur re-applies this rule and also disables the button when the list is empty.
    ''' </summary>
    Private Sub CKNCORN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CKNCORN.CheckStateChanged

        If CKNCORN.CheckState = System.Windows.Forms.CheckState.Checked Then
            Command1.Enabled = True
        Else
            Command1.Enabled = False
        End If
        bSelectChange = True
    End Sub
    Private Sub cLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cLot.TextChanged
        bSelectChange = True
    End Sub

    ''' <summary>
    ''' Any key typed in the lot box drops the internal-lot-only restriction. A key that comes back
    ''' as code 0 is swallowed.
    ''' </summary>
    Private Sub cLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cLot.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Me.NoLotInterneUniquement = False

        eventArgs.KeyChar = (Chr(KeyAscii))

        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' DefaultButton2 makes "No" the default answer. The list is flagged for reload whether or
        ' not the user confirms.
        If MsgBox("Etes-vous sûr de vouloir considérer toutes les erreurs affichées comme étant traitées ?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
            considererErreursCommeTraitees()
        End If
        bSelectChange = True
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub
    Private Sub Command3_Click()

    End Sub
    ''' <summary>
    ''' The shared card-reading flags oklireVitale and oklireCPS are switched off while this form
    ''' has focus and back on in ErreursTrans_LostFocus.
    ''' </summary>
    Private Sub ErreursTrans_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        oklireVitale = False
        oklireCPS = False
    End Sub

    Private Sub ErreursTrans_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim valretour As Short
        Dim sdef As String = Space(255)
        Dim scible1 As String
        Dim scible2 As String
        Dim sdef2 As String

        scible1 = "specia" & wspecia
        scible2 = "couleurpl"
        sdef2 = "0"
        ' GetPrivateProfileString returns the number of characters it copied into the 255-space
        ' buffer, so Left keeps only that part. If the key is missing, the default "0" gives OLE
        ' colour 0.
        valretour = GetPrivateProfileString(scible1, scible2, sdef2, sdef, 250, fisisoinini)
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Strings.Left(sdef, valretour)))

        'Taille et position de la fenêtre

        sdef2 = "erreurstrans"
        scible2 = "widthn"
        ' A stored size or position is used only if it is below 90% of the working area; otherwise
        ' the hard default applies. Example: on a 1920-pixel-wide area the limit is 1728, so a
        ' stored width of 1800 gives 628. Both calls read section erreurstrans and key widthn;
        ' only the roles of the two variables swap.
        If GetPrivateProfileint(sdef2, scible2, 628, tcecini) < (My.Computer.Screen.WorkingArea.Width * 9) / 10 Then
            scible2 = "erreurstrans"
            sdef2 = "widthn"
            Me.Width = GetPrivateProfileint(scible2, sdef2, 628, tcecini)
        Else
            Me.Width = 628
        End If

        sdef2 = "erreurstrans"
        scible2 = "heightn"
        If GetPrivateProfileint(sdef2, scible2, 397, tcecini) < (My.Computer.Screen.WorkingArea.Height * 9) / 10 Then
            scible2 = "erreurstrans"
            sdef2 = "heightn"
            Me.Height = GetPrivateProfileint(scible2, sdef2, 397, tcecini)
        Else
            Me.Height = 397
        End If

        sdef2 = "erreurstrans"
        scible2 = "topn"
        ' Top and Left are compared against height and width respectively. A negative stored value
        ' always passes the check.
        If GetPrivateProfileint(sdef2, scible2, 0, tcecini) < (My.Computer.Screen.WorkingArea.Height * 9) / 10 Then
            scible2 = "erreurstrans"
            sdef2 = "topn"
            Me.Top = GetPrivateProfileint(scible2, sdef2, 0, tcecini)
        Else
            Me.Top = 0
        End If

        sdef2 = "erreurstrans"
        scible2 = "leftn"
        If GetPrivateProfileint(sdef2, scible2, 0, tcecini) < (My.Computer.Screen.WorkingArea.Width * 9) / 10 Then
            scible2 = "erreurstrans"
            sdef2 = "leftn"
            Me.Left = GetPrivateProfileint(scible2, sdef2, 0, tcecini)
        Else
            Me.Left = 0
        End If

        scible1 = "specia" & wspecia
        scible2 = "couleurpg"
        sdef2 = "0"
        valretour = GetPrivateProfileString(scible1, scible2, sdef2, sdef, 250, fisisoinini)
        Listeerreur.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Strings.Left(sdef, valretour)))

        ' Polling interval in milliseconds, 1000 by default. It sets the delay between a filter
        ' edit and the reload.
        Timer1.Interval = GetPrivateProfileint("erreurstrans", "timer", 1000, tcecini)

        ' Setting the end date to today raises its TextChanged handler before the first load.
        cdatefinErr.Text = Format(Now, "dd/MM/yyyy")

        InitSelection()
        InitGrid()

        ' The first load runs synchronously and LoadErreur clears the flag. The timer is enabled
        ' last, so its ticks only react to later edits.
        bSelectChange = True
        LoadErreur()

        PositionnerBoutons(False)
        Timer1.Enabled = True

    End Sub
    Private Sub ErreursTrans_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        oklireVitale = True
        oklireCPS = True
    End Sub
    Private Sub ErreursTrans_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
    End Sub
    Private Sub ErreursTrans_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim value As String
        Dim section As String
        Dim key As String

        ' Geometry is saved only in Normal state, because a maximised or minimised window would
        ' store bounds that are not the user's chosen size.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            value = Trim(Str(Me.Width))
            section = "erreurstrans"
            key = "widthn"
            WritePrivateProfileString(section, key, (value), tcecini)

            value = Trim(Str(Me.Height))
            key = "erreurstrans"
            section = "heightn"
            WritePrivateProfileString(key, section, (value), tcecini)

            value = Trim(Str(Me.Top))
            section = "erreurstrans"
            key = "topn"
            WritePrivateProfileString(section, key, (value), tcecini)


            value = Trim(Str(Me.Left))
            key = "erreurstrans"
            section = "leftn"
            WritePrivateProfileString(key, section, (value), tcecini)
        End If


        ' Only columns 0 to 6 are saved, since the hidden identifier column has a fixed width. The
        ' "n" keys written here are the ones InitGrid reads first.
        If Listeerreur.Columns.Count Then
            value = Trim(Str(Listeerreur.Columns(0).Width))
            section = "erreurstrans"
            key = "col1widthn"
            WritePrivateProfileString(section, key, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(1).Width))
            key = "erreurstrans"
            section = "col2widthn"
            WritePrivateProfileString(key, section, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(2).Width))
            section = "erreurstrans"
            key = "col3widthn"
            WritePrivateProfileString(section, key, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(3).Width))
            key = "erreurstrans"
            section = "col4widthn"
            WritePrivateProfileString(key, section, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(4).Width))
            section = "erreurstrans"
            key = "col5widthn"
            WritePrivateProfileString(section, key, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(5).Width))
            key = "erreurstrans"
            section = "col6widthn"
            WritePrivateProfileString(key, section, (value), tcecini)

            value = Trim(Str(Listeerreur.Columns(6).Width))
            section = "erreurstrans"
            key = "col7widthn"
            WritePrivateProfileString(section, key, (value), tcecini)

        End If

        ' Errors raised while closing the shared error list are ignored.
        On Error Resume Next
        fermer_liste_erreurs()


    End Sub
    ''' <summary>
    ''' Clearing first keeps repeated calls from duplicating columns. The order of columns must
    ''' match the cell indexes used in LoadErreur. Each width comes from the "n" key; if that key is
    ''' missing, the older key divided by 15 is used, so the default 825 gives 55.
    ''' </summary>
    Public Sub InitGrid()

        On Error Resume Next
        Listeerreur.Columns.Clear()
        Listeerreur.Columns.Add("Column0", "N°Lot[Fact]")
        Listeerreur.Columns.Add("Column1", "Date erreur")
        Listeerreur.Columns.Add("Column2", "Erreur")
        Listeerreur.Columns.Add("Column3", "Corrigée")
        Listeerreur.Columns.Add("Column4", "Date correction")
        Listeerreur.Columns.Add("Column5", "Remarques")
        Listeerreur.Columns.Add("Column6", "Signalée le")
        Listeerreur.Columns.Add("Column7", "ident")
        Listeerreur.Columns.Item(0).Width = GetPrivateProfileint("erreurstrans", "col1widthn", CInt(GetPrivateProfileint("erreurstrans", "col1width", 825, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(1).Width = GetPrivateProfileint("erreurstrans", "col2widthn", CInt(GetPrivateProfileint("erreurstrans", "col2width", 885, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(2).Width = GetPrivateProfileint("erreurstrans", "col3widthn", CInt(GetPrivateProfileint("erreurstrans", "col3width", 1905, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(3).Width = GetPrivateProfileint("erreurstrans", "col4widthn", CInt(GetPrivateProfileint("erreurstrans", "col4width", 675, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(4).Width = GetPrivateProfileint("erreurstrans", "col5widthn", CInt(GetPrivateProfileint("erreurstrans", "col5width", 885, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(5).Width = GetPrivateProfileint("erreurstrans", "col6widthn", CInt(GetPrivateProfileint("erreurstrans", "col6width", 3645, tcecini) / 15), tcecini)
        Listeerreur.Columns.Item(6).Width = GetPrivateProfileint("erreurstrans", "col7widthn", CInt(GetPrivateProfileint("erreurstrans", "col7width", 885, tcecini) / 15), tcecini)
        ' Column 7 carries the identifier read by bARL_Click, PositionnerBoutons and the
        ' correction flow, so it must stay in the grid even though it is hidden.
        Listeerreur.Columns.Item(7).Width = 5
        Listeerreur.Columns.Item(7).Visible = False

    End Sub
    Public Sub InitSelection()

    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid from the current filter fields. The date, FSE and lot texts are
    ''' passed exactly as typed.
    ''' </summary>
    Public Sub LoadErreur()

        Listeerreur.Rows.Clear()

        Dim Erreurslice As List(Of erreursFseStr) = interface_entree_Transmission.charger_liste_erreurs(CKNCORN.Checked, cDateErr.Text, cdatefinErr.Text, cFSE.Text, cLot.Text, Me.NoLotInterneUniquement)

        If Erreurslice.Count = 0 Or CKNCORN.Checked = False Then
            Command1.Enabled = False
        Else
            Command1.Enabled = True
        End If

        ' Rows were cleared above, so row i always matches list entry i.
        For i As Integer = 0 To (Erreurslice.Count - 1)

            Listeerreur.Rows.Add()

            Listeerreur.Rows.Item(i).Cells(0).Value = Erreurslice(i).libelleType
            Listeerreur.Rows.Item(i).Cells(1).Value = Erreurslice(i).dateErreur
            Listeerreur.Rows.Item(i).Cells(2).Value = Erreurslice(i).libelle
            If Erreurslice(i).corrigee = True Then
                Listeerreur.Rows.Item(i).Cells(3).Value = "Oui"
            Else
                Listeerreur.Rows.Item(i).Cells(3).Value = "Non"
            End If
            Listeerreur.Rows.Item(i).Cells(4).Value = Erreurslice(i).dateCorrection
            Listeerreur.Rows.Item(i).Cells(5).Value = Erreurslice(i).remarques
            Listeerreur.Rows.Item(i).Cells(6).Value = Erreurslice(i).dateSignature
            Listeerreur.Rows.Item(i).Cells(7).Value = Erreurslice(i).identifiant
        Next

        If Erreurslice.Count = 0 Then
            Me.Text = "Aucune erreur de traitement"
        Else
            ' Selecting the first row gives the detail button and the correction dialog a target
            ' without a click.
            Listeerreur.Rows.Item(0).Selected = True
            Me.Text = "Erreurs de traitement [" & Erreurslice.Count & " erreur(s)]"
        End If

        bSelectChange = False

    End Sub

    ''' <summary>
    ''' With a zero argument (load and timer), the buttons are enabled whenever rows exist. With a
    ''' nonzero argument (the grid click handlers pass -1), selectionnerErreur also checks the
    ''' selected identifier: True keeps the buttons enabled, while False or any runtime error, such
    ''' as no selected row, falls through to block1 and disables both.
    ''' </summary>
    Public Sub PositionnerBoutons(ByRef bClickOnListe As Short)

        'Analyse de la correction

        Dim i As Short
        On Error GoTo block1
        If Listeerreur.Rows.Count = 0 Then GoTo block1
        bARL.Enabled = True
        bCorrection.Enabled = True

        If bClickOnListe = False Then Exit Sub

        i = (Listeerreur.SelectedRows(0).Index)
        If selectionnerErreur(CInt(Listeerreur.Rows.Item(i).Cells(7).Value)) = True Then
            Exit Sub
        End If
block1:

        bARL.Enabled = False
        bCorrection.Enabled = False

    End Sub
    ''' <summary>
    ''' Reloads at most once per tick, however many edits happened since the last one. The buttons
    ''' are then reset without querying the selected error.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If bSelectChange Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            LoadErreur()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            PositionnerBoutons(0)
            bSelectChange = False
        End If
    End Sub

    Private Sub listeerreur_RowColChange(sender As Object, e As EventArgs)
    End Sub

    Private Sub Listeerreur_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Listeerreur.CellMouseClick
        PositionnerBoutons(-1)
    End Sub

    Private Sub CKNCORN_CheckedChanged(sender As Object, e As EventArgs) Handles CKNCORN.CheckedChanged
    End Sub

    Private Sub Listeerreur_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Listeerreur.CellMouseDoubleClick

        ' Row index -1 is the header row.
        If e.RowIndex = -1 Then Exit Sub

        PositionnerBoutons(-1)

        ' The dialog opens only if selectionnerErreur accepted the clicked error in
        ' PositionnerBoutons.
        If bCorrection.Enabled = True Then
            Dim fErreurCorrectionER As New ErreurCorrection
            fErreurCorrectionER.erreurstrans = Me
            fErreurCorrectionER.ShowDialog()
        End If

    End Sub

    Private Sub Listeerreur_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Listeerreur.CellContentClick

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub
End Class
