' Keeps the list of partial payments being entered for the current invoice on Formsoin, checks and
' appends each one, shows them in frmreg and enables or disables the payment inputs according to
' the remaining amount. reglementpartiel writes the shared ereglement record and keeps
' donfds.montanttotalregle and mag2035.qtepai2035 in step with it, while affregl only reads that
' record back. supprimerreglement and supprimeractes remove the paiements and actes rows of one
' invoice number. enregregfsetla rebuilds the paiements rows of a stored invoice from its unsigned
' stored groups, deleting the old rows before inserting new ones whose ids continue from the
' table's current maximum.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mreglement
	
	''' <summary>
	''' Set by reglementpartiel when a payment is recorded with tiers code 99: this field holds that
	''' payment's amount and the next field holds its currency letter.
	''' </summary>
	Public montantareporter As Double 'si montant < franchise
	Public monnaieareporter As String 'monnaie de montant < franchise
	''' <summary>
	''' One partial payment as captured from Formsoin by reglementpartiel.
	''' </summary>
	Structure enrpaiement
		Dim typetp As Integer
		Dim modereg As Integer
		Dim codbanq As String
		Dim montantpaye As Single ' montant du règlement (dans la devise du pays)
		Dim payeur As String
		Dim monnaie As String ' monnaie du règlement (E ou F)
		Dim hp As Short 'indique si la personne payeuse à ses droits (0 = non par défaut)
		Dim datenc As String 'spour obligation de mettre une date pour certains legacy (chèque ou bon de la poste)
	End Structure
	''' <summary>
	''' Payments live at pai(1) to pai(nbpai), and pai(0) is unused. Initialize must run before the
	''' first entry is written, because without it pai is Nothing.
	''' </summary>
	Structure reglements
		Dim nbpai As Short
		''' <summary>
		''' VBFixedArray(10) and ReDim pai(10) give bounds 0 to 10, one slot more than the cap of 9
		''' in reglementpartiel needs.
		''' </summary>
		<VBFixedArray(10)> Dim pai() As enrpaiement 'le plus grand numéro est 9
		Dim mttpamo As Single 'toujours en $
		Dim mttpcomp As Single
		Dim mttpcomp2 As Single
		Public Sub Initialize()
			ReDim pai(10)
		End Sub
	End Structure
	''' <summary>
	''' Written by reglementpartiel and read by affregl. Nothing in this module resets nbpai, so
	''' entries accumulate across calls.
	''' </summary>
	Public ereglement As reglements
	Public complementprestationnuit As Double
	Public anciencomplementprestationnuit As Double
	Public anciennedatecomplementprestationnuit As Date
	Public complementprestationferie As Double
	Public complementprestationurgence As Double
	Public complementprestationnuitsfi As Double '*****************sil assure en SFI
	Public complementprestationferiesfi As Double '**************** sil'assure en SFI
	
	''' <summary>
	''' Adds one line per recorded payment to frmreg.List1, separated by tabs: the payer label found
	''' through indextiers, the mode label read at position modereg, the amount with two decimals
	''' (12.5 shows as 12.50) and the bank code.
	''' </summary>
	Public Sub affregl()
		Dim i As Short
		
		If ereglement.nbpai > 0 Then
			For i = 1 To ereglement.nbpai
				frmreg.List1.Items.Add(Trim(VB6.GetItemString(Formsoin.Combotiers, indextiers(ereglement.pai(i).typetp))) & "  " & VB6.GetItemString(Formsoin.Comboreglement, ereglement.pai(i).modereg) & Chr(9) & "  " & VB6.Format(ereglement.pai(i).montantpaye, "#####0.00") & Chr(9) & Chr(9) & ereglement.pai(i).codbanq)
			Next 
		Else
			frmreg.List1.Items.Add("Aucun règlement enregistré")
		End If
	End Sub
	''' <summary>
	''' Searches Combotiers item by item for the entry whose ItemData equals code and returns its
	''' position, or -1 when none matches. This lookup is needed because typetp keeps ItemData, not
	''' a list position.
	''' </summary>
	Private Function indextiers(ByVal code As Integer) As Integer
		Dim j As Integer
		For j = 0 To Formsoin.Combotiers.Items.Count - 1
			If VB6.GetItemData(Formsoin.Combotiers, j) = code Then Return j
		Next
		Return -1
	End Function
	''' <summary>
	''' Checks the payment fields of Formsoin and appends them as the next entry of ereglement.
	''' Returns -1 after a message when the amount is not numeric, no mode or payer is chosen, or
	''' nine entries already exist. Returns 0 on success and also for a zero amount, which records
	''' nothing but still copies nbpai into mag2035.qtepai2035.
	''' </summary>
	Public Function reglementpartiel() As Integer
		
		If Not IsNumeric(Formsoin.Montantregle.Text) Then
			MsgBox("Montant réglé non numérique !")
			reglementpartiel = -1
			Exit Function
		End If
		If CDbl(Formsoin.Montantregle.Text) = 0 Then
			reglementpartiel = 0
			mag2035.qtepai2035 = ereglement.nbpai
			Exit Function
		End If
		If Formsoin.Comboreglement.SelectedIndex = -1 Then
			MsgBox("Choisissez un mode de règlement")
			reglementpartiel = -1
			Exit Function
		End If
		If Formsoin.Combotiers.SelectedIndex = -1 Then
			MsgBox("Choisissez le payeur ou tiers payant")
			reglementpartiel = -1
			Exit Function
		End If
		
		' The count is raised first and rolled back when it passes 9, so a refused tenth entry
		' leaves nbpai at 9.
		ereglement.nbpai = ereglement.nbpai + 1
		If ereglement.nbpai > 9 Then
			ereglement.nbpai = ereglement.nbpai - 1
			MsgBox("Plus de règlement partiel possible")
			reglementpartiel = -1
			Exit Function
		End If
		ereglement.pai(ereglement.nbpai).monnaie = "F"
		' devisepaiement 0 marks the entry with F, and any other value marks it with E.
		If declare32.devisepaiement = 0 Then
			ereglement.pai(ereglement.nbpai).monnaie = "F"
		Else
			ereglement.pai(ereglement.nbpai).monnaie = "E"
		End If
		If Formsoin.SScheckHP.Checked Then
			ereglement.pai(ereglement.nbpai).hp = 1
		Else
			ereglement.pai(ereglement.nbpai).hp = 0
		End If
		' When Text1 is empty, the payer name is built from t(2) and t(3) joined by a space and
		' cut to 50 characters.
		If Formsoin.Text1.Text = "" Then
			ereglement.pai(ereglement.nbpai).payeur = VB.Left(Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text), 50)
		Else
			ereglement.pai(ereglement.nbpai).payeur = Formsoin.Text1.Text
		End If
		' typetp stores the combo's ItemData, while modereg stores the selected position. affregl
		' finds typetp's list position by its ItemData and reads modereg as a position.
		ereglement.pai(ereglement.nbpai).typetp = VB6.GetItemData(Formsoin.Combotiers, Formsoin.Combotiers.SelectedIndex)
		ereglement.pai(ereglement.nbpai).modereg = Formsoin.Comboreglement.SelectedIndex
		' A chosen bank stores its list text, or, with CheckAg2035 checked, the mag2035.codbqe
		' entry at the same index. With no selection, the typed combo text is kept instead. The
		' date is copied only when datenc is visible and holds a valid date.
		If Formsoin.Combobanque.SelectedIndex > -1 Then
			ereglement.pai(ereglement.nbpai).codbanq = VB6.GetItemString(Formsoin.Combobanque, Formsoin.Combobanque.SelectedIndex)
			If Formsoin.CheckAg2035.CheckState = System.Windows.Forms.CheckState.Checked Then
				ereglement.pai(ereglement.nbpai).codbanq = mag2035.codbqe(Formsoin.Combobanque.SelectedIndex)
			End If
			If IsDate(Formsoin.datenc.Text) And Formsoin.datenc.Visible = True Then ereglement.pai(ereglement.nbpai).datenc = Formsoin.datenc.Text
		Else
			ereglement.pai(ereglement.nbpai).codbanq = Formsoin.Combobanque.Text
			If IsDate(Formsoin.datenc.Text) And Formsoin.datenc.Visible = True Then ereglement.pai(ereglement.nbpai).datenc = Formsoin.datenc.Text
		End If
		' montantpaye stays in the payment currency, while the running total grows by the amount
		' converted to the tariff currency. The amount box is then refilled with what is still
		' owed, converted back, so the next entry is prefilled. If both conversions leave values
		' unchanged, mtpaye 50 with entries of 20 and 20 leaves 10.00 in the box.
		ereglement.pai(ereglement.nbpai).montantpaye = CDbl(Formsoin.Montantregle.Text)
		donfds.montanttotalregle = donfds.montanttotalregle + mpaiements.conversiondevisetarif(CDbl(Formsoin.Montantregle.Text))
		Formsoin.Montantregle.Text = VB6.Format(mpaiements.conversiondevisepaiement(CDbl(Formsoin.mtpaye.Text) - donfds.montanttotalregle), "#######0.00")
		reglementpartiel = 0
		mag2035.qtepai2035 = ereglement.nbpai
		' A payment with tiers code 99 stays in ereglement and in the running total, but its
		' amount and currency are copied to the carry-over fields and it is not counted in
		' qtepai2035.
		If ereglement.pai(ereglement.nbpai).typetp = 99 Then 'on reporte la somme inf à la franchise
			montantareporter = ereglement.pai(ereglement.nbpai).montantpaye
			monnaieareporter = ereglement.pai(ereglement.nbpai).monnaie
			mag2035.qtepai2035 = mag2035.qtepai2035 - 1
		End If
	End Function
	''' <summary>
	''' Disables the payer, mode, bank and HP inputs only when the amount box reads exactly 0,00.
	''' Other spellings such as 0 or 0.00 leave them enabled.
	''' </summary>
	Public Sub voirgrise()
		
		If Formsoin.Montantregle.Text = "0,00" Then
			Formsoin.Text1.Enabled = False
			Formsoin.Combotiers.Enabled = False
			Formsoin.Comboreglement.Enabled = False
			Formsoin.Combobanque.Enabled = False
			Formsoin.SScheckHP.Enabled = False
		Else
			Formsoin.Text1.Enabled = True
			Formsoin.Combotiers.Enabled = True
			Formsoin.Comboreglement.Enabled = True
			Formsoin.Combobanque.Enabled = True
			Formsoin.SScheckHP.Enabled = True
		End If
	End Sub
	''' <summary>
	''' Opens every paiements row with the given nofse as a dynaset and deletes the rows one by one,
	''' treating EOF and BOF both true as an empty result. Always returns 0.
	''' </summary>
	Public Function supprimerreglement(ByRef db As DAO.Database, ByVal nofse As Integer) As Object
		'supprime le réglement de la facture supprimée par modification
		Dim sql As String
		Dim rs As DAO.Recordset
		Log("Suppression reglements identifiant : " & Trim(Str(nofse)))
		sql = "select * from paiements where nofse=" & Trim(Str(nofse)) & ";"
		rs = db.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset) 'ok
		If rs.EOF And rs.BOF Then
		Else
			Do While Not rs.EOF
				rs.Delete()
				rs.MoveNext()
			Loop 
		End If
		rs.Close()
		'UPGRADE_NOTE: L'objet rs ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rs = Nothing
		supprimerreglement = 0
	End Function
	''' <summary>
	''' Uses the same deletion pattern as supprimerreglement on the actes table. Always returns 0.
	''' </summary>
	Public Function supprimeractes(ByRef db As DAO.Database, ByVal nofse As Integer) As Object
		Dim sql As String
		Dim rs As DAO.Recordset
		
		Log("Suppression actes identifiant : " & Trim(Str(nofse)))
		sql = "select * from actes where nofse=" & Trim(Str(nofse)) & ";"
		rs = db.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset) 'ok
		If rs.EOF And rs.BOF Then
		Else
			Do While Not rs.EOF
				rs.Delete()
				rs.MoveNext()
			Loop 
		End If
		rs.Close()
		'UPGRADE_NOTE: L'objet rs ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rs = Nothing
		supprimeractes = 0
	End Function
	''' <summary>
	''' Rewrites the paiements rows of one stored invoice from its unsigned stockage_FSE groups.
	''' </summary>
	Public Sub enregregfsetla(ByVal nofact As Integer)
		Dim groupe As New GroupeSV
		Dim montanttranche(202) As String
		Dim libtranche As String
		Dim montantcmu As Double
		Dim ireglement As String
		Dim rs, rs2, rsdes As DAO.Recordset
		Dim identcounter As Object
		ireglement = ""
		montantcmu = 0
		libtranche = ""
		' Numbers below 1000000 are taken as SDES_CODE. Larger ones are looked up as
		' SDES_NO_FACT_TLA and replaced by the matching sdes_code, which every later query uses.
		' For example, 1234567 found with sdes_code 42 continues as 42.
		If nofact < 1000000 Then
			rsdes = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & nofact & "")
		Else
			rsdes = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA = " & nofact & "")
			If Not rsdes.EOF And Not rsdes.EOF Then
				nofact = rsdes.Fields("sdes_code").Value
			End If
		End If
		If Not rsdes.EOF Then
		End If
		' Rows are read in sfse_code order, and the 1910 branch depends on libtranche and
		' montantcmu having already been set by earlier 1410 and 1610 rows.
		rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & nofact & " and SFSE_SIGNEE = false order by sfse_code")
		If Not rs.EOF Then
			rs.MoveFirst()
			Do While Not rs.EOF
				' Each row's block is parsed by GroupeSV, and TypeDeGroupe selects the handling;
				' group types other than 1410, 1610 and 1910 are skipped.
				groupe.Buffer = rs.Fields("SFSE_SSVBLOC").Value
				Select Case groupe.TypeDeGroupe
					' A libtranche of 1 later selects the single patient-paid row and the
					' no-third-party text.
					Case 1410
						libtranche = groupe.item(0)
					Case 1610
						' When the montanttranche slot for item(0) is empty and
						' estforfaitdentaireCMU accepts item(3), item(5) is added to montantcmu.
						' montantcmu is then subtracted from every total and patient share written
						' below.
						If montanttranche(Val(groupe.item(0))) <> "" Then
						Else
							If donfds.estforfaitdentaireCMU(groupe.item(3)) Then
								montantcmu = montantcmu + Mmain.MontantSSV2Double(groupe.item(5))
							Else
							End If
						End If
					Case 1910
						' Builds a text summary of the total and the shares, each reduced by
						' montantcmu.
						ireglement = ireglement & vbCrLf & "TOTAL : " & VB6.Format(Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu, "#0.00") & "€ "
						If libtranche <> "1" Then
							ireglement = ireglement & "  AMO : " & VB6.Format(Mmain.MontantSSV2Double(groupe.item(2)), "#0.00") & "€ "
							If Mmain.MontantSSV2Double(groupe.item(5)) > 0 Then
								ireglement = ireglement & "  COMP : " & VB6.Format(Mmain.MontantSSV2Double(groupe.item(5)), "#0.00") & "€ "
								ireglement = ireglement & "  ASSURE : " & VB6.Format(Mmain.MontantSSV2Double(groupe.item(3)) - Mmain.MontantSSV2Double(groupe.item(5)) - montantcmu, "#0.00") & "€ "
							Else
								ireglement = ireglement & "  ASSURE : " & VB6.Format(Mmain.MontantSSV2Double(groupe.item(3)) - montantcmu, "#0.00") & "€ "
							End If
						Else
							ireglement = ireglement & " -  PAS DE TIERS PAYANT"
						End If
						ireglement = ireglement & vbCrLf
						' Existing rows for the invoice are deleted before the new ones are added,
						' so running this again for the same invoice replaces its payments rather
						' than duplicating them.
						rs2 = bdd.OpenRecordset("select * from paiements where nofse = " & nofact & "")
						If rs2.EOF And rs2.BOF Then
						Else
							Do While Not rs2.EOF
								rs2.Delete()
								rs2.MoveNext()
							Loop 
						End If
						rs2.Close()
						'UPGRADE_NOTE: L'objet rs2 ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						rs2 = Nothing
						' The MAX aggregate returns one row even on an empty table. Each insert
						' below increments identcounter first, so new ids continue after the
						' current maximum.
						sqlstr = "select max (identpaiement) as [maxpai] from paiements"
						rs2 = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
						If rs2.EOF And rs2.BOF Then
							MsgBox("Enregistrement des paiements impossible ")
							Exit Sub
						Else
							identcounter = zerosinull((rs2.Fields("maxpai")))
						End If
						rs2.Close()
						'UPGRADE_NOTE: L'objet rs2 ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						rs2 = Nothing
						rs2 = bdd.OpenRecordset("select * from paiements where nofse = " & nofact & "", DAO.RecordsetTypeEnum.dbOpenDynaset) 'ok
						' With no third party, a single row records the whole total less
						' montantcmu as both due and paid.
						If libtranche = "1" Then
							identcounter = identcounter + 1
							rs2.AddNew()
							rs2.Fields("nofse").Value = nofact
							rs2.Fields("montantpaye").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
							rs2.Fields("montantdu").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
							rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
							rs2.Fields("novisite").Value = nofact
							rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
							rs2.Fields("hp").Value = "1"
							rs2.Fields("identps").Value = vbcartecps.identtableprat
							rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
							rs2.Fields("devise").Value = "E"
							rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
							rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
							rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
							rs2.Fields("remisenbanque").Value = ""
							rs2.Fields("banquepayeur").Value = ""
							rs2.Fields("modereglement").Value = "0"
							rs2.Fields("typetierspayant").Value = ""
							rs2.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
							rs2.Fields("identpaiement").Value = identcounter
							rs2.Update(1, False)
						Else
							' With a complementary share (item(5) above 0), a paid patient row for
							' item(3) minus item(5) minus montantcmu is written only when that
							' amount is positive. An unpaid CPAM row due item(2) and an unpaid
							' COMP row due item(5) follow. With item(1) 100, item(2) 60, item(3)
							' 40, item(5) 30 and montantcmu 0, this gives patient 10 paid, CPAM 60
							' due and COMP 30 due, each with total 100.
							If Mmain.MontantSSV2Double(groupe.item(5)) > 0 Then
								If Mmain.MontantSSV2Double(groupe.item(3)) - Mmain.MontantSSV2Double(groupe.item(5)) - montantcmu > 0 Then
									identcounter = identcounter + 1
									rs2.AddNew()
									rs2.Fields("nofse").Value = nofact
									rs2.Fields("montantpaye").Value = Mmain.MontantSSV2Double(groupe.item(3)) - Mmain.MontantSSV2Double(groupe.item(5)) - montantcmu
									rs2.Fields("montantdu").Value = 0
									rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
									rs2.Fields("novisite").Value = nofact
									rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
									rs2.Fields("hp").Value = "1"
									rs2.Fields("identps").Value = vbcartecps.identtableprat
									rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
									rs2.Fields("devise").Value = "E"
									rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("remisenbanque").Value = ""
									rs2.Fields("banquepayeur").Value = ""
									rs2.Fields("modereglement").Value = "0"
									rs2.Fields("typetierspayant").Value = ""
									rs2.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
									rs2.Fields("identpaiement").Value = identcounter
									rs2.Update(1, False)
								End If
								' The CPAM and COMP rows are written whether or not the patient
								' row was.
								identcounter = identcounter + 1
								rs2.AddNew()
								rs2.Fields("nofse").Value = nofact
								rs2.Fields("montantpaye").Value = 0
								rs2.Fields("montantdu").Value = Mmain.MontantSSV2Double(groupe.item(2))
								rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
								rs2.Fields("novisite").Value = nofact
								rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
								rs2.Fields("hp").Value = "1"
								rs2.Fields("identps").Value = vbcartecps.identtableprat
								rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
								rs2.Fields("devise").Value = "E"
								rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("remisenbanque").Value = ""
								rs2.Fields("banquepayeur").Value = ""
								rs2.Fields("modereglement").Value = "0"
								rs2.Fields("typetierspayant").Value = "CPAM"
								rs2.Fields("payeur").Value = "CPAM"
								rs2.Fields("identpaiement").Value = identcounter
								rs2.Update(1, False)
								identcounter = identcounter + 1
								rs2.AddNew()
								rs2.Fields("nofse").Value = nofact
								rs2.Fields("montantpaye").Value = 0
								rs2.Fields("montantdu").Value = Mmain.MontantSSV2Double(groupe.item(5))
								rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
								rs2.Fields("novisite").Value = nofact
								rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
								rs2.Fields("hp").Value = "1"
								rs2.Fields("identps").Value = vbcartecps.identtableprat
								rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
								rs2.Fields("devise").Value = "E"
								rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("remisenbanque").Value = ""
								rs2.Fields("banquepayeur").Value = ""
								rs2.Fields("modereglement").Value = "0"
								rs2.Fields("typetierspayant").Value = "COMP"
								rs2.Fields("payeur").Value = "COMP"
								rs2.Fields("identpaiement").Value = identcounter
								rs2.Update(1, False)
							Else
								' Without a complementary share, the patient row covers item(3)
								' less montantcmu when that amount is positive, followed by the
								' unpaid CPAM row due item(2).
								If Mmain.MontantSSV2Double(groupe.item(3)) - montantcmu > 0 Then
									identcounter = identcounter + 1
									rs2.AddNew()
									rs2.Fields("nofse").Value = nofact
									rs2.Fields("montantpaye").Value = Mmain.MontantSSV2Double(groupe.item(3)) - montantcmu
									rs2.Fields("montantdu").Value = 0
									rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
									rs2.Fields("novisite").Value = nofact
									rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
									rs2.Fields("hp").Value = "1"
									rs2.Fields("identps").Value = vbcartecps.identtableprat
									rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
									rs2.Fields("devise").Value = "E"
									rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
									rs2.Fields("remisenbanque").Value = ""
									rs2.Fields("banquepayeur").Value = ""
									rs2.Fields("modereglement").Value = "0"
									rs2.Fields("typetierspayant").Value = ""
									rs2.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
									rs2.Fields("identpaiement").Value = identcounter
									rs2.Update(1, False)
								End If
								identcounter = identcounter + 1
								rs2.AddNew()
								rs2.Fields("nofse").Value = nofact
								rs2.Fields("montantpaye").Value = 0
								rs2.Fields("montantdu").Value = Mmain.MontantSSV2Double(groupe.item(2))
								rs2.Fields("montanttotal").Value = Mmain.MontantSSV2Double(groupe.item(1)) - montantcmu
								rs2.Fields("novisite").Value = nofact
								rs2.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) & " " & Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
								rs2.Fields("hp").Value = "1"
								rs2.Fields("identps").Value = vbcartecps.identtableprat
								rs2.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
								rs2.Fields("devise").Value = "E"
								rs2.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
								rs2.Fields("remisenbanque").Value = ""
								rs2.Fields("banquepayeur").Value = ""
								rs2.Fields("modereglement").Value = "0"
								rs2.Fields("typetierspayant").Value = "CPAM"
								rs2.Fields("payeur").Value = "CPAM"
								rs2.Fields("identpaiement").Value = identcounter
								rs2.Update(1, False)
							End If
						End If
						' rs2 is closed after each 1910 group, and the next such group reopens it.
						rs2.Close()
						'UPGRADE_NOTE: L'objet rs2 ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
						rs2 = Nothing
				End Select
				rs.MoveNext()
			Loop 
		Else
		End If
		' The stored-group and invoice recordsets are closed only here, after the loop over all
		' stored groups.
		rs.Close()
		'UPGRADE_NOTE: L'objet rs ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rs = Nothing
		rsdes.Close()
		'UPGRADE_NOTE: L'objet rsdes ne peut pas être supprimé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rsdes = Nothing
	End Sub
End Module
