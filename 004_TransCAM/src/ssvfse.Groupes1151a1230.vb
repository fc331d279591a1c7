Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse
	
	Function mef_1151() As Object
		
		''***********INFOS PRESCRITEUR (fse v1.0)
		
		'test pour savoir si type ps medecin =6 ou 8  type ps 3=chirurgiendentiste   et 2 = sage femme non autorisées
		'on met au format fse type exercice medecin =8 (tnsalar2)
		If (Trim(bloc1cps.Fields(1)) = "6") Or (Trim(bloc1cps.Fields(1)) = "8") Then
			
			' The segment is written only for card types 6 or 8 and when this situation field is
			' filled; otherwise nothing is added.
			If situcps(situec).Fields(10) <> "" Then
				
				' Each segment takes a new slot from ajouteindfsessv, then Fields is sized so
				' FieldsCount equals the upper bound plus one; Fields(k - 1) maps field number k
				' to the zero-based array.
				indfsessv = ajouteindfsessv(indfsessv)
				ReDim fsessv(indfsessv).Fields(1)
				fsessv(indfsessv).FieldsCount = 2
				
				fsessv(indfsessv).Type = 1151 'OK
				'niveau020
				fsessv(indfsessv).Fields(1 - 1) = Mid(bloc1cps.Fields(2), 1, 10) 'NINS du prescripteur sur 10 caracteres
				'niveau200
				fsessv(indfsessv).Fields(2 - 1) = bloc1cps.Fields(3) 'suffixe dans le secteur 1
				
			End If
		End If
		' Always returns 1, whether or not a segment was added.
		mef_1151 = CShort(1)
		
	End Function
	
	Function mef_1160() As Object
		
		'1268 utilisation uniquement pour un semi anonyme  : 1161
		'''****************NUMERO FACTURATION
		
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(1)
		fsessv(indfsessv).FieldsCount = 2
		
		fsessv(indfsessv).Type = 1160 'niveau 2
		fsessv(indfsessv).Fields(1 - 1) = VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) 'niveau20
		fsessv(indfsessv).Fields(2 - 1) = VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE) 'niveau200
		
		mef_1160 = CShort(1)
		
	End Function
	
	Function mef_1170() As Object
		
		'''******pour l'OPPV on met la date de référence tarifaire
		'1264=date de facturation 1263=date de traitement  1260=date délivrance
		
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(0)
		fsessv(indfsessv).FieldsCount = 1
		
		fsessv(indfsessv).Type = 1170 'niveau 2
		fsessv(indfsessv).Fields(1 - 1) = LireParametre(bdd, "DATE_REF_OPPV", "") 'on edite en date de soin
		
		mef_1170 = CShort(1)
		
	End Function
	
	Function mef_1180() As Object
		
		''*************ANONYME
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(6)
		fsessv(indfsessv).FieldsCount = 7
		
		fsessv(indfsessv).Type = 1180
		fsessv(indfsessv).Fields(1 - 1) = facfse.ident.IPS 'TLHT ' niveau 90
		fsessv(indfsessv).Fields(2 - 1) = facfse.ident.topMT 'top MT '
		fsessv(indfsessv).Fields(3 - 1) = "" 'mode de facturation RF '
		fsessv(indfsessv).Fields(4 - 1) = "" ' identifiant de l'occurence
		
		'30/09
		Select Case facfse.ident.IPS
			
			Case "O", "M"
				' The name is cut to 25 characters and the first name to 15; the Len test only
				' skips Mid when the text already fits.
				If Len(ucasejc(Trim(Formsoin.nomoriente.Text))) <= 25 Then
					fsessv(indfsessv).Fields(5 - 1) = ucasejc(Trim(Formsoin.nomoriente.Text))
				Else
					fsessv(indfsessv).Fields(5 - 1) = Mid(ucasejc(Trim(Formsoin.nomoriente.Text)), 1, 25)
				End If
				If Len(ucasejc(Trim(Formsoin.prenomoriente.Text))) <= 15 Then
					fsessv(indfsessv).Fields(6 - 1) = ucasejc(Trim(Formsoin.prenomoriente.Text))
				Else
					fsessv(indfsessv).Fields(6 - 1) = Mid(ucasejc(Trim(Formsoin.prenomoriente.Text)), 1, 15)
				End If
			Case Else
				fsessv(indfsessv).Fields(5 - 1) = ""
				fsessv(indfsessv).Fields(6 - 1) = ""
		End Select
		
		'si on declare la prestation develop-coordon au passage du code patient
		If vbcartecps.optioncoordination.Value = vbNullChar Then
			fsessv(indfsessv).Fields(7 - 1) = "" 'prestation-coordination
		Else
			' Also case-insensitive under Option Compare Text; field 7 is "O" only for O or C, and
			' every other value, including vbNullChar, leaves it empty.
			If vbcartecps.optioncoordination.Value = "O" Or vbcartecps.optioncoordination.Value = "C" Then
				fsessv(indfsessv).Fields(7 - 1) = "O" 'prestation-coordination
			Else
				fsessv(indfsessv).Fields(7 - 1) = "" 'prestation-coordination
			End If
		End If
		mef_1180 = CShort(1)
		
	End Function
	
	Function mef_1211() As Object
		
		'''*******************************identifiant du prescripteur
		'idpresp=null si infirmier ou auxmedical
		If facfse.ident.idprescripteur <> "" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(6)
			fsessv(indfsessv).FieldsCount = 7
			
			fsessv(indfsessv).Type = 1211
			'niveau602
			fsessv(indfsessv).Fields(1 - 1) = Left(facfse.ident.idprescripteur, 8) 'identifiant de la personne physique
			'niveau603
			fsessv(indfsessv).Fields(2 - 1) = Right(facfse.ident.idprescripteur, 1) 'cle de controle de l'identifiant
			'niveau605
			fsessv(indfsessv).Fields(3 - 1) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000") 'date de prescription
			'niveau200
			fsessv(indfsessv).Fields(4 - 1) = facfse.ident.idprescription 'complement lié à la prescription
			
			' typps "A" is tested first, so it takes the structure number from noRPPS even when
			' the card type is 6 or 8.
			If typps = "A" Then
				'niveau402
				fsessv(indfsessv).Fields(5 - 1) = Left(facfse.ident.noRPPS, 10) 'structure exercice
				'niveau403
				fsessv(indfsessv).Fields(6 - 1) = Right(facfse.ident.noRPPS, 1) 'cle de controle structure Medecin
			ElseIf (bloc1cps.Fields(1) = "6") Or (bloc1cps.Fields(1) = "8") Then
				'niveau402
				fsessv(indfsessv).Fields(5 - 1) = Left(bloc1cps.Fields(2), 10) 'structure exercice
				'niveau403
				fsessv(indfsessv).Fields(6 - 1) = Mid(bloc1cps.Fields(3), 1, 1) 'cle de controle structure Medecin
			Else
				'niveau402
				fsessv(indfsessv).Fields(5 - 1) = ""
				'niveau403
				fsessv(indfsessv).Fields(6 - 1) = ""
			End If
			
			fsessv(indfsessv).Fields(7 - 1) = facfse.ident.idstructure 'Inpp pour auxilaire medical ou identifiant de la structure pour les medecins (idExercice)
		End If
		mef_1211 = CShort(1)
		
	End Function
	
	Function mef_1212() As Object
		
		''**************************date de prescription
		''PRESCRIPTION
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(0)
		fsessv(indfsessv).FieldsCount = 1
		fsessv(indfsessv).Type = 1212
		'niveau005
		If facfse.ident.datpres = "" Then 'modif 14/03/05
			fsessv(indfsessv).Fields(1 - 1) = ""
		Else
			' Time part is fixed to 0000, giving 12 characters, the same layout as the hhnn in
			' mef_1220.
			fsessv(indfsessv).Fields(1 - 1) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000")
		End If
		
		mef_1212 = CShort(1)
		
	End Function
	
	Function mef_1213() As Object
		
		''***************FORMATION PRESCRIPTION
		If facfse.ident.idprescripteur <> "" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(7)
			fsessv(indfsessv).FieldsCount = 8
			
			fsessv(indfsessv).Type = 1213 'niveau 1 1213
			'---------------------------IDENTIFICATION PS
			'niveau602
			fsessv(indfsessv).Fields(1 - 1) = Left(facfse.ident.idprescripteur, 8) 'numero unique d'identification nationale
			'niveau603
			fsessv(indfsessv).Fields(2 - 1) = Right(facfse.ident.idprescripteur, 1) 'cle de controle
			'niveau604
			fsessv(indfsessv).Fields(3 - 1) = VB6.Format(facfse.ident.speciaprescripteur, "00") 'code specialite du PS
			'niveau605
			fsessv(indfsessv).Fields(4 - 1) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000") 'date de prescription
			'---------------------------PRESCRIPTION
			'niveau0200
			fsessv(indfsessv).Fields(5 - 1) = facfse.ident.idprescription 'reference a la prescription
			'-------------------------------DONNEES D'IDENTIFICATION DU PS EXECUTANT
			'niveau402
			fsessv(indfsessv).Fields(6 - 1) = Left(facfse.ident.noRPPS, 10) ' numero unique du PS executant
			'niveau403
			fsessv(indfsessv).Fields(7 - 1) = Right(facfse.ident.noRPPS, 1) ' cle de controle
			'niveau602
			
			fsessv(indfsessv).Fields(8 - 1) = facfse.ident.idstructure 'Inpp si auxilaire medical ou identifiant de la structure pour les medecins(numero du cabinet=20 droite/numero FFS=6gauche)
		End If
		mef_1213 = CShort(1)
		
	End Function
	
	Function mef_1214() As Object
		
		''*************IDENTIFIANT PS -------auxiliaire medical INPP(idstucture)
		If facfse.ident.idprescripteur <> "" And facfse.ident.benevole Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(7)
			fsessv(indfsessv).FieldsCount = 8
			
			fsessv(indfsessv).Type = 1214 'niveau 2 1214 
			'-----------------------------IDENTIFICATION PS ----------------------
			'niveau602
			fsessv(indfsessv).Fields(1 - 1) = Left(facfse.ident.idprescripteur, 8) 'numero unique d'identification nationale
			'niveau603
			fsessv(indfsessv).Fields(2 - 1) = Right(facfse.ident.idprescripteur, 1) 'cle de controle
			'niveau604
			fsessv(indfsessv).Fields(3 - 1) = VB6.Format(facfse.ident.speciaprescripteur, "00") 'code specialite du PS
			'niveau605
			fsessv(indfsessv).Fields(4 - 1) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000") 'date de prescription
			'-------------------------DONNEES SOUS TRAITANCE-----------------------
			'niveau0200
			fsessv(indfsessv).Fields(5 - 1) = facfse.ident.idprescription 'reference a la prescription
			'-----------------------IDENTIFICATION DE LA STRUCTURE-----------------
			'niveau402
			fsessv(indfsessv).Fields(6 - 1) = Left(facfse.ident.noRPPS, 10) 'numero Inpp ou numero d'identification uniquie de la personne
			'niveau403
			fsessv(indfsessv).Fields(7 - 1) = Right(facfse.ident.noRPPS, 1) ' cle de controle
			'niveau602
			
			fsessv(indfsessv).Fields(8 - 1) = facfse.ident.idstructure
		End If
		mef_1214 = CShort(1)
		
	End Function
	
	Function mef_1220() As Object
		
		''************************hospitalisationPsychiatrique
		If facfse.ident.atnbjours <> "" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 2
			
			'niveau602
			fsessv(indfsessv).Type = 1220
			fsessv(indfsessv).Fields(1 - 1) = facfse.ident.atnbjours
			' In this format "nn" is minutes, so the value is 12 characters with the real hour and
			' minute.
			fsessv(indfsessv).Fields(2 - 1) = VB6.Format(facfse.ident.atdatefin, "yyyymmddhhnn") 'fin de la periode de perception
		End If
		mef_1220 = CShort(1)
		
	End Function
	
	Function mef_1230() As Object
		
		If CasParticuliers.OriginePrescription.Length > 0 Then
			
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(0)
			fsessv(indfsessv).FieldsCount = 1
			fsessv(indfsessv).Type = 1230
			'origine de la prescription
			'niveau 2
			fsessv(indfsessv).Fields(1 - 1) = Left(CasParticuliers.OriginePrescription, 1)
		End If
		mef_1230 = CShort(1)
		
	End Function
	
End Module
