' Lists stored care sheets from stockage_DES in the Listefs grid and drives reprinting,
' acknowledgement viewing, slip printing and export from the chosen rows. The filters are
' practitioner, patient, social security number, sheet number, batch, a date range and nine type
' and state check boxes. Every filter control only sets bSelectChange to -1 and arms Timer1. The
' tick then calls LoadFS, which builds one SQL query, swaps it into rsfse and rewrites every row,
' so a burst of edits causes one reload after a pause. Most action handlers share rsfse: they read
' the sheet number back from the start of grid column 0 with Val and reposition the recordset with
' FindFirst before reading fields, while column 11 holds the "Oui" marks read by slip printing and
' bulk export. Geometry, column widths and default filters come from the tcecini ini file on load,
' and geometry and widths are written back on close.
Option Compare Text
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class gestionFSE
	Inherits System.Windows.Forms.Form

	Private bSelectChange As Short 'En cas de changement, un listfs.Refill est déclanché apres une tempo.data1.recordsource peut etre -3 = action apres tempo , 0 , recordsource deja executé , -1 : tempo de recordsource
	''' <summary>
	''' Result of the last LoadFS query. Callers do not rely on its position matching the grid: they
	''' find a record again with FindFirst on SDES_CODE, taken as the leading number of column 0.
	''' </summary>
	Private rsfse As DAO.Recordset
	''' <summary>
	''' Practitioners in nomps, prenomps order, opened by LoadPraticien and kept open so LoadFS can
	''' turn a comboPrat index into an idps. Index 0 is "(Tous)", so index n is the record reached
	''' by MoveFirst then Move(n - 1).
	''' </summary>
	Private rsPraticien As DAO.Recordset

	''' <summary>
	''' Practitioner idps read by Initselect from the PraticienDef key. LoadPraticien preselects it
	''' when it is nonzero, and otherwise preselects the entry matching identtableprat.
	''' </summary>
	Private lDefaultPrat As Integer
	Private iDefaultButton As Short
    ''' <summary>
    ''' Read on load from defautencoursbordereau, with 1 as the default. When set, LoadFS orders
    ''' rows by batch number then sheet number instead of by sheet number alone.
    ''' </summary>
    Private encoursbordereau As Boolean
    ''' <summary>
    ''' Per-row print flags for the slip. Command1 resizes the array to the grid and sets entry i
    ''' True when row i is marked "Oui".
    ''' </summary>
    Private seliris(10000) As Boolean

    ''' <summary>
    ''' Opens the acknowledgement view for the selected sheet. It returns when the last query found
    ''' no rows; otherwise it repositions rsfse on the selected row before passing its SDES_CODE to
    ''' TransVisuARL.
    ''' </summary>
    Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click
        If (rsfse.EOF And rsfse.BOF) Then
            Exit Sub
        End If

        ' Val keeps only the leading digits of column 0, so a cell such as "57T/FSE57" gives 57,
        ' and Format with "0" writes it as plain digits for the criteria string.
        rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Listefs.SelectedRows(0).Index).Cells(0).Value), "0"))
        TransVisuARL((rsfse.Fields(("SDES_CODE")).Value), Nothing)

    End Sub

    ''' <summary>
    ''' Reprints the selected sheet after a Yes/No confirmation. If a sheet is being entered, the
    ''' user must accept losing it. The entry state is then reset and the sheet number is left in
    ''' impnofse. A new PrintDocument is printed with reimpressionfse_new as its page handler, once
    ''' a printer has been chosen.
    ''' </summary>
    Private Sub bimprimerfse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimerfse.Click
        Dim typeimpression, nomput As String
        Dim bOK As Boolean
        Dim Reponse As Integer
        Dim i As Short
        Dim choix As Object
        Dim rep As Object
        Dim qu As Object
        Dim ech As Object
        Dim charge As Object
        Dim tipre As Object
        Dim strsql As Object

        If rsfse.EOF And rsfse.BOF Then

            ' With no rows there is nothing to reprint, so the button stays disabled until
            ' PositionnerBoutons enables it again.
            bimprimerfse.Enabled = False
            Exit Sub
        End If

        ' Positioned before the prompt, because the message quotes SDES_CODE of the record found
        ' here.
        rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Listefs.SelectedRows(0).Index).Cells(0).Value), "0"))


        Dim sMsg, sTitle, sDefault As Object

        Dim iReturn As Object

        sMsg = "Vous allez Imprimer la feuille de soins N° " & rsfse.Fields("SDES_CODE").Value & ". Etes-vous sûr de vouloir continuer ?" ' Set prompt.
        sTitle = "TransCAM"
        ' Set title.
        iReturn = vbQuestion + vbYesNo + vbDefaultButton2

        ' Display message.

        rep = MsgBox(sMsg, iReturn, sTitle)

        If rep = MsgBoxResult.Yes Then

            ' Text in prestasaisie in either of the first two entry slots counts as a sheet in
            ' progress. Cancel stops here, before anything is reset.
            If Strfse.saisiefse(0).prestasaisie <> "" Or Strfse.saisiefse(1).prestasaisie <> "" Then

                Reponse = MsgBox("Attention la feuille précédente va être annulée !", MsgBoxStyle.OkCancel)
                If Reponse = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            donfds.initnoufds()
            donfds.loadrecto()

            Formsoin.Montantregle.Text = ""
            Formsoin.mtpaye.Text = ""
            Formsoin.c(5).Text = VB6.Format(0, "0.00")

            ' DoEvents runs 100 times so that the repaints and events queued by the resets above
            ' are handled before the print job starts.
            For i = 1 To 100

                System.Windows.Forms.Application.DoEvents()
            Next i


            oklirevitale = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            modifcomboprescripteur = False

            Dim m As String
            impnofse = Val(CStr(zerosinull(rsfse.Fields("SDES_CODE"))))
            ' Because each click creates a new PrintDocument, the AddHandler below attaches
            ' reimpressionfse_new once per document, and repeated reprints do not stack page
            ' handlers.
            modimp.pd = New System.Drawing.Printing.PrintDocument

            ' Printing happens only when choix_imprimante returns -1; the printer settings then
            ' come from frmMain.PrintDialog1.
            If choix_imprimante() = -1 Then
                modimp.impnfimp_i = False
                modimp.pd.PrinterSettings = frmMain.PrintDialog1.PrinterSettings
                AddHandler modimp.pd.PrintPage, AddressOf reimpressionfse_new
                modimp.pd.Print()
            End If

        End If
    End Sub

    Private Sub bimprimerliste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimerliste.Click
        ' Prints the grid under a one-line title, with margins 60 and 45, in Arial 10; the
        ' selection mode is the value 1 cast to the grid's export enum.
        Listefs.imprimergrille({"Liste des feuilles de soins sélectionnées"}, 60, 45, "Arial", 10, CType(1, Fisigrille.Fisigrille.typeselectionexport), Nothing)
    End Sub

    ''' <summary>
    ''' Clears every mark. A space is written instead of an empty string. Every reader compares with
    ''' "Oui", so both count as unmarked, and a click in column 11 turns either one back into "Oui".
    ''' </summary>
    Private Sub bRien_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRien.Click
        Dim i As Short
        For i = 0 To Listefs.Rows.Count - 1
            Listefs.Rows(i).Cells(11).Value = " "
        Next i
        PositionnerBoutons(False)
    End Sub

    Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks every row. The load handler calls it last, so all rows start marked; a reload by the
    ''' timer clears the marks again in LoadFS.
    ''' </summary>
    Private Sub bTOUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTOUT.Click
        Dim i As Short
        For i = 0 To Listefs.Rows.Count - 1
            Listefs.Rows(i).Cells(11).Value = "Oui"
        Next i
    End Sub

    Private Sub cDateFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateFSE.TextChanged
        ' Start date filter. Switching Enabled off and on restarts Timer1's countdown, so each
        ' keystroke pushes the reload back by one interval.
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1
        cDateFSE.Text = trtdatechange(cDateFSE)

        ' A valid date is drawn in the system window-text colour and anything else in red; LoadFS
        ' also ignores a text that is not a date.
        If IsDate(cDateFSE.Text) = True Then
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub

    Private Sub cDateFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateFSE.KeyPress
        ' Each key goes through conv_keyascii, then trtpmdate computes the new text, which is
        ' assigned late-bound through the Object sender.
        conv_keyascii(eventArgs)

        eventSender.text = trtpmdate(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' CheckState 1 on this box means all sheets. LoadFS then drops every type and state clause,
    ''' including the one hiding cancelled sheets, so the other eight boxes are disabled because
    ''' they would have no effect.
    ''' </summary>
    Private Sub Ckfs1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs1.CheckStateChanged
        If Ckfs1.CheckState = 1 Then
            CkFS2.Enabled = False
            CkFS3.Enabled = False
            CkFS4.Enabled = False
            ckFS5.Enabled = False
            Ckfs6.Enabled = False
            CkFS7.Enabled = False
            CkFS8.Enabled = False
            CkFS9.Enabled = False
        Else
            CkFS2.Enabled = True
            CkFS3.Enabled = True
            CkFS4.Enabled = True
            ckFS5.Enabled = True
            Ckfs6.Enabled = True
            CkFS7.Enabled = True
            CkFS8.Enabled = True
            CkFS9.Enabled = True
        End If
        bSelectChange = -1
        ' Setting Enabled to True on a timer that is already running does not restart its
        ' countdown, so the reload comes at the next tick.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Dividing by &amp;H100000 turns MouseButtons.Left (&amp;H100000) into 1 and Right
    ''' (&amp;H200000) into 2, so only a right click opens paramSelections in GEST_FACT mode.
    ''' Afterwards Initselect rereads the default boxes, and the box changes schedule a reload.
    ''' </summary>
    Private Sub Ckfs1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim fParamSelections As New paramSelections

        If Button = 2 Then

            fParamSelections.Mode = paramSelections.e_Mode.GEST_FACT
            fParamSelections.ShowDialog()
            Initselect()
        End If

    End Sub

    ''' <summary>
    ''' Each type and state box from CkFS2 to CkFS9 only requests a reload; LoadFS reads all the
    ''' boxes together.
    ''' </summary>
    Private Sub CkFS2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS2.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' A right click on any box from CkFS2 to CkFS9 is forwarded to Ckfs1_MouseDown. The button is
    ''' rebuilt as Button * &amp;H100000 and the position goes from twips to pixels and back, but
    ''' only the button is used there.
    ''' </summary>
    Private Sub CkFS2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS3.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub CkFS3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS3.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS4.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub CkFS4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS4.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckFS5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS5.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub ckFS5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckFS5.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub Ckfs6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs6.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub Ckfs6_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs6.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS7.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub CkFS7_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS7.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS8.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub CkFS8_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS8.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS9.CheckStateChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    Private Sub CkFS9_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS9.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    ''' <summary>
    ''' Sheet number filter, handled like the other text filters: the countdown restarts and a
    ''' reload is requested.
    ''' </summary>
    Private Sub cNoFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoFSE.TextChanged
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1
    End Sub
    Private Sub cNoFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoFSE.KeyPress
        conv_keyascii(eventArgs)
    End Sub
    ''' <summary>
    ''' Batch filter. LoadFS reads a text whose Val is 0 as a DRE batch letter and anything else as
    ''' a batch number.
    ''' </summary>
    Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1
    End Sub
    Private Sub cNoLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoLot.KeyPress
        conv_keyascii(eventArgs)
    End Sub
    ''' <summary>
    ''' Social security number filter, matched as a prefix by LoadFS.
    ''' </summary>
    Private Sub cNoSS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoSS.TextChanged
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1
    End Sub
    Private Sub cNoSS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoSS.KeyPress
        conv_keyascii(eventArgs)
    End Sub

    ''' <summary>
    ''' Practitioner filter; index 0 is "(Tous)" and adds no clause in LoadFS.
    ''' </summary>
    Private Sub comboPrat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboPrat.SelectedIndexChanged
        bSelectChange = -1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Prints the accompanying slip for the rows marked "Oui". seliris carries the marks, while
    ''' bordereauiris and fgr point the shared print code at this grid. The header lines are built
    ''' from the card data in vbcartecps.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim nbselect As Int16

        mi_fichierini = tcecini

        'on imprime si une ligne est selectionnée
        If Listefs.Rows.Count = 1 Then
            If Listefs.Rows(0).Cells(0).Value = "" Then
                'si la grille est vide
                Exit Sub
            End If

        End If ' si la grille est vide ou a un enregistrement

        Dim nbligne_i As Int16
        ' ReDim gives indexes 0 to Rows.Count, one more than there are rows. Example: three rows
        ' with rows 0 and 2 marked give flags True, False, True, False, nbselect 2, and a message
        ' saying 2 lines out of 3 will print.
        ReDim seliris(Listefs.Rows.Count)
        For nbligne_i = 0 To Listefs.Rows.Count - 1
            If Listefs.Rows(nbligne_i).Cells(11).Value = "Oui" Then
                seliris(nbligne_i) = True
                nbselect = nbselect + 1
            Else
                seliris(nbligne_i) = False
            End If

        Next

        ' An empty selection still prints; the user is only warned that the slip will be empty.
        If nbselect = 0 Then
            MsgBox("Aucune ligne sélectionnée : impression bordereau vide")
        ElseIf nbselect <> Listefs.Rows.Count Then
            MsgBox("Impression de " & Str(nbselect) & "  lignes sur " & Str(Listefs.Rows.Count))
        End If

        ' RowCount equals Rows.Count, so Preserve keeps the same bounds and the flags set above.
        ReDim Preserve seliris(Listefs.RowCount)

        bordereauiris = True
        fgr = Listefs

        ' The second header line is built from fields 5 and 6 of bloc1cps and fields 8 and 9 of
        ' the situation at index situec.
        Dim adbordereau As String = vbcartecps.bloc1cps.Fields(5) & " " & vbcartecps.bloc1cps.Fields(6) & _
            " (" & vbcartecps.situcps(situec).Fields(8) & vbcartecps.situcps(situec).Fields(9) & ")"

        ' The marks become the selection array in the table-selection export mode, with margins 60
        ' and 60 and Arial 10.
        imprimerbordereauiris(PrintDialogfisigrille, PrintDocumentfisigrille, {"%date     Bordereau d'accompagnement    titre   %page / %totalpages", _
                adbordereau, "REGLEMENT : AU PRATICIEN", "", ""}, 60, 60, "Arial", 10, mimpgrid.typeselectionexport.selectionsurtableau, seliris)

        System.Windows.Forms.Cursor.Current = declare32.vbnormal

    End Sub

    ''' <summary>
    ''' Exports the selected sheet. When the general/enregregfsetla key is nonzero, enregregfsetla
    ''' receives the SDES_CODE at rsfse's current position, which Listefs_CellClick sets when a row
    ''' is clicked. Otherwise the user confirms, rsfse is repositioned on the row, and savfse2035
    ''' runs in mode 2; its Boolean result picks the message.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim Rep As MsgBoxResult
        Dim reponse As Object
        If Listefs.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        If GetPrivateProfileint("general", "enregregfsetla", 0, tcecini) Then
            enregregfsetla((rsfse.Fields(("SDES_CODE")).Value))
        Else

            Rep = MsgBox("Voulez-vous exporter la facture " & Listefs.Rows.Item(Listefs.SelectedRows(0).Index).Cells(0).Value & " vers Ag2035 ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
            If Rep = MsgBoxResult.Yes Then
                rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows.Item(Listefs.SelectedRows(0).Index).Cells(0).Value), "0"))

                reponse = 2 'export zone de recouvrement
                If Not savfse2035(rsfse.Fields(("SDES_CODE")).Value, reponse) Then
                    MsgBox("Erreur : la facture n'a pas été exportée")
                Else
                    MsgBox("Exportation réussie")
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' Exports every marked row in grid order after one confirmation that quotes the count. The
    ''' first failure shows its sheet number and stops the loop, so the sheets before it stay
    ''' exported and the later ones are not tried.
    ''' </summary>
    Private Sub exporttoutversAg2035()
        Dim i, nbexport As Integer
        Dim reponse As Object
        If Listefs.Rows.Count = 0 Then
            Exit Sub
        End If

        nbexport = 0
        ' Marks are counted first so that an empty selection ends with a message and no prompt.
        For i = 0 To Listefs.Rows.Count - 1
            If Listefs.Rows(i).Cells(11).Value = "Oui" Then
                nbexport += 1
            End If
        Next i

        If nbexport = 0 Then
            MsgBox("Aucune ligne à exporter")
            Exit Sub
        End If

        If MsgBox("Voulez-vous exporter ces " & nbexport & " facture(s) vers Ag2035 ?", _
                                        MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            For i = 0 To Listefs.Rows.Count - 1
                If Listefs.Rows(i).Cells(11).Value = "Oui" Then
                    Me.Cursor = Cursors.WaitCursor
                    ' rsfse is repositioned for each marked row from the number at the start of
                    ' its column 0.
                    rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(i).Cells(0).Value), "0"))

                    reponse = 2 'export zone de recouvrement
                    If Not savfse2035(rsfse.Fields(("SDES_CODE")).Value, reponse) Then
                        Me.Cursor = Cursors.Default
                        MsgBox("Erreur : la facture " & rsfse.Fields(("SDES_CODE")).Value & " n'a pas été exportée ABANDON")

                        Exit Sub
                    End If

                End If
            Next i

            Me.Cursor = Cursors.Default
            MsgBox("Exportation réussie")

        End If


    End Sub


    ''' <summary>
    ''' Patient filter: either a last-name prefix, or a last name and first name separated by the
    ''' last space.
    ''' </summary>
    Private Sub cPatient_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPatient.TextChanged
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1
    End Sub
    ''' <summary>
    ''' The call order matters. Initselect sets lDefaultPrat before LoadPraticien reads it, InitGrid
    ''' creates the columns LoadFS writes into, and LoadPraticien opens rsPraticien before LoadFS
    ''' may use it. The box and combo changes raised along the way set bSelectChange to -1, but
    ''' LoadPraticien sets it back to 0, so the explicit LoadFS is the only load at startup.
    ''' </summary>
    Private Sub gestionFSE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim iBoutonDef As Short
        Dim temporec As Rectangle
        encoursbordereau = truesiun(GetPrivateProfileint("gestionfse", "defautencoursbordereau", 1, tcecini))

        ' The export button is shown only when boutonag is nonzero; the grid's context menu checks
        ' the same key.
        If CBool(GetPrivateProfileint("gestionfse", "boutonag", 0, tcecini)) Then
            Command2.Visible = True ' création pour l'export automatique vers Ag2035
        Else
            Command2.Visible = False ' permet de masquer ce bouton ds le cas ou rien n'est cliqué
        End If
        FenetreEtendueBt.Visible = False

        oklirevitale = False
        oklirecps = False
        ' Colours are copied from Formsoin controls so that both forms look alike.
        Me.BackColor = Formsoin.Labpres(0).BackColor
        Listefs.BackColor = Formsoin.t1(0).BackColor

        ' Size and position are read from the pixel keys saved on close, else from the keys in
        ' twips. At 15 twips per pixel, the default width of 9435 gives 629 pixels.
        Me.Width = GetPrivateProfileint("gestionfse", "widthn", VB6.TwipsToPixelsX(GetPrivateProfileint("gestionfse", "width", 9435, tcecini)), tcecini)
        Me.Height = GetPrivateProfileint("gestionfse", "heightn", VB6.TwipsToPixelsY(GetPrivateProfileint("gestionfse", "height", 6060, tcecini)), tcecini)
        Me.Top = GetPrivateProfileint("gestionfse", "topn", VB6.TwipsToPixelsY(GetPrivateProfileint("gestionfse", "top", 0, tcecini)), tcecini)
        Me.Left = GetPrivateProfileint("gestionfse", "leftn", VB6.TwipsToPixelsX(GetPrivateProfileint("gestionfse", "left", 0, tcecini)), tcecini)
        ' A saved position below or to the right of the primary screen is reset to 0 so the window
        ' stays reachable; comparing in twips gives the same result as comparing in pixels.
        If VB6.PixelsToTwipsY(Me.Top) > VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) Then Me.Top = 0
        If VB6.PixelsToTwipsX(Me.Left) > VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) Then Me.Left = 0


        ' Reload delay in milliseconds, 1000 by default: the pause after the last filter change
        ' before LoadFS runs.
        Timer1.Interval = GetPrivateProfileint("gestionfse", "timer", 1000, tcecini)

        iBoutonDef = GetPrivateProfileint("gestionfse", "BoutonDef", 1, tcecini)

        ' False becomes 0 in this Short field, meaning no reload is pending.
        bSelectChange = False
        Initselect()
        InitGrid()

		LoadPraticien()
        LoadFS()


        ' These captions replace whatever text the controls had before.
        CkFS2.Text = "Sécurisée/Ss Vit."
        CkFS3.Text = "Non Sec./Dégradé"
        CkFS4.Text = "Désynchronisée"
        Label6.Text = "N° lot : "

        PositionnerBoutons(False)


        ' After the first launch the flag is written as 0, so this branch runs once per ini file.
        If GetPrivateProfileint("gestionfse", "premierlancement140", 1, tcecini) = 1 Then
            i = WritePrivateProfileString("gestionfse", "premierlancement140", "0", tcecini)
        End If
        ' Every row is marked after the first load.
        bTOUT_Click(bTOUT, New System.EventArgs())

    End Sub

    Private Sub gestionFSE_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub
	''' <summary>
	''' Geometry is saved only in the Normal state, so maximised or minimised bounds never replace
	''' the last normal ones. The "n" keys store pixels and take precedence over the twip keys at
	''' the next load.
	''' </summary>
	Private Sub gestionFSE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim rep As Integer
        Dim icol As Integer
        If Me.WindowState = FormWindowState.Normal Then
            rep = WritePrivateProfileString("gestionfse", "widthn", Trim(Str(Me.Width)), tcecini)
            rep = WritePrivateProfileString("gestionfse", "heightn", Trim(Str(Me.Height)), tcecini)
            rep = WritePrivateProfileString("gestionfse", "topn", Trim(Str(Me.Top)), tcecini)
            rep = WritePrivateProfileString("gestionfse", "leftn", Trim(Str(Me.Left)), tcecini)
        End If

        ' All twelve column widths are saved in pixels under col0widthn to col11widthn, and
        ' InitGrid reads them back.
        For icol = 0 To 11
            rep = WritePrivateProfileString("gestionfse", "col" & Trim(Str(icol)) & "widthn", Trim(Str(Listefs.Columns(icol).Width)), tcecini)
        Next icol

    End Sub
    ''' <summary>
    ''' Rebuilds the twelve columns, which LoadFS and the handlers address by index: 0 is the sheet
    ''' label, 7 to 9 are the amounts and 11 holds the marks. On Error Resume Next skips any failing
    ''' step so the grid still opens.
    ''' </summary>
    Private Sub InitGrid()
        On Error Resume Next

        Listefs.Columns.Clear()
        Listefs.Columns.Add("column0", "Facture")
        Listefs.Columns.Add("column1", "Lot")
        Listefs.Columns.Add("column2", "Praticien    ")
        Listefs.Columns.Add("column3", "Patient           ")
        Listefs.Columns.Add("column4", "N° sécu        ")
        Listefs.Columns.Add("column5", "Date FS     ")
        Listefs.Columns.Add("column6", "Type/Etat      ")
        Listefs.Columns.Add("column7", "Montant FS ")
        Listefs.Columns.Add("column8", "Remb AMO ")
        Listefs.Columns.Add("column9", "R. COMP")
        Listefs.Columns.Add("column10", "Dest")
        Listefs.Columns.Add("column11", "Sél")

        Listefs.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Listefs.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Listefs.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Listefs.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Dates in column 5 show as day/month/year.
        Listefs.Columns(5).DefaultCellStyle.Format = ("dd/MM/yyyy")

        For idG As Integer = 0 To 11
            ' The width comes from colNwidthn in pixels. Without that key it comes from the twip
            ' key one number higher, col(N+1)width, divided by 15. Example: column 3 with neither
            ' key uses the col4width default of 900, giving 60 pixels.
            Listefs.Columns(idG).Width = GetPrivateProfileint("gestionfse", "col" & Trim(Str(idG)) & "widthn", GetPrivateProfileint("gestionfse", "col" & Trim(Str(idG + 1)) & "width", 900, tcecini) / 15, tcecini)
        Next

    End Sub


	''' <summary>
	''' Rebuilds the grid from scratch. It builds the WHERE clause from every filter and reopens
	''' rsfse, then adds one row per record with formatted labels and state, fetching amounts from
	''' paiements with one query per sheet. Every reload resets the column 11 marks to empty.
	''' </summary>
	Public Sub LoadFS()

        Dim condi As String
        Dim valeur, where1, where2, where3, where4, where5, where6, P, Strsql As String
        Dim nb As Short
        Dim rs2, rs3 As DAO.Recordset
        Dim lignevide As String
        Dim Indiceligne As Short
        Dim Typefse As String
        Dim Typefacture, etatfse, Montantfacture, montantremboursement, montantrestant As Double
        Dim labeltilte As String
        Dim TypeFlux As String
        Dim LotRegroup As String
        Dim libelleTypefacture As String

        where1 = ""
        where2 = ""
        where4 = ""
        labeltilte = ""
        where5 = ""
        lignevide = ""
        Typefse = ""

        ' The grid is cleared before the check below, so with no box checked the grid ends empty
        ' and rsfse keeps the previous recordset.
        Listefs.Rows.Clear()
        nb = 0

        ' Each CheckState adds 0, 1 or 2 (indeterminate); only a total of 0 changes the flow.
        nb = nb + Ckfs1.CheckState
        nb = nb + CkFS2.CheckState
        nb = nb + CkFS3.CheckState
        nb = nb + CkFS4.CheckState
        nb = nb + ckFS5.CheckState
        nb = nb + Ckfs6.CheckState
        nb = nb + CkFS7.CheckState
        nb = nb + CkFS8.CheckState
        nb = nb + CkFS9.CheckState


        If nb = 0 Then Exit Sub
        where1 = ""
        ' Left joins keep sheets that have no matching practitioner or batch.
        Strsql = "Select stockage_DES.*, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, " _
            & "praticien.nomps, praticien.prenomps FROM (stockage_DES LEFT JOIN praticien On stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) " _
            & "LEFT JOIN ENVOI_LOT On stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "

        ' Combo entry n maps to practitioner record n - 1 because of the "(Tous)" entry, in the
        ' same order LoadPraticien used to fill the combo.
        If comboPrat.SelectedIndex > 0 Then
            rsPraticien.MoveFirst()
            rsPraticien.Move(comboPrat.SelectedIndex - 1)
            where1 = AddWhereClause(where1, "And", "(stockage_DES.SDES_CODE_PRATICIEN = " & rsPraticien.Fields("idps").Value & ")")
        End If


        ' Text with no space matches the start of the last name. With a space, a row matches when
        ' the whole text starts the last name, or when the part before the last space starts the
        ' last name and the part after it starts the first name. For "AB CD" that gives name Like
        ' 'AB CD*' OR (name Like 'AB*' AND first name Like 'CD*'), with * as the Jet wildcard.
        If Len(cPatient.Text) > 0 Then

            If InStrRev(PrepareForSQL(cPatient.Text), " ") = 0 Then
                where1 = AddWhereClause(where1, "And", "(stockage_DES.SDES_NOMPATIENT Like '" & PrepareForSQL(cPatient.Text) & "*')")
            Else
                where1 = AddWhereClause(where1, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*') OR " _
                        & "(stockage_DES.SDES_NOMPATIENT like '" & Microsoft.VisualBasic.Left(PrepareForSQL(cPatient.Text), InStrRev(PrepareForSQL(cPatient.Text), " ") - 1) & "*' and stockage_DES.SDES_PRENOMPATIENT like '" & Microsoft.VisualBasic.Right(PrepareForSQL(cPatient.Text), Len(PrepareForSQL(cPatient.Text)) - InStrRev(PrepareForSQL(cPatient.Text), " ")) & "*'))")
            End If

        End If


        If Len(cNoSS.Text) > 0 Then
            where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_NOSECU like '" & PrepareForSQL(cNoSS.Text) & "*')")
        End If

        ' The number is matched against the sheet code, the TLA invoice number and the associated
        ' sheet number; text whose Val is 0 adds no clause.
        If Len(cNoFSE.Text) > 0 And Val(PrepareForSQL(cNoFSE.Text)) > 0 Then
            where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_CODE =" & Val(PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FACT_TLA =" & Val(PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & Val(PrepareForSQL(cNoFSE.Text)) & ")")
        End If

        If Len(cNoLot.Text) > 0 Then
            If Val(PrepareForSQL(cNoLot.Text)) = 0 Then 'recherhce sur la lettre du lot DRE
                where1 = AddWhereClause(where1, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
            Else
                ' Example: "12" matches SDES_NO_LOT = 12 or ENV_ARL_NO_LOT = 12.
                where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & " or ENVOI_LOT.ENV_ARL_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & ")")
            End If
        End If

        ' Jet date literals are written as #mm/dd/yyyy# whatever the local format; a year of 1900
        ' or earlier adds no clause.
        If Len(cDateFSE.Text) > 0 And IsDate(cDateFSE.Text) Then
            If CDate(cDateFSE.Text).Year > 1900 Then
                where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_DATFSE >=#" & VB6.Format(CDate(cDateFSE.Text), "mm/dd/yyyy") & "#)")
            End If
        End If
        If Len(Text1.Text) > 0 And IsDate(Text1.Text) Then
            If CDate(Text1.Text).Year > 1900 Then
                ' The end bound is strictly before the following day, so sheets dated at any time
                ' on the end date are included.
                where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_DATFSE <#" & VB6.Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(Text1.Text)), "mm/dd/yyyy") & "#)")
            End If
        End If


        ' Unless Ckfs1 is checked, cancelled sheets are hidden and two groups apply. Boxes 2 to 4
        ' OR their type codes together, boxes 5 to 9 OR their signature and transmission states
        ' together, and each non-empty group is ANDed onto where1. An empty group adds no
        ' restriction, so with no type box checked every type shows. Example: CkFS2 and CkFS4 give
        ' (type E or S) OR (type D).
        If Ckfs1.CheckState <> 1 Then

            where1 = AddWhereClause(where1, "AND", "(stockage_DES.SDES_ANNULEE = False)")

            If CkFS2.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_TYPE_FSE = 'E' OR stockage_DES.SDES_TYPE_FSE = 'S')")
            End If
            If CkFS3.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_TYPE_FSE = 'I' OR stockage_DES.SDES_TYPE_FSE = 'G')")
            End If
            If CkFS4.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_TYPE_FSE = 'D')")
            End If
            ' The call with DBNull arguments is applied to each group before it is nested, and to
            ' where1 at the end.
            where2 = AddWhereClause(where2, System.DBNull.Value, System.DBNull.Value)

            If Len(where2) > 0 Then 'and si parenthese à gerer
                where1 = AddWhereClause(where1, "AND", where2)
            End If

            ' where2 is reused for the state group.
            where2 = ""

            If ckFS5.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_FSE_SIGNEE = 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
            End If
            If Ckfs6.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_FSE_SIGNEE <> 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
            End If
            If CkFS7.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_TRANSMISE <> 0 AND stockage_DES.SDES_ARL = 0)")
            End If
            If CkFS8.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE <> 0)")
            End If
            If CkFS9.CheckState = 1 Then
                where2 = AddWhereClause(where2, "OR", "(stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE = 0)")
            End If
            where2 = AddWhereClause(where2, System.DBNull.Value, System.DBNull.Value)

            If Len(where2) > 0 Then 'and si parenthese à gerer
                where1 = AddWhereClause(where1, "AND", where2)
            End If
        End If


        where1 = AddWhereClause(where1, System.DBNull.Value, System.DBNull.Value)

        ' With no clause at all, the query has neither WHERE nor ORDER BY.
        If Len(where1) > 0 Then ' correction erreur si critère vide mais ajout de=where

            If encoursbordereau Then
                Strsql = Strsql & " WHERE " & where1 & " ORDER BY SDES_NO_LOT, SDES_CODE"

            Else
                Strsql = Strsql & " WHERE " & where1 & " ORDER BY SDES_CODE"

            End If
        End If

        ' The old recordset is closed only after the new one has opened, so a failing query leaves
        ' rsfse on the previous result, still open.
        rs2 = rsfse
        rsfse = bdd.OpenRecordset(Strsql)
        If Not rs2 Is Nothing Then rs2.Close()
        rs2 = Nothing

        Indiceligne = 0

        While rsfse.EOF = False
            Listefs.Rows.Add()

            ' The flux letter is taken from SDES_REGROUP_LOT at position 43 for type 2, and at
            ' position 21 for the other types except 3, which has none. D or T found there wins;
            ' otherwise SDES_TYPE_FLUX decides, and any other value gives no letter.
            If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                LotRegroup = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 43, 1))
            Else
                If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 3 Then
                    LotRegroup = ""
                Else
                    LotRegroup = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 21, 1))
                End If
            End If

            Select Case LotRegroup
                Case "D"
                    labeltilte = " (Démo)"
                    TypeFlux = "D"
                Case "T"
                    labeltilte = " (Test)"
                    TypeFlux = "T"
                Case Else
                    If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "T" Then
                        labeltilte = " (Test)"
                        TypeFlux = "T"
                    Else
                        If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "D" Then
                            labeltilte = " (Démo)"
                            TypeFlux = "D"
                        Else
                            labeltilte = ""
                            TypeFlux = ""
                        End If
                    End If
            End Select

            ' Type 2 is labelled DRE, type 3 FAC, and every other value FSE.
            Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                Case "2"
                    libelleTypefacture = "DRE"
                Case "3"
                    libelleTypefacture = "FAC"
                Case Else
                    libelleTypefacture = "FSE"
            End Select

            ' Column 0 always starts with SDES_CODE, followed by the flux letter, "/", the type
            ' label and a second number. That number is the TLA invoice number when set, for DRE
            ' the associated sheet number when set, and otherwise SDES_CODE again. Example: code
            ' 57 with flux T and no TLA number gives "57T/FSE57". The other handlers rely on the
            ' leading code.
            If NullDonneZero(rsfse.Fields("SDES_NO_FACT_TLA")) <> 0 Then
                Listefs.Rows(Indiceligne).Cells(0).Value = rsfse.Fields(("SDES_CODE")).Value & TypeFlux & "/" & libelleTypefacture & rsfse.Fields(("SDES_NO_FACT_TLA")).Value

            Else
                If Mmain.NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                    If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                        Listefs.Rows(Indiceligne).Cells(0).Value = rsfse.Fields(("SDES_CODE")).Value & TypeFlux & "/" & libelleTypefacture & rsfse.Fields(("SDES_NO_FSE_ASSOCIEE")).Value
                    Else
                        Listefs.Rows(Indiceligne).Cells(0).Value = rsfse.Fields(("SDES_CODE")).Value & TypeFlux & "/" & libelleTypefacture & rsfse.Fields(("SDES_CODE")).Value
                    End If
                Else
                    Listefs.Rows(Indiceligne).Cells(0).Value = rsfse.Fields(("SDES_CODE")).Value & TypeFlux & "/" & libelleTypefacture & rsfse.Fields(("SDES_CODE")).Value
                End If
            End If

            ' Batch column: the batch number, the flux letter, "/" and then ENV_ARL_NO_LOT when
            ' positive, or else the DRE batch letter; it is empty when the sheet has no batch.
            If NullDonneZero(rsfse.Fields("SDES_NO_LOT")) <> 0 Then
                If Mmain.NullDonneZero(rsfse.Fields("ENV_ARL_NO_LOT")) > 0 Then
                    Listefs.Rows(Indiceligne).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & TypeFlux & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT"))
                Else
                    Listefs.Rows(Indiceligne).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & TypeFlux & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT_DRE"))

                End If
            Else
                Listefs.Rows(Indiceligne).Cells(1).Value = ""
            End If

            Listefs.Rows(Indiceligne).Cells(2).Value = rsfse.Fields(("nomps")).Value & " " & rsfse.Fields(("prenomps")).Value ' Optimisation : Ajout de l'affichage du nom et du prénom du praticien dans la grille
            Listefs.Rows(Indiceligne).Cells(3).Value = Trim(videsinull(rsfse.Fields(("SDES_NOMPATIENT")))) + " " + videsinull(rsfse.Fields(("SDES_PRENOMPATIENT")))
            Listefs.Rows(Indiceligne).Cells(4).Value = NullDonneVide(rsfse.Fields(("SDES_NOSECU")))

            If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
                Listefs.Rows(Indiceligne).Cells(5).Value = ""
            Else

                Listefs.Rows(Indiceligne).Cells(5).Value = rsfse.Fields(("SDES_DATFSE")).Value
            End If


            'Etat

            Listefs.Rows(Indiceligne).Cells(6).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)

            ' Column 6 joins the type label to a state. For TLA sheets the state comes from
            ' SDES_ETAT_TLA and the load count. For the others the checks run from cancellation
            ' down to signature, so the furthest stage reached wins: a sheet with an accepted ARL
            ' reads Transmise even though it was also signed.
            labeltilte = ""
            Select Case rsfse.Fields(("SDES_TYPE_FSE")).Value
                Case "I"
                    labeltilte = "Non Séc."
                Case "S"
                    labeltilte = "Sans Vitale"
                Case "T"
                    labeltilte = "TLA"
                Case "E"
                    labeltilte = "Sécurisé"
                Case "D"
                    labeltilte = "Désync."
                Case "G"
                    labeltilte = "Dégradé"
                Case Else
                    labeltilte = "?"
            End Select
            If labeltilte = "TLA" Then
                If rsfse.Fields(("SDES_ANNULEE")).Value Then
                    Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / Annulée"
                Else
                    ' State 0 with no load gives "A Charger" and with any load "A Recharger";
                    ' state 1 with exactly one load gives "Chargée" and otherwise "Rechargée".
                    Select Case Mmain.NullDonneZero(rsfse.Fields(("SDES_ETAT_TLA")))
                        Case 0
                            If NullDonneZero(rsfse.Fields(("SDES_NB_CHARG_TLA"))) = 0 Then
                                Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / A Charger"
                            Else
                                Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / A Recharger"
                            End If
                        Case 1
                            If NullDonneZero(rsfse.Fields(("SDES_NB_CHARG_TLA"))) = 1 Then
                                Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / Chargée"
                            Else
                                Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / Rechargée"
                            End If
                        Case Else
                            Listefs.Rows(Indiceligne).Cells(6).Value = "TLA / To do"
                    End Select
                End If

            Else

                ' For cancelled sheets, manual handling is shown first: treated, then to be
                ' treated, else plain cancelled.
                If rsfse.Fields(("SDES_ANNULEE")).Value Then

                    If rsfse.Fields(("SDES_TRAITEMAN")).Value Then
                        Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Traitée manuellement"
                    Else
                        If rsfse.Fields(("SDES_ATRAITERMAN")).Value Then
                            Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / A traiter manuellement"
                        Else
                            Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Annulée"
                        End If
                    End If
                Else

                    If rsfse.Fields(("SDES_ARL")).Value Then
                        If rsfse.Fields(("SDES_ACCEPTEE")).Value Then
                            Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Transmise"
                        Else
                            Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Refusée"
                        End If
                    Else
                        If rsfse.Fields(("SDES_TRANSMISE")).Value Then
                            Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Trans. en cours"
                        Else

                            If rsfse.Fields(("SDES_TRANS_DEMANDEE")).Value Then
                                Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Trans. demandée"

                            Else
                                If rsfse.Fields(("SDES_FSE_SIGNEE")).Value Then
                                    ' Signed type D sheets are shown as pre-signed.
                                    If rsfse.Fields(("SDES_TYPE_FSE")).Value = "D" Then
                                        Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Pré-signée"
                                    Else
                                        Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Signée"
                                    End If
                                Else
                                    Listefs.Rows(Indiceligne).Cells(6).Value = labeltilte & " / Non signée"
                                End If
                            End If
                        End If
                    End If

                End If
            End If

            ' Typefacture holds the total amount here. The total comes from the last payment row
            ' read, the refund from the last CPAM row and the remainder from the last COMP row;
            ' with no payment row, all three show 0.00.
            Typefacture = 0


            montantremboursement = 0
            montantrestant = 0
            ' Format "#####0" writes the code as plain digits for the query.
            Strsql = "select montanttotal, montantdu, typetierspayant from paiements where nofse=" & VB6.Format(rsfse.Fields(("SDES_CODE")).Value, "#####0") & " order by nofse"
            rs3 = bdd.OpenRecordset(Strsql)

            If rs3.EOF And rs3.BOF Then
                'new fse
            Else

                While rs3.EOF = False
                    Typefacture = rs3.Fields("montanttotal").Value
                    If videsinull(rs3.Fields("typetierspayant")) = "CPAM" Then montantremboursement = rs3.Fields("montantdu").Value
                    If videsinull(rs3.Fields("typetierspayant")) = "COMP" Then montantrestant = rs3.Fields("montantdu").Value

                    rs3.MoveNext()
                End While
            End If

            rs3.Close()
            rs3 = Nothing

            ' Example: a total of 23.5 shows as "23.50".
            Listefs.Rows(Indiceligne).Cells(7).Value = VB6.Format(Typefacture, "####0.00")
            Listefs.Rows(Indiceligne).Cells(8).Value = VB6.Format(montantremboursement, "####0.00")
            Listefs.Rows(Indiceligne).Cells(9).Value = VB6.Format(montantrestant, "####0.00")

            Listefs.Rows(Indiceligne).Cells(10).Value = ""

            ' When SDES_REGROUP_LOT has at least 16 characters, column 10 shows characters 12-13,
            ' then 14-16, then SDES_CENTREINFO, separated by "/".
            If Len(videsinull(rsfse.Fields("SDES_REGROUP_LOT"))) >= 16 Then ' mettre >8 si on veut afficher commentaire pour GT ct CCAM4

                Listefs.Rows(Indiceligne).Cells(10).Value = Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 12, 2) & "/" & Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 14, 3) & "/" & videsinull(rsfse.Fields("SDES_CENTREINFO"))

            End If
            ' Marks start empty on every reload.
            Listefs.Rows(Indiceligne).Cells(11).Value = ""
            Indiceligne = Indiceligne + 1
            rsfse.MoveNext()
        End While

        On Error Resume Next

        ' After the loop has walked to EOF, DAO's RecordCount equals the number of records read,
        ' so the title shows the row count.
        Me.Text = "Gestion des feuilles de soins [" & rsfse.RecordCount & " facture(s)] - " & VB6.Format(Now, "dd mmmm yyyy")

    End Sub


	''' <summary>
	''' Fills comboPrat with "(Tous)" and then one entry per practitioner in name order, keeping
	''' rsPraticien open for LoadFS. Picking a default raises SelectedIndexChanged, which requests a
	''' reload; bSelectChange is set back to 0 at the end, so those requests are dropped.
	''' </summary>
	Private Sub LoadPraticien()
        Dim iPrat As Short
        Dim Strsql As String

        comboPrat.Items.Clear()
        comboPrat.Items.Add("(Tous)")
        comboPrat.SelectedIndex = 0
        iPrat = 0
        Strsql = "SELECT nomps, prenomps, idps, noidentfac  From praticien ORDER BY nomps, prenomps;"

        rsPraticien = bdd.OpenRecordset(Strsql)

        Do While Not rsPraticien.EOF
            comboPrat.Items.Add(rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")")
            iPrat = iPrat + 1
            ' Example: with PraticienDef at 0, the entry whose idps equals identtableprat is
            ' chosen, and if none matches, "(Tous)" stays selected.
            If lDefaultPrat <> 0 Then
                If rsPraticien.Fields("idps").Value = lDefaultPrat Then
                    comboPrat.SelectedIndex = iPrat
                End If
            Else
                If rsPraticien.Fields("idps").Value = identtableprat Then

                    comboPrat.SelectedIndex = iPrat
                End If
            End If
            rsPraticien.MoveNext()
        Loop
        bSelectChange = 0
        Timer1.Enabled = True

    End Sub

	Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        ' End date filter, handled like cDateFSE; LoadFS makes it inclusive.
        Timer1.Enabled = False
        Timer1.Enabled = True
        bSelectChange = -1

        Text1.Text = trtdatechange(Text1)

        If IsDate(Text1.Text) = True Then
            Text1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            Text1.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        conv_keyascii(eventArgs)

        eventSender.text = trtpmdate(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' After a reload the timer turns itself off. Filter changes turn it back on.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' With no pending change the handler returns and the timer keeps running.
        If bSelectChange = 0 Then Exit Sub
        Timer1.Enabled = False ' relance de la tempo déjà faite
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        LoadFS()
        Cursor = System.Windows.Forms.Cursors.Default
        PositionnerBoutons(False)
        ' Back to idle once the grid matches the filters.
        bSelectChange = 0
    End Sub

    ''' <summary>
    ''' Reads the default box states and the default practitioner from the ini file. Box 1 defaults
    ''' to unchecked, boxes 2 to 6 to checked, and boxes 7 to 9 to unchecked. Each box that changes
    ''' raises CheckStateChanged and so schedules a reload; lDefaultPrat only takes effect at the
    ''' next LoadPraticien.
    ''' </summary>
    Private Sub Initselect()
        Ckfs1.CheckState = GetPrivateProfileint("gestionfse", "Check1Def", 0, tcecini)
        CkFS2.CheckState = GetPrivateProfileint("gestionfse", "Check2Def", 1, tcecini)
        CkFS3.CheckState = GetPrivateProfileint("gestionfse", "Check3Def", 1, tcecini)
        CkFS4.CheckState = GetPrivateProfileint("gestionfse", "Check4Def", 1, tcecini)
        ckFS5.CheckState = GetPrivateProfileint("gestionfse", "Check5Def", 1, tcecini)
        Ckfs6.CheckState = GetPrivateProfileint("gestionfse", "Check6Def", 1, tcecini)
        CkFS7.CheckState = GetPrivateProfileint("gestionfse", "Check7Def", 0, tcecini)
        CkFS8.CheckState = GetPrivateProfileint("gestionfse", "Check8Def", 0, tcecini)
        CkFS9.CheckState = GetPrivateProfileint("gestionfse", "Check9Def", 0, tcecini)
        lDefaultPrat = GetPrivateProfileint("gestionfse", "PraticienDef", 0, tcecini)

    End Sub
    ''' <summary>
    ''' Enables the actions, then narrows them. When bClickOnListe is true, rsfse is positioned on
    ''' the selected row and the ARL button is disabled if that sheet has no ARL. With no selected
    ''' row, reprint, export and ARL are disabled. Any error, such as indexing an empty selection,
    ''' disables clear, ARL and reprint.
    ''' </summary>
    Private Sub PositionnerBoutons(ByRef bClickOnListe As Object)
        On Error GoTo err_renamed

        bRien.Enabled = True
        bimprimerliste.Enabled = True
        bimprimerfse.Enabled = True

        ' Export is enabled only when lienag2035 is 1; otherwise it keeps its previous state.
        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
            Command2.Enabled = True
        End If
        bARL.Enabled = True


        If bClickOnListe Then
            Dim i As Short
            i = Listefs.SelectedRows(0).Index

            rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows.Item(Listefs.SelectedCells(0).RowIndex).Cells(0).Value), "0"))


            If (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I") And rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then
                bimprimerfse.Enabled = True

            End If

            If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Or rsfse.Fields("SDES_TRANSMISE").Value Or rsfse.Fields("SDES_ARL").Value Then
            End If

            If rsfse.Fields("SDES_ARL").Value = 0 Then
                bARL.Enabled = False
            End If
        End If

        If Listefs.SelectedRows.Count = 0 Then
            If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                Command2.Enabled = False
            End If
            bimprimerfse.Enabled = False
            Command2.Enabled = False
            bARL.Enabled = False
        End If
        Dim i2 As Short
        For i2 = 0 To Listefs.Rows.Count - 1
            If Listefs.SelectedRows.Count = 0 Then Exit Sub
            If Listefs.SelectedRows(0).Cells(7).Value = "Oui" Then Exit Sub
        Next i2


        Exit Sub

err_renamed:
        bRien.Enabled = False

        bARL.Enabled = False
        bimprimerfse.Enabled = False

    End Sub
	''' <summary>
	''' Returns the next batch number for identps from the numlot table in base_envoi, creating its
	''' counter at 1 when none exists. Numbers run from 1 to 999 and wrap: a stored 999 becomes
	''' 1000, which is over 999, so 1 is stored and returned. Apostrophes are doubled for the SQL
	''' literal. On error it reports through erreur and returns whatever was assigned so far, or 0
	''' if nothing was.
	''' </summary>
	Public Function RecupNoLot(ByRef identps As String) As Short
        On Error GoTo err_recupNoLot

        Dim rsnolot As DAO.Recordset

        rsnolot = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & Replace(identps, "'", "''") & "'))")

        If rsnolot.EOF Then 'si pas de lot trouvé , lot à 1
            rsnolot.AddNew()
            rsnolot.Fields("identps").Value = identps
            rsnolot.Fields("derniernolot").Value = 1
            RecupNoLot = rsnolot.Fields("derniernolot").Value
            rsnolot.Update()
        Else
            rsnolot.Edit()
            rsnolot.Fields("derniernolot").Value = rsnolot.Fields("derniernolot").Value + 1
            If rsnolot.Fields("derniernolot").Value > 999 Then

                rsnolot.Fields("derniernolot").Value = 1

            End If
            RecupNoLot = rsnolot.Fields("derniernolot").Value
            rsnolot.Update()
        End If
        rsnolot.Close()
        Exit Function
