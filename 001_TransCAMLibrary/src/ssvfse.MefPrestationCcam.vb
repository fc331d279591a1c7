' Builds the records of types 1610, 1620, 1630 and 1710 and appends them to the shared fsessv
' array, one record per call. Each function gets a new slot index from ajouteindfsessv into
' indfsessv, bumps its own group counter, sizes Fields, sets Type, and fills the fields as
' strings. The values come from shared module state (noprest, saisiefse(indfse1), and the
' prestation that indfse2 or deplafse2 picks in facfse.prest), so the caller must set these before
' each call. Amounts are written in hundredths as whole numbers. mef_1610CCAM also writes back
' into facfse.prest and clears wforfaitdentaire.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Module ssvfse
	
	''' <summary>
	''' Fills a type 1610 record for the prestation at saisiefse(indfse1).prestfac(indfse2). The
	''' amount, coefficient, count and quantity come either from the Z1+Z2 totals or from the
	''' prestation itself. Some facfse.prest fields (denombrement, prixunitaire) are changed along
	''' the way, so later readers see the new values.
	''' </summary>
	Public Function mef_1610CCAM() As Object
		' ajouteindfsessv returns the index of the new record; every write below goes to
		' fsessv(indfsessv).
		indfsessv = ajouteindfsessv(indfsessv)
		nbgroup1610 = nbgroup1610 + 1
		
		' Sixteen slots, 0 to 15, which matches FieldsCount.
		ReDim fsessv(indfsessv).Fields(15)
		fsessv(indfsessv).FieldsCount = 16
		fsessv(indfsessv).Type = 1610
		fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
		'n° de prestation
		fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
		'date et heure de prestation
		fsessv(indfsessv).Fields(2) = saisiefse(indfse1).lieuexec
		'Lieu d'execution
		fsessv(indfsessv).Fields(3) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM)
		'code acte detaille+code extension
		fsessv(indfsessv).Fields(4) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).complementp)
		'complement CCAM
		
		
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then 
			'montant total SMG Z1+Z2
			fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ1Z2 * 100, "######0")
			'coef Z1 + Z2
			fsessv(indfsessv).Fields(7) = VB6.Format(wcoefz1z2 * 100, "####00")
			'denombrement
			fsessv(indfsessv).Fields(9) = VB6.Format(wdenombrement, "00")
			' In the Z1+Z2 case the quantity is always "01", and the amount and coefficient come
			' from wmontZ1Z2 and wcoefz1z2, not from the prestation.
			fsessv(indfsessv).Fields(8) = "01"
		Else
			'montant de prestation
			If wforfaitdentaire = 0 Then 
				'pas de forfait dentaire
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True Then 
					' forfaitat is taken off before the shift to hundredths. For example, SMGRMT
					' 25.5 with forfaitat 0 gives "2550".
					fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT - forfaitat) * 100, "######0")
				Else
					fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye - forfaitat) * 100, "######0")
				End If
			Else
				'forfait dentaire
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = True Then 
					'prestation CCAM
					fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
				Else
					'prestation non CCAM
					If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True Then 
						MsgBox("pas de forfait dentaire en SMG ???")
						' Both rsmg branches write the same value: montantpaye plus the dental
						' flat amount, in hundredths.
						fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
					Else
						fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
					End If
				End If
				' The dental flat amount is cleared once it has been added, so only one record
				' receives it.
				wforfaitdentaire = 0
			End If
			'coefficient (coefficient * diviseur)
			fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) * 100, "####00")
			'denombrement
			If typps = "B" Or situcps(situec).Fields(13) = "37" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = wdenombrement
			' A unit price is worked out only when none is set, the qualifier is not "N" and the
			' act is not CCAM.
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep <> "N" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = False Then 
				' For example, montantpaye 30, arrondi1 ratio 2 and quantite 1 give a unit price
				' of 15. The value is stored on the prestation, so it is written into Fields(10)
				' below.
				facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye / arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
			End If
			' A count of 0 becomes 1, so Fields(9) is never "00" in this branch.
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 0 Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 1
			fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement, "00")
			fsessv(indfsessv).Fields(8) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite, "00")
		End If
		'qualificateur de depense
		fsessv(indfsessv).Fields(6) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep)
		'prix unitaire
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "HN" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
		' This runs after the "HN" rule and overrides it. A forced value with a base equal to the
		' amount paid, no AMO modifiers and no association uses the base as the unit price.
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).donneeforcee(2) = True And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(1) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(2) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(3) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(4) = "" AndAlso facfse.prest(saisiefse(indfse1).prestfac(indfse2)).associationCCAM = "" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
		fsessv(indfsessv).Fields(10) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
		'base de remboursement
		fsessv(indfsessv).Fields(11) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
		'taux de remboursement
		fsessv(indfsessv).Fields(12) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb, "##0")
		'motant dense de l'AMO+DRE
		fsessv(indfsessv).Fields(13) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo * 100, "######0")
		
		' This must come after Fields(6), (11) and (12) are filled. It blanks the qualifier, the
		' base and the rate to "N", "0" and "0" for this case.
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).remboursementexceptionnelCCAM = "N" Then 
			fsessv(indfsessv).Fields(6) = "N"
			fsessv(indfsessv).Fields(11) = "0"
			fsessv(indfsessv).Fields(12) = "0"
		End If
		
		
		'montant dense de la dre ou du complementaire
		If utilisationSTS And dernieremiseenforme = False And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC = 0 Then
			' The complementary amount is written only with tpcomp "O", DRE or DRE without FSE.
			' Otherwise the field is empty.
			If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse Then 
				' With only "#" placeholders, VB6 Format gives an empty string for 0. So in STS
				' mode with no AMC forcing, a zero amount is blank instead of "0".
				fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "#######")
			Else
				fsessv(indfsessv).Fields(14) = ""
			End If
		Else
			If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse Then 
				' The "0" placeholder keeps a zero amount as "0" outside that STS case.
				fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0")
			Else
				fsessv(indfsessv).Fields(14) = ""
			End If
		End If

		If facfse.ident.tpamo = "O" And (facfse.ident.en_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS) Then
		End If

		'MTM interdit pour le patient
		fsessv(indfsessv).Fields(15) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")
		
		' The result is always 1 as a Short, returned as Object.
		Return 1S
	End Function
	''' <summary>
	''' Fills a type 1620 record from the prestation picked by deplafse2, not indfse2. It shares the
	''' nbgroup16201630 counter with mef_1630.
	''' </summary>
	Public Function mef_1620() As Object
		indfsessv = ajouteindfsessv(indfsessv)
		nbgroup16201630 = nbgroup16201630 + 1
		
		ReDim fsessv(indfsessv).Fields(11)
		fsessv(indfsessv).FieldsCount = 12
		fsessv(indfsessv).Type = 1620
		fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
		'n° de prestation
		fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
		'date et heure de prestation
		fsessv(indfsessv).Fields(2) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed
		'code prestation
		fsessv(indfsessv).Fields(3) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).montantpaye * 100, "######0")
		'unites consommees
		fsessv(indfsessv).Fields(4) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).quantite, "#0")
		'prix unitaire
		fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).prixunitaire * 100, "######0")
		'base de remboursement
		fsessv(indfsessv).Fields(6) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).baseremb * 100, "######0")
		'taux de remboursement
		fsessv(indfsessv).Fields(7) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).tauxremb, "##0")
		'montant remboursable par regime de base
		fsessv(indfsessv).Fields(8) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).rembamo * 100, "######0")
		'montant remboursable par le complementaire
		If utilisationSTS And dernieremiseenforme = False Then 
			If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse Then 
				' Same blank-on-zero rule as in mef_1610CCAM, but nbforcageAMC is not checked
				' here.
				fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "#######")
			Else
				fsessv(indfsessv).Fields(9) = ""
			End If
		Else
			If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse Then 
				fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "######0")
			Else
				fsessv(indfsessv).Fields(9) = ""
			End If
		End If
		'qualificateur de depense
		fsessv(indfsessv).Fields(10) = Trim(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).qualifdep)
		'MTM interdit pour le patient
		fsessv(indfsessv).Fields(11) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).mtm * 100, "#######")

		Return 1S
	End Function
	''' <summary>
	''' Fills a type 1630 record. Totals are the per-unit values in params times params.quantite.
	''' For example, quantite 3 and prixunitaire 2.5 give Fields(4) = "750". The code and price come
	''' from the prestation picked by deplafse2.
	''' </summary>
	Public Function mef_1630(ByVal params As appel_1630) As Object
		indfsessv = ajouteindfsessv(indfsessv)
		nbgroup16201630 = nbgroup16201630 + 1
		
		ReDim fsessv(indfsessv).Fields(11)
		fsessv(indfsessv).FieldsCount = 12
		fsessv(indfsessv).Type = 1630
		fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
		'n° de prestation
		fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
		'date et heure de prestation
		fsessv(indfsessv).Fields(2) = Trim(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed)
		'code prestation
		fsessv(indfsessv).Fields(3) = VB6.Format(params.quantite, "##0")
		'montant total
		fsessv(indfsessv).Fields(4) = VB6.Format(params.quantite * facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).prixunitaire * 100, "######0")
		'prix unitaire
		fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).prixunitaire * 100, "######0")
		'base de remboursement
		fsessv(indfsessv).Fields(6) = VB6.Format(params.baseRembUnitaire * params.quantite * 100, "######0")
		'taux de remboursement
		fsessv(indfsessv).Fields(7) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).tauxremb, "##0")
		'montant remboursable par regime de base
		fsessv(indfsessv).Fields(8) = VB6.Format(params.rembamoUnitaire * params.quantite * 100, "######0")
		'montant remboursable par le complementaire
		If facfse.ident.tpcomp = "O" Then
			' With tpcomp "O", a zero complementary amount is written as "0".
			fsessv(indfsessv).Fields(9) = VB6.Format(params.rembcompUnitaire * params.quantite * 100, "######0")
		Else
			' Without tpcomp "O", a zero amount comes out empty because the format has only "#"
			' placeholders. Field 11 below follows the same rule.
			fsessv(indfsessv).Fields(9) = VB6.Format(params.rembcompUnitaire * params.quantite * 100, "#######")
		End If
		'qualificateur de depense
		fsessv(indfsessv).Fields(10) = Trim(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).qualifdep)
		'MTM interdit pour le patient
		fsessv(indfsessv).Fields(11) = VB6.Format(params.mtmUnitaire * params.quantite * 100, "#######")

		Return 1S
	End Function
	''' <summary>
	''' Adds a type 1710 record that holds a linked prestation number, padded to eight digits. For
	''' example, 123 becomes "00000123".
	''' </summary>
	Public Function mef_1710(ByRef prestadetail As Object) As Object
		' A blank prestadetail adds no record and changes no counter, yet still returns 1.
		If Trim(prestadetail) = "" Then Return 1S
		
		indfsessv = ajouteindfsessv(indfsessv)
		' nb17101720 counts the 1710 records, and its name suggests it is shared with type 1720.
		nb17101720 = nb17101720 + 1
		
		ReDim fsessv(indfsessv).Fields(2)
		fsessv(indfsessv).FieldsCount = 2
		fsessv(indfsessv).Type = 1710
		fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
		'n° de prestation
		fsessv(indfsessv).Fields(1) = VB6.Format(prestadetail, "00000000")
		'n° de prestation (prestation d'hotellerie ou prestation exclue)
		Return 1S
	End Function
End Module
