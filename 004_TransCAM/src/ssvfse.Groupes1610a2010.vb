' Builds the per-act records of an electronic care sheet in memory, one fixed-width array of text
' fields per record, for the 1610, 2000 and 2010 record types. Each builder reads the current
' billed act through the shared indices indfse1 with indfse2 or deplafse2, asks ajouteindfsessv
' for the next slot in the shared fsessv array, and fills that slot. Every record starts with
' noprest formatted on four digits, which ties the 2000 and 2010 forcing records to the act
' carried by the 1610 record. mef_1610CCAM also reads and clears module-level working values such
' as wforfaitdentaire, and it writes derived unit prices back into the act, so call order matters.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse
	'
	' *************************************************************************************************************************
	' *                   logiciel de facturation                                                                              *
	' *                       module feuille de soins electronique                                                              *
	' *************************************************************************************************************************
	' mise a jour le 21/03/2007
	
	' mise en forme des donnees en vue de la creation d'un fichier fse avec des cles avec valeurs
	
	' declaration des variables de portee generale utilisees dans ce module
	
	' code erreur => -1   fin  normale   0 si pas d'erreur retour automatique
	
	
	' *************    suite saisie fse sous version

	
	
	
	Public Function mef_1610CCAM() As Object
		
		' ajouteindfsessv returns the slot for the new record, and each builder here stores it
		' back into indfsessv before filling fsessv, so the array index and the shared counter
		' move together.
		indfsessv = ajouteindfsessv(indfsessv)
		
		
		' Counts the 1610 records produced; the increment happens before the fields are written.
		nbgroup1610 = nbgroup1610 + 1
		
		' Fields(15) gives sixteen entries, 0 to 15, and FieldsCount must match that size.
		ReDim fsessv(indfsessv).Fields(15)
		fsessv(indfsessv).FieldsCount = 16
		
		fsessv(indfsessv).Type = 1610
		' no Prestation
		fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
		' date soins
		fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn") '  modif npl675 16/3/2016 heure Hhmmss pour NS 16/03/25
		' lieu execution
		fsessv(indfsessv).Fields(2) = CStr(saisiefse(indfse1).lieuexec)
		' The act formatted throughout is facfse.prest(saisiefse(indfse1).prestfac(indfse2)), so
		' the caller must set indfse1 and indfse2 before the call.
		fsessv(indfsessv).Fields(3) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM)
		fsessv(indfsessv).Fields(4) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).complementp)
		
		' When a Z act has coefficient 1 or 2 and wdenombrement is not zero, the amount and
		' coefficient come from wmontZ1Z2 and wcoefz1z2, and the quantity is fixed at "01".
		' Amounts are written as whole hundredths: 23.5 gives "2350". The "####00" mask keeps at
		' least two digits, so a coefficient of 0.5 gives "50".
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
			' cas specifique ZO supplément au DO Z1 ou Z2
			' montant total
			fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ1Z2 * 100, "######0")
			' coefficient
			fsessv(indfsessv).Fields(7) = VB6.Format(wcoefz1z2 * 100, "####00")
			
			fsessv(indfsessv).Fields(9) = VB6.Format(wdenombrement, "00")
			fsessv(indfsessv).Fields(8) = "01"
		Else
			
			' Without a dental flat fee, an SMG act sends SMGRMT and any other act sends
			' montantpaye.
			If wforfaitdentaire = 0 Then ' si pas de forfait dentaire
				' montant total
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
					' pas de forfait dentaire en SMG
					fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT * 100, "######0")
				Else
					fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
				End If
			Else ' si un forfait dentaire (on ajoute le forfait dentaire au prix de la prestation)
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
					fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
				ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
					' pas de forfait dentaire en SMG
					MsgBox("pas de forfait dentaire en SMG ???")
					fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
				Else
					fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
				End If
				' Clearing the flat fee means it is added to the first line that reaches this
				' branch and to no later one.
				wforfaitdentaire = 0
				
			End If
			' coefficient
			fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) * 100, "####00")
			
			' For card type "B", or situation field 13 equal to "37", the count is taken from
			' wdenombrement.
			If vbcartecps.typps = "B" Or vbcartecps.situcps(vbcartecps.situec).Fields(13) = "37" Then
				facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = wdenombrement
			End If
			' A missing unit price on a non-CCAM act is derived and stored back into the act. For
			' example, paid 30 with coefficient 2, divisor 1 and quantity 1 gives 30 / 2 / 1 = 15.
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep <> "N" And Not facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
				facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye / arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
			End If
			' A zero count is stored as 1, so field 9 then reads "01".
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 0 Then
				facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 1
			End If
			fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement, "00")
			
			' Quantity goes in field 8 and the count in field 9, both on two digits.
			fsessv(indfsessv).Fields(8) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite, "00")
		End If
		' qualifiant depense
		fsessv(indfsessv).Fields(6) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep)
		
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "HN" Then
			facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
		End If
		
		' When datum 2 is forced, the base equals the paid amount and all four AMO modifiers are
		' empty, the unit price becomes the base, but only if the act has no CCAM association.
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).donneeforcee(2) = True And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(1) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(2) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(3) = "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(4) = "" Then
			' associations avec actes non remboursables 2016
			' sauf Z possible(verifié par  le ccam)
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).associationCCAM = "" Then
				facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
			End If
		End If
		' montant unitaire
		fsessv(indfsessv).Fields(10) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
		
		' base de remboursement
		fsessv(indfsessv).Fields(11) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
		' taux
		fsessv(indfsessv).Fields(12) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb, "##0")
		' montant rembourse
		fsessv(indfsessv).Fields(13) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo * 100, "######0")
		
		' This step runs after fields 6, 11 and 12 are set and overwrites them with "N", "0" and
		' "0".
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).remboursementexceptionnelCCAM = "N" Then
			' pas de remboursement exceptionnel
			fsessv(indfsessv).Fields(6) = "N"
			fsessv(indfsessv).Fields(11) = "0"
			fsessv(indfsessv).Fields(12) = "0"
		End If
		' Field 14 is filled only when tpcomp is "O" or one of the DRE or dressfse boxes is
		' checked. In the STS pass before the last formatting, with no AMC forcing, the "#######"
		' mask turns a zero amount into an empty field. Otherwise "######0" writes "0".
		If utilisationSTS And Not dernieremiseenforme And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC = 0 Then
			If facfse.ident.tpcomp = "O" Or (Formsoin.DRE.CheckState = CheckState.Checked) Or (Formsoin.dressfse.CheckState = CheckState.Checked) Then
				fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "#######")
			Else
				fsessv(indfsessv).Fields(14) = ""
			End If
		Else ' si derniere mise en forme ---  actes facturees
			If facfse.ident.tpcomp = "O" Or (Formsoin.DRE.CheckState = CheckState.Checked) Or (Formsoin.dressfse.CheckState = CheckState.Checked) Then
				fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0")
			Else
				fsessv(indfsessv).Fields(14) = ""
			End If
		End If
		
		If facfse.ident.tpamo = "O" And (Formsoin.CMU.CheckState = CheckState.Checked Or vbcartevitale.VITALE.benef(vbcartevitale.benec).Fields(vbcartevitale.VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or vbcartevitale.VITALE.benef(vbcartevitale.benec).Fields(vbcartevitale.VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS) Then
		End If
		' With the "#######" mask, an mtm of zero leaves field 15 empty.
		fsessv(indfsessv).Fields(15) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")
		
		' The result is the value 1 as a Short, returned as Object.
		mef_1610CCAM = CShort(1)
		
	End Function
	
	''' <summary>
	''' Writes the type-2000 forcing records of the current act. CCAM and non-CCAM acts take their
	''' forcing codes from different lists.
	''' </summary>
	Public Function mef_2000() As Object
		
		Dim boucleforce As Short
		
		If (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM) Then
			
			' For a CCAM act, 2000 records appear only when datum 2 or datum 4 is forced.
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).donneeforcee(2) Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).donneeforcee(4) Then '  AMO et à charge
				' forcages AMO du bloc AMO en ccam
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO = 0 Then
					
					' With no AMO forcing listed, a single record carrying code "5" is written.
					indfsessv = ajouteindfsessv(indfsessv)
					
					ReDim fsessv(indfsessv).Fields(1)
					fsessv(indfsessv).FieldsCount = 2
					
					fsessv(indfsessv).Type = 2000
					
					fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
					
					fsessv(indfsessv).Fields(1) = "5" ' code oui
				Else
					' One record is written per AMO forcing. Field 1 is first set to "5", then
					' replaced by forcageAMO(boucleforce), so the forcing code is what remains.
					For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO
						
						indfsessv = ajouteindfsessv(indfsessv)
						
						ReDim fsessv(indfsessv).Fields(1)
						fsessv(indfsessv).FieldsCount = 2
						
						fsessv(indfsessv).Type = 2000
						
						fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
						
						fsessv(indfsessv).Fields(1) = "5" ' code oui
						
						fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMO(boucleforce)
					Next 
				End If
			End If
		Else '-----------------------------------------------------   HORS CCAM
			
			' A non-CCAM act gets at most one 2000 record, and only when it has at least one NGAP
			' forcing.
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageacteNGAP > 0 Then
				' autres forcages  que A ou AR
				
				indfsessv = ajouteindfsessv(indfsessv)
				
				ReDim fsessv(indfsessv).Fields(1)
				fsessv(indfsessv).FieldsCount = 2
				
				fsessv(indfsessv).Type = 2000
				fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
				' Each pass writes to the same Fields(1), so the record keeps forcageacteNGAP(n),
				' the last code.
				For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageacteNGAP
					
					fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageacteNGAP(boucleforce)
				Next 
			End If
		End If
		' The result is 1 as a Short.
		mef_2000 = CShort(1)
		
	End Function
	
	''' <summary>
	''' Does the same work as mef_2000 for the act at index deplafse2 instead of indfse2.
	''' </summary>
	Public Function mef_2000_IDIK() As Object
		Dim boucleforce As Short
		
		
		' Unlike mef_2000, the CCAM branch does not check the forced data, and it writes nothing
		' when nbforcageAMO is 0, since no default "5" record is made.
		If (facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).prestaCCAM) Then
			For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMO
				
				indfsessv = ajouteindfsessv(indfsessv)
				
				ReDim fsessv(indfsessv).Fields(1)
				fsessv(indfsessv).FieldsCount = 2
				
				fsessv(indfsessv).Type = 2000
				
				fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
				
				fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMO(boucleforce)
			Next 
		Else
			
			' The non-CCAM branch matches mef_2000: a single record holding the last NGAP forcing
			' code.
			If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageacteNGAP > 0 Then
				' autres forcages  que A ou AR
				
				indfsessv = ajouteindfsessv(indfsessv)
				
				ReDim fsessv(indfsessv).Fields(1)
				fsessv(indfsessv).FieldsCount = 2
				
				fsessv(indfsessv).Type = 2000
				fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
				For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageacteNGAP
					
					fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageacteNGAP(boucleforce)
				Next 
			End If
		End If
		mef_2000_IDIK = CShort(1)
	End Function
	
	''' <summary>
	''' Writes one type-2010 record for each AMC forcing of the act at indfse2. A count of zero
	''' writes nothing.
	''' </summary>
	Public Function mef_2010() As Object
		
		' A single forcing equal to one space means no AMC forcing, so no record is written and
		' the result is still 1.
		If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC = 1 Then ' si 1 seul forcage AMC
			If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMC(1) = " " Then
				mef_2010 = CShort(1)
				Exit Function ' pas d'enregistrement
			End If
		End If
		Dim boucleforce As Short
		
		' Each forcing gets its own record, with the act number in field 0 and the code in field
		' 1.
		For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC
			
			indfsessv = ajouteindfsessv(indfsessv)
			
			
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 2
			
			fsessv(indfsessv).Type = 2010
			fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
			fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMC(boucleforce)
		Next 
		mef_2010 = CShort(1)
		
	End Function
	
	''' <summary>
	''' Does the same work as mef_2010 for the act at index deplafse2, including skipping a lone
	''' forcing equal to one space.
	''' </summary>
	Public Function mef_2010_IDIK() As Object
		If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMC = 1 Then
			If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMC(1) = " " Then
				mef_2010_IDIK = CShort(1)
				Exit Function
			End If
		End If
		Dim boucleforce As Short
		For boucleforce = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMC
			
			indfsessv = ajouteindfsessv(indfsessv)
			
			
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 2
			
			fsessv(indfsessv).Type = 2010
			
			fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
			fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMC(boucleforce)
		Next 
		mef_2010_IDIK = CShort(1)
		
	End Function
	
End Module