err_recupNoLot:
        erreur("Erreur dans la fonction RecupNoLot")
        If Not rsnolot Is Nothing Then rsnolot.Close()
    End Function

    ''' <summary>
    ''' Header clicks and an empty grid are ignored. Outside column 11, a click selects the row,
    ''' positions rsfse on it and sets the buttons from that record. In column 11 it toggles the
    ''' mark between "Oui" and empty, so a space written by bRien also becomes "Oui". Errors are
    ''' ignored.
    ''' </summary>
    Private Sub Listefs_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellClick

        On Error GoTo err_renamed

        If e.RowIndex = -1 Or Listefs.RowCount = 0 Then
            Exit Sub
        End If

        If e.ColumnIndex <> 11 Then
            Listefs.Rows(e.RowIndex).Selected = True

            rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Listefs.SelectedCells(0).RowIndex).Cells(0).Value), "0"))
            PositionnerBoutons(True)


        Else

            If Listefs.Rows(e.RowIndex).Cells(11).Value = "Oui" Then
                Listefs.Rows(e.RowIndex).Cells(11).Value = ""

            Else
                Listefs.Rows(e.RowIndex).Cells(11).Value = "Oui"

            End If

            PositionnerBoutons(False)
        End If

        Exit Sub

err_renamed:
    End Sub

    ''' <summary>
    ''' Double-clicking a cell's content opens VisualiserActes for that row's sheet, found again
    ''' through the code at the start of column 0; nothing happens when the last query returned no
    ''' rows.
    ''' </summary>
    Private Sub Listefs_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellContentDoubleClick
        Dim nfse As Integer


        If rsfse.EOF And rsfse.BOF Then
        Else

            rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows.Item(e.RowIndex).Cells(0).Value), "0"))
            nfse = rsfse.Fields(("SDES_CODE")).Value
            VisualiserActes(nfse, False)
        End If


    End Sub

    Private Sub Listefs_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellEnter

    End Sub

    ''' <summary>
    ''' imprimerunepageiris prints one page, and more pages are requested while ligneencours is
    ''' below the grid's row count.
    ''' </summary>
    Private Sub PrintDocumentfisigrille_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocumentfisigrille.PrintPage

        imprimerunepageiris(e)
        If ligneencours < Listefs.RowCount Then
            e.HasMorePages = True
        Else

            e.HasMorePages = False
        End If

    End Sub

    ''' <summary>
    ''' Right-click menu, shown only when boutonag is set. It is rebuilt on each click with the two
    ''' export actions, plus one entry per enabled button that reuses that button's text and
    ''' handler.
    ''' </summary>
    Private Sub Listefs_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Listefs.CellMouseDown
        If CBool(GetPrivateProfileint("gestionfse", "boutonag", 0, tcecini)) Then
            If e.Button = Windows.Forms.MouseButtons.Right Then

                ContextMenugrid.Items.Clear()
                ContextMenugrid.Items.Add("Exporter la ligne vers Ag2035", Nothing, AddressOf Command2_Click)
                ContextMenugrid.Items.Add("Exporter la sélection vers Ag2035", Nothing, AddressOf exporttoutversAg2035)
                If bTOUT.Enabled Then
                    ContextMenugrid.Items.Add(bTOUT.Text, Nothing, AddressOf bTOUT_Click)
                End If
                If bRien.Enabled Then
                    ContextMenugrid.Items.Add(bRien.Text, Nothing, AddressOf bRien_Click)
                End If
                If bimprimerfse.Enabled Then
                    ContextMenugrid.Items.Add(bimprimerfse.Text, Nothing, AddressOf bimprimerfse_Click)
                End If
                If bimprimerliste.Enabled Then
                    ContextMenugrid.Items.Add(bimprimerliste.Text, Nothing, AddressOf bimprimerliste_Click)
                End If
                ContextMenugrid.Show(System.Windows.Forms.Cursor.Position)
            End If
        End If
    End Sub

    Private Sub Listefs_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellContentClick

    End Sub

End Class
