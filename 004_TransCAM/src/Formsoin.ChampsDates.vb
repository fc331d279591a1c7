' Event handlers for the form's date boxes: the per-row array datact, the single fields dateacc,
' datefds, datenc, datepj and datmat, and the dressfse check box. Most date boxes share one
' pattern. KeyDown records in the shared flag moinsnumerique whether the keypad minus key was
' pressed, KeyPress runs the key through conv_keyascii and trtpmdate, TextChanged rewrites the
' text with trtdatechange and colours it by IsDate, and a right click opens AfficherMiniCal beside
' the box. Valid dates are copied into shared state: row dates go to saisiefse, others to
' facfse.ident fields and the AMO/AMC reference dates. The datact rows are a scrolling window over
' saisiefse, with pfds.premlig as the first stored row shown and pfds.ligec/oligec as the current
' row.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Teleservices.ImprimanteUtil
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library
Partial Friend Class Formsoin
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Keeps the row's stored date in step with its box, then rebuilds date_de_reference_AMO as the
	''' latest valid date across the stored rows. When the pathway check applies, it also reruns the
	''' pathway display and the whole recalculation.
	''' </summary>
	Private Sub datact_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datact.TextChanged
		Dim Index As Short = datact.GetIndex(eventSender)
		' A negative pfds.oligec means no current row, so the handler leaves before any saisiefse
		' access.
		If pfds.oligec<0 Then
			Exit Sub
		End If
		wprestasaisie = saisiefse(pfds.oligec).prestasaisie
		wdatesaisie = saisiefse(pfds.oligec).datesaisie
		' Setting Text to a different value raises TextChanged again, so this handler re-enters
		' until trtdatechange returns the text unchanged.
		datact(Index).Text = trtdatechange(datact(Index))
		If Not IsDate(datact(Index).Text) Then 
			' OLE colours are BGR, so vbRed (&HFF) is pure red.
			datact(Index).ForeColor = ColorTranslator.FromOle(vbRed)
			' An invalid but non-empty entry leaves the stored date as it was; only a cleared box
			' erases it.
			If datact(Index).Text = "" Then
				'UPGRADE_WARNING: Couldn't resolve default property of object saisiefse(Index).datesaisie. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				saisiefse(pfds.premlig + Index).datesaisie = ""
			End If
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object saisiefse(Index).datesaisie. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			saisiefse(pfds.premlig + Index).datesaisie = datact(Index).Text
		End If
		' The fixed floor value ensures that any real row date replaces it in the scan below.
		date_de_reference_AMO = CDate("01/01/1900")
		
		Dim iprestaUMO As Short
		' The scan stops at the first row with an empty date. For example, if rows 0 to 2 hold
		' dates and row 3 is empty, only those three are compared. Rows holding unparsable text
		' are skipped, but they do not end the scan.
		For iprestaUMO = 0 To 201
			If saisiefse(iprestaUMO).datesaisie = "" Then
				Exit For
			End If
			If IsDate(saisiefse(iprestaUMO).datesaisie) Then
				If CDate(saisiefse(iprestaUMO).datesaisie) > date_de_reference_AMO Then
					date_de_reference_AMO = CDate(saisiefse(iprestaUMO).datesaisie)
				End If
			End If
		Next 
		' With the cTrim0 setting the AMC reference date follows the AMO one. With cDFSE,
		' datefds_TextChanged sets it from the document date instead.
		If facfse.ident.dateDeReferencePartComplementaire = Strfse.identfse.typeDateReferenceComplementaire.cTrim0 Then
			date_de_reference_AMC = date_de_reference_AMO
		End If
		datact(Index).ForeColor = ColorTranslator.FromOle(vbWindowText)
		'P2V-MV3-68
		If ps_concerne_parcours() And IsDate(datact(Index).Text) Then
			' The parameters are set before recalcul_fse, and the partial display is refreshed
			' only after the recalculation has run.
			Dim ai As Integer = 0
			gereaffichageparcours(ai, False)
			geretopparcours()
			set_parametres_calcul_base_taux_remb()
			recalcul_fse()
			voirenregpartiel()
		End If
	End Sub
	''' <summary>
	''' Any click in a row's date box hides List1.
	''' </summary>
	Private Sub datact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datact.Click
		Dim Index As Short = datact.GetIndex(eventSender)
		List1.Visible = False
	End Sub
	
	
	
	''' <summary>
	''' Label21 shows the 1-based stored row number: premlig 10 and Index 2 give "13". The highlight
	''' colour set here is undone in datact_Leave.
	''' </summary>
	Private Sub datact_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datact.Enter
		Dim Index As Short = datact.GetIndex(eventSender)
		Label21.Text = CStr((pfds.premlig + Index) + 1)
		datact(Index).BackColor = ColorTranslator.FromOle(pfds.couleurzs)
	End Sub
	
	''' <summary>
	''' Setting Handled suppresses the text box's own processing of the key. KeyPress still fires,
	''' and that is where the character is handled.
	''' </summary>
	Private Sub datact_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles datact.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = datact.GetIndex(eventSender)
		If KeyCode = System.Windows.Forms.Keys.Subtract Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
		eventArgs.Handled = True
	End Sub
	
	
	
	''' <summary>
	''' KeyAscii is never assigned here, so the backspace test always passes and every key goes
	''' through trtpmdate.
	''' </summary>
	Private Sub datact_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles datact.KeyPress
		Dim KeyAscii As Short
		Dim Index As Short = datact.GetIndex(eventSender)
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		If KeyAscii <> 8 Then 
			'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			eventSender.Text = trtpmdate(eventSender, eventArgs)
		End If
	End Sub
	''' <summary>
	''' The row index comes from the sender's Tag rather than GetIndex, so each datact box's Tag
	''' must hold its row position. Down and Up either move focus to the adjacent visible row or
	''' scroll the window by one stored row.
	''' </summary>
	Private Sub datact_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles datact.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim idx As Object
		'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim I As Integer = eventSender.tag
		' Focus first goes to the row's prestation box, and the DoEvents loop lets its focus
		' handlers run before the row is changed below.
		If KeyCode = System.Windows.Forms.Keys.Down Then 
			'UPGRADE_WARNING: Couldn't resolve default property of object tableaucp(i). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			tableaucp(I).Focus()
			'UPGRADE_WARNING: Couldn't resolve default property of object idx. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			For idx = 1 To 1000
				'UPGRADE_WARNING: DoEvents has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADB-D8FE-4819-A1BD-DBAD5BD057BD"'
				System.Windows.Forms.Application.DoEvents()
			Next idx
			' With premlig 190 and I 10, the sum is 201, which is over 200, so the message is
			' shown and nothing moves. Stored rows stop at index 200.
			If pfds.premlig + I + 1 > 200 Then
				MsgBox("Vous êtes sur la " & Str(201) & " ème et dernière ligne")
				Exit Sub
			End If
			' Below the last visible row, focus moves down a row. On the last visible row, the
			' window scrolls instead.
			If I < pfds.nbligs1 - 1 Then 
				'UPGRADE_WARNING: Couldn't resolve default property of object datact(i + 1). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				datact(I + 1).Focus()
			Else
				' The three counters move together so that oligec, which datact_TextChanged reads,
				' still names the current stored row after the scroll.
				pfds.premlig = pfds.premlig + 1
				pfds.ligec = pfds.ligec + 1
				pfds.oligec = pfds.ligec
				Dim k As Short
				' Every visible row is reloaded from saisiefse at its new offset. This covers the
				' date box, the prestation box through SP_Gotfocus and AfficherChampSaisie, and
				' the row label.
				For k = 0 To pfds.nbligs1 - 1
					'UPGRADE_WARNING: Couldn't resolve default property of object saisiefse().datesaisie. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					datact(k).Text = saisiefse(pfds.premlig + k).datesaisie
					saisiePrestation.SP_Gotfocus(tableaucp(k), saisiefse(pfds.premlig + k).prestasaisie, pfds.premlig + k, True)
					'UPGRADE_WARNING: Couldn't resolve default property of object BTA(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					BTA(k).Text = CStr(Convert.ToInt32(pfds.premlig + k + 1).ToString("00"))
					AfficherChampSaisie((saisiefse(pfds.premlig + k).prestasaisie), tableaucp(k), 0, pfds.couleurzs)
				Next 
			End If
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			' Up mirrors Down. At the top visible row the window scrolls back one row, but only
			' while premlig is above 0, so it never goes below stored row 0.
			If I > 0 Then 
				'UPGRADE_WARNING: Couldn't resolve default property of object datact(i - 1). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				datact(I - 1).Focus()
			Else
				If pfds.premlig > 0 Then
					pfds.premlig = pfds.premlig - 1
					pfds.ligec = pfds.ligec - 1
					pfds.oligec = pfds.ligec
					Dim k As Short
					For k = 0 To pfds.nbligs1 - 1
						'UPGRADE_WARNING: Couldn't resolve default property of object saisiefse().datesaisie. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						datact(k).Text = saisiefse(pfds.premlig + k).datesaisie
						saisiePrestation.SP_Gotfocus(tableaucp(k), saisiefse(pfds.premlig + k).prestasaisie, pfds.premlig + k, True)
						'UPGRADE_WARNING: Couldn't resolve default property of object BTA(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						BTA(k).Text = CStr(Convert.ToInt32(pfds.premlig + k + 1).ToString("00"))
						AfficherChampSaisie((saisiefse(pfds.premlig + k).prestasaisie), tableaucp(k), 0, pfds.couleurzs)
					Next 
				End If
			End If
		Else
			' Keys other than Up and Down are ignored.
			Exit Sub
		End If
	End Sub
	''' <summary>
	''' Restores the normal colour that datact_Enter replaced.
	''' </summary>
	Private Sub datact_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datact.Leave
		Dim Index As Short = datact.GetIndex(eventSender)
		datact(Index).BackColor = ColorTranslator.FromOle(pfds.couleurpp)
	End Sub
	
	''' <summary>
	''' Only a right click acts. The mini calendar is placed from the box and SSPanel15 positions
	''' converted to twips and shifted by fixed offsets, and focus then moves to the same row's
	''' prestation box.
	''' </summary>
	Private Sub datact_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles datact.MouseDown
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = _PixelsToTwipsX(eventArgs.X)
		Dim y As Single = _PixelsToTwipsY(eventArgs.Y)
		Dim Index As Short = eventSender.tag
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			eventSender.Enabled = False
			'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			eventSender.Enabled = True
			Call AfficherMiniCal(eventSender, CInt(_PixelsToTwipsY(datact(Index).Top) + _PixelsToTwipsY(SSPanel15.Top) - 2200), CInt(_PixelsToTwipsX(datact(Index).Left) + _PixelsToTwipsX(SSPanel15.Left) + 1000), 0, 0)
			'UPGRADE_WARNING: Couldn't resolve default property of object tableaucp(i). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			tableaucp(Index).Focus()
		End If
	End Sub
	
	''' <summary>
	''' A valid date is mirrored into _r_9 and facfse.ident.dateaccmat, and an invalid one clears
	''' both. datmat_TextChanged writes the same dateaccmat field, so the last valid edit in either
	''' box wins.
	''' </summary>
	Private Sub dateacc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dateacc.TextChanged
		dateacc.Text = trtdatechange(dateacc)
		If IsDate(dateacc.Text) Then 
			dateacc.ForeColor = System.Drawing.Color.Black
			_r_9.Text = dateacc.Text
			facfse.ident.dateaccmat = dateacc.Text
		Else
			dateacc.ForeColor = System.Drawing.Color.Red
			_r_9.Text = ""
			facfse.ident.dateaccmat = ""
		End If
	End Sub
	''' <summary>
	''' A double-click fills in today's date, which then goes through dateacc_TextChanged like typed
	''' text.
	''' </summary>
	Private Sub dateacc_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dateacc.DoubleClick
		'UPGRADE_WARNING: Couldn't resolve default property of object Now. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		dateacc.Text = Format(Now, "dd/MM/yyyy")
	End Sub
	
	
	''' <summary>
	''' Same keypad-minus bookkeeping as the other date boxes, but without marking the key handled.
	''' </summary>
	Private Sub dateacc_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles dateacc.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Subtract Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	
	Private Sub dateacc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles dateacc.KeyPress
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.Text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub dateacc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dateacc.Leave
	End Sub
	''' <summary>
	''' Only a right click acts. The calendar position adds the optfds and Frame1 offsets to the box
	''' position in twips.
	''' </summary>
	Private Sub dateacc_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles dateacc.MouseDown
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = _PixelsToTwipsX(eventArgs.X)
		Dim y As Single = _PixelsToTwipsY(eventArgs.Y)
		
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			dateacc.Enabled = False
			dateacc.Enabled = True
			Call AfficherMiniCal(dateacc, CInt(_PixelsToTwipsY(dateacc.Top) + _PixelsToTwipsY(optfds.Top) + _PixelsToTwipsY(Frame1.Top) + 1000), CInt(_PixelsToTwipsX(dateacc.Left) + _PixelsToTwipsX(optfds.Left) + _PixelsToTwipsX(Frame1.Left) - 5000), 0, 0)
		End If
	End Sub
	
	''' <summary>
	''' facfse.ident.datfse is updated only when the text parses, so an invalid entry keeps the
	''' previous document date. The AMC reference date follows it only under the cDFSE setting.
	''' </summary>
	Private Sub datefds_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datefds.TextChanged
		datefds.Text = trtdatechange(datefds)
		If IsDate(datefds.Text) Then 
			facfse.ident.datfse = CDate(datefds.Text)
			datefds.ForeColor = ColorTranslator.FromOle(vbWindowText)
			If facfse.ident.dateDeReferencePartComplementaire = Strfse.identfse.typeDateReferenceComplementaire.cDFSE Then
				date_de_reference_AMC = facfse.ident.datfse
			End If
		Else
			datefds.ForeColor = ColorTranslator.FromOle(vbRed)
		End If
	End Sub
	
	Private Sub datefds_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles datefds.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Subtract Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	
	Private Sub datefds_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles datefds.KeyPress
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.Text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Shift divided by &amp;H10000 is 1 when only the Shift modifier is held. That case re-enables
	''' the box without opening the calendar.
	''' </summary>
	Private Sub datefds_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles datefds.MouseDown
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = _PixelsToTwipsX(eventArgs.X)
		Dim y As Single = _PixelsToTwipsY(eventArgs.Y)
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			datefds.Enabled = False
			datefds.Enabled = True
			Call AfficherMiniCal(datefds, CInt(_PixelsToTwipsY(datefds.Top) + _PixelsToTwipsY(optfds.Top) + 2000), CInt(_PixelsToTwipsX(datefds.Left) + _PixelsToTwipsX(optfds.Left) - 4500), 0, 0)
		ElseIf Shift = 1 Then 
			datefds.Enabled = True
		End If
	End Sub
	
	''' <summary>
	''' This box only validates and colours its text; the date is not copied anywhere.
	''' </summary>
	Private Sub datenc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datenc.TextChanged
		datenc.Text = trtdatechange(datenc)
		If IsDate(datenc.Text) Then 
			datenc.ForeColor = ColorTranslator.FromOle(vbWindowText)
		Else
			datenc.ForeColor = ColorTranslator.FromOle(vbRed)
		End If
	End Sub
	
	Private Sub datenc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles datenc.KeyPress
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.Text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' The text is normalised but neither coloured nor stored here.
	''' </summary>
	Private Sub datepj_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datepj.TextChanged
		datepj.Text = trtdatechange(datepj)
	End Sub
	
	Private Sub datepj_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles datepj.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Subtract Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	
	Private Sub datepj_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles datepj.KeyPress
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.Text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Only a right click acts. The calendar is placed relative to the box inside frame11 and
	''' optfds.
	''' </summary>
	Private Sub datepj_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles datepj.MouseDown
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = _PixelsToTwipsX(eventArgs.X)
		Dim y As Single = _PixelsToTwipsY(eventArgs.Y)
		
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			datepj.Enabled = False
			datepj.Enabled = True
			Call AfficherMiniCal(datepj, CInt(_PixelsToTwipsY(datepj.Top) + _PixelsToTwipsY(optfds.Top) + _PixelsToTwipsY(frame11.Top) + 1000), CInt(_PixelsToTwipsX(datepj.Left) + _PixelsToTwipsX(optfds.Left) + _PixelsToTwipsX(frame11.Left) - 5500), 0, 0)
		End If
	End Sub
	
	''' <summary>
	''' Unlike dateacc, an invalid entry here leaves facfse.ident.dateaccmat unchanged rather than
	''' clearing it.
	''' </summary>
	Private Sub datmat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datmat.TextChanged
		datmat.Text = trtdatechange(datmat)
		If Not IsDate(datmat.Text) Then 
			datmat.ForeColor = ColorTranslator.FromOle(vbRed)
		Else
			facfse.ident.dateaccmat = datmat.Text
			datmat.ForeColor = ColorTranslator.FromOle(vbWindowText)
		End If
	End Sub
	
	Private Sub datmat_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles datmat.DoubleClick
		'UPGRADE_WARNING: Couldn't resolve default property of object Now. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		datmat.Text = Now.ToString("dd/MM/yyyy")
	End Sub
	
	
	Private Sub datmat_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles datmat.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Subtract Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	
	''' <summary>
	''' KeyAscii is read from the event after trtpmdate has run, but it is not used afterwards.
	''' </summary>
	Private Sub datmat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles datmat.KeyPress
		Dim KeyAscii As Short
		'P2V-MV3-8
		Call conv_keyascii(eventArgs)
		'UPGRADE_WARNING: Object eventSender.text may not destruct to its default property. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.Text = trtpmdate(eventSender, eventArgs)
		KeyAscii = Asc(eventArgs.KeyChar)
	End Sub
	
	''' <summary>
	''' Only a right click acts. Here the Frame1 left offset is subtracted, not added as in
	''' dateacc_MouseDown.
	''' </summary>
	Private Sub datmat_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles datmat.MouseDown
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = _PixelsToTwipsX(eventArgs.X)
		Dim y As Single = _PixelsToTwipsY(eventArgs.Y)
		
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			datmat.Enabled = False
			datmat.Enabled = True
			Call AfficherMiniCal(datmat, CInt(_PixelsToTwipsY(datmat.Top) + _PixelsToTwipsY(optfds.Top) + _PixelsToTwipsY(Frame1.Top)), CInt(_PixelsToTwipsX(datmat.Left) + _PixelsToTwipsX(optfds.Left) - _PixelsToTwipsX(Frame1.Left) - 5000), 0, 0)
		End If
	End Sub
	
	''' <summary>
	''' Only checking the box does anything. It first unchecks DRE, so the two boxes are never both
	''' checked through this path.
	''' </summary>
	Private Sub dressfse_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dressfse.CheckStateChanged
		If dressfse.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			Exit Sub
		End If
		DRE.CheckState = System.Windows.Forms.CheckState.Unchecked
		' With benec at 0 the check is undone at once. The resulting CheckStateChanged event exits
		' at the Unchecked test above.
		If benec = 0 Then 
			dressfse.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			' The complementary entry dialog runs only when tpcomp is unchecked. Its parameters
			' are set first, tpcomp is then synced from facfse.ident.tpAmc_b, and the return is
			' processed only when the dialog returns True.
			If tpcomp.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				set_parametres_voircompmutuelle140()
				Dim wrtimprcompmutuelle As Boolean = TransCAM_Library.Interface_entree_complementaire.voircompmutuelle140()
				tpcomp.Checked = facfse.ident.tpAmc_b
				If wrtimprcompmutuelle = True Then
					gerer_retour_voircompmutuelle140()
				End If
			End If
		End If
	End Sub
End Class
