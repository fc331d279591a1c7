' Maintains the rights periods read from the Vitale card and the invoice's lists of forced AMO and
' AMC entries. Card periods live in VITALE.cbenef(...).percc as a 1-based array with count
' nbpercc; each has four fields: start, end, ALD flag and situation code. Dates are written as
' text in yyyymmdd0000 form, and an empty bound is read as open-ended (01/01/1800 or 31/12/3999).
' Most period routines act only when VITALE_TYPE_LECTURE is 2; in mode 1, forceunald walks the
' flat field list of VITALE.benef instead. The forcing lists are reset by the RAZ routines,
' extended without duplicates by the ajoute routines and queried by siforcageAMO, while
' razcontratcomp clears the complementary-contract data on the same invoice record.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module vbcartevitale
	
	
	
	
	''' <summary>
	''' Appends one period to the beneficiary selected by the module variable benec, not to a
	''' parameter. The counter is raised before use, so index 0 of percc is never filled. A non-null
	''' date is stored as yyyymmdd followed by "0000", for example 15 March 2024 becomes
	''' "202403150000"; a DBNull date or flag goes through videsinull instead.
	''' </summary>
	Public Sub tla_ajout_per_cc(ByRef datdeb As Object, ByRef datfin As Object, ByRef ald As Object, ByRef couv As Object)
		
		With VITALE.cbenef(benec)
			
			.nbpercc = .nbpercc + 1
			' Preserve keeps the earlier periods. The new element then gets four field slots (0 to
			' 3), matching FieldsCount.
			ReDim Preserve .percc(.nbpercc)
			ReDim Preserve .percc(.nbpercc).Fields(3)
			.percc(.nbpercc).FieldsCount = 4
			
			Select Case .nbpercc
				
				
			End Select
			
			' Type holds the character code of "j", not the letter itself.
			.percc(.nbpercc).Type = Asc("j")
			If IsDBNull(datdeb) Then
				.percc(.nbpercc).Fields(0) = videsinull(datdeb)
			Else
				.percc(.nbpercc).Fields(0) = VB6.Format(datdeb, "yyyymmdd0000", FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
			End If
			
			If IsDBNull(datfin) Then
				.percc(.nbpercc).Fields(1) = videsinull(datfin)
			Else
				.percc(.nbpercc).Fields(1) = VB6.Format(datfin, "yyyymmdd0000", FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
			End If
			Dim i As Short
			.percc(.nbpercc).Fields(2) = videsinull(ald)
			.percc(.nbpercc).Fields(3) = videsinull(couv)
			
		End With
		
	End Sub
	
	''' <summary>
	''' Adds typ to the AMO forcing list only if it is not already there, so repeated calls stay
	''' idempotent. Slots run from 1 to nbforcageFACAMO. Example: list {"A"} with count 1; adding
	''' "B" gives count 2, array bound 2 and slot 2 = "B"; adding "A" again changes nothing.
	''' </summary>
	Public Sub ajouteforcageAMO(ByVal typ As String)
		
		Dim forcagedejaprevu As Boolean
		
		Dim i As Short
		
		
		Dim cpt As Short
		
		For i = 1 To Strfse.facfse.ident.nbforcageFACAMO
			
			If Strfse.facfse.ident.forcageFACAMO(i) = typ Then
				forcagedejaprevu = True
			End If
			
		Next 
		
		If Not forcagedejaprevu Then
			
			Strfse.facfse.ident.nbforcageFACAMO = Strfse.facfse.ident.nbforcageFACAMO + 1
			' The first entry uses a plain ReDim, which starts a fresh array. Later entries need
			' Preserve so that the earlier forcings are kept.
			If Strfse.facfse.ident.nbforcageFACAMO = 1 Then
				ReDim Strfse.facfse.ident.forcageFACAMO(Strfse.facfse.ident.nbforcageFACAMO)
			Else
				ReDim Preserve Strfse.facfse.ident.forcageFACAMO(Strfse.facfse.ident.nbforcageFACAMO)
			End If
			
			Strfse.facfse.ident.forcageFACAMO(Strfse.facfse.ident.nbforcageFACAMO) = typ
			
		End If
		
	End Sub
	
	''' <summary>
	''' Same duplicate-free append as the AMO version, applied to the AMC forcing list and its own
	''' counter.
	''' </summary>
	Public Sub ajouteforcageAMC(ByVal typ As String)
		
		Dim forcagedejaprevu As Boolean
		
		Dim i As Short
		
		
		Dim cpt As Short
		
		For i = 1 To Strfse.facfse.ident.nbforcageFACAMC
			
			If Strfse.facfse.ident.forcageFACAMC(i) = typ Then
				forcagedejaprevu = True
			End If
			
		Next 
		
		If Not forcagedejaprevu Then
			
			Strfse.facfse.ident.nbforcageFACAMC = Strfse.facfse.ident.nbforcageFACAMC + 1
			If Strfse.facfse.ident.nbforcageFACAMC = 1 Then
				ReDim Strfse.facfse.ident.forcageFACAMC(Strfse.facfse.ident.nbforcageFACAMC)
			Else
				ReDim Preserve Strfse.facfse.ident.forcageFACAMC(Strfse.facfse.ident.nbforcageFACAMC)
			End If
			
			Strfse.facfse.ident.forcageFACAMC(Strfse.facfse.ident.nbforcageFACAMC) = typ
			
		End If
		
	End Sub
	
	
	''' <summary>
	''' Linear search that stops at the first match. When the count is 0 the loop does not run and
	''' the result stays False.
	''' </summary>
	Public Function siforcageAMO(ByVal typ As String) As Boolean
		
		Dim i As Short
		siforcageAMO = False
		
		For i = 1 To Strfse.facfse.ident.nbforcageFACAMO
			
			
			If Strfse.facfse.ident.forcageFACAMO(i) = typ Then
				siforcageAMO = True
				Exit For
				
			End If
			
		Next 
		
	End Function
	
	''' <summary>
	''' Leaves a single unused slot 0 with count 0, which is the state the ajoute routines expect
	''' before their first append.
	''' </summary>
	Public Sub RAZforcageAMO()
		
		Strfse.facfse.ident.nbforcageFACAMO = 0
		ReDim Strfse.facfse.ident.forcageFACAMO(0)
		
	End Sub
	
	Public Sub RAZforcageAMC()
		
		Strfse.facfse.ident.nbforcageFACAMC = 0
		ReDim Strfse.facfse.ident.forcageFACAMC(0)
		
		
	End Sub
	
	''' <summary>
	''' In mode 2 this merges the last two periods: the next-to-last period takes the last one's end
	''' date. Its previous end date is first saved in the module-level datefinmaterniteancienne. At
	''' least two periods are expected, since index nbpercc - 1 is read. Modes 0 and 1 leave the
	''' data untouched.
	''' </summary>
	Public Sub forcedroitsmaternite(ByRef benef As Integer)
		
		Select Case VITALE_TYPE_LECTURE
			
			Case 2
				With VITALE.cbenef(benef)
					
					'On sauvegarde l'ancienne date de fin modifiee pour ne pas y revenir plus tard
					datefinmaterniteancienne = .percc(.nbpercc - 1).Fields(1)
					'.percc(.nbpercc) devient la derniere periode
					'.percc(.nbpercc - 1) devient la nouvelle derniere periode avec une nouvelle date de fin
					.percc(.nbpercc - 1).Fields(1) = .percc(.nbpercc).Fields(1)
					
				End With
				
			Case 0, 1
				
				
		End Select
		
	End Sub
	
	
	Public Function miseAJourSMGDeStructureVitale() As Boolean
		
		' The result is True only when regime "08", caisse "835" and centre "0300" all match and
		' the user answers OK. Cancel, or any other patient, gives False.
		If VITALE.assure.Fields(VITALE_CODE_REGIME) = "08" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "835" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0300" Then
			
			If MsgBox("Le patient entre dans le cadre des soins médicaux gratuits", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
				
				miseAJourSMGDeStructureVitale = False
				
			Else
				
				miseAJourSMGDeStructureVitale = True
				
			End If
			
		Else
			
			miseAJourSMGDeStructureVitale = False
			
		End If
		
	End Function
	
	''' <summary>
	''' Finds the period covering date_de_reference_AMO for benec, takes its start date and
	''' subtracts five months. Example: a start of 10/06/2024 gives 10/01/2024. AddMonths clamps the
	''' day, so 31/07 becomes the last day of February. The result is "" when no period covers the
	''' date, when the start is empty or when it does not convert to a date.
	''' </summary>
	Public Function getDateDebutGrossesse() As String
		getDateDebutGrossesse = ""
		Dim datemaj As String
		Dim id As Date
		Dim indsituation As Short
		
		
		indsituation = getIndexSituationActuelle(benec, date_de_reference_AMO)
		If indsituation = 0 Then Exit Function
		datemaj = VITALE.cbenef(benec).percc(indsituation).Fields(0)
		If datemaj <> "" Then
			datemaj = cvdatejjmmaaaa(datemaj)
			If IsDate(datemaj) Then
				id = CDate(datemaj)
				id = id.AddMonths(-5)
				getDateDebutGrossesse = id.ToShortDateString
			End If
		End If
		
	End Function
	
	Public Function miseAJourMaterniteDeStructureVitale(ByRef DateMaternite As String) As Boolean
		'Découpage suivant la carte Carte Vitale de l Assure - Version 1.40
		If benec > 0 Then
			
			' voirsitu's result is padded to four digits, so a numeric 103 still matches "0103".
			Select Case VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000")
				'cas infirmiers et masseurs kinésithérapeutes : 0103, 0107, 0110 (0107 ajouté le 05/02/2014)
				'Cas sages femmes : 0203, 0207
				'cas opticiens : 0405, 1003, 9003
				Case "0103", "0107", "0110", "0203", "0207", "0405", "1003", "9003"
					DateMaternite = getDateDebutGrossesse
					miseAJourMaterniteDeStructureVitale = True
					Exit Function
			End Select
		End If
		miseAJourMaterniteDeStructureVitale = False
		
	End Function
	
	''' <summary>
	''' Returns the first 1-based period index whose range contains dateDeReference, with both ends
	''' inclusive, or 0 when none does. The order of periods therefore decides the answer when
	''' ranges overlap.
	''' </summary>
	Public Function getIndexSituationActuelle(ByVal benef As Short, ByVal dateDeReference As Date) As Short
		
		
		Dim i As Short
		Dim date_debut As Date
		Dim date_fin As Date
		
		With VITALE.cbenef(benef)
			
			For i = 1 To .nbpercc
				
				
				
				If .percc(i).Fields(0) = "" Then
					
					date_debut = CDate("01/01/1800")
					
				Else
					
					date_debut = CDate(cvdatejjmmaaaa(.percc(i).Fields(0)))
					
				End If
				
				If .percc(i).Fields(1) = "" Then
					
					date_fin = CDate("31/12/3999")
					
				Else
					
					date_fin = CDate(cvdatejjmmaaaa(.percc(i).Fields(1)))
					
				End If
				
				
				' The first test checks that the start is on or before the reference date; the
				' second checks that the end is on or after it.
				If DateDiff(DateInterval.Day, dateDeReference, date_debut) <= 0 And DateDiff(DateInterval.Day, dateDeReference, date_fin) >= 0 Then
					
					getIndexSituationActuelle = i
					Exit Function
					
				End If
				
			Next 
			
		End With
		
		getIndexSituationActuelle = 0
		
	End Function
	
	'Function pour forcer à met à jour la fin de situation à result (en date de fin)
	Public Function forcefindroitsmaternite(ByVal benef As Integer, ByVal datedefin As String, ByVal anciennedf As Date) As Boolean
		
		'Force la date de fin de La situation pour tenir compte de la date de fin d'ILD
		'Utilisé pour le calcul de période des droits pour le mode facturation
		
		Dim i As Short
		Dim ibis As Short
		Dim date_debut As Date
		Dim date_fin As Date
		Dim code_situation As String

		' Mode 2 only. The routine finds the first period whose situation code ends in "03" and
		' whose range contains anciennedf. It overwrites that period's end with datedefin in
		' yyyymmdd0000 form and returns True. If no period qualifies, a message box is shown and
		' the result is False; in modes 0 and 1 the result is always False.
		forcefindroitsmaternite = False
		
		Select Case VITALE_TYPE_LECTURE
			
			Case 2
				With VITALE.cbenef(benef)
					
					For i = 1 To .nbpercc
						
						If .percc(i).Fields(0) = "" Then
							
							date_debut = CDate("01/01/1800")
							
						Else
							
							date_debut = CDate(cvdatejjmmaaaa(.percc(i).Fields(0)))
							
						End If
						
						If .percc(i).Fields(1) = "" Then
							
							date_fin = CDate("31/12/3999")
							
						Else
							
							date_fin = CDate(cvdatejjmmaaaa(.percc(i).Fields(1)))
							
						End If
						
						' Only periods whose situation code ends in "03" are candidates, for
						' example "0103" or "0203".
						If Right(.percc(i).Fields(3), 2) = "03" Then
							
							If date_debut <= anciennedf And date_fin >= anciennedf Then
								
								forcefindroitsmaternite = True
								
								.percc(i).Fields(1) = VB6.Format(datedefin, "yyyymmdd0000", FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
								
								Exit Function
								
							End If
							
						End If
						
						
					Next 
					
					' Reached only when no period qualified, since a match leaves the function
					' earlier.
					MsgBox("On n'a jamais trouvé la situation correspondante")
					
				End With
				
			Case 0, 1
				
				
		End Select
		
		
	End Function
	
	
	Public Function forceunald(ByVal benef As Integer, ByVal datedefin As Date, ByVal acteEnSerie As Boolean) As Boolean
		
		'***********************************************************************************************
		'Force ald quand on veut mettre à jour la fin de situation à la date. Sert
		'souvent lors des facturations rétroactives. On force la date de fin de La situation
		'pour tenir compte de la date de fin d'ILD.
		'Utilisé pour le calcul de période des droits pour le mode facturation CcamFSE
		'On regarde si il y a changement depuis la dernière maj de la carte (cas des imputations)
		'Si oui on met onq ouvre le droit sinon non
		
		Dim i As Short
		
		Dim date_debut As Date
		Dim date_fin As Date
		Dim code_situation As String
		Dim datefintemp As Date
		Dim date_ancienne_maj As Date
		Dim nbperiodesituactuelle As Short
		Dim nbperioderecherchees As Short
		Dim nbld As Integer
		Dim indiceperiodeld As Short
		Dim j As Integer
		Dim forceupdate As Boolean
		
		' The result is True when at least one period got its ALD flag set to "1".
		forceunald = False
		
		With VITALE.cbenef(benef)
			Select Case VITALE_TYPE_LECTURE
				
				Case 1
					
					' When rech_date_AMO returns 1, the periods are tested against the date it
					' found; otherwise against today's date.
					If Tauremb.rech_date_AMO(CStr(datedefin), Strfse.facfse.ident.datpres, CStr(Strfse.facfse.ident.datfse), vbcartecps.typps, situcps(situec).Fields(13), Not acteEnSerie, CStr(datedefin), datedefin, VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 1 Then
						datefintemp = Today
					Else
						datefintemp = datedefin
					End If
					
					' The mode 1 layout in VITALE.benef, starting at index B =
					' VITALE_NOMBRE_PERIODES_DROITS_AMO, is: count n, then 2n date fields, then
					' count m, then 2m fields, then the ALD count, then 4 fields per ALD period.
					nbperiodesituactuelle = CShort(Val(VITALE.benef(benef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)))
					
					' Reads the count m, which sits just after the n date pairs, at index B + 2n +
					' 1.
					nbperioderecherchees = CShort(Val(VITALE.benef(benef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(CStr(nbperiodesituactuelle)) + 1)))
					
					' Skips past the m pairs to reach the ALD count. Example: with n = 1 and m =
					' 2, the ALD count is at B+8 and the first ALD period starts at B+9.
					indiceperiodeld = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * nbperiodesituactuelle + 1 + 2 * nbperioderecherchees + 1
					
					Dim tempombdroits As Short
					tempombdroits = CShort(Val(VITALE.benef(benef).Fields(indiceperiodeld)))
					indiceperiodeld = indiceperiodeld + 1
					' Unlike mode 2, this loop does not stop at the first match. Every ALD period
					' containing datefintemp gets its flag set.
					For i = 0 To tempombdroits - 1
						
						' Each ALD period takes 4 fields: start, end, ALD flag, situation. The flag
						' is written at offset 2.
						If VITALE.benef(benef).Fields(indiceperiodeld + 4 * i) = "" Then
							
							date_debut = CDate("01/01/1800")
							
						Else
							
							date_debut = CDate(cvdatejjmmaaaa(VITALE.benef(benef).Fields(indiceperiodeld + 4 * i)))
							
						End If
						
						If VITALE.benef(benef).Fields(indiceperiodeld + 4 * i + 1) = "" Then
							
							date_fin = CDate("31/12/3999")
							
						Else
							
							date_fin = CDate(cvdatejjmmaaaa(VITALE.benef(benef).Fields(indiceperiodeld + 4 * i + 1)))
							
						End If
						
						
						If date_debut <= datefintemp And date_fin >= datefintemp Then
							
							'Update de la situation
							VITALE.benef(benef).Fields(indiceperiodeld + 4 * i + 2) = "1"
							forceunald = True
							
						End If
						
						
					Next 
					
				Case 2
					'ajout pour moteurs de recherche
					If .nbpercc = 0 Then
						.nbpercc = .nbpercc + 1
						ReDim Preserve .percc(.nbpercc)
						ReDim .percc(.nbpercc).Fields(3)
						.percc(.nbpercc).Fields(0) = ""
						.percc(.nbpercc).Fields(1) = ""
						.percc(.nbpercc).Fields(2) = "1"
						.percc(.nbpercc).Fields(3) = "0100"
						forceunald = True
					Else
						' Only the first period containing datedefin is flagged, after which the
						' function returns. When none matches, a message is shown and the result
						' stays False.
						For i = 1 To .nbpercc
							
							If .percc(i).Fields(0) = "" Then
								
								date_debut = CDate("01/01/1800")
								
							Else
								
								date_debut = CDate(cvdatejjmmaaaa(.percc(i).Fields(0)))
								
							End If
							
							If .percc(i).Fields(1) = "" Then
								
								date_fin = CDate("31/12/3999")
								
							Else
								
								date_fin = CDate(cvdatejjmmaaaa(.percc(i).Fields(1)))
								
							End If
							
							If date_debut <= datedefin And date_fin >= datedefin Then
								forceunald = True
								'Update de la situation
								.percc(i).Fields(2) = "1"
								Exit Function
							End If
							
						Next 
						MsgBox("On n'a jamais trouvé la situation correspondante")
					End If
				' Mode 0 changes nothing and returns False.
				Case 0
					
					
			End Select
			
		End With
		
		
	End Function
	
	Public Function onestenfindematernite(ByVal benef As Integer, ByVal refDate As Date) As Boolean
		'***********************************************************************************************
		'Indique si la dernière période mentionnée sur la carte Vitale a pour code 03 (congé maternité)
		'quand on utilise la structure CcamFSE typevxC1 (les droits ouvert sont présent sur la carte)
		'Les droits ouverts représentent l'ensemble des droit de l'assuré connu par son Centre Info AMO
		'***********************************************************************************************
		
		
		
		Dim i, nbsituations As Short
		Dim date_debut As Date
		Dim date_fin As Date
		
		' Mode 2 returns True only when the next-to-last period's code ends in "03" and the last
		' period's code does not. With fewer than two periods the inner test can never succeed, so
		' the result is False. Modes 0 and 1 return False.
		onestenfindematernite = False
		
		'Appel des routines pour infirmiers
		Select Case VITALE_TYPE_LECTURE
			
			Case 2
				
				nbsituations = VITALE.cbenef(benef).nbpercc
				With VITALE.cbenef(benef)
					
					For i = 1 To nbsituations
						
						If .percc(i).Fields(0) = "" Then
							
							date_debut = CDate("01/01/1800")
							
						Else
							
							date_debut = CDate(cvdatejjmmaaaa(.percc(i).Fields(0)))
							
						End If
						
						If .percc(i).Fields(1) = "" Then
							
							date_fin = CDate("31/12/3999")
							
						Else
							
							date_fin = CDate(cvdatejjmmaaaa(.percc(i).Fields(1)))
							
						End If
						
						If Right(.percc(i).Fields(3), 2) = "03" Then
							
							' Only the next-to-last index can produce True, so an "03" period
							' anywhere earlier in the list does not count.
							If i = nbsituations - 1 Then
								If Right(.percc(nbsituations).Fields(3), 2) <> "03" Then
									onestenfindematernite = True
									Exit For
								End If
							End If
						End If
						
					Next 
					
				End With
				
			Case 0, 1
				
		End Select
		
	End Function
	
	
	
	''' <summary>
	''' Clears the complementary-coverage state: the CMU and tpcoordonne flags, the mutual contract
	''' number and every field of facfse.ident.cc.
	''' </summary>
	Public Sub razcontratcomp()
		Strfse.facfse.ident.topcmu = False
		enrmut.nocontrat = ""
		Strfse.facfse.ident.cc.aiguillage = ""
		Strfse.facfse.ident.cc.contrat = ""
		Strfse.facfse.ident.cc.contratEDI = ""
		Strfse.facfse.ident.cc.criteresecondaire = ""
		Strfse.facfse.ident.cc.domaine = ""
		Strfse.facfse.ident.cc.hote = ""
		Strfse.facfse.ident.cc.identifiantassureAMC = ""
		Strfse.facfse.ident.cc.indictrt = ""
		Strfse.facfse.ident.cc.modegestion = 0
		Strfse.facfse.ident.cc.noadherent = ""
		Strfse.facfse.ident.cc.normeretour = ""
		Strfse.facfse.ident.cc.operateurreglement = ""
		Strfse.facfse.ident.cc.piecejustif = ""
		' referencejustif is reset to sixteen spaces rather than to an empty string, keeping a
		' fixed width.
		Strfse.facfse.ident.cc.referencejustif = "                " '2004
		Strfse.facfse.ident.cc.Routage = ""
		Strfse.facfse.ident.cc.service = ""
		' A contract type of "01" survives the reset; any other value is cleared.
		If Strfse.facfse.ident.cc.typecontrat <> "01" Then
			Strfse.facfse.ident.cc.typecontrat = ""
		End If
		Strfse.facfse.ident.cc.typeconvention = ""
		Strfse.facfse.ident.cc.typeservice = ""
		Strfse.facfse.ident.cc.desactivationSTS = False
		' nonaccordAMO is reset to a single space, not to an empty string.
		Strfse.facfse.ident.cc.nonaccordAMO = " "
		Strfse.facfse.ident.tpcoordonne = False
		Strfse.facfse.ident.cc.numeroAMC = ""
	End Sub
	
End Module
