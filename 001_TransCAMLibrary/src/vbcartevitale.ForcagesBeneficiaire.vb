' Handles one beneficiary read from a health card. The code computes an identifier from the card
' data, lets the user correct the century of the birth year, and forces ALD or maternity rights
' after confirmation. It also checks service-code dates, exports the beneficiary folder according
' to ini settings, and loads every card block into the shared VITALE structure. All of these
' routines read or write the module-level VITALE data by beneficiary index, so
' charger_carte_vitale_xml_lib must fill VITALE.assure, VITALE.benef and VITALE.cbenef before the
' others are called with an index. The forcing routines record a forcing through ajouteforcageAMO
' with a one-letter code, and only on the paths where the user has confirmed.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic

Partial Module vbcartevitale
	''' <summary>
	''' Computes and displays the identifier for the beneficiary at index_beneficiaire. The
	''' beneficiary's first name and converted birth date are always used. The number and key come
	''' from the insured when qualite is "00" and from the beneficiary's own certified NIR
	''' otherwise.
	''' </summary>
	Public Sub lance_calcul_insc(ByVal index_beneficiaire As Short)
		
		Dim sn As String
		Dim prenom As String
		Dim num_cpam As String
		Dim numinsee As String
		Dim cleinsee As String
		Dim insc As String
		Dim nir As String
		
		sn = ""
		prenom = ""
		num_cpam = ""
		numinsee = ""
		cleinsee = ""
		insc = ""
		nir = ""
		
		' An empty result from cvdateaammjj is the only birth-date check; every failure path shows
		' a message and returns nothing.
		If cvdateaammjj(VITALE.benef(index_beneficiaire).Fields(VITALE_DATE_NAISSANCE)) <> "" Then
			
			'traiter le cas assuré de 15 ans ou plus mais pas encore de NIR
			If Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) <> "1" And Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) <> "2" Or Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 7) = "2555555" Then
				' And binds tighter than Or, so the test rejects a number that starts with neither
				' 1 nor 2, and separately any number starting with 2555555, even though that one
				' starts with 2.
				MsgBox("NIR temporaire ou fictif incompatible avec calcul de INS-C", MsgBoxStyle.OkOnly)
				Exit Sub
			End If
			
			' When lecteurunquarante is False nothing more happens and no message is shown.
			If lecteurunquarante = True Then
				
				Dim dateNaissanceStr As String
				
				If VITALE.benef(index_beneficiaire).Fields(VITALE_QUALITE) = "00" Then
					
					dateNaissanceStr = cvdateaammjj(VITALE.benef(index_beneficiaire).Fields(VITALE_DATE_NAISSANCE))
					If calculer_insc(VITALE.benef(index_beneficiaire).Fields(VITALE_PRENOM), VITALE.assure.Fields(VITALE_NUMERO_IMMAT), VITALE.assure.Fields(VITALE_CLE_MATRICULE), dateNaissanceStr, sn, prenom) = True Then
						
						' The result is offered in an input box prefilled with sn and prenom as
						' they stand after calculer_insc returns True; nothing is shown when it
						' returns False.
						insc = InputBox("INSC", "INSC", "INSC : " & sn & " " & prenom)
					End If
					
				Else
					
					' A beneficiary other than the insured cannot fall back to the insured's
					' number, so an empty certified NIR stops the calculation.
					If VITALE.benef(index_beneficiaire).Fields(VITALE_NIR_CERTIFIE) = "" Then
						MsgBox("Pas de NIR pour le beneficiaire", MsgBoxStyle.OkOnly)
						Exit Sub
					End If
					
					dateNaissanceStr = cvdateaammjj(VITALE.benef(index_beneficiaire).Fields(VITALE_DATE_NAISSANCE))
					If calculer_insc(VITALE.benef(index_beneficiaire).Fields(VITALE_PRENOM), VITALE.benef(index_beneficiaire).Fields(VITALE_NIR_CERTIFIE), VITALE.benef(index_beneficiaire).Fields(VITALE_CLE_NIR_CERTIFIE), dateNaissanceStr, sn, prenom) = True Then
						
						insc = InputBox("INSC", "INSC", "INSC : " & sn & " " & prenom)
					End If
					
				End If
				
			End If
			
		Else
			' date de naissance invalide dans la carte VITALE
			
			MsgBox("Date de naissance invalide", MsgBoxStyle.OkOnly)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Lets the user change only the century of the stored birth year, then refreshes the data that
	''' depends on the card through initializeADRMutuelleFromVitale.
	''' </summary>
	Sub ForcageModificationSiecleNaissance(ByVal indexBeneficiaire As Short, ByVal utiliseADR As Boolean)
		
		Dim reponse As New Compatibility.VB6.FixedLengthString(4)
		
		' The first four characters of the stored date are offered as the default year.
		reponse.Value = InputBox("Entrez l'année de naissance du bénéficiaire", "Correction année carte VITALE", Left(VITALE.benef(indexBeneficiaire).Fields(VITALE_DATE_NAISSANCE), 4))
		
		If Len(reponse.Value) <> 4 Then
			MsgBox("Année de naissance invalide")
			Exit Sub
		Else
			
			If Not IsNumeric(reponse.Value) Then
				MsgBox("Année de naissance invalide")
				Exit Sub
				
			Else
				' The last two digits typed must equal characters 3 and 4 of the stored date. With
				' a stored "20850312", entering "1985" passes and "1986" is rejected.
				If Right(reponse.Value, 2) <> Mid(VITALE.benef(indexBeneficiaire).Fields(VITALE_DATE_NAISSANCE), 3, 2) Then
					MsgBox("Seul le siècle de l'année de naissance peut être modifié")
					Exit Sub
				Else
					'vérifier que la date saisi n'est pas supérieur à l'année encours
					
					If reponse.Value > Year(Now) Then
						MsgBox("Année de naissance invalide")
						Exit Sub
					Else
						' Replaces the first four characters and keeps the rest, so "20850312"
						' with "1985" becomes "19850312".
						VITALE.benef(indexBeneficiaire).Fields(VITALE_DATE_NAISSANCE) = reponse.Value & Right(VITALE.benef(indexBeneficiaire).Fields(VITALE_DATE_NAISSANCE), Len(VITALE.benef(indexBeneficiaire).Fields(VITALE_DATE_NAISSANCE)) - 4)
					End If
				End If
			End If
		End If
		
		' Reached only after a successful change, because every rejection above exits first.
		Call initializeADRMutuelleFromVitale(utiliseADR)
		
	End Sub
	
	''' <summary>
	''' Returns True only when the user answers Yes and forceunald succeeds for
	''' date_de_reference_AMO. No, Cancel or a failed forcing all return False, and the forcing is
	''' recorded with "A" only on success.
	''' </summary>
	Public Function ForcageAld(ByVal index_beneficiaire As Short, ByVal acte_en_serie As Boolean) As Boolean

        If MsgBox("Confirmez-vous que les soins sont en rapport avec une ALD et qu'une attestation papier a été présentée ?", MsgBoxStyle.YesNoCancel, "Forçage droits ALD") = MsgBoxResult.Yes Then
            If forceunald(index_beneficiaire, date_de_reference_AMO, acte_en_serie) = True Then
                ajouteforcageAMO("A")
                ForcageAld = True
            Else
                ForcageAld = False
            End If
        Else
            ForcageAld = False
        End If

    End Function

    '*************************************************************
    '*       Forçage des droits au titre de la maternité         *
    '*             pour assuré ou bénéficiaire                   *
    '*************************************************************

    Public Function ForcageMaternite(ByVal index_beneficiaire As Short) As Boolean

		Dim d_maternite As String
		
		d_maternite = ""
		
		' A situation code ending in "03" from voirsitu leads to asking for a new end date; any
		' other code leads to a plain confirmation.
		If Right(voirsitu(index_beneficiaire, VITALE.benef(index_beneficiaire).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO), 2) = "03" Then
			Do 
				' The prompt repeats until the entry is empty, which is what Cancel returns, or is
				' a valid date. The previous entry is kept as the default.
				d_maternite = InputBox("Confirmez que vous souhaitez forcer le changement de date de fin d'exonération au titre de la maternité en entrant la nouvelle date (accouchement)", "Forcage droits maternité", d_maternite)
			Loop Until d_maternite = "" Or IsDate(d_maternite)
			' An empty entry jumps to the label and returns False.
			If d_maternite = "" Then GoTo ForcageMat
			' The function still returns True when forcefindroitsmaternite fails; only the
			' recording with "M" depends on its result.
			If forcefindroitsmaternite(index_beneficiaire, d_maternite, date_de_reference_AMO) = True Then
				ajouteforcageAMO("M")
			End If
		ElseIf MsgBox("Confirmez-vous le forcage de la date de fin des droits au titre de la maternité ?", MsgBoxStyle.YesNoCancel, "Forçage droits Maternite") = MsgBoxResult.Yes Then 
			' On this branch the forcing is recorded before forcedroitsmaternite runs.
			ajouteforcageAMO("M")
			forcedroitsmaternite(index_beneficiaire)
		Else
			GoTo ForcageMat
		End If

        ForcageMaternite = True
        Exit Function

ForcageMat:
		
        ForcageMaternite = False


    End Function

    ''' <summary>
    ''' Returns an Object holding a Boolean. Code 0 is accepted without looking at the dates.
    ''' </summary>
    Function verifierDonneesCodeService(ByVal codeService As Integer, ByVal dateDebut As Date, ByVal dateFin As Date) As Object

        verifierDonneesCodeService = False

        If codeService = 0 Then
            verifierDonneesCodeService = True
            Exit Function
        Else
            ' The difference is counted from dateFin to dateDebut, so it is positive only when the
            ' start date is later. Start day 10 with end day 8 gives 2 and is rejected; equal
            ' dates give 0 and pass.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, dateFin, dateDebut) > 0 Then
                MsgBox("Date de fin doit être supérieure à la date de début")
                Exit Function
            End If

            verifierDonneesCodeService = True
        End If

    End Function


    ''' <summary>
    ''' Clears the module-level CMU and ACS choice flags for the next beneficiary. When the vivarais
    ''' section of tcecini has actif set to 1 and surclick set to 1 (the default), it reads three
    ''' paths and exports the beneficiary folder.
    ''' </summary>
    Sub miseAJourBeneficiaireLibrairieFin(ByVal index_beneficiaire As Short)


        cbvcontratmodifie = False
        cbvforcagecmu = False

        choixACS = False
        choixcmucaisse = False
        choixcmureferencee = False
        choixcmuautre = False
        choixcmusortant = False
        nocmuautre = ""
        cmuenvoidirect = False

        Dim repertoiretemp As String
        Dim repertoire As String
        Dim fichiertemp As String
        Dim donfich As New Compatibility.VB6.FixedLengthString(255)
        Dim longueur As Integer


        repertoiretemp = ""
        repertoire = ""
        fichiertemp = ""


        If GetPrivateProfileint("vivarais", "actif", 0, tcecini) = 1 Then
            If GetPrivateProfileint("vivarais", "surclick", 1, tcecini) = 1 Then
                ' The buffer is reset to 255 spaces before each read, and Left with the returned
                ' length drops the unused padding.
                donfich.Value = Space(255)
                longueur = GetPrivateProfileString("vivarais", "dossiertemp", "c:\transcam", donfich.Value, 255, tcecini)
                repertoiretemp = Left(donfich.Value, longueur)
                ' A trailing backslash is ensured so the export can append file names directly.
                If Right(repertoiretemp, 1) <> "\" Then repertoiretemp = repertoiretemp & "\"
                donfich.Value = Space(255)
                longueur = GetPrivateProfileString("vivarais", "dossier", "c:\transcam", donfich.Value, 255, tcecini)
                repertoire = Left(donfich.Value, longueur)
                If Right(repertoire, 1) <> "\" Then repertoire = repertoire & "\"
                donfich.Value = Space(255)
                longueur = GetPrivateProfileString("vivarais", "fichiertemp", "test.ini", donfich.Value, 255, tcecini)
                fichiertemp = Left(donfich.Value, longueur)
                Call exportdossiervitale(repertoiretemp, repertoire, fichiertemp, index_beneficiaire)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the card into VITALE by asking FISISV_RecupStruct for up to 100 blocks in a
    ''' 64000-character buffer. Each call returns a block id, and a negative value ends the loop.
    ''' Returns False if the first block is not the insured block or if an id is unknown.
    ''' </summary>
    Public Function charger_carte_vitale_xml_lib() As Boolean

        Dim ic As Short
        Dim jc As Short
        Dim champ As String

        Dim ibenef As Short


        ' indbvit counts beneficiary blocks and selects which beneficiary the following blocks 105
        ' to 111 belong to.
        indbvit = 0

        donfds.initSTSfds()

        For ic = 0 To 99
            If ic = 0 Then
                tbv = New String(" "c, 64000)
                ret = Fisisv32.FISISV_RecupStruct(ic, tbv, 64000)
                TrapError(ret)
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(tbv)
                    VITALE.accidenttravail.Type = 0
                    ReDim VITALE.accidenttravail.Fields(0)
                    VITALE.accidenttravail.FieldsCount = 0
                    VITALE.amofamille.Type = 0
                    ReDim VITALE.amofamille.Fields(0)
                    VITALE.amofamille.FieldsCount = 0
                    ' ASSURE data is converted only when the insured block id is 40 and
                    ' lecteurunquarante is False.
                    If VITALE_NO_BLOC_ASSURE = 40 And lecteurunquarante = False Then
                        'conversion donnees ASSURE carte Sesam-Vitale 40v2 en 101v9
                        conversion40_101()
                    End If
                Else
                    MsgBox("Pas de 4 ??  " & Str(VITALE_NO_BLOC_ASSURE))
                    Return False
                End If
                If ret < 0 Then Exit For
            Else
                tbv = New String(" "c, 64000)
                ret = Fisisv32.FISISV_RecupStruct(ic, tbv, 64000)
                TrapError(ret)
                If ret < 0 Then Exit For
                Select Case ret
                    Case Is = VITALE_NO_BLOC_BENEFICIAIRE
                        ' Beneficiaries are stored from index 1, so index 0 of VITALE.benef is
                        ' never filled here. The per-beneficiary counters are reset so that later
                        ' blocks append from 1.
                        indbvit = indbvit + 1
                        VITALE.benef(indbvit) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        Call controle_donnees_vitale(indbvit)
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbmutuelle = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0

                        ' For a beneficiary block with id 41, a non-blank field 7 triggers
                        ' conversionmutuelle131140 on that beneficiary.
                        If ret = 41 Then
                            If Trim(VITALE.benef(indbvit).Fields(7)) <> "" Then conversionmutuelle131140(indbvit)
                        End If
                    Case Is = 102
                        VITALE.amofamille = InterfaceSSV.SSVBuffer2Bloc(tbv)
                    Case Is = 103
                        VITALE.accidenttravail = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        ret = VITALE.accidenttravail.Fields(0)
                    Case Is = 105
                        ' A block whose trimmed text is exactly 11 characters is treated as
                        ' carrying no period and resets the count to 0 instead of adding an entry.
                        If Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                            ' Each list is 1-based: ReDim Preserve grows it to the new count and
                            ' the new block goes in the last slot, leaving index 0 unused.
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        End If
                    Case Is = 106
                        VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        For jc = 0 To 3
                            champ = VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc).Fields(jc)
                        Next jc
                    Case Is = 107
                        VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1
                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        If Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0)) < 8 Then
                            ' Field 0 is left-padded with zeros to 8 characters, so "123" becomes
                            ' "00000123"; values already 8 or longer are kept.
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0) = Right("0000000" & VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0), 8)
                        End If
                        For jc = 0 To 5
                            champ = VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(jc)
                        Next jc
                    Case Is = 108
                        If Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                            For jc = 0 To 1
                                champ = VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle).Fields(jc)
                            Next jc
                        End If
                    Case Is = 109
                        VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                        For jc = 0 To 11
                            champ = VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(jc)
                        Next jc
                    Case Is = 110
                    Case Is = 111
                        VITALE.cbenef(indbvit).nbrufcomp = VITALE.cbenef(indbvit).nbrufcomp + 1
                        ' Only one rufcomp block is kept per beneficiary; a later one overwrites
                        ' it while nbrufcomp still increases.
                        VITALE.cbenef(indbvit).rufcomp = InterfaceSSV.SSVBuffer2Bloc(tbv)
                    Case Else
                        ' An unknown id stops loading with False, and the blocks already read stay
                        ' in VITALE.
                        MsgBox("Id de bloc inconnu ?")
                        Return False
                End Select
            End If
		Next 
		
		' After the loop indbvit is one more than the number of beneficiary blocks read.
		indbvit = indbvit + 1
		
		
		Return True
		
	End Function
End Module
