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
		cp.Tag = Index
		cp.Multiline = False
		cp.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
		cp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		cp.Font = datact(Index).Font
		cp.Left = Labpres(1).Left
		cp.Width = Labpres(1).Width
		cp.Top = datact(Index).Top
		cp.Height = datact(Index).Height
		cp.TabIndex = datact(Index).TabIndex + 1
		SSPanel15.Controls.Add(cp)
		datact(Index).Tag = Index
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
		For L = 0 To UBound(tableaucp)
			If tableaucp(L) Is Nothing Then Exit For
			datact(L).Top = datact(0).Top + L * hauteurligne
			tableaucp(L).Top = datact(L).Top
			ordo(L).Top = datact(L).Top
			prescs(L).Top = datact(L).Top
			sigpres(L).Top = datact(L).Top
			BTA(L).Top = BTA(0).Top + L * hauteurligne
			BTA(L).Text = CInt(pfds.premlig + L + 1).ToString("00")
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
		For i = 0 To 12
			r(i).Text = ""
		Next i
		For Each S As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {S0, S1, S2, S3, S4, S5, S6, S7, S8, S9, S10, S11, S12, S13, S14, S15}
			S.CheckState = System.Windows.Forms.CheckState.Unchecked
		Next
		If benec > 0 And Not dyna_patient Is Nothing Then
			If Not (dyna_patient.EOF And dyna_patient.BOF) Then
				r(0).Text = videsinull(dyna_patient.Fields("secuassu"))
				r(1).Text = videsinull(dyna_patient.Fields("clesecuassu"))
				r(2).Text = Trim(videsinull(dyna_patient.Fields("nomassu")) & " " & videsinull(dyna_patient.Fields("prenomassu")))
				If videsinull(dyna_patient.Fields("qualite")) <> "00" Then
					r(10).Text = videsinull(dyna_patient.Fields("nom"))
					r(11).Text = videsinull(dyna_patient.Fields("prenom"))
					r(12).Text = videsinull(dyna_patient.Fields("dnaiss"))
				End If
			End If
		End If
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
		If benec > 0 And Not VITALE.benef Is Nothing Then
			Dim naissance As String = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
			t(2).Text = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
			t(3).Text = VITALE.benef(benec).Fields(VITALE_PRENOM)
			labnomprenom.Text = Trim(t(2).Text) & " " & Trim(t(3).Text)
			nompat.Text = t(2).Text
			prenompat.Text = t(3).Text
			' AAAAMMJJ shown as JJ/MM/AAAA, lunar dates included.
			Labdnaiss.Text = Mid(naissance, 7, 2) & "/" & Mid(naissance, 5, 2) & "/" & Mid(naissance, 1, 4)
			nomass.Text = VITALE.benef(1).Fields(VITALE_NOM_PATRO)
			prenomass.Text = VITALE.benef(1).Fields(VITALE_PRENOM)
			regime.Text = VITALE.assure.Fields(VITALE_CODE_REGIME)
			caisse.Text = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
			centre.Text = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
			codecouverture.Text = voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO)
			noadh.Text = facfse.ident.cc.noadherent
		Else
			affnoupatient()
			labnomprenom.Text = ""
			regime.Text = ""
			caisse.Text = ""
			centre.Text = ""
			codecouverture.Text = ""
			noadh.Text = ""
		End If
		majongpat()
	End Sub

	''' <summary>
	''' Brings the form back to a new sheet; the library has reset the sheet's data before.
	''' </summary>
	Public Sub initNouFds_formsoin()
		Dim L As Short
		pfds.premlig = 0
		pfds.ligec = 0
		pfds.oligec = 0
		cpencours = -1
		tpAmoCOXapplique = False
		enInitialisation = True
		If Not tableaucp Is Nothing Then
			For L = 0 To UBound(tableaucp)
				If tableaucp(L) Is Nothing Then Exit For
				datact(L).Text = ""
				tableaucp(L).Clear()
				ordo(L).Text = ""
				prescs(L).Text = ""
				sigpres(L).Text = ""
				BTA(L).Text = CInt(L + 1).ToString("00")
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
		Combonpj.SelectedIndex = -1
		datepj.Text = ""
		origpj.Text = ""
		Text1.Text = ""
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
		facfse.ident.mttotal = TransCAM_Library.Strfse.facfse.ident.mttotal
		facfse.ident.mtdu = TransCAM_Library.Strfse.facfse.ident.mtdu
		facfse.ident.montanttotalregle = TransCAM_Library.Strfse.facfse.ident.montanttotalregle
		c(5).Text = facfse.ident.mttotal.ToString("0.00")
		mtpaye.Text = facfse.ident.mtdu.ToString("0.00")
		tierspay.Text = (facfse.ident.mttotal - facfse.ident.mtdu).ToString("0.00")
		Montantregle.Text = (facfse.ident.mtdu - facfse.ident.montanttotalregle).ToString("0.00")
		voirenregpartiel()
	End Sub

	''' <summary>
	''' Shows a line of a draft being loaded, when it falls in the lines on screen.
	''' </summary>
	Public Sub mise_a_jour_ligne_prestation_charger_fse_brouillon(ByVal ligne As Integer)
		Dim L As Integer = ligne - pfds.premlig
		If L < 0 Or L >= pfds.nbligs1 Then Exit Sub
		datact(L).Text = saisiefse(ligne).datesaisie
		ordo(L).Text = saisiefse(ligne).ordo
		prescs(L).Text = saisiefse(ligne).prescri
		saisiePrestation.SP_Gotfocus(tableaucp(L), saisiefse(ligne).prestasaisie, ligne, True)
		AfficherChampSaisie(saisiefse(ligne).prestasaisie, tableaucp(L), 0, pfds.couleurzs)
	End Sub

	''' <summary>
	''' Shows the label of line ligne's act as the tip of its field.
	''' </summary>
	Public Sub setLibelleLigne(ByVal ligne As Integer, ByVal libelle As String)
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
		If Combotiers.SelectedIndex = -1 Then
			If IsNumeric(montant) AndAlso CDbl(montant) = 0 Then Return 0
			MsgBox("Choisissez le payeur ou tiers payant")
			Return -1
		End If
		If payeur = "" Then payeur = VB.Left(Trim(t(2).Text) & " " & Trim(t(3).Text), 50)
		If IsDate(datenc.Text) And datenc.Visible Then dateEncaissement = datenc.Text
		reglementPartielFsoin = TransCAM_Library.interface_entree_reglement.reglementpartiel(montant, Comboreglement.SelectedIndex, Combotiers.SelectedIndex, payeur, mtpaye.Text, Combobanque.Text, dateEncaissement, SScheckHP.Checked)
		If reglementPartielFsoin = 0 Then Montantregle.Text = montant
	End Function

	''' <summary>
	''' The complementary has been kept and the totals computed again: its fields are shown.
	''' </summary>
	Public Sub gerer_retour_voircompmutuelle140()
		majongpat()
		DRE.Checked = TransCAM_Library.Strfse.facfse.ident.avec_DRE
		voirenregpartiel()
	End Sub

	Public Sub AfficherErreursTransmission()
		Dim f As New ErreursTrans
		f.ShowDialog()
		f = Nothing
	End Sub

	''' <summary>
	''' The line keys of the act field: down or Enter go to the next line, up to the line above,
	''' scrolling the lines at either end as the dates do; the other keys edit the act.
	''' </summary>
	Sub sai_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		Dim Index As Short = sender.tag
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Return
				datact_KeyUp(datact(Index), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Down))
			Case System.Windows.Forms.Keys.Up
				datact_KeyUp(datact(Index), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Up))
			Case Else
				saisiePrestation.SP_KeyDown(sender, KeyCode, Shift, saisiefse(pfds.ligec).prestasaisie, pfds.ligec)
		End Select
	End Sub

	' Parts of the sheet that other modules hold.

	Public Sub voirenregpartiel()
        Dim secret As Short
        Dim entree As String
        If (IsNumeric(Me.Montantregle.Text) = True) Then
            entree = Me.Montantregle.Text
        Else
            ' A dot-decimal entry the current locale rejects is retried with a comma. Only the
            ' first dot is replaced, and InStr returns 0 when there is no dot.
            secret = InStr(1, Me.Montantregle.Text, ".", CompareMethod.Text)

            If (secret <> 0) Then
                If secret > 1 Then
                    entree = Trim(VB.Left(Me.Montantregle.Text, secret - 1) & "," & VB.Right(Me.Montantregle.Text, Len(Me.Montantregle.Text) - secret))
                Else
                    ' A leading dot such as ".5" becomes "0,5".
                    entree = Trim("0" & "," & VB.Right(Me.Montantregle.Text, Len(Me.Montantregle.Text) - secret))
                End If
            Else
                entree = Me.Montantregle.Text
            End If
        End If
        ' A failed entry only changes the text colour, and the save buttons keep their previous
        ' state.
        If IsNumeric(entree) = False Then
            Me.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        Else
            Me.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            ' CheckState 1 is Checked. If either tpamo or tpcomp is ticked, the payment is
            ' measured against mtdu; otherwise it is measured against mttotal.
            If Me.tpamo.CheckState = 1 Or Me.tpcomp.CheckState = 1 Then
                ' Balances when the entry plus the converted difference between montanttotalregle
                ' and mtdu is within 0.009 of zero, which allows for rounding. Otherwise only
                ' partial payment (regpar) is enabled and both full-save buttons are disabled.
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
		vbcartevitale.majongpat()
	End Sub

	Public Sub affnoupatient()
		vbcartevitale.affnoupatient()
	End Sub

	Public Sub charger_sup_assure()
        ' Clears the four insured fields first so values from a previous patient do not remain
        ' when benec is 0 or no record is current.
        With Me

            .r(4).Text = ""
            .r(5).Text = ""
            .r(6).Text = ""
            .r(7).Text = ""

        End With
        If benec > 0 Then
            If Not dyna_patient.EOF And Not dyna_patient.BOF Then

                With Me
                    .r(4).Text = videsinull(dyna_patient.Fields("adresseassu"))

                    .r(5).Text = videsinull(dyna_patient.Fields("cpassu"))
                    .r(6).Text = videsinull(dyna_patient.Fields("villeassu"))
                    ' Only ticks the box matching situassu and never unticks the others. A value
                    ' outside 0 to 15 ticks none.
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

                    ' The note field is filled only for situation 2. For other situations it stays
                    ' cleared.
                    If zerosinull(dyna_patient.Fields("situassu")) = 2 Then

                        .r(7).Text = videsinull(dyna_patient.Fields("notesituassu"))

                    End If

                End With

            End If
        End If
	End Sub

	Public Function choix_imprimante() As Short
		Return modimp.choix_imprimante()
	End Function

	Public Function reinitparcours() As Integer
		Return mparcoursdesoins.reinitparcours()
	End Function

	Public Sub rechargelistemt()
		mparcoursdesoins.rechargelistemt()
	End Sub

	''' <summary>
	''' reInitValeurParcours forgets the situation chosen, so the list starts again from its first
	''' item.
	''' </summary>
	Public Function gereaffichageparcours(ByRef reinit As Integer, Optional ByVal reInitValeurParcours As Boolean = False) As Integer
		If reInitValeurParcours Then
			mparcoursdesoins.valactuelle = ""
			listmt.SelectedIndex = -1
		End If
		Return mparcoursdesoins.gereaffichageparcours(reinit)
	End Function

	Public Function geretopparcours() As Integer
		Return mparcoursdesoins.geretopparcours()
	End Function
End Class
