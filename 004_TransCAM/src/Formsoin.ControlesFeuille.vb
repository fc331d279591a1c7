Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Teleservices.ImprimanteUtil
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library

Partial Friend Class Formsoin

	' What changes the amounts of the sheet sends it back to the library to be computed again,
	' then shows whether it may be saved.
	Private Sub recalculFeuille()
		If enInitialisation Then Exit Sub
		set_parametres_calcul_base_taux_remb()
		recalcul_fse()
		voirenregpartiel()
	End Sub

	' The complementary evaluated again with the boxes as they stand (as dressfse does); tpcomp
	' then shows what the library kept, without running its own handler again.
	Private Sub voircomplementaire()
		If enInitialisation Then Exit Sub
		set_parametres_voircompmutuelle140()
		Dim garde As Boolean = TransCAM_Library.Interface_entree_complementaire.voircompmutuelle140()
		bloqueTPComp = True
		tpcomp.Checked = TransCAM_Library.Strfse.facfse.ident.tpAmc_b
		bloqueTPComp = False
		If garde Then gerer_retour_voircompmutuelle140()
	End Sub

	' The line buttons. MouseDown makes the button's line the current one; Click then does what
	' "actionboutonacte" says (the tips Formsoin_Load gives them): 0 copies the acts to another
	' date, 1 opens the personal acts, 2 the detailed entry.

	Private Sub BTA_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles BTA.MouseDown
		Dim Index As Short = BTA.GetIndex(eventSender)
		cp_Click(tableaucp(Index), New System.EventArgs())
	End Sub

	Private Sub BTA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BTA.Click
		Select Case GetPrivateProfileInt("options", "actionboutonacte", 0, tcecini)
			Case 0
				frmMain.fMainForm.reclen_Click(frmMain.fMainForm.reclen, eventArgs)
			Case 1
				frmMain.fMainForm.mnuActesPersos_Click(frmMain.fMainForm.mnuActesPersos, eventArgs)
			Case 2
				frmMain.fMainForm.saidetail_Click(frmMain.fMainForm.saidetail, eventArgs)
		End Select
	End Sub

	' The complementary part: computed by the STS when the practitioner uses them
	' (definitionPartComplementaireSTS), else its contract typed in, then the sheet computed again
	' with it.
	Private Sub BtnSTS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnSTS.Click
		If Not Interface_entree_complementaire.definitionPartComplementaireSTS() Then interface_librairie.recharge_complementaire_de_facture_controlechampsfse()
	End Sub

	' The buttons of the bar: print the sheet, print the acts.
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		frmMain.fMainForm.printnou_Click(frmMain.fMainForm.printnou, eventArgs)
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		frmMain.fMainForm.printact_Click(frmMain.fMainForm.printact, eventArgs)
	End Sub

	' A right click on the bar shows or hides the buttons it does not show by default (print the
	' acts, draft).
	Private Sub sspanelBT_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles sspanelBT.MouseDown
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			Command2.Visible = Not Command2.Visible
			Command5.Visible = Command2.Visible
		End If
	End Sub

	' The work accident of the card, chosen again.
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim f As New choixat
		f.ShowDialog()
		f = Nothing
	End Sub

	' Accident (0) shows its date; work accident (1) its number, key and fund, which the card's
	' accidents fill when it holds some (choixat; cancelled, the box is unticked).
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		Dim Index As Short = Check1.GetIndex(eventSender)
		Dim coche As Boolean = Check1(Index).Checked
		If Index = 1 Then
			Labnoacc.Visible = coche
			noacc.Visible = coche
			Labcleacc.Visible = coche
			cleacc.Visible = coche
			Label27.Visible = coche
			regacc.Visible = coche
			caisseacc.Visible = coche
			centacc.Visible = coche
			prems.Visible = coche
			Command3.Visible = coche
			If coche And benec > 0 And Not choixatencours Then
				If Not VITALE.accidenttravail.Fields Is Nothing Then
					Dim f As New choixat
					f.ShowDialog()
					f = Nothing
				End If
			ElseIf Not coche Then
				noacc.Text = ""
				cleacc.Text = ""
				regacc.Text = ""
				caisseacc.Text = ""
				centacc.Text = ""
			End If
		End If
		Labdacc.Visible = Check1(0).Checked Or Check1(1).Checked
		dateacc.Visible = Labdacc.Visible
		recalculFeuille()
	End Sub

	' The boxes of the sheet that change its rates.
	Private Sub boxes_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged, Check4.CheckStateChanged, actserie.CheckStateChanged, prems.CheckStateChanged, checkActeExonerant.CheckStateChanged, agreeratpx.CheckStateChanged, alsacemosnew.CheckedChanged, checkPrevention.CheckStateChanged
		recalculFeuille()
	End Sub

	Private Sub checkPrevention_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles checkPrevention.CheckedChanged
		facfse.ident.actionprevention = checkPrevention.Checked
	End Sub

	Private Sub carnetmed_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles carnetmed.CheckStateChanged
		If carnetmed.Checked Then facfse.ident.carnetm = "O" Else facfse.ident.carnetm = "N"
	End Sub

	' A prescription by an SNCF doctor asks for the prescriber's specialty.
	Private Sub Check5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check5.CheckStateChanged
		speciaprescrip.Enabled = Check5.Checked
		Label17.Enabled = Check5.Checked
		recalculFeuille()
	End Sub

	Private Sub speciaprescrip_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles speciaprescrip.SelectedIndexChanged
		recalculFeuille()
	End Sub

	' Maternity shows its date, by default the start of pregnancy the card gives.
	Private Sub mater_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mater.CheckStateChanged
		datmat.Visible = mater.Checked
		labdatmat.Visible = mater.Checked
		If mater.Checked And datmat.Text = "" And benec > 0 Then datmat.Text = interface_entree_vitale.getDateDebutGrossesse()
		recalculFeuille()
	End Sub

	' Where the acts were done: at the office or on a visit.
	Private Sub Option_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged
		If Not eventSender.Checked Then Exit Sub
		If Option2.Checked Then facfse.ident.lieuexecfse = 1 Else facfse.ident.lieuexecfse = 0
		recalculFeuille()
	End Sub

	' How the sheet is made (secured, degraded, TLA...) and signed.
	Private Sub mdfse_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mdfse.CheckedChanged
		If Not eventSender.Checked Then Exit Sub
		set_parametres_voir_situ_ald()
		recalculFeuille()
	End Sub

	Private Sub signature140_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles signature140.CheckedChanged
		If Not eventSender.Checked Then Exit Sub
		set_parametres_voir_situ_ald()
	End Sub

	' The third-party payment boxes and the cases that decide the complementary.

	Private Sub tpamo_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tpamo.CheckStateChanged
		voircomplementaire()
	End Sub

	Private Sub tpcomp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tpcomp.CheckStateChanged
		If bloqueTPComp Then Exit Sub
		voircomplementaire()
	End Sub

	Private Sub tpcomp_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tpcomp.CheckedChanged
		If tpcomp.Checked Then facfse.ident.tpcomp = "O" Else facfse.ident.tpcomp = "N"
		facfse.ident.tpAmc_b = tpcomp.Checked
	End Sub

	' DRE and DRE without sheet exclude each other, and both need a patient.
	Private Sub DRE_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DRE.CheckedChanged
		If Not DRE.Checked Then Exit Sub
		dressfse.Checked = False
		If benec = 0 Then DRE.Checked = False
	End Sub

	Private Sub TopM_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TopM.CheckStateChanged
		interface_entree_vitale.setTopM()
		voircomplementaire()
	End Sub

	' AME: the AME contract becomes the complementary (refused, the box is unticked).
	Private Sub CASAME_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CASAME.CheckStateChanged
		If CASAME.Checked Then
			If Not interface_entree_vitale.selectionne_AME() Then
				CASAME.Checked = False
				Exit Sub
			End If
		End If
		voircomplementaire()
	End Sub

	' Forcing ACS/CMU: the library checks the patient and the CMU contracts (refused, the box is
	' unticked).
	Private Sub CMU_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CMU.CheckedChanged
		Dim acsTopM As Boolean
		If Not interface_entree_vitale.setCMU(CMU.Checked, acsTopM) And CMU.Checked Then
			CMU.Checked = False
			Exit Sub
		End If
		If acsTopM Then TopM.Checked = True
		voircomplementaire()
	End Sub

	' Free medical care (SMG), with the amount taken in charge.
	Private Sub CheckSMG_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSMG.CheckStateChanged
		If Not interface_entree_vitale.setSMG(CheckSMG.Checked) And CheckSMG.Checked Then
			CheckSMG.Checked = False
			Exit Sub
		End If
		SMGMT.Visible = CheckSMG.Checked
		Label30.Visible = CheckSMG.Checked
		recalculFeuille()
	End Sub

	Private Sub SMGMT_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SMGMT.Leave
		interface_entree_vitale.setMontantSMG(SMGMT.Text)
		recalculFeuille()
	End Sub

	' The membership number of the complementary.
	Private Sub noadh_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles noadh.TextChanged
		facfse.ident.cc.noadherent = Trim(noadh.Text)
	End Sub

	Private Sub noadh_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles noadh.Leave
		voircomplementaire()
	End Sub

	' The treating doctor: the three answers exclude each other, and the situations offered
	' (listmt) follow from them.

	Private Sub Checkmt_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkjemt.CheckStateChanged, Checkdeclmt.CheckStateChanged, Checkpasmt.CheckStateChanged
		If encoursmt Then Exit Sub
		encoursmt = True
		If eventSender.Checked Then
			For Each autre As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {Checkjemt, Checkdeclmt, Checkpasmt}
				If Not autre Is eventSender Then autre.Checked = False
			Next
		End If
		encoursmt = False
		Dim reinit As Integer = 0
		gereaffichageparcours(reinit, False)
		geretopparcours()
		recalculFeuille()
	End Sub

	Private Sub listmt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmt.SelectedIndexChanged
		If encoursgp Then Exit Sub
		geretopparcours()
		recalculFeuille()
	End Sub

	' The situations are long: the one chosen is shown whole as the list's tip.
	Private Sub listmt_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmt.SelectedValueChanged
		ToolTip1.SetToolTip(listmt, listmt.Text)
	End Sub

	' The other treating doctor: typed by the user (then "autre M.T." is ticked), or chosen among the
	' colleagues already known.
	Private Sub nomoriente_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nomoriente.TextChanged
		facfse.ident.nomOriente = nomoriente.Text
		If nomoriente.Focused And nomoriente.Text <> "" And Not Checkdeclmt.Checked Then Checkdeclmt.Checked = True
	End Sub

	Private Sub nomoriente_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nomoriente.SelectedIndexChanged
		If nomoriente.SelectedIndex < 0 Then Exit Sub
		Dim infos As patient_base.infoOriente = patient_base.getInfosOriente(nomoriente.SelectedIndex)
		If infos Is Nothing Then Exit Sub
		nomoriente.Text = infos.nom
		prenomoriente.Text = infos.prenom
	End Sub

	Private Sub nomoriente_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles nomoriente.KeyDown
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then prenomoriente.Focus()
	End Sub

	Private Sub nomoriente_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nomoriente.Leave
		' "NOM Prénom" picked from the suggestions is split in its two fields.
		Dim i As Integer = patient_base.getListeOriente("").IndexOf(nomoriente.Text)
		If i >= 0 Then
			Dim infos As patient_base.infoOriente = patient_base.getInfosOriente(i)
			If Not infos Is Nothing Then
				nomoriente.Text = infos.nom
				prenomoriente.Text = infos.prenom
			End If
		End If
		nomoriente.Text = UCase(Trim(nomoriente.Text))
	End Sub

	Private Sub prenomoriente_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles prenomoriente.TextChanged
		facfse.ident.prenomOriente = prenomoriente.Text
	End Sub

	' A double click gives back the doctor known in the patient's file.
	Private Sub prenomoriente_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles prenomoriente.DoubleClick
		If nom_medecinBD <> "" Then
			nomoriente.Text = nom_medecinBD
			prenomoriente.Text = prenom_medecinBD
		End If
	End Sub

	' The prescriber: date of the prescription (0), name (the combo), identification (2). An
	' identification typed anew is kept with the prescriber's name once the sheet is saved.

	Private Sub saiprescripteur_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles saiprescripteur.KeyDown
		moinsnumerique = (eventArgs.KeyCode = System.Windows.Forms.Keys.Subtract)
	End Sub

	Private Sub saiprescripteur_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles saiprescripteur.KeyPress
		Dim Index As Short = saiprescripteur.GetIndex(eventSender)
		If Index = 0 Then
			Call conv_keyascii(eventArgs)
			eventSender.Text = trtpmdate(eventSender, eventArgs)
		Else
			eventArgs.KeyChar = UCase(eventArgs.KeyChar)
		End If
	End Sub

	Private Sub saiprescripteur_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles saiprescripteur.Leave
		Dim Index As Short = saiprescripteur.GetIndex(eventSender)
		Select Case Index
			Case 0
				If saiprescripteur(0).Text = "" Or IsDate(saiprescripteur(0).Text) Then
					facfse.ident.datpres = saiprescripteur(0).Text
					saiprescripteur(0).ForeColor = ColorTranslator.FromOle(vbWindowText)
				Else
					saiprescripteur(0).ForeColor = ColorTranslator.FromOle(vbRed)
				End If
				recalculFeuille()
			Case 2
				If Trim(saiprescripteur(2).Text) <> facfse.ident.idprescripteur Then
					facfse.ident.idprescripteur = Trim(saiprescripteur(2).Text)
					modifcomboprescripteur = True
				End If
		End Select
	End Sub

	Private Sub saiprescripteur_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles saiprescripteur.DoubleClick
		If saiprescripteur.GetIndex(eventSender) = 0 Then saiprescripteur(0).Text = Now.ToString("dd/MM/yyyy")
	End Sub

	Private Sub saiprescripteur_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles saiprescripteur.MouseDown
		If saiprescripteur.GetIndex(eventSender) = 0 And eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			saiprescripteur(0).Enabled = False
			saiprescripteur(0).Enabled = True
			Call AfficherMiniCal(saiprescripteur(0), CInt(_PixelsToTwipsY(saiprescripteur(0).Top) + _PixelsToTwipsY(SSPanel11.Top) + 1000), CInt(_PixelsToTwipsX(saiprescripteur(0).Left) + _PixelsToTwipsX(SSPanel11.Left)), 0, 0)
		End If
	End Sub

	' The ordonnance (ordo) and prescription (prescs) columns of a line: each click goes from
	' empty to O, then N, then empty again.
	Private Sub ordo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ordo.Click
		Dim Index As Short = ordo.GetIndex(eventSender)
		ordo(Index).Text = colonneSuivante(ordo(Index).Text)
		saisiefse(pfds.premlig + Index).ordo = ordo(Index).Text
	End Sub

	Private Sub prescs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles prescs.Click
		Dim Index As Short = prescs.GetIndex(eventSender)
		prescs(Index).Text = colonneSuivante(prescs(Index).Text)
		saisiefse(pfds.premlig + Index).prescri = prescs(Index).Text
	End Sub

	Private Function colonneSuivante(ByVal valeur As String) As String
		Select Case valeur
			Case ""
				Return "O"
			Case "O"
				Return "N"
			Case Else
				Return ""
		End Select
	End Function

	' The work accident typed: number, key and fund are digits; a fund of regime 08 changes the
	' rates. choixat writes them all at once, and the sheet is computed after.
	Private Sub accident_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles noacc.KeyPress, cleacc.KeyPress, regacc.KeyPress, caisseacc.KeyPress, centacc.KeyPress
		If Not Char.IsDigit(eventArgs.KeyChar) And Not Char.IsControl(eventArgs.KeyChar) Then eventArgs.Handled = True
	End Sub

	Private Sub accident_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles noacc.TextChanged, cleacc.TextChanged, regacc.TextChanged, caisseacc.TextChanged
		facfse.ident.noacc = noacc.Text
		facfse.ident.cleacct = cleacc.Text
		If choixatencours Then Exit Sub
		If eventSender Is regacc Then recalculFeuille()
	End Sub

	' The origin of the proof piece only means something with its nature.
	Private Sub origpj_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles origpj.TextChanged
		If origpj.Text <> "" And Combonpj.SelectedIndex = -1 Then
			origpj.ForeColor = ColorTranslator.FromOle(vbRed)
		Else
			origpj.ForeColor = ColorTranslator.FromOle(vbWindowText)
		End If
	End Sub

	' The insurer of the patient (régime, caisse, centre) shown in full.
	Private Sub regime_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles regime.Click, caisse.Click, centre.Click, codecouverture.Click
		If regime.Text = "" Then Exit Sub
		MsgBox(libelleregime(regime.Text, caisse.Text, centre.Text, True) & vbCrLf & "Code couverture : " & codecouverture.Text, MsgBoxStyle.Information, "Situation")
	End Sub

	' The patient's panel: a click chooses the patient.
	Private Sub SSPanel14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSPanel14.Click
		frmMain.fMainForm.choipat_Click(frmMain.fMainForm.choipat, eventArgs)
	End Sub

	' The acts of the specialty with their price: a click puts the act in the current line.
	Private Sub List1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
		Dim i As Integer = List1.IndexFromPoint(eventArgs.Location)
		If i < 0 Then Exit Sub
		Dim acte As String = Trim(Split(Trim(List1.Items(i).ToString()), " ")(0))
		List1.Visible = False
		Dim L As Short = pfds.ligec - pfds.premlig
		If L < 0 Or L >= pfds.nbligs1 Then Exit Sub
		saisiefse(pfds.ligec).prestasaisie = acte
		saisiePrestation.SP_Gotfocus(tableaucp(L), saisiefse(pfds.ligec).prestasaisie, pfds.ligec, False)
		tableaucp(L).Focus()
	End Sub

	' The payment: mode, payer, bank, amount.

	Private Sub Comboreglement_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Comboreglement.SelectedIndexChanged
		If Comboreglement.SelectedIndex > -1 Then TransCAM_Library.interface_entree_reglement.setReglement(Comboreglement.SelectedIndex)
	End Sub

	Private Sub Combotiers_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combotiers.TextChanged
		voirenregpartiel()
	End Sub

	' A bank typed that the list does not hold is added to it once the sheet is saved.
	Private Sub Combobanque_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combobanque.KeyPress
		eventArgs.KeyChar = UCase(eventArgs.KeyChar)
	End Sub

	Private Sub Combobanque_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combobanque.TextChanged
		Teleservices.Vitale_declaration.modifcombobanques = (Combobanque.Text <> "" And Combobanque.FindStringExact(Combobanque.Text) = -1)
	End Sub

	Private Sub Combobanque_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combobanque.SelectedIndexChanged
		If Combobanque.SelectedIndex > -1 Then Teleservices.Vitale_declaration.modifcombobanques = False
	End Sub

	Public Sub voirgrise()
		
		' Only the exact text "0,00", with a comma as decimal separator, greys out the payment
		' inputs. Any other way of writing zero leaves them enabled.
		If Me.Montantregle.Text = "0,00" Then
			Me.Text1.Enabled = False
			Me.Combotiers.Enabled = False
			Me.Comboreglement.Enabled = False
			Me.Combobanque.Enabled = False
			Me.SScheckHP.Enabled = False
		Else
			Me.Text1.Enabled = True
			Me.Combotiers.Enabled = True
			Me.Comboreglement.Enabled = True
			Me.Combobanque.Enabled = True
			Me.SScheckHP.Enabled = True
		End If
	End Sub
	Private Sub Montantregle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Montantregle.TextChanged
		voirgrise()
		voirenregpartiel()
	End Sub

	' Partial payment: the amount typed is recorded and what is left to pay is shown.
	Private Sub regpar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles regpar.Click
		If reglementPartielFsoin() = 0 Then voirenregpartiel()
	End Sub

	' With "curseurclignotant", the cursor of the act being typed blinks.
	Private Sub Timercurseur_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timercurseur.Tick
		Static curseur As Boolean
		Dim L As Short = pfds.ligec - pfds.premlig
		If L < 0 Or L > UBound(tableaucp) Then Exit Sub
		If tableaucp(L) Is Nothing Then Exit Sub
		If Not tableaucp(L).Focused Then Exit Sub
		curseur = Not curseur
		AfficherChampSaisie(saisiefse(pfds.ligec).prestasaisie, tableaucp(L), IIf(curseur, -1, 0), pfds.couleurzs)
	End Sub
End Class
