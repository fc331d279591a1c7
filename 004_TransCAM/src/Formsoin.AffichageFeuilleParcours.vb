' Shows a care sheet on Formsoin and handles its care-pathway situation. ajoutcp builds the act
' field of each line, initialisation_feuille_de_soins lays the lines out, and the fill methods
' copy the practitioner, patient, totals and payment state from shared globals (pfds, saisiefse,
' facfse, VITALE, dyna_patient) into the controls. gereaffichageparcours builds the situation list
' listmt in a fixed order: ajoutedanslalistemt gathers it in nouvelleliste, and listemtancienne
' reloads the control only when it differs from the snapshot taken in ancienneliste.
' geretopparcours then reads the chosen item through the one-constant predicates at the end. It
' turns that item into topMT, IPS and the majoration, overrun and rate-modulation flags of
' facfse.ident, so the list must be built and a choice made before it runs.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library

Partial Friend Class Formsoin

	' Set once tpamo has been ticked for a COX line, so that a user who unticks it is not
	' overridden by the next line; a new sheet clears it.
	Private tpAmoCOXapplique As Boolean
	' True while initNouFds_formsoin empties the form, so the boxes it unticks do not send the
	' sheet back to be computed.
	Private enInitialisation As Boolean

	' The lines of the sheet. Each line is a date (datact), an act field (tableaucp), the ordo,
	' prescs and sigpres columns and its number button (BTA); all are indexed from 0 to the
	' number of lines shown less one, line L showing saisiefse(pfds.premlig + L).

	''' <summary>
	''' Creates the act field of line Index over the "codes des actes" column, numbered by its
	''' Tag as its date is, and joins it to the line handlers (cp_...).
	''' </summary>
	Public Sub ajoutcp(ByVal Index As Short)
		Dim cp As New System.Windows.Forms.RichTextBox
		cp.Name = "tableaucp_" & Index
		' The Tag carries the line index, which sai_keydown reads back through sender.tag, so one
		' set of handlers serves every line.
		cp.Tag = Index
		cp.Multiline = False
		cp.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
		cp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		' Font, top and height come from the line's date and the left and width from the column
		' heading Labpres(1), so datact(Index) must already exist and be placed.
		cp.Font = datact(Index).Font
		cp.Left = Labpres(1).Left
		cp.Width = Labpres(1).Width
		cp.Top = datact(Index).Top
		cp.Height = datact(Index).Height
		' One past the date's TabIndex, so Tab goes from a line's date to its act field.
		cp.TabIndex = datact(Index).TabIndex + 1
		SSPanel15.Controls.Add(cp)
		datact(Index).Tag = Index
		' tableaucp must already be sized to hold Index; other methods find a line's act field
		' only through this slot.
		tableaucp(Index) = cp
		AddHandler cp.Click, AddressOf cp_Click
		AddHandler cp.GotFocus, AddressOf cp_GotFocus
		AddHandler cp.KeyDown, AddressOf cp_KeyDown
		AddHandler cp.KeyPress, AddressOf cp_KeyPress
		AddHandler cp.LostFocus, AddressOf cp_LostFocus
		AddHandler cp.MouseDown, AddressOf cp_MouseDown
	End Sub

	''' <summary>
	''' Lays the lines out one under the other from line 0 and shows the pfds.nbligs1 first ones,
	''' numbered from pfds.premlig; the title of the sheet is the specialty's.
	''' </summary>
	Public Sub initialisation_feuille_de_soins()
		Dim L As Short
		' The lines are made by Formsoin_Load; a resize before it has none to lay out.
		If tableaucp Is Nothing Then Exit Sub
		Dim hauteurligne As Integer = datact(0).Height
		If pfds.titregeneral <> "" Then Label1.Text = pfds.titregeneral
		' Stops at the first slot with no field, so an array longer than the lines created is safe
		' to walk.
		For L = 0 To UBound(tableaucp)
			If tableaucp(L) Is Nothing Then Exit For
			datact(L).Top = datact(0).Top + L * hauteurligne
			tableaucp(L).Top = datact(L).Top
			ordo(L).Top = datact(L).Top
			prescs(L).Top = datact(L).Top
			sigpres(L).Top = datact(L).Top
			BTA(L).Top = BTA(0).Top + L * hauteurligne
			' The button shows the sheet's line number, not the screen row: with premlig 10, row 0
			' reads "11".
			BTA(L).Text = (pfds.premlig + L + 1).ToString("00")
			' Rows from nbligs1 on are hidden but kept; with nbligs1 at 8, rows 0 to 7 show.
			datact(L).Visible = L < pfds.nbligs1
			tableaucp(L).Visible = L < pfds.nbligs1
			ordo(L).Visible = L < pfds.nbligs1
			prescs(L).Visible = L < pfds.nbligs1
			sigpres(L).Visible = L < pfds.nbligs1
			BTA(L).Visible = L < pfds.nbligs1
		Next L
	End Sub

	''' <summary>
	''' The entry side of the sheet: its lines and title.
	''' </summary>
	Public Sub Loadverso()
		' The lines are placed before the panel is shown, so it never appears with stale
		' positions.
		initialisation_feuille_de_soins()
		SSPanelverso.Visible = True
	End Sub

	''' <summary>
	''' Fills the paper side of the sheet from the patient in use: the insured's number and name,
	''' and the patient's name and birth date when the patient is not the insured; the accident
	''' answer follows the Accident box. The address and situation boxes are charger_sup_assure's.
	''' </summary>
	Public Sub loadrecto()
		Dim i As Short
		' Boxes r(0) to r(12) and the situation ticks S0 to S15 are emptied first, so a patient
		' with no record leaves the paper side blank.
		For i = 0 To 12
			r(i).Text = ""
		Next i
		For Each S As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {S0, S1, S2, S3, S4, S5, S6, S7, S8, S9, S10, S11, S12, S13, S14, S15}
			S.CheckState = System.Windows.Forms.CheckState.Unchecked
		Next
		If benec > 0 And Not dyna_patient Is Nothing Then
			' EOF and BOF both true means the recordset has no row, and nothing is copied.
			If Not (dyna_patient.EOF And dyna_patient.BOF) Then
				r(0).Text = videsinull(dyna_patient.Fields("secuassu"))
				r(1).Text = videsinull(dyna_patient.Fields("clesecuassu"))
				r(2).Text = Trim(videsinull(dyna_patient.Fields("nomassu")) & " " & videsinull(dyna_patient.Fields("prenomassu")))
				' For any qualite other than "00", the patient's own name and birth date also go
				' into r(10) to r(12).
				If videsinull(dyna_patient.Fields("qualite")) <> "00" Then
					r(10).Text = videsinull(dyna_patient.Fields("nom"))
					r(11).Text = videsinull(dyna_patient.Fields("prenom"))
					r(12).Text = videsinull(dyna_patient.Fields("dnaiss"))
				End If
			End If
		End If
		' One of S5 and S6 is always ticked here. charger_sup_assure does not clear the S boxes,
		' so its situation tick is added on top of this one.
		If Check1(0).Checked Then
			S5.CheckState = System.Windows.Forms.CheckState.Checked
			r(9).Text = dateacc.Text
		Else
			S6.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub

	''' <summary>
	''' Shows the practitioner of the situation in use and the patient chosen (card or base),
	''' then the complementary's fields (majongpat).
	''' </summary>
	Public Sub chdonfds()
		' With no fields for the situation in use, the practitioner boxes keep what they showed.
		' Fields are read by position in bloc1cps and situcps.
		If Not situcps(situec).Fields Is Nothing Then
			nomps(0).Text = Trim(bloc1cps.Fields(5))
			nomps(1).Text = Trim(bloc1cps.Fields(6))
			nomps(2).Text = Trim(situcps(situec).Fields(7))
			identps.Text = situcps(situec).Fields(8) & " " & situcps(situec).Fields(9)
			spec.Text = situcps(situec).Fields(13) & " " & libspe
			convps.Text = situcps(situec).Fields(12)
			ztarif.Text = situcps(situec).Fields(14)
			zik.Text = situcps(situec).Fields(15)
			picnomps(0).Text = Trim(bloc1cps.Fields(5)) & " " & Trim(bloc1cps.Fields(6))
			picnomps(1).Text = situcps(situec).Fields(8) & " " & situcps(situec).Fields(9)
			picnomps(2).Text = Trim(situcps(situec).Fields(7))
		End If
		' benec is the beneficiary in use; 0 or no card data falls through to emptying the patient
		' and cover boxes.
		If benec > 0 And Not VITALE.benef Is Nothing Then
			Dim naissance As String = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
			t(2).Text = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
			t(3).Text = VITALE.benef(benec).Fields(VITALE_PRENOM)
			labnomprenom.Text = Trim(t(2).Text) & " " & Trim(t(3).Text)
			nompat.Text = t(2).Text
			prenompat.Text = t(3).Text
			' AAAAMMJJ shown as JJ/MM/AAAA, lunar dates included.
			Labdnaiss.Text = Mid(naissance, 7, 2) & "/" & Mid(naissance, 5, 2) & "/" & Mid(naissance, 1, 4)
			' The insured's name is always taken from beneficiary 1, whichever beneficiary benec
			' selects.
			nomass.Text = VITALE.benef(1).Fields(VITALE_NOM_PATRO)
			prenomass.Text = VITALE.benef(1).Fields(VITALE_PRENOM)
			regime.Text = VITALE.assure.Fields(VITALE_CODE_REGIME)
			caisse.Text = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
			centre.Text = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
			' voirsitu gets date_de_reference_AMO for both of its dates.
			codecouverture.Text = voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO)
			noadh.Text = facfse.ident.cc.noadherent
		Else
			' affnoupatient empties the name boxes of both sides; the cover fields are emptied
			' here.
			affnoupatient()
			labnomprenom.Text = ""
			regime.Text = ""
			caisse.Text = ""
			centre.Text = ""
			codecouverture.Text = ""
			noadh.Text = ""
		End If
		' Runs in both branches, so the complementary's fields always follow facfse.ident.
		majongpat()
	End Sub

	''' <summary>
	''' Brings the form back to a new sheet; the library has reset the sheet's data before.
	''' </summary>
	Public Sub initNouFds_formsoin()
		Dim L As Short
		' The view goes back to the first line and the current line to 0. cpencours at -1 means no
		' act field is being edited.
		pfds.premlig = 0
		pfds.ligec = 0
		pfds.oligec = 0
		cpencours = -1
		tpAmoCOXapplique = False
		' Stays True until the end of this method, so each box unticked below skips its
		' recomputation of the sheet.
		enInitialisation = True
		If Not tableaucp Is Nothing Then
			For L = 0 To UBound(tableaucp)
				If tableaucp(L) Is Nothing Then Exit For
				datact(L).Text = ""
				tableaucp(L).Clear()
				ordo(L).Text = ""
				prescs(L).Text = ""
				sigpres(L).Text = ""
				' premlig is now 0, so numbering restarts at 01.
				BTA(L).Text = (L + 1).ToString("00")
			Next L
		End If
		t(4).Text = ""
		t(5).Text = ""
		_saiprescripteur_0.Text = ""
		_combosaiprescripteur_1.Text = ""
		_saiprescripteur_2.Text = ""
		Check1(0).CheckState = System.Windows.Forms.CheckState.Unchecked
		Check1(1).CheckState = System.Windows.Forms.CheckState.Unchecked
		dateacc.Text = ""
		noacc.Text = ""
		cleacc.Text = ""
		regacc.Text = ""
		caisseacc.Text = ""
		centacc.Text = ""
		prems.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		mater.CheckState = System.Windows.Forms.CheckState.Unchecked
		datmat.Text = ""
		actserie.CheckState = System.Windows.Forms.CheckState.Unchecked
		checkPrevention.CheckState = System.Windows.Forms.CheckState.Unchecked
		checkActeExonerant.CheckState = System.Windows.Forms.CheckState.Unchecked
		DRE.CheckState = System.Windows.Forms.CheckState.Unchecked
		dressfse.CheckState = System.Windows.Forms.CheckState.Unchecked
		' -1 leaves no item of the combo selected.
		Combonpj.SelectedIndex = -1
		datepj.Text = ""
		origpj.Text = ""
		Text1.Text = ""
		' The sheet date is today, as day/month/year.
		datefds.Text = Now.ToString("dd/MM/yyyy")
		facfse.ident.fseAnonyme = -1
		UtiliseAttentatText.Visible = False
		reinitialiserMontant()
		enInitialisation = False
	End Sub

	''' <summary>
	''' Empties the amounts of the payment panel.
	''' </summary>
	Public Sub reinitialiserMontant()
		' The total shows "0.00" rather than being left empty; the other amounts are emptied.
		Montantregle.Text = ""
		mtpaye.Text = ""
		tierspay.Text = ""
		c(5).Text = "0.00"
	End Sub

	''' <summary>
	''' Shows the totals the library has just computed: the total, the balance the patient owes,
	''' the part left to the third-party payers, and what is still to pay now. The sheet's own copy
	''' of the totals follows them.
	''' </summary>
	Public Sub miseAJourTotal_Fse()
		' The library's totals are copied into the form's own facfse first, because the display
		' and voirenregpartiel read that copy.
		facfse.ident.mttotal = TransCAM_Library.Strfse.facfse.ident.mttotal
		facfse.ident.mtdu = TransCAM_Library.Strfse.facfse.ident.mtdu
		facfse.ident.montanttotalregle = TransCAM_Library.Strfse.facfse.ident.montanttotalregle
		c(5).Text = facfse.ident.mttotal.ToString("0.00")
		mtpaye.Text = facfse.ident.mtdu.ToString("0.00")
		' With a total of 50.00 and 20.00 owed by the patient, 30.00 is left to the third-party
		' payers. If 5.00 has already been paid, Montantregle shows 15.00.
		tierspay.Text = (facfse.ident.mttotal - facfse.ident.mtdu).ToString("0.00")
		Montantregle.Text = (facfse.ident.mtdu - facfse.ident.montanttotalregle).ToString("0.00")
		' Runs last, so the payment buttons are judged on the amounts just shown.
		voirenregpartiel()
	End Sub

	''' <summary>
	''' Shows a line of a draft being loaded, when it falls in the lines on screen, and prices it as
	''' a line left after its act is typed.
	''' </summary>
	Public Sub mise_a_jour_ligne_prestation_charger_fse_brouillon(ByVal ligne As Integer)
		' ligne indexes saisiefse and L is the screen row. With premlig 10 and nbligs1 8, ligne 12
		' goes to row 2, while ligne 20 falls outside the view and returns before any pricing.
		Dim L As Integer = ligne - pfds.premlig
		If L < 0 Or L >= pfds.nbligs1 Then Exit Sub
		datact(L).Text = saisiefse(ligne).datesaisie
		ordo(L).Text = saisiefse(ligne).ordo
		prescs(L).Text = saisiefse(ligne).prescri
		' Entering the field, showing it and leaving it, in this order, runs the same path as a
		' user typing the act; chgdetfds_interface then follows for that line.
		saisiePrestation.SP_Gotfocus(tableaucp(L), saisiefse(ligne).prestasaisie, ligne, True)
		AfficherChampSaisie(saisiefse(ligne).prestasaisie, tableaucp(L), 0, pfds.couleurzs)
		Interface_pour_library_transCAM_sortie.SP_LostFocus(tableaucp(L), saisiefse(ligne).prestasaisie, ligne)
		chgdetfds_interface(ligne)
	End Sub

	''' <summary>
	''' Shows the label of line ligne's act as the tip of its field.
	''' </summary>
	Public Sub setLibelleLigne(ByVal ligne As Integer, ByVal libelle As String)
		' Lines off screen have no field to carry a tip, so they are skipped.
		Dim L As Integer = ligne - pfds.premlig
		If L < 0 Or L >= pfds.nbligs1 Then Exit Sub
		ToolTip1.SetToolTip(tableaucp(L), libelle)
	End Sub

	''' <summary>
	''' Records the amount typed as a partial payment with its mode, payer and bank. Returns -1
	''' when it is refused; the amount field then holds what is still to pay.
	''' </summary>
	Public Function reglementPartielFsoin() As Integer
		Dim montant As String = Montantregle.Text
		Dim payeur As String = Text1.Text
		Dim dateEncaissement As String = ""
		' With no payer chosen, only a numeric zero is accepted, returning 0 and recording
		' nothing; any other text, blank included, is refused.
		If Combotiers.SelectedIndex = -1 Then
			If IsNumeric(montant) AndAlso CDbl(montant) = 0 Then Return 0
			MsgBox("Choisissez le payeur ou tiers payant")
			Return -1
		End If
		' With no payer typed, the patient's name is used, cut to 50 characters.
		If payeur = "" Then payeur = VB.Left(Trim(t(2).Text) & " " & Trim(t(3).Text), 50)
		' A collection date is passed only when its field is visible and holds a valid date;
		' otherwise it stays empty.
		If IsDate(datenc.Text) And datenc.Visible Then dateEncaissement = datenc.Text
		reglementPartielFsoin = TransCAM_Library.interface_entree_reglement.reglementpartiel(montant, Comboreglement.SelectedIndex, Combotiers.SelectedIndex, payeur, mtpaye.Text, Combobanque.Text, dateEncaissement, SScheckHP.Checked)
		' On success the amount field gets back the text read at the start of this method.
		If reglementPartielFsoin = 0 Then Montantregle.Text = montant
	End Function

	''' <summary>
	''' The complementary has been kept and the totals computed again: its fields are shown.
	''' </summary>
	Public Sub gerer_retour_voircompmutuelle140()
		' Refreshes the complementary fields, then the DRE box from the library. Payment buttons
		' are checked again last, against the new totals.
		majongpat()
		DRE.Checked = TransCAM_Library.Strfse.facfse.ident.avec_DRE
		voirenregpartiel()
	End Sub

	Public Sub AfficherErreursTransmission()
		' A new error window is shown modally on each call.
		Dim f As New ErreursTrans
		f.ShowDialog()
		f = Nothing
	End Sub

	''' <summary>
	''' The line keys of the act field: down or Enter go to the next line, up to the line above,
	''' scrolling the lines at either end as the dates do; the other keys edit the act.
	''' </summary>
	Sub sai_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		' Dividing KeyData by &H10000 leaves the modifier bits as 1, 2 and 4 for Shift, Ctrl and
		' Alt, the form SP_KeyDown expects.
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		' The line index was stored in the Tag by ajoutcp.
		Dim Index As Short = sender.tag
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Return
				' Enter is turned into a Down key for datact_KeyUp, so both move to the next line
				' the same way the dates do.
				datact_KeyUp(datact(Index), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Down))
			Case System.Windows.Forms.Keys.Up
				datact_KeyUp(datact(Index), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Up))
			Case Else
				' Editing works on pfds.ligec, the current line, not on Index, so the focused
				' field and ligec must agree.
				saisiePrestation.SP_KeyDown(sender, KeyCode, Shift, saisiefse(pfds.ligec).prestasaisie, pfds.ligec)
		End Select
	End Sub

	' Parts of the sheet that other modules hold.

	Public Sub voirenregpartiel()
        Dim secret As Short
        Dim entree As String
        ' A text read as a number under the current culture is used as typed.
        If (IsNumeric(Me.Montantregle.Text) = True) Then
            entree = Me.Montantregle.Text
        Else
            ' Otherwise the first dot becomes a comma and the text after it is kept: "12.50" gives
            ' "12,50" and ".5" gives "0,5".
            secret = InStr(1, Me.Montantregle.Text, ".", CompareMethod.Text)

            If (secret <> 0) Then
                If secret > 1 Then
                    entree = Trim(VB.Left(Me.Montantregle.Text, secret - 1) & "," & VB.Right(Me.Montantregle.Text, Len(Me.Montantregle.Text) - secret))
                Else
                    entree = Trim("0" & "," & VB.Right(Me.Montantregle.Text, Len(Me.Montantregle.Text) - secret))
                End If
            Else
                entree = Me.Montantregle.Text
            End If
        End If
        If IsNumeric(entree) = False Then
            ' A text that is still not a number turns red, and the payment buttons keep their
            ' state.
            Me.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
        Else
            Me.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(vbWindowText)
            ' With either third-party box ticked, the amount is checked against mtdu, what the
            ' patient owes; otherwise against the whole total mttotal.
            If Me.tpamo.CheckState = 1 Or Me.tpcomp.CheckState = 1 Then
                ' Tests whether the typed amount differs by more than 0.009 from what remains to
                ' pay. With mtdu 20 and 5 already paid, typing 15 gives 15 + (5 - 20) = 0: the
                ' full-settle buttons are enabled. Typing 10 gives -5: partial payment only. The
                ' difference goes through conversiondevisepaiement before being added.
                If CDbl(entree) + mpaiements.conversiondevisepaiement(facfse.ident.montanttotalregle - facfse.ident.mtdu) > 0.009 Or CDbl(entree) + mpaiements.conversiondevisepaiement(facfse.ident.montanttotalregle - facfse.ident.mtdu) < -0.009 Then
                    Me.regpar.Enabled = True
                    Me.enregreg.Enabled = False
                    frmMain.fMainForm.enregregseul.Enabled = False
                Else
                    Me.regpar.Enabled = False
                    Me.enregreg.Enabled = True
                    frmMain.fMainForm.enregregseul.Enabled = True
                End If
            Else
                ' Same test against mttotal when no third-party payer is ticked.
                If CDbl(entree) + mpaiements.conversiondevisepaiement(facfse.ident.montanttotalregle - facfse.ident.mttotal) > 0.009 Or CDbl(entree) + mpaiements.conversiondevisepaiement(facfse.ident.montanttotalregle - facfse.ident.mttotal) < -0.009 Then
                    Me.regpar.Enabled = True
                    Me.enregreg.Enabled = False
                    frmMain.fMainForm.enregregseul.Enabled = False
                Else
                    Me.regpar.Enabled = False
                    Me.enregreg.Enabled = True
                    frmMain.fMainForm.enregregseul.Enabled = True
                End If
            End If
        End If
	End Sub

	Public Sub majongpat()
        ' The forcing codes are joined with no separator, from index 1 to their count; a count of
        ' 0 leaves the box empty.
        If facfse.ident.topcmu = True Then
            Me.topcmu.Text = "TOPCMU"
        Else
            Me.topcmu.Text = ""
        End If
        Me.idmut.Text = facfse.ident.cc.contrat
        Me.modegestion.Text = facfse.ident.cc.modegestion
        Me.indictrt.Text = facfse.ident.cc.indictrt
        Me.forcagesamo.Text = ""
        Me.forcagescomp.Text = ""
        Dim i As Short
        For i = 1 To facfse.ident.nbforcageFACAMO
            Me.forcagesamo.Text = Me.forcagesamo.Text & facfse.ident.forcageFACAMO(i)
        Next
        For i = 1 To facfse.ident.nbforcageFACAMC
            Me.forcagescomp.Text = Me.forcagescomp.Text & facfse.ident.forcageFACAMC(i)
        Next
	End Sub

	Public Sub affnoupatient()
        ' r(0), r(1) and r(7) to r(9) are kept; only the patient's name, address and birth boxes
        ' are emptied.
        Me.t(2).Text = ""
        Me.t(3).Text = ""
        Me.nompat.Text = ""
        Me.prenompat.Text = ""
        Me.nomass.Text = ""
        Me.prenomass.Text = ""
        Me.Labdnaiss.Text = ""
        Me.r(2).Text = ""
        Me.r(3).Text = ""
        Me.r(4).Text = ""
        Me.r(5).Text = ""
        Me.r(6).Text = ""
        Me.r(10).Text = ""
        Me.r(11).Text = ""
        Me.r(12).Text = ""
	End Sub

	Public Sub charger_sup_assure()
        With Me

            ' The address and situation-note boxes are emptied first, so a patient with no row
            ' leaves them blank.
            .r(4).Text = ""
            .r(5).Text = ""
            .r(6).Text = ""
            .r(7).Text = ""

        End With
        If benec > 0 Then
            ' Both flags false means the recordset is on a current row.
            If Not dyna_patient.EOF And Not dyna_patient.BOF Then

                With Me
                    .r(4).Text = videsinull(dyna_patient.Fields("adresseassu"))

                    .r(5).Text = videsinull(dyna_patient.Fields("cpassu"))
                    .r(6).Text = videsinull(dyna_patient.Fields("villeassu"))
                    ' Situations 0 to 15 tick the matching box S0 to S15; any other value ticks
                    ' none.
                    Select Case zerosinull(dyna_patient.Fields("situassu"))
                        Case 0
                            .S0.CheckState = 1
                        Case 1
                            .S1.CheckState = 1
                        Case 2
                            .S2.CheckState = 1
                        Case 3
                            .S3.CheckState = 1
                        Case 4
                            .S4.CheckState = 1
                        Case 5
                            .S5.CheckState = 1
                        Case 6
                            .S6.CheckState = 1
                        Case 7
                            .S7.CheckState = 1
                        Case 8
                            .S8.CheckState = 1
                        Case 9
                            .S9.CheckState = 1
                        Case 10
                            .S10.CheckState = 1
                        Case 11
                            .S11.CheckState = 1
                        Case 12
                            .S12.CheckState = 1
                        Case 13
                            .S13.CheckState = 1
                        Case 14
                            .S14.CheckState = 1
                        Case 15
                            .S15.CheckState = 1

                    End Select

                    ' Only situation 2 fills the note box r(7).
                    If zerosinull(dyna_patient.Fields("situassu")) = 2 Then

                        .r(7).Text = videsinull(dyna_patient.Fields("notesituassu"))

                    End If

                End With

            End If
        End If
	End Sub

	Public Function choix_imprimante() As Short
		' The choice is delegated to modimp.
		Return modimp.choix_imprimante()
	End Function

    ''' <summary>
    ''' The text of the situation chosen, kept across rebuilds of listmt so the choice can be put
    ''' back.
    ''' </summary>
    Public valactuelle As String
    Public Function reinitparcours() As Integer

        ' The result is -1 whatever the state; the two boxes and the oriented doctor's names are
        ' then emptied.
        reinitparcours = -1

        Checkjemt.CheckState = 0
        Checkdeclmt.CheckState = 0

        nomoriente.Text = ""
        prenomoriente.Text = ""

    End Function
    Public Sub ajoutedanslalistemt(ByRef Texte As Object)
        ' Items are stored from index 1, growing the array by one each time; slot 0 stays unused.
        nbnouvelleliste = nbnouvelleliste + 1
        ReDim Preserve nouvelleliste(nbnouvelleliste)
        nouvelleliste(nbnouvelleliste) = Texte

    End Sub
    Public Sub listemtancienne(ByRef anciennevaleur As Object, ByRef reinit As Object)
        Dim i As Integer
        Dim okmodif As Boolean
        Dim indice As Integer
        ' A different count means the list changed: it is reloaded and the previous choice put
        ' back, or the first item selected when none is given.
        If nbancienneliste <> nbnouvelleliste Then
            rechargelistemt()


            ' An empty new list leaves the control empty with nothing selected.
            If listmt.Items.Count > 0 Then

                If anciennevaleur = "" Then
                    listmt.SelectedIndex = 0
                Else
                    remettreliste(anciennevaleur, reinit)
                End If

            End If

        Else
            ' With equal counts, the list is reloaded only if one item differs. An identical list
            ' leaves listmt and its selection untouched.
            For i = 1 To nbancienneliste
                If ancienneliste(i) <> nouvelleliste(i) Then
                    rechargelistemt()
                    If anciennevaleur = "" Then
                        listmt.SelectedIndex = 0
                    Else
                        remettreliste(anciennevaleur, reinit)
                    End If
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Public Sub rechargelistemt()
        'on commence par décharger le control
        Dim i As Integer
        ' The list is hidden while it is emptied and refilled from items 1 to nbnouvelleliste.
        listmt.Visible = False
        listmt.Items.Clear()

        For i = 1 To nbnouvelleliste
            listmt.Items.Add(nouvelleliste(i))
        Next
        listmt.Visible = True

    End Sub
    ''' <summary>
    ''' Builds the situation list in a fixed order from the patient, act and doctor conditions, then
    ''' restores the previous choice where allowed. Returns -1 when "gestionparcours" is 0 in the
    ''' ini file.
    ''' reInitValeurParcours forgets the situation chosen, so the list starts again from its first
    ''' item.
    ''' </summary>
    Public Function gereaffichageparcours(ByRef reinit As Integer, Optional ByVal reInitValeurParcours As Boolean = False) As Integer
        ' Forgetting the choice before it is read below means no earlier situation is carried into
        ' the new list.
        If reInitValeurParcours Then
            valactuelle = ""
            listmt.SelectedIndex = -1
        End If
        Dim i As Integer
        Dim nombre As Short
        Dim anciennevaleur As Object
        Dim reinit1 As Object
        Dim recharge As Object


        ' The key defaults to 1, so the pathway is handled unless the ini file sets it to 0. Every
        ' other path returns the Integer default of 0.
        If GetPrivateProfileint("general", "gestionparcours", 1, tcecini) = 0 Then
            gereaffichageparcours = -1
            Exit Function
        End If

        ' The current choice is remembered before the list is rebuilt.
        If listmt.SelectedIndex > -1 Then
            valactuelle = Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex)
        End If

        ' Snapshot of the list as shown, stored from index 1: three items go to ancienneliste(1)
        ' to (3). listemtancienne compares it with the new list.
        ReDim ancienneliste(listmt.Items.Count)
        nbancienneliste = listmt.Items.Count
        For i = 0 To listmt.Items.Count - 1
            ancienneliste(i + 1) = Compatibility.VB6.Support.GetItemString(listmt, i)
        Next

        nbnouvelleliste = 0
        ReDim nouvelleliste(0)

        ' Without a beneficiary, the list is emptied directly and listemtancienne is not called.
        If benec = 0 Then
            listmt.Items.Clear()
            Exit Function

        End If

        ' Looks for the first line with a typed act and a non-zero prestfac(0). When none is found
        ' the loop ends with i at 202.
        For i = 0 To 201
            If saisiefse(i).prestasaisie <> "" Then
                If saisiefse(i).prestfac(0) <> 0 Then Exit For
            End If
        Next

        If i = 202 Then
            ' With no priced line the new list is empty, so a list that had items is emptied.
            listemtancienne("", reinit)
            Exit Function
        End If
        ' Each of the three "not concerned" checks yields a one-item list with its only item
        ' selected.
        If patientconcerne(CASAME.CheckState = 1) = False Then

            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If
        If acteconcerne() = False Then
            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If


        If psconcerneparcours = False Then
            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If


        ' Under emergency conditions the list holds two items and the first is selected, without
        ' restoring the earlier choice.
        If conditionurgence() = True Then
            ajoutedanslalistemt(PCS_URGENCE)
            ajoutedanslalistemt(PCS_HORS_PARCOURS)
            listemtancienne("", reinit)
            Exit Function
        End If

        ' When Checkjemt is ticked the list has three items and the previous choice is put back
        ' when still present.
        If Checkjemt.Checked Then
            ajoutedanslalistemt(PCS_TRAITANT)
            ajoutedanslalistemt(PCS_NOUVEAU)
            ajoutedanslalistemt(PCS_URGENCE)

            listemtancienne(valactuelle, reinit)
            Exit Function
        End If
        ' condaccesdirect's count picks the list: 2, another positive value, or none. Checkdeclmt
        ' adds items in each case.
        nombre = condaccesdirect()

        If nombre > 0 Then

            If nombre = 2 Then

                ajoutedanslalistemt(PCS_ACHOISIR)
                If Checkdeclmt.CheckState = 1 Then
                    ajoutedanslalistemt(PCS_ORIENTE_MT)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                End If
                ajoutedanslalistemt(PCS_HORS_ACCES)
                ajoutedanslalistemt(PCS_URGENCE)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                listemtancienne(valactuelle, reinit)
            Else
                If Checkdeclmt.CheckState = 1 Then
                    ajoutedanslalistemt(PCS_ACHOISIR)
                    ajoutedanslalistemt(PCS_ACCES_DIRECT)
                    ajoutedanslalistemt(PCS_HORS_ACCES)
                    ajoutedanslalistemt(PCS_ORIENTE_MT)
                    ajoutedanslalistemt(PCS_HORS_PARCOURS)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_URGENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                    listemtancienne(valactuelle, reinit)
                Else

                    ajoutedanslalistemt(PCS_ACHOISIR)
                    ajoutedanslalistemt(PCS_HORS_ACCES)
                    ajoutedanslalistemt(PCS_HORS_PARCOURS)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_URGENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                    listemtancienne(valactuelle, reinit)

                End If
            End If


        Else

            ' For a count of 0 or less, the situations tied to the sheet date, recent installation
            ' and under-served area, come first, ahead of the "to choose" item.
            If Checkdeclmt.CheckState = 1 Then
                If recemmentinstalle(datefds.Text) Then
                    ajoutedanslalistemt(PCS_GENE_NOUVEAU)
                End If
                If sousmedicalisee(datefds.Text) Then
                    ajoutedanslalistemt(PCS_SOUS_MEDICALISEE)
                End If

                ajoutedanslalistemt(PCS_ACHOISIR)
                ajoutedanslalistemt(PCS_ORIENTE_MT)
                ajoutedanslalistemt(PCS_ORIENTE_AUTRE)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                ajoutedanslalistemt(PCS_URGENCE)
                ajoutedanslalistemt(PCS_REMPLACE)
                ajoutedanslalistemt(PCS_ARMEE)


                listemtancienne(valactuelle, reinit)


            Else

                ajoutedanslalistemt(PCS_ACHOISIR)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                ajoutedanslalistemt(PCS_ARMEE)
                ajoutedanslalistemt(PCS_URGENCE)
                listemtancienne(valactuelle, reinit)
            End If
        End If

    End Function
    Public Function geretopparcours() As Integer

        ' The checks below run in this order and the first one met sets the pathway fields and
        ' returns. Moving one changes which situation wins. The result is never set, so it stays
        ' 0.
        If conditionurgence() And choixurgence() Then


            facfse.ident.topMT = " "
            facfse.ident.IPS = "U"

            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            Exit Function
        End If


        ' An emergency choice without emergency conditions sets topMT and IPS, and sets the three
        ' flags as the emergency case does.
        If choixurgence() Then
            ' An emergency chosen without emergency conditions still gives IPS "U"; topMT follows
            ' Checkjemt.
            If Checkjemt.CheckState = 1 Then
                facfse.ident.topMT = "O"

            Else
                facfse.ident.topMT = " "

            End If
            facfse.ident.IPS = "U"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If


        ' The same three "not concerned" tests as the list builder blank topMT and IPS.
        If patientconcerne(CASAME.CheckState = 1) = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If acteconcerne() = False Then
            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If psconcerneparcours = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            Exit Function
        End If

        ' Outside residence: IPS "H", and topMT is "O" when Checkdeclmt is ticked, else "N".
        If horsresidence() Then
            facfse.ident.IPS = "H"
            If Checkdeclmt.CheckState = 1 Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If medecindesarmees() Then
            facfse.ident.IPS = "M"
            If Checkdeclmt.CheckState = 1 Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            ' Only this branch enables the oriented doctor's name fields; no branch here disables
            ' them.
            nomoriente.Enabled = True
            prenomoriente.Enabled = True
            Exit Function
        End If

        ' The patient's own treating doctor: topMT "O", IPS "N" for a new treating doctor, else
        ' "T", and neither majoration nor overrun.
        If Checkjemt.CheckState = 1 Then

            facfse.ident.topMT = "O"

            If nouveautraitant() Then
                facfse.ident.IPS = "N"
            Else
                facfse.ident.IPS = "T"
            End If
            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        ' Both out-of-pathway choices give IPS "S" and allow the overrun.
        If horsparcours() Or horsaccesdirect() Then
            facfse.ident.IPS = "S"
            If horsaccesdirect() Then
                ' Out of direct access: rate modulation applies only when Checkdeclmt is not
                ' ticked.
                If Checkdeclmt.CheckState = 1 Then
                    facfse.ident.topMT = "O"
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = False
                Else
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.topMT = "N"
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = True
                End If


            Else
                ' Out of pathway: topMT is "O" with Checkdeclmt ticked, "N" with Checkpasmt, else
                ' blank, and rate modulation always applies.
                If Checkdeclmt.CheckState = 1 Then
                    facfse.ident.topMT = "O"
                Else
                    If Checkpasmt.CheckState = 1 Then
                        facfse.ident.topMT = "N"
                    Else
                        facfse.ident.topMT = " "
                    End If
                End If
                facfse.ident.majorationok = determinemajorationok()
                facfse.ident.depassementok = True
                facfse.ident.modulationtaux = True
            End If

            Exit Function
        End If

        ' A replacing doctor: IPS "R", no majoration, no overrun.
        If medecintraitantsubstitution() Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "R"
            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If accesdirect() Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "D"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        If orienteparmt() Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "O"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        ' Oriented by another doctor gives IPS "M", the same letter as the army doctor branch.
        If orienteautre() Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "M"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        ' The recently-installed case needs Checkdeclmt, the sheet date and the matching item
        ' selected, all three.
        If Checkdeclmt.CheckState = 1 And recemmentinstalle(datefds.Text) And Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_GENE_NOUVEAU Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "J"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If Checkdeclmt.CheckState = 1 And sousmedicalisee(datefds.Text) And Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_SOUS_MEDICALISEE Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "B"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If


        ' While the choice is still "to choose", or the list is empty, facfse.ident keeps the
        ' values from the last call.
        If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_ACHOISIR Then
            Exit Function
        End If

        If listmt.Items.Count = 0 Then Exit Function

        Dim keynom As String
        Dim controleerreur As Integer
        keynom = "general"
        Dim keyval As String = "afficheerreurparcours"
        ' The message appears only when afficheerreurparcours is non-zero in the ini file; the key
        ' defaults to 0.
        controleerreur = GetPrivateProfileint(keynom, keyval, 0, tcecini)
        If controleerreur <> 0 Then
            MsgBox("Cas d'erreur de gestion du parcours de soins")
        End If

        ' The fallback sets topMT and IPS only; the majoration, overrun and modulation flags keep
        ' their earlier values.
        facfse.ident.topMT = "O"
        facfse.ident.IPS = " "
        Exit Function

    End Function
    ''' <summary>
    ''' This predicate and the ones after it each compare the selected item's text with one
    ''' constant, and return False when nothing is selected.
    ''' </summary>
    Public Function medecintraitantsubstitution() As Boolean
        medecintraitantsubstitution = False

        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_REMPLACE Then
                medecintraitantsubstitution = True
            End If
        End If

    End Function
    Public Function orienteparmt() As Boolean
        orienteparmt = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_ORIENTE_MT Then
                orienteparmt = True
            End If
        End If
    End Function
    Public Function orienteautre() As Boolean
        orienteautre = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_ORIENTE_AUTRE Then
                orienteautre = True
            End If
        End If
    End Function
    Public Function accesdirect() As Boolean
        accesdirect = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_ACCES_DIRECT Then
                accesdirect = True
            End If
        End If
    End Function
    Public Function horsaccesdirect() As Boolean
        horsaccesdirect = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_HORS_ACCES Then
                horsaccesdirect = True
            End If
        End If
    End Function
    Public Function horsparcours() As Boolean
        horsparcours = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_HORS_PARCOURS Then
                horsparcours = True
            End If
        End If
    End Function
    Public Function nouveautraitant() As Boolean
        nouveautraitant = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_NOUVEAU Then
                nouveautraitant = True
            End If
        End If
    End Function
    Public Function medecindesarmees() As Boolean
        medecindesarmees = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_ARMEE Then
                medecindesarmees = True
            End If
        End If
    End Function
    Public Function horsresidence() As Boolean
        horsresidence = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_HORS_RESIDENCE Then
                horsresidence = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Read twice by geretopparcours: with emergency conditions and, failing those, on its own.
    ''' </summary>
    Public Function choixurgence() As Boolean
        choixurgence = False
        If listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(listmt, listmt.SelectedIndex) = PCS_URGENCE Then
                choixurgence = True
            End If
        End If

    End Function
End Class
