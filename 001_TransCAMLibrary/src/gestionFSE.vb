' Lists stored care sheets (stockage_DES records) in the grid Listefs and lets the user filter,
' mark, print and export them. Every filter control restarts Timer1 and sets bSelectChange to -1.
' Once input pauses, Timer1_Tick calls LoadFS, which builds a Jet SQL query, reopens rsfse and
' refills the grid. Grid rows are tied back to rsfse through FindFirst on SDES_CODE taken from
' cell 0, and column 11 holds the "Oui" marks read by batch printing and both batch exports.
' Window geometry, colours, checkbox defaults and column widths are read from and written to INI
' files, and the extra filter values come from a lazily created GestionFSE_Etendu instance.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Public Class gestionFSE
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reload flag shared by every filter handler and Timer1_Tick: -1 means a filter changed and
	''' the grid must be reloaded, 0 means nothing is pending.
	''' </summary>
	Dim bSelectChange As Short
	''' <summary>
	''' Recordset behind the grid, reopened by each LoadFS; handlers position it with FindFirst on
	''' the code in cell 0, so its current record is whatever row was last looked up.
	''' </summary>
	Dim rsfse As DAO.Recordset
	''' <summary>
	''' Stays open after LoadPraticien; its record order matches the combo items after "(Tous)",
	''' which is why LoadFS moves to SelectedIndex - 1.
	''' </summary>
	Dim rsPraticien As DAO.Recordset
	''' <summary>
	''' Practitioner id read by Initselect from PraticienDef; 0 makes LoadPraticien fall back to
	''' identtableprat when choosing the preselected combo entry.
	''' </summary>
	Dim lDefaultPrat As Integer
	Dim iDefaultButton As Short
	''' <summary>
	''' When True, LoadFS sorts by lot number before sheet code; read from the INI with default 1
	''' through truesiun.
	''' </summary>
	Private encoursbordereau As Boolean
	''' <summary>
	''' Per-row print flags handed to imprimerbordereauiris; Command1_Click resizes it to the
	''' current row count before filling it.
	''' </summary>
	Dim seliris(10000) As Boolean
	''' <summary>
	''' Created on first need by LoadFS or FenetreEtendueBt_Click and kept for the form's lifetime,
	''' so its params survive between showings of the dialog and feed every later LoadFS.
	''' </summary>
	Dim instanceGestionFSE_Etendu As GestionFSE_Etendu = Nothing

	''' <summary>
	''' Needs a selected row, since SelectedRows(0) has nothing to index otherwise;
	''' PositionnerBoutons disables this button when the selection is empty.
	''' </summary>
	Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click
		visualiserARL(Val(Listefs.Rows(Listefs.SelectedRows(0).Index()).Cells(0).Value))
	End Sub

	''' <summary>
	''' Prints one sheet after confirmation, first resetting any sheet being entered, since
	''' initialisationNouvelleFeuilleDeSoins clears it before imprimerFeuilleDeSoins runs.
	''' </summary>
	Private Sub bimprimerfse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimerfse.Click
		Dim index As Integer
		Dim titre As Object
		Dim UIstr1 As Object

		' An empty recordset (EOF and BOF both true) means there is nothing to print, so the
		' button is switched off.
		If rsfse.EOF = True And rsfse.BOF = True Then
			bimprimerfse.Enabled = False
			Exit Sub
		End If
		index = Val(Listefs.Rows(Listefs.SelectedRows(0).Index()).Cells(0).Value)
		' Format with "0" writes the integer without grouping separators, so the criterion stays a
		' valid numeric comparison.
		rsfse.FindFirst("SDES_CODE = " & Format(index, "0"))

		UIstr1 = "TransCAM"
		titre = 292
		If MsgBox("Vous allez Imprimer la feuille de soins N° " & index & ". Etes-vous sûr de vouloir continuer ?", titre, UIstr1) = MsgBoxResult.Yes Then
			' A non-empty prestasaisie in either of the first two entry slots means a sheet is
			' being entered; the user may cancel rather than lose it.
			If Strfse.saisiefse(0).prestasaisie <> "" Or Strfse.saisiefse(1).prestasaisie <> "" Then
				If MsgBox("Attention la feuille précédente va être annulée !", MsgBoxStyle.OkCancel) = vbCancel Then Exit Sub
			End If
			initialisationNouvelleFeuilleDeSoins()
			interface_librairie.imprimerFeuilleDeSoins(index)
		End If
	End Sub

	Private Sub bimprimerliste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimerliste.Click
		' Prints only the grid rows picked by the Selection export mode, under the given title,
		' with margins 60 and 45 in Arial 10.
		Listefs.imprimergrille(New String() {"Liste des feuilles de soins sélectionnées"}, 60, 45, "Arial", 10, Fisigrille.Fisigrille.typeselectionexport.Selection, Nothing)
	End Sub

	Private Sub bRien_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRien.Click
		' Unmarks every row by writing a space; every consumer of column 11 tests only for "Oui",
		' so a space and an empty cell both count as unmarked.
		Dim i As Short
		For i = 0 To Listefs.Rows.Count - 1
			Listefs.Rows(i).Cells(11).Value = " "
		Next i
		PositionnerBoutons(False)
	End Sub

	Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
		Me.Close()
	End Sub

	Private Sub bTOUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTOUT.Click
		' Marks every row; gestionFSE_Load calls this once the first list is loaded.
		Dim i As Short
		For i = 0 To Listefs.Rows.Count - 1
			Listefs.Rows(i).Cells(11).Value = "Oui"
		Next i
	End Sub

	Private Sub cDateFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateFSE.TextChanged
		' Turning the timer off and on restarts its interval, so the reload in Timer1_Tick runs
		' only after typing has paused for Timer1.Interval milliseconds.
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
		' trtdatechange rewrites the text, then the colour shows whether the result parses as a
		' date; LoadFS ignores the field while it does not.
		cDateFSE.Text = trtdatechange(cDateFSE)
		If IsDate(cDateFSE.Text) Then
			cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		Else
			cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
		End If
	End Sub

	Private Sub cDateFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateFSE.KeyPress
		' The key is first passed through conv_keyascii, then trtpmdate computes the new field
		' text from the key.
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub

	''' <summary>
	''' When Ckfs1 is checked, LoadFS skips the whole type and status block and keeps cancelled
	''' sheets, so the other eight boxes would have no effect and are disabled.
	''' </summary>
	Private Sub Ckfs1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs1.CheckStateChanged
		If Ckfs1.CheckState = System.Windows.Forms.CheckState.Checked Then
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
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub Ckfs1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs1.MouseDown
		' MouseButtons values are bit flags: Right is &H200000, so dividing by &H100000 gives 2,
		' while Left gives 1.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Dim paramselect As New paramSelections
		' A right click opens the selection settings in GEST_FACT mode, then Initselect re-reads
		' the checkbox defaults; any box it changes raises CheckStateChanged and schedules a
		' reload.
		If Button = 2 Then
			paramselect.Mode = paramSelections.e_Mode.GEST_FACT
			paramselect.ShowDialog()
			paramselect.Dispose()
			Initselect()
		End If
	End Sub

	''' <summary>
	''' Same debounce as the other filters: restart Timer1 and flag a pending reload.
	''' </summary>
	Private Sub CkFS2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS2.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	''' <summary>
	''' Rebuilds the mouse arguments with the same button and position and hands them to
	''' Ckfs1_MouseDown, so right-clicking any status box opens the same settings dialog.
	''' </summary>
	Private Sub CkFS2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS2.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		' Multiplying back by &H100000 restores the MouseButtons flag, so the button test in
		' Ckfs1_MouseDown still sees 2 for a right click.
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub CkFS3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS3.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub CkFS3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS3.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub CkFS4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS4.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub CkFS4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS4.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub ckFS5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS5.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub ckFS5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckFS5.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub Ckfs6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs6.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub Ckfs6_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs6.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub CkFS7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS7.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub CkFS7_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS7.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub CkFS8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS8.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub CkFS8_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS8.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub CkFS9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS9.CheckStateChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub CkFS9_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS9.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = mimpgrid._PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = mimpgrid._PixelsToTwipsY(eventArgs.Y)
		Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, mimpgrid._TwipsToPixelsX(X), mimpgrid._TwipsToPixelsY(Y), 0))
	End Sub

	Private Sub cNoFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoFSE.TextChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub cNoFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoFSE.KeyPress
		' Keystrokes in the number fields go through conv_keyascii only; the reload is driven by
		' TextChanged.
		conv_keyascii(eventArgs)
	End Sub

	Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub cNoLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoLot.KeyPress
		conv_keyascii(eventArgs)
	End Sub

	Private Sub cNoSS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoSS.TextChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub cNoSS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoSS.KeyPress
		conv_keyascii(eventArgs)
	End Sub

	Private Sub comboPrat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboPrat.SelectedIndexChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The guard skips the case of a single row whose first cell is empty, and only prints when
		' the grid has something in it.
		Dim i, n As Short
		If (Listefs.Rows.Count <> 1 OrElse Listefs.Rows(0).Cells(0).Value <> "") Then

			' ReDim with the row count as upper bound gives indexes 0 to RowCount, one more slot
			' than there are rows.
			ReDim seliris(Listefs.RowCount)
			For i = 0 To Listefs.Rows.Count - 1
				If Listefs.Rows(i).Cells(11).Value = "Oui" Then
					seliris(i) = True : n = n + 1
				Else
					seliris(i) = False
				End If
			Next i
			' n counts marked rows; for example, with 10 rows of which 4 are marked, the user is
			' told that 4 lines out of 10 will be printed, while with none an empty batch slip is
			' announced but still printed.
			If n = 0 Then
				MsgBox("Aucune ligne sélectionnée : impression bordereau vide")
			ElseIf Not n = Listefs.Rows.Count Then
				MsgBox("Impression de " & Str(n) & "  lignes sur " & Str(Listefs.Rows.Count))
			End If
			ReDim Preserve seliris(Listefs.RowCount)
			Interface_entree_librairie.imprimerbordereauiris(Listefs, PrintDialogfisigrille, Nothing, 60, 60, "Arial", 10, seliris)
			System.Windows.Forms.Cursor.Current = declare32.vbnormal
		End If
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		If Listefs.SelectedRows.Count = 0 Then Exit Sub
		' A nonzero enregregfsetla setting sends the current rsfse record to
		' mreglement.enregregfsetla instead of exporting; that record is the row last positioned
		' by a click.
		If (GetPrivateProfileint("general", "enregregfsetla", 0, tcecini) <> 0) Then
			mreglement.enregregfsetla(rsfse("SDES_CODE").Value)
		Else
			If MsgBox("Voulez-vous exporter la facture " & Listefs.Rows(Listefs.SelectedRows(0).Index()).Cells(0).Value & " vers Ag2035 ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
				' The export branch repositions rsfse on the selected row itself before reading
				' patient columns.
				rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Listefs.SelectedRows(0).Index()).Cells(0).Value), "0"))
				' The patient's regime, caisse and centre are looked up from number, name and
				' first name, then passed with the sheet code and the constant 2 to
				' mag2035.savfse2035.
				Dim patInfo As tPatientInfos = interface_librairie.recupereInfosPatientImpression(rsfse("SDES_NOPATIENT").Value, rsfse("sdes_nompatient").Value, rsfse("sdes_prenompatient").Value)
				If mag2035.savfse2035(rsfse("SDES_CODE").Value, 2, patInfo.regime, patInfo.caisse, patInfo.centre) <> True Then
					MsgBox("Erreur : la facture n'a pas été exportée")
				Else
					MsgBox("Exportation réussie")
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Writes every marked row into one stream opened from the save dialog; the first row
	''' exportFSE_CSV rejects closes the stream and stops, leaving earlier rows already written.
	''' </summary>
	Private Sub exportListeCSV()
		If Listefs.Rows.Count > 0 Then
			Dim i As Integer
			Dim transmis As Integer = 0
			Dim pFile As Stream
			Dim saveFileDialog1 As New SaveFileDialog()
			saveFileDialog1.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
			' FilterIndex is 1-based, so 2 preselects the "All files" entry rather than the csv
			' one.
			saveFileDialog1.FilterIndex = 2
			saveFileDialog1.RestoreDirectory = True
			saveFileDialog1.DefaultExt = "csv"
			saveFileDialog1.FileName = "export.csv"
			If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				pFile = saveFileDialog1.OpenFile()
				For i = 0 To Listefs.Rows.Count - 1
					If (Listefs.Rows(i).Cells(11).Value = "Oui") Then
						transmis = transmis + 1
						Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
						rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(i).Cells(0).Value), "0"))
						If mGestionFse.exportFSE_CSV(rsfse("SDES_CODE").Value, pFile) <> True Then
							Me.Cursor = System.Windows.Forms.Cursors.Default
							MsgBox("Erreur : la facture " & rsfse("SDES_CODE").Value & " n'a pas été exportée ABANDON")
							pFile.Close()
							Exit Sub
						Else
							Me.Cursor = System.Windows.Forms.Cursors.Default
						End If
					End If
				Next i
				pFile.Close()
			End If
			' The count appears after the dialog however it closed, showing 0 when it was
			' cancelled; the early exit on failure skips it.
			System.Windows.Forms.MessageBox.Show(Convert.ToString(transmis) & " factures exportées")
		End If
	End Sub

	''' <summary>
	''' Two passes over the marks: the first counts them so the confirmation can state how many
	''' sheets will go, the second exports them one by one.
	''' </summary>
	Private Sub exporttoutversAg2035()
		If Listefs.Rows.Count > 0 Then
			Dim i As Integer
			Dim nbTransmissions As Integer = 0
			For i = 0 To Listefs.Rows.Count - 1
				If (Listefs.Rows(i).Cells(11).Value = "Oui") Then
					nbTransmissions = nbTransmissions + 1
				End If
			Next i
			If nbTransmissions = 0 Then
				MsgBox("Aucune ligne à exporter")
				Exit Sub
			End If
			If MsgBox("Voulez-vous exporter ces " & nbTransmissions & " facture(s) vers Ag2035 ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
				For i = 0 To Listefs.Rows.Count - 1
					If (Listefs.Rows(i).Cells(11).Value = "Oui") Then
						Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
						' rsfse is repositioned for each marked row, because the patient lookup
						' and the export read the current record.
						rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(i).Cells(0).Value), "0"))
						Dim patInfo As tPatientInfos = interface_librairie.recupereInfosPatientImpression(rsfse("SDES_NOPATIENT").Value, rsfse("sdes_nompatient").Value, rsfse("sdes_prenompatient").Value)
						' The first failure restores the cursor and stops; sheets exported before
						' it are not undone.
						If mag2035.savfse2035(rsfse.Fields("SDES_CODE").Value, 2, patInfo.regime, patInfo.caisse, patInfo.centre) <> True Then
							Me.Cursor = System.Windows.Forms.Cursors.Default
							MsgBox("Erreur : la facture " & rsfse.Fields("SDES_CODE").Value & " n'a pas été exportée ABANDON")
							Exit Sub
						End If
					End If
				Next i
				Me.Cursor = System.Windows.Forms.Cursors.Default
				MsgBox("Exportation réussie")
			End If
		End If
	End Sub

	Private Sub cPatient_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPatient.TextChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
	End Sub

	''' <summary>
	''' Startup order matters: Initselect must run before LoadPraticien so lDefaultPrat is known
	''' when the combo is filled, and LoadFS must run before bTOUT_Click so there are rows to mark.
	''' </summary>
	Private Sub gestionFSE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim postilland As Short
		Dim lplong As Short
		Dim zr As String
		Me.encoursbordereau = truesiun(GetPrivateProfileint("gestionfse", "defautencoursbordereau", 1, tcecini))
		If GetPrivateProfileint("gestionfse", "boutonag", 0, tcecini) Then
			Command2.Visible = True
		Else
			Command2.Visible = False
		End If

		FenetreEtendueBt.Visible = True

		oklirevitale = 0 : oklirecps = 0

		zr = Space(255)
		' GetPrivateProfileString returns the number of characters copied into the padded buffer,
		' and VB.Left keeps only those before the text is parsed as an OLE colour; "0" is the
		' fallback.
		lplong = GetPrivateProfileString("specia" & wspecia, "couleurpl", "0", zr, 250, fisisoinini)
		Me.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(VB.Left(zr, lplong)))
		lplong = GetPrivateProfileString("specia" & wspecia, "couleurpg", "0", zr, 250, fisisoinini)
		Listefs.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(VB.Left(zr, lplong)))

		' Size and position are read from the pixel keys saved on close, else from the keys in
		' twips. At 96 DPI (15 twips per pixel) the default 9435 x 6060 gives 629 x 404 pixels.
		Me.Width = GetPrivateProfileint("gestionfse", "widthn", mimpgrid._TwipsToPixelsX(GetPrivateProfileint("gestionfse", "width", 9435, tcecini)), tcecini)
		Me.Height = GetPrivateProfileint("gestionfse", "heightn", mimpgrid._TwipsToPixelsY(GetPrivateProfileint("gestionfse", "height", 6060, tcecini)), tcecini)
		Me.Top = GetPrivateProfileint("gestionfse", "topn", mimpgrid._TwipsToPixelsY(GetPrivateProfileint("gestionfse", "top", 0, tcecini)), tcecini)
		Me.Left = GetPrivateProfileint("gestionfse", "leftn", mimpgrid._TwipsToPixelsX(GetPrivateProfileint("gestionfse", "left", 0, tcecini)), tcecini)

		' Both sides are converted to twips the same way, so this amounts to a pixel test: a saved
		' position past the primary screen's size is reset to 0.
		If mimpgrid._PixelsToTwipsY((Me.Top)) > mimpgrid._PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) Then Me.Top = 0
		If mimpgrid._PixelsToTwipsX((Me.Left)) > mimpgrid._PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) Then Me.Left = 0

		' Sets the debounce delay used by every filter handler, 1000 ms when the INI has no value.
		Timer1.Interval = GetPrivateProfileint("gestionfse", "timer", 1000, tcecini)
		postilland = GetPrivateProfileint("gestionfse", "BoutonDef", 1, tcecini)

		' Cleared before Initselect, but its checkbox assignments and LoadPraticien's combo
		' selection set it again; LoadPraticien resets it at the end.
		bSelectChange = 0

		Initselect()

		initgridiris(Listefs)
		LoadPraticien() : LoadFS()
		CkFS2.Text = "Sécurisée/Ss Vit."
		CkFS3.Text = "Non Sec./Dégradé"
		CkFS4.Text = "Désynchronisée"
		Label6.Text = "N° lot : "
		PositionnerBoutons(False)

		' The flag is written as 0 the first time, so this branch only writes once per INI file.
		If GetPrivateProfileint("gestionfse", "premierlancement140", 1, tcecini) = 1 Then
			WritePrivateProfileString("gestionfse", "premierlancement140", "0", tcecini)
		End If
		bTOUT_Click(bTOUT, New System.EventArgs())
	End Sub

	Private Sub gestionFSE_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
	End Sub

	Private Sub gestionFSE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Dim valeurini As String
		Dim i As Integer
		' Geometry is saved only in the Normal state, so maximized or minimized bounds never
		' overwrite the restore size; the "n" keys saved here take precedence on the next load.
		If Me.WindowState = FormWindowState.Normal Then
			valeurini = Trim(Str(Me.Width))
			WritePrivateProfileString("gestionfse", "widthn", valeurini, tcecini)
			valeurini = Trim(Str(Me.Height))
			WritePrivateProfileString("gestionfse", "heightn", valeurini, tcecini)
			valeurini = Trim(Str(Me.Top))
			WritePrivateProfileString("gestionfse", "topn", valeurini, tcecini)
			valeurini = Trim(Str(Me.Left))
			WritePrivateProfileString("gestionfse", "leftn", valeurini, tcecini)
		End If
		' Saves widths for columns 0 to 11, so the grid set up by initgridiris must have at least
		' twelve columns.
		For i = 0 To 11
			valeurini = Trim(Str(Listefs.Columns(i).Width))
			WritePrivateProfileString("gestionfse", "col" & Trim(Str(i)) & "widthn", valeurini, tcecini)
		Next i
		' The extended filter form is owned by this form and is closed with it.
		If Not instanceGestionFSE_Etendu Is Nothing Then
			instanceGestionFSE_Etendu.Close()
			instanceGestionFSE_Etendu = Nothing
		End If
	End Sub

	''' <summary>
	''' Rebuilds the grid from scratch: the filter controls and the extended params become a WHERE
	''' clause, rsfse is reopened, and one grid row is created per record in query order.
	''' </summary>
	Public Sub LoadFS()
		Dim wc, Sql, ww As String
		Dim i As Short

		wc = ""
		ww = ""
		Listefs.Rows.Clear()
		i = 0
		' CheckState values are 0 (unchecked), 1 (checked) or 2 (indeterminate), so the sum is 0
		' only when no box is ticked; then the grid is left empty and rsfse is not reopened.
		i = i + Ckfs1.CheckState
		i = i + CkFS2.CheckState
		i = i + CkFS3.CheckState
		i = i + CkFS4.CheckState
		i = i + ckFS5.CheckState
		i = i + Ckfs6.CheckState
		i = i + CkFS7.CheckState
		i = i + CkFS8.CheckState
		i = i + CkFS9.CheckState
		If i = 0 Then Exit Sub
		wc = ""
		' LEFT JOINs keep sheets with no matching practitioner or lot row; their joined columns
		' come back Null.
		Sql = "Select stockage_DES.*, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps FROM (stockage_DES LEFT JOIN praticien On stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN ENVOI_LOT On stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "
		If comboPrat.SelectedIndex > 0 Then
			' Combo index k corresponds to recordset position k - 1 because "(Tous)" sits at index
			' 0; for example, index 3 gives MoveFirst then Move(2), the third practitioner.
			rsPraticien.MoveFirst()
			rsPraticien.Move(comboPrat.SelectedIndex - 1)
			wc = AddWhereClause(wc, "And", "(stockage_DES.SDES_CODE_PRATICIEN = " & rsPraticien("idps").Value & ")")
		End If

		If Len(cPatient.Text) > 0 Then
			Dim pl As String = PrepareForSQL(cPatient.Text)
			' Without a space the text is a last-name prefix. With one, the text is split at the
			' last space, so "DE LA TOUR MARIE" matches a last name starting with the whole text,
			' or a last name starting "DE LA TOUR" together with a first name starting "MARIE".
			If InStrRev(pl, " ") = 0 Then
				wc = AddWhereClause(wc, "And", "(stockage_DES.SDES_NOMPATIENT Like '" & PrepareForSQL(cPatient.Text) & "*')")
			Else
				wc = AddWhereClause(wc, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*') OR (stockage_DES.SDES_NOMPATIENT like '" & VB.Left((PrepareForSQL(cPatient.Text)), InStrRev(PrepareForSQL(cPatient.Text), " ") - 1) & "*' and stockage_DES.SDES_PRENOMPATIENT like '" & VB.Right((PrepareForSQL(cPatient.Text)), Len(PrepareForSQL(cPatient.Text)) - InStrRev(PrepareForSQL(cPatient.Text), " ")) & "*'))")
			End If
		End If

		If Len(cNoSS.Text) > 0 Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_NOSECU like '" & PrepareForSQL(cNoSS.Text) & "*')")
		End If

		' Val reads leading digits, so "12a" searches 12; the number is matched against the sheet
		' code and the two other sheet-number columns.
		If Len(cNoFSE.Text) > 0 And Val(PrepareForSQL(cNoFSE.Text)) > 0 Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_CODE =" & Val(PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FACT_TLA =" & Val(PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & Val(PrepareForSQL(cNoFSE.Text)) & ")")
		End If

		If Len(cNoLot.Text) > 0 Then
			' Text whose Val is 0, including "0" itself, is compared in upper case with
			' ENV_ARL_NO_LOT_DRE; a number is compared with both lot-number columns.
			If Val(PrepareForSQL(cNoLot.Text)) = 0 Then
				wc = AddWhereClause(wc, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
			Else
				wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & " or ENVOI_LOT.ENV_ARL_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & ")")
			End If
		End If

		If Len(cDateFSE.Text) > 0 And IsDate(cDateFSE.Text) Then
			If CDate(cDateFSE.Text).Year > 1900 Then
				' Jet date literals between # are read month-first, hence the mm/dd/yyyy format
				' whatever the user's locale; this lower bound is inclusive.
				wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_DATFSE >=#" & VB6.Format(CDate(cDateFSE.Text), "mm/dd/yyyy") & "#)")
			End If
		End If

		If Len(Text1.Text) > 0 And IsDate(Text1.Text) Then
			If CDate(Text1.Text).Year > 1900 Then
				' The upper bound is the day after the entered date with a strict <, so sheets at
				' any time on the entered day still match.
				wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_DATFSE <#" & VB6.Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(Text1.Text)), "mm/dd/yyyy") & "#)")
			End If
		End If

		' The checkboxes 2 to 4 (sheet type codes) are OR'ed into one group and the checkboxes 5
		' to 9 (signed, transmitted, ARL and accepted flags) into another; each non-empty group is
		' AND'ed with the rest.
		If Ckfs1.CheckState <> System.Windows.Forms.CheckState.Checked Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_ANNULEE = False)")
			If CkFS2.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_TYPE_FSE = 'E' OR stockage_DES.SDES_TYPE_FSE = 'S')")
			End If
			If CkFS3.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_TYPE_FSE = 'I' OR stockage_DES.SDES_TYPE_FSE = 'G')")
			End If
			If CkFS4.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_TYPE_FSE = 'D')")
			End If
			ww = AddWhereClause(ww, System.DBNull.Value, System.DBNull.Value)
			If Len(ww) > 0 Then wc = AddWhereClause(wc, "AND", ww)
			ww = ""
			If ckFS5.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_FSE_SIGNEE = 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
			End If
			If Ckfs6.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_FSE_SIGNEE <> 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
			End If
			If CkFS7.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_TRANSMISE <> 0 AND stockage_DES.SDES_ARL = 0)")
			End If
			If CkFS8.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE <> 0)")
			End If
			If CkFS9.CheckState = System.Windows.Forms.CheckState.Checked Then
				ww = AddWhereClause(ww, "OR", "(stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE = 0)")
			End If
			ww = AddWhereClause(ww, System.DBNull.Value, System.DBNull.Value)
			If Len(ww) > 0 Then wc = AddWhereClause(wc, "AND", ww)
		End If

		' On the very first load the instance is created with an empty list, so no code
		' restriction applies; later the codes come from filtreRechercheConvention2016.
		Dim params As List(Of Integer)
		If instanceGestionFSE_Etendu Is Nothing Then
			instanceGestionFSE_Etendu = New GestionFSE_Etendu
			params = New List(Of Integer)
		Else
			params = filtreRechercheConvention2016(instanceGestionFSE_Etendu.params)
		End If
		' An empty list means no restriction rather than no rows; for example, codes 12, 15 and 40
		' give "SDES_CODE in (12,15,40)".
		If params.Count > 0 Then
			Dim j As Integer = 0
			Dim texte As String = "("
			For j = 0 To params.Count - 1
				texte = texte & params(j)
				If j < params.Count - 1 Then texte = texte & ","
			Next
			texte = texte & ")"
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_CODE in " & texte & ")")
		End If

		If instanceGestionFSE_Etendu.params.reservePS Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_RESERVE_PS <> 0)")
		End If
		If instanceGestionFSE_Etendu.params.dateNaissanceBenef <> vbNullString Then
			' Single quotes are doubled so the birth date stays inside the SQL string literal.
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_NAISSBENEF = '" & Replace(instanceGestionFSE_Etendu.params.dateNaissanceBenef, "'", "''") & "')")
		End If
		If Len(instanceGestionFSE_Etendu.params.nirAssure) > 0 Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_NOSECU like '" & PrepareForSQL(instanceGestionFSE_Etendu.params.nirAssure) & "*')")
		End If
		If Len(instanceGestionFSE_Etendu.params.codePrestationSaisi) > 0 Then
			wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_ACTES_FACTURE like '*" & PrepareForSQL(instanceGestionFSE_Etendu.params.codePrestationSaisi) & "*')")
		End If
		If Len(instanceGestionFSE_Etendu.params.codePrestationTransmis) > 0 Then
			Dim codeTransmis As String = Replace(instanceGestionFSE_Etendu.params.codePrestationTransmis, "'", "''")
			' Looks up the entered text as a RESPS service code before deciding how to filter on
			' it.
			Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from prestations where groupefonctgeneral='RESPS' and code='" & codeTransmis & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
			' When it is not such a code, it is treated as a group: the text itself and every code
			' whose groupefonctdetail equals it are OR'ed, and the closing parenthesis appended
			' after the loop matches the one opened in the first condition.
			If rs.EOF Or rs.BOF Then
				rs.Close() : rs = Nothing
				wc = AddWhereClause(wc, "AND", "((stockage_DES.SDES_ACTES_FACTURE like '*" & codeTransmis & "*')")
				rs = bdd.OpenRecordset("select * from prestations where groupefonctgeneral='RESPS' and groupefonctdetail='" & codeTransmis & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
				While Not (rs.EOF Or rs.BOF)
					Dim code As String = rs.Fields("code").Value
					wc = AddWhereClause(wc, "OR", "(stockage_DES.SDES_ACTES_FACTURE like '*" & code & "*')")
					rs.MoveNext()
				End While
				wc = wc & ")"
				rs.Close() : rs = Nothing
			Else
				rs.Close() : rs = Nothing
				' When the text is itself a RESPS code, this LIKE has no wildcard, so it matches
				' only fields whose whole value is NEXIST.
				wc = AddWhereClause(wc, "AND", "(stockage_DES.SDES_ACTES_FACTURE like 'NEXIST')")
			End If
		End If

		wc = AddWhereClause(wc, System.DBNull.Value, System.DBNull.Value)

		' ORDER BY is only added together with a WHERE clause, so an empty filter returns records
		' unsorted.
		If Len(wc) > 0 Then
			If encoursbordereau Then
				Sql = Sql & " WHERE " & wc & " ORDER BY SDES_NO_LOT, SDES_CODE"
			Else
				Sql = Sql & " WHERE " & wc & " ORDER BY SDES_CODE"
			End If
		End If

		' The previous recordset is closed before being replaced.
		If Not rsfse Is Nothing Then rsfse.Close()
		rsfse = bdd.OpenRecordset(Sql)
		i = 0
		While Not rsfse.EOF
			Listefs.Rows.Add()
			' chargerLigneGrilleDeFse works out the cell values from the current record; they are
			' copied into the new row one cell at a time, and grid row i follows recordset order.
			Dim cellules As DataGridViewCellCollection = chargerLigneGrilleDeFse(Listefs.Rows(i), rsfse)
			For k As Integer = 0 To cellules.Count - 1
				Listefs.Rows(i).Cells(k).Value = cellules(k).Value
			Next
			i = i + 1
			rsfse.MoveNext()
		End While
		On Error Resume Next
		' The loop has already reached EOF, so DAO's RecordCount now covers every record; any
		' error while building the title is ignored.
		Me.Text = "Gestion des feuilles de soins [" & rsfse.RecordCount & " facture(s)] - " & VB6.Format(Now, "dd mmmm yyyy")
	End Sub

	Private Sub LoadPraticien()
		Dim i As Short
		Dim ll As String
		comboPrat.Items.Clear()
		' "(Tous)" at index 0 means no practitioner filter.
		comboPrat.Items.Add("(Tous)")
		comboPrat.SelectedIndex = 0
		i = 0
		ll = "SELECT nomps, prenomps, idps, noidentfac  From praticien ORDER BY nomps, prenomps;"
		rsPraticien = bdd.OpenRecordset(ll)
		While Not rsPraticien.EOF
			comboPrat.Items.Add(rsPraticien("nomps").Value & " " & rsPraticien("prenomps").Value & " (" & rsPraticien("noidentfac").Value & ")")
			' i is incremented before the comparison, so the practitioner at recordset position p
			' gets combo index p + 1, matching what LoadFS expects.
			i = i + 1
			If (Me.lDefaultPrat <> 0) Then
				If (rsPraticien("idps").Value = lDefaultPrat) Then
					comboPrat.SelectedIndex = i
				End If
			Else
				If (rsPraticien("idps").Value = identtableprat) Then
					comboPrat.SelectedIndex = i
				End If
			End If
			rsPraticien.MoveNext()
		End While
		' The combo selection above raised SelectedIndexChanged and flagged a reload; clearing the
		' flag avoids a second load right after the direct LoadFS call in gestionFSE_Load.
		bSelectChange = 0
		Timer1.Enabled = True
	End Sub

	Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
		Timer1.Enabled = False
		Timer1.Enabled = True
		bSelectChange = -1
		Text1.Text = trtdatechange(Text1)
		If IsDate(Text1.Text) Then
			Text1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		Else
			Text1.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
		End If
	End Sub

	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub

	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		' With nothing pending the tick returns and the timer keeps running. A pending change
		' stops it until a handler restarts it, and the flag is cleared only after the reload.
		If bSelectChange = 0 Then Exit Sub
		Timer1.Enabled = False
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		LoadFS()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		PositionnerBoutons(False)
		bSelectChange = 0
	End Sub

	Private Sub Initselect()
		' INI integers become CheckState values: by default boxes 2 to 6 start checked and 1, 7, 8
		' and 9 unchecked. Each change raises that box's CheckStateChanged handler.
		Ckfs1.CheckState = GetPrivateProfileint("gestionfse", "Check1Def", 0, tcecini)
		CkFS2.CheckState = GetPrivateProfileint("gestionfse", "Check2Def", 1, tcecini)
		CkFS3.CheckState = GetPrivateProfileint("gestionfse", "Check3Def", 1, tcecini)
		CkFS4.CheckState = GetPrivateProfileint("gestionfse", "Check4Def", 1, tcecini)
		ckFS5.CheckState = GetPrivateProfileint("gestionfse", "Check5Def", 1, tcecini)
		Ckfs6.CheckState = GetPrivateProfileint("gestionfse", "Check6Def", 1, tcecini)
		CkFS7.CheckState = GetPrivateProfileint("gestionfse", "Check7Def", 0, tcecini)
		CkFS8.CheckState = GetPrivateProfileint("gestionfse", "Check8Def", 0, tcecini)
		CkFS9.CheckState = GetPrivateProfileint("gestionfse", "Check9Def", 0, tcecini)
		Me.lDefaultPrat = GetPrivateProfileint("gestionfse", "PraticienDef", 0, tcecini)
	End Sub

	''' <summary>
	''' Starts by enabling the buttons, then narrows them down. A click on the list repositions
	''' rsfse on the clicked row and disables bARL when SDES_ARL is 0. No selection disables
	''' printing, export and ARL. Any error jumps to pompeb, which disables bRien, bARL and
	''' bimprimerfse.
	''' </summary>
	Private Sub PositionnerBoutons(ByRef bClickOnListe As Object)
		On Error GoTo pompeb
		'Cette fonction savoir pour chacun des clicks quels sont les boutons autorisés
		bRien.Enabled = True : bimprimerliste.Enabled = True : bimprimerfse.Enabled = True
		Dim i As Short
		' Command2 is only enabled here when the INI setting lienag2035 is 1.
		If (GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1) Then
			Command2.Enabled = True
		End If
		bARL.Enabled = True

		If bClickOnListe = True Then
			i = Listefs.SelectedRows(0).Index()
			' The row is taken from the first selected cell, which Listefs_CellClick has just
			' placed on the clicked row.
			rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Me.Listefs.SelectedCells(0).RowIndex).Cells(0).Value), "0"))
			If ((rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I") And rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0) Then bimprimerfse.Enabled = True
			If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Or rsfse.Fields("SDES_TRANSMISE").Value Or rsfse.Fields("SDES_ARL").Value Then
			End If
			If rsfse.Fields("SDES_ARL").Value = 0 Then bARL.Enabled = False
		End If


		If Listefs.SelectedRows.Count = 0 Then
			If (GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1) Then
				Command2.Enabled = False
			End If
			bimprimerfse.Enabled = False
			Command2.Enabled = False
			bARL.Enabled = False
		End If
		For i = 0 To Listefs.Rows.Count - 1
			If Listefs.SelectedRows.Count = 0 Then Exit Sub
			If Listefs.SelectedRows(0).Cells(7).Value = "Oui" Then
				Exit Sub
			End If
		Next i
		Exit Sub
pompeb:
		bRien.Enabled = False
		bARL.Enabled = False : bimprimerfse.Enabled = False
	End Sub

	''' <summary>
	''' Keeps one lot counter per identps in the numlot table of base_envoi: a new identps starts at
	''' 1, others add 1 and wrap after 999, so 999 is followed by 1.
	''' </summary>
	Function RecupNoLot(ByRef identps As String) As Short
		On Error GoTo err_
		Dim eRs As DAO.Recordset
		eRs = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & identps & "'))")
		If eRs.EOF Then
			eRs.AddNew()
			eRs.Fields("identps").Value = identps
			eRs.Fields("derniernolot").Value = 1
			RecupNoLot = eRs.Fields("derniernolot").Value
			eRs.Update(1)
		Else
			eRs.Edit()
			eRs.Fields("derniernolot").Value = eRs.Fields("derniernolot").Value + 1
			' The wrap is applied before Update, so the stored value and the returned one stay the
			' same.
			If eRs.Fields("derniernolot").Value > 999 Then eRs.Fields("derniernolot").Value = 1
			RecupNoLot = eRs.Fields("derniernolot").Value
			eRs.Update(1)
		End If
		eRs.Close()
		Exit Function
' On failure a message is shown and the recordset closed; the function returns 0 if the error came
' before a number was assigned.
err_:
		erreur("Erreur dans la fonction RecupNoLot")
		If Not eRs Is Nothing Then eRs.Close()
		Exit Function
	End Function

  Private Sub Listefs_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellClick
    On Error GoTo err_
    ' A header row (RowIndex -1) or an empty grid is ignored.
    If e.RowIndex = -1 Or Listefs.RowCount = 0 Then Exit Sub
    If e.ColumnIndex <> 11 Then
      'Bouton autre que transmission
      Listefs.Rows(e.RowIndex).Selected = True
      ' Clicking outside the mark column selects the row and positions rsfse on it, so
      ' PositionnerBoutons and Command2_Click read that record.
      rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(Me.Listefs.SelectedCells(0).RowIndex).Cells(0).Value), "0"))
      PositionnerBoutons(True)
      Exit Sub
    Else
      'Bouton de Transmission
      If (Listefs.Rows(e.RowIndex).Cells(11).Value = "Oui") Then
        Listefs.Rows(e.RowIndex).Cells(11).Value = ""
      Else
        Listefs.Rows(e.RowIndex).Cells(11).Value = "Oui"
      End If
      PositionnerBoutons(False)
      Exit Sub
    End If

' Any error raised in the handler lands here and is ignored.
err_:
  End Sub

  Private Sub Listefs_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellContentDoubleClick

    Dim filenuminterne As Integer
    ' An empty recordset (EOF and BOF both true) has nothing to show.
    If rsfse.EOF = True And rsfse.BOF = True Then Exit Sub
    rsfse.FindFirst("SDES_CODE = " & Format(Val(Listefs.Rows(e.RowIndex).Cells(0).Value), "0"))
    filenuminterne = rsfse("SDES_CODE").Value
    ' The sheet code read from the repositioned record is passed with False to VisualiserActes.
    VisualiserActes(filenuminterne, False)
  End Sub

  Private Sub Listefs_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellEnter

  End Sub

  Private Sub Listefs_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Listefs.CellMouseDown
    ' The context menu exists only when the INI setting boutonag is nonzero, the same setting that
    ' shows Command2 at load.
    If (GetPrivateProfileint("gestionfse", "boutonag", 0, tcecini)) Then
      If e.Button = System.Windows.Forms.MouseButtons.Right Then
        ' The menu is rebuilt on each right click, so its items follow the current Enabled state
        ' of the buttons they mirror.
        ContextMenugrid.Items.Clear()
        ContextMenugrid.Items.Add("Exporter la ligne vers Ag2035", Nothing, New System.EventHandler(AddressOf Command2_Click))
        ' VB relaxed delegate conversion lets the parameterless exporttoutversAg2035 and
        ' exportListeCSV be wrapped in EventHandler.
        ContextMenugrid.Items.Add("Exporter la sélection vers Ag2035", Nothing, New System.EventHandler(AddressOf exporttoutversAg2035))
        If bTOUT.Enabled = True Then ContextMenugrid.Items.Add(bTOUT.Text, Nothing, New System.EventHandler(AddressOf bTOUT_Click))
        If bRien.Enabled = True Then ContextMenugrid.Items.Add(bRien.Text, Nothing, New System.EventHandler(AddressOf bRien_Click))
        If bimprimerfse.Enabled = True Then ContextMenugrid.Items.Add(bimprimerfse.Text, Nothing, New System.EventHandler(AddressOf bimprimerfse_Click))
        If bimprimerliste.Enabled = True Then ContextMenugrid.Items.Add(bimprimerliste.Text, Nothing, New System.EventHandler(AddressOf bimprimerliste_Click))
        ContextMenugrid.Items.Add("Exporter la liste des factures sous format CSV", Nothing, New System.EventHandler(AddressOf exportListeCSV))
        ContextMenugrid.Show(System.Windows.Forms.Cursor.Position)
      End If
    End If
  End Sub

  Private Sub Listefs_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Listefs.CellContentClick

  End Sub

  ''' <summary>
  ''' The extended dialog is modal; once it closes, a reload is scheduled so its new params reach
  ''' LoadFS after the timer interval.
  ''' </summary>
  Private Sub FenetreEtendueBt_Click(sender As Object, e As EventArgs) Handles FenetreEtendueBt.Click
    If instanceGestionFSE_Etendu Is Nothing Then
      instanceGestionFSE_Etendu = New GestionFSE_Etendu
    End If
    instanceGestionFSE_Etendu.ShowDialog()
    Timer1.Enabled = False
    Timer1.Enabled = True
    bSelectChange = -1
  End Sub
End Class
