' Works out which date and label govern reading a beneficiary's card rights, rebuilds an insured
' record as a 14-field block of type 101, and tests a reference date against the beneficiary's AMO
' periods. It also steers coordinated third-party payment through Yes/No/Cancel dialogs and
' extends or closes complementary periods. All routines read and write shared module state: VITALE
' and its cbenef array, assurecomp131, facfse, saisiefse and TPACS. The card data must therefore
' be loaded before any call. Results come back partly through ByRef arguments and partly through
' those globals, so callers must read both after each call.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library.structures_publiques_fse
Partial Module vbcartevitale
    ''' <summary>
    ''' Returns a date and puts a label naming its source in libelle. For typeps "R" it prefers
    ''' datpres for the listed specialties and datesaisie for the others; for "A", "B" or "P" it
    ''' prefers datpres. In each of these branches it falls back to datderprest when the preferred
    ''' string is not a date or its year is 1900 or earlier. Example: typeps "R", specialite "18",
    ''' datpres in 1900 passes IsDate but fails the year test, so the result is datderprest labelled
    ''' "Date prestation".
    ''' </summary>
    Public Function determinedatelecturevitale(ByVal typeps As String, ByRef specialite As String, ByRef datderprest As Date,
                                               ByRef datpres As String, ByRef datesaisie As String, ByRef libelle As String) As Date

        ' Bloc  134 (Remboursement)  => date de prescription
        If typeps = "R" Then
            Select Case specialite
                Case "18", "19", "36", "44", "45" ' Chirurgien-dentiste, sage femme, laboratoire d'analyse - ort ortophoniste, orthoptiste
                    If IsDate(datpres) Then
                        ' The year test makes a parsable date in 1900 or earlier behave exactly
                        ' like an unparsable one.
                        If CDate(datpres).Year > 1900 Then
                            determinedatelecturevitale = CDate(datpres)
                            libelle = "Date début soins"
                        Else
                            determinedatelecturevitale = datderprest
                            libelle = "Date prestation"
                        End If
                    Else
                        determinedatelecturevitale = datderprest
                        libelle = "Date prestation"
                    End If
                Case Else
                    If IsDate(datesaisie) Then
                        If CDate(datesaisie).Year > 1900 Then
                            determinedatelecturevitale = CDate(datesaisie)
                            libelle = "Date premier acte"
                        Else
                            determinedatelecturevitale = datderprest
                            libelle = "Date prestation"
                        End If
                    Else
                        determinedatelecturevitale = datderprest
                        libelle = "Date prestation"
                    End If
            End Select

        ElseIf typeps = "A" Or typeps = "B" Or typeps = "P" Then
            ' bloc 178 (Excpt+Tiers) ou 77 (excptionnel)  =>date prescription si saisie
            ' On force la prestation pour les forfaits dentaires depuis l'avenant 6
            If specialite = "27" And typenomenclature(saisiefse(0).prestasaisie) = "LPP" Then
                ' When specialite is "27" and the first entered act of saisiefse has nomenclature
                ' "LPP", datpres is ignored even if it holds a valid date.
                determinedatelecturevitale = datderprest
                libelle = "Date prestation"
            ElseIf IsDate(datpres) Then
                If CDate(datpres).Year > 1900 Then
                    determinedatelecturevitale = CDate(datpres)
                    libelle = "Date prescription"
                Else
                    determinedatelecturevitale = datderprest
                    libelle = "Date prestation"
                End If
            Else
                determinedatelecturevitale = datderprest
                libelle = "Date prestation"
            End If
        Else
            ' Any other typeps returns datpres implicitly converted to Date and leaves libelle as
            ' the caller passed it.
            determinedatelecturevitale = datpres
        End If

    End Function
    ''' <summary>
    ''' Overwrites the global assurecomp131 with a type 101 block. VITALE.assure fields 0 and 1 go
    ''' to positions 0 and 1, and fields 2 to 8 go to positions 6 to 12. Positions 2 to 5 and 13 are
    ''' left empty, and source field 3 is trimmed.
    ''' </summary>
    Public Sub conversion40_101()

        ' ReDim without Preserve discards earlier contents; bound 13 gives indices 0 to 13,
        ' matching FieldsCount 14, so every slot is reassigned below.
        ReDim assurecomp131.Fields(13)
        assurecomp131.FieldsCount = 14
        assurecomp131.Type = 101
        assurecomp131.Fields(0) = VITALE.assure.Fields(0)
        assurecomp131.Fields(1) = VITALE.assure.Fields(1)
        assurecomp131.Fields(2) = ""
        assurecomp131.Fields(3) = ""
        assurecomp131.Fields(4) = ""
        assurecomp131.Fields(5) = ""
        assurecomp131.Fields(6) = VITALE.assure.Fields(2)
        assurecomp131.Fields(7) = Trim(VITALE.assure.Fields(3))
        assurecomp131.Fields(8) = VITALE.assure.Fields(4)
        assurecomp131.Fields(9) = VITALE.assure.Fields(5)
        assurecomp131.Fields(10) = VITALE.assure.Fields(6)
        assurecomp131.Fields(11) = VITALE.assure.Fields(7)
        assurecomp131.Fields(12) = VITALE.assure.Fields(8)
        assurecomp131.Fields(13) = ""
    End Sub
    ''' <summary>
    ''' Builds the same 14-field type 101 layout from a shorter source record. VITALE.assure fields
    ''' 1 to 6 land in positions 7 to 12, assure field 0 is not copied, and all other positions are
    ''' empty.
    ''' </summary>
    Public Sub conversion4_101()

        ReDim assurecomp131.Fields(13)
        assurecomp131.FieldsCount = 14
        assurecomp131.Type = 101
        assurecomp131.Fields(0) = ""
        assurecomp131.Fields(1) = ""
        assurecomp131.Fields(2) = ""
        assurecomp131.Fields(3) = ""
        assurecomp131.Fields(4) = ""
        assurecomp131.Fields(5) = ""
        assurecomp131.Fields(6) = ""
        assurecomp131.Fields(7) = VITALE.assure.Fields(1)
        assurecomp131.Fields(8) = VITALE.assure.Fields(2)
        assurecomp131.Fields(9) = Trim(VITALE.assure.Fields(3))
        assurecomp131.Fields(10) = VITALE.assure.Fields(4)
        assurecomp131.Fields(11) = VITALE.assure.Fields(5)
        assurecomp131.Fields(12) = VITALE.assure.Fields(6)
        assurecomp131.Fields(13) = ""
    End Sub
    ''' <summary>
    ''' Returns True right away when useVitale is set and the beneficiary has no group 105.
    ''' Otherwise it starts False and stays False when there are no AMO periods. With periods, it
    ''' becomes True and a single period is enough to turn it back to False: one with an empty end
    ''' field, or one whose bounds both parse and enclose refdate. Periods whose dates do not parse
    ''' are skipped.
    ''' </summary>
    Public Function referencehorsdroitsAMO(ByRef refdate As Date, ByVal useVitale As Boolean, Optional ByVal beneficiaire As Integer = -1) As Boolean
        ' -1 is the default that selects the current beneficiary index held in
        ' structures_publiques_cartevitale.benec.
        If beneficiaire = -1 Then
            beneficiaire = structures_publiques_cartevitale.benec
        End If
        If VITALE.cbenef(beneficiaire).presencegroupe105 = False And useVitale Then
            referencehorsdroitsAMO = True
        Else
            referencehorsdroitsAMO = False
            If VITALE.cbenef(beneficiaire).nbperdamo <> 0 Then
                referencehorsdroitsAMO = True
                ' perdamo is walked from 1 to nbperdamo, so slot 0 is not examined.
                For i As Integer = 1 To VITALE.cbenef(beneficiaire).nbperdamo
                    If VITALE.cbenef(beneficiaire).perdamo(i).Fields(1) <> "" Then
                        If IsDate(cvdatejjmmaaaa(Trim(VITALE.cbenef(beneficiaire).perdamo(i).Fields(0)))) And IsDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(i).Fields(1))) Then
                            ' Start on or before refdate (DateDiff <= 0) and end on or after it
                            ' (>= 0), so both bounds are inclusive. Example: refdate equal to the
                            ' end date still counts as covered.
                            If DateDiff(DateInterval.Day, refdate, CDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(i).Fields(0)))) <= 0 AndAlso DateDiff(DateInterval.Day, refdate, CDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(i).Fields(1)))) >= 0 Then
                                referencehorsdroitsAMO = False
                            End If
                        End If
                    Else
                        referencehorsdroitsAMO = False
                    End If
                Next i
            End If
        End If
    End Function

#Region "Tiers payant coordonné alerter sur contrat compl"
	''' <summary>
	''' Returns False only when the user cancels a dialog, telling the caller to stop. Otherwise it
	''' returns True, possibly having changed contrat, routage, modifAutoContrat, ACSTOPMforce,
	''' facfse.ident.tpcoordonne and the beneficiary's complementary arrays. The two option blocks
	''' test different values of TPACS.optionTPACS, so at most one of them runs.
	''' </summary>
	Public Function gererLeTiersPayantCoordonne(ByVal indexBeneficiaire As Integer, ByRef ACSTOPMforce As Boolean, ByRef contrat As String, ByRef modifAutoContrat As Boolean,
											   ByRef routage As String, ByVal en_AME As Boolean) As Boolean
		If TPACS.optionTPACS = OptionTPCoodonne.DELIMITEA30E Then
			Dim s3 As String = VITALE.benef(indexBeneficiaire).Fields(VITALE_SERVICE_AMO)
			' AMO service codes 12, 13 and 14 map to ACS contracts A, B and C respectively; other
			' codes skip the dialog.
			If s3 = "12" Or s3 = "13" Or s3 = "14" Then
				' The question is only asked when a non-empty contract other than the three ACS
				' numbers is present.
				If contrat <> "" _
					And contrat <> NO_CONTRAT_ACS_A _
					And contrat <> NO_CONTRAT_ACS_B _
					And contrat <> NO_CONTRAT_ACS_C Then
					Dim res = MsgBox("Option tiers payant coordonné choisie et contrat complémentaire présent" & Chr(13) & Chr(10) & "Voulez-vous faire du TP coordonné?", vbYesNoCancel)
					If res = vbCancel Then
						gererLeTiersPayantCoordonne = False
						Exit Function
					ElseIf res = vbYes Then
						' On Yes, the contract is swapped for the matching ACS number, routing is
						' forced to "RO" and the complementary data and mutual arrays are emptied.
						' ReDim with count 0 keeps only slot 0, which 1-based loops ignore. On No,
						' nothing is changed.
						modifAutoContrat = True
						If s3 = "12" Then
							contrat = NO_CONTRAT_ACS_A
						ElseIf s3 = "13" Then
							contrat = NO_CONTRAT_ACS_B
						ElseIf s3 = "14" Then
							contrat = NO_CONTRAT_ACS_C
						End If
						routage = "RO"
						If VITALE.cbenef(indexBeneficiaire).nbdonneescomp > 0 Then
							VITALE.cbenef(indexBeneficiaire).nbdonneescomp = 0
							ReDim VITALE.cbenef(indexBeneficiaire).donneescomp(VITALE.cbenef(indexBeneficiaire).nbdonneescomp)
						End If
						If VITALE.cbenef(indexBeneficiaire).nbmutuelle > 0 Then
							VITALE.cbenef(indexBeneficiaire).nbmutuelle = 0
							VITALE.cbenef(indexBeneficiaire).nbpermutuelle = 0
							ReDim VITALE.cbenef(indexBeneficiaire).mutuelle(VITALE.cbenef(indexBeneficiaire).nbmutuelle)
							ReDim VITALE.cbenef(indexBeneficiaire).perdmut(VITALE.cbenef(indexBeneficiaire).nbpermutuelle)
						End If
					End If
				End If
			End If
		End If
		If TPACS.optionTPACS = OptionTPCoodonne.REMBAVECACS Then
			' estcontratcompACS yields a letter A, B or C, or an empty string, in which case this
			' block does nothing.
			Dim fromThisContract = TPACS.estcontratcompACS(indexBeneficiaire, en_AME)
			If fromThisContract <> "" Then
				If contrat = NO_CONTRAT_ACS_A Or contrat = NO_CONTRAT_ACS_B Or contrat = NO_CONTRAT_ACS_C Then

					' The contract is already ACS. Yes forces TOPM and keeps it, No clears contrat
					' and routage, and Cancel aborts.
					Dim res = MsgBox("Vous ne pouvez pas facturer de part complémentaire avec ce contrat mutuelle" & Chr(13) & Chr(10) & "Voulez-vous facturer la part complémentaire en TOPM ?", vbYesNoCancel)
					If res = vbYes Then
						ACSTOPMforce = True
					ElseIf res = vbNo Then
						contrat = ""
						routage = ""
					Else
						gererLeTiersPayantCoordonne = False
						Exit Function
					End If
				ElseIf contrat = "" Then
					Dim res = MsgBox("En absence de contrat ACS, voulez-vous facturer la part complémentaire en TOPM ?", vbYesNoCancel)

					' Yes forces TOPM and, for letters A, B or C, sets the matching ACS contract,
					' coordinated payment and "RO" routing. Any other letter only sets the force
					' flag.
					If res = vbYes Then
						ACSTOPMforce = True
						If fromThisContract = "A" Then
							contrat = NO_CONTRAT_ACS_A
							facfse.ident.tpcoordonne = True
							routage = "RO"
						ElseIf fromThisContract = "B" Then
							contrat = NO_CONTRAT_ACS_B
							facfse.ident.tpcoordonne = True
							routage = "RO"
						ElseIf fromThisContract = "C" Then
							contrat = NO_CONTRAT_ACS_C
							facfse.ident.tpcoordonne = True
							routage = "RO"
						End If
					ElseIf res <> vbNo Then
						gererLeTiersPayantCoordonne = False
						Exit Function
					End If
				End If
			End If
		End If

		gererLeTiersPayantCoordonne = True
	End Function


    ''' <summary>
    ''' When the beneficiary has exactly one mutual entry, no mutual period and no complementary
    ''' data, it creates a single period and reports droitsMutuelleSansDateDeValidite True.
    ''' Otherwise it reports False and sets the end of the last complementary record and of the last
    ''' mutual period to date_de_reference_AMC. It also records AMO/AMC forcing codes. Both paths
    ''' then reinitialise mutual data through initializeADRMutuelleFromVitale.
    ''' </summary>
    Public Sub Prolonger_la_Validite_des_droits_complementaires(ByVal index_beneficiaire As Short,
     ByRef droitsMutuelleSansDateDeValidite As Boolean, ByVal num_contrat As String, ByVal utiliseAdrPourMutuelle As Boolean)

        'Prolongement du droit pendant un an de la date d'examen
        If VITALE.cbenef(index_beneficiaire).nbpermutuelle = 0 And VITALE.cbenef(index_beneficiaire).nbmutuelle = 1 And VITALE.cbenef(index_beneficiaire).nbdonneescomp = 0 Then
            VITALE.cbenef(index_beneficiaire).nbpermutuelle = 1
            ReDim VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle)
            ' The block starts as whatever SSVBuffer2Bloc returns for tbv, then its type and field
            ' array are overwritten below.
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
            ' ReDim without Preserve drops the fields from the buffer and leaves exactly the two
            ' date slots, matching FieldsCount 2.
            ReDim VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(1)
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).FieldsCount = 2
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Type = 108
            If Not interface_librairie.okPatientBase Then

                ' The same reference date for start and end makes a period that begins and ends on
                ' that day.
                VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = Support.Format(date_de_reference_AMC, "yyyymmdd0000")
                VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = Support.Format(date_de_reference_AMC, "yyyymmdd0000")

            Else

                ' With okPatientBase the period comes from the patient base instead; the True flag
                ' distinguishes this creation path from the extension path.
                interface_librairie.SetPeriodesMutuelleDeBasePatient(index_beneficiaire, True)

            End If

            ' CMU contracts set cbvforcagecmu and add AMO forcing "N".
            If num_contrat = NO_CONTRAT_CMU Or num_contrat = NO_CONTRAT_CMU_BIS Then
                cbvforcagecmu = True
                ajouteforcageAMO("N")
            End If

            droitsMutuelleSansDateDeValidite = True
        Else
            droitsMutuelleSansDateDeValidite = False

            If VITALE.cbenef(index_beneficiaire).nbdonneescomp > 0 Then
                ' AMC forcing "D" is added unless the last complementary record's treatment
                ' indicator is "63"; its end of validity is moved either way.
                If VITALE.cbenef(index_beneficiaire).donneescomp(VITALE.cbenef(index_beneficiaire).nbdonneescomp).Fields(VITALE_COMPL_INDICTRT) <> "63" Then
                    ajouteforcageAMC("D")
                End If
                VITALE.cbenef(index_beneficiaire).donneescomp(VITALE.cbenef(index_beneficiaire).nbdonneescomp).Fields(VITALE_COMPL_FINVALID) = Support.Format(date_de_reference_AMC, "yyyymmdd0000")
            End If
            If VITALE.cbenef(index_beneficiaire).nbpermutuelle > 0 Then
                If VITALE.cbenef(index_beneficiaire).nbmutuelle > 0 Then
                    ' The last mutual entry's identifier is compared with three CMU numbers: a
                    ' match adds forcing "N", anything else adds "D". With no mutual entry, "D" is
                    ' added as well.
                    If Trim(VITALE.cbenef(index_beneficiaire).mutuelle(VITALE.cbenef(index_beneficiaire).nbmutuelle).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU Or Trim(VITALE.cbenef(index_beneficiaire).mutuelle(VITALE.cbenef(index_beneficiaire).nbmutuelle).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_BIS Or Trim(VITALE.cbenef(index_beneficiaire).mutuelle(VITALE.cbenef(index_beneficiaire).nbmutuelle).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_TER Then
                        cbvforcagecmu = True
                        ajouteforcageAMO("N")
                    Else
                        ajouteforcageAMO("D")
                    End If
                Else
                    ajouteforcageAMO("D")
                End If
                If Not interface_librairie.okPatientBase Then
                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = Support.Format(date_de_reference_AMC, "yyyymmdd0000")

                    ' The start field is read as characters 1–4 year, 5–6 month and 7–8 day, and
                    ' rebuilt as dd/mm/yyyy so IsDate and CDate can parse it.
                    Dim datevitaledebutdroits As String = Mid(VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" &
                        Mid(VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" &
                        Mid(VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)

                    If IsDate(facfse.ident.datpres) And IsDate(datevitaledebutdroits) Then
                        ' A positive DateDiff means the recorded start is later than the
                        ' prescription date, so the start is pulled back to cover the
                        ' prescription.
                        If DateDiff(DateInterval.Day, CDate(facfse.ident.datpres), CDate(datevitaledebutdroits)) > 0 Then
                            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = Support.Format(facfse.ident.datpres, "yyyymmdd0000")
                        End If
                    End If
                    ' Without a usable prescription date, the first entered act date of saisiefse
                    ' plays the same role.
                    If Not IsDate(facfse.ident.datpres) And IsDate(datevitaledebutdroits) And IsDate(saisiefse(0).datesaisie) Then
                        If DateDiff(DateInterval.Day, CDate(saisiefse(0).datesaisie), CDate(datevitaledebutdroits)) > 0 Then
                            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = Support.Format(CDate(saisiefse(0).datesaisie), "yyyymmdd0000")
                        End If
                    End If
                Else
                    interface_librairie.SetPeriodesMutuelleDeBasePatient(index_beneficiaire, False)
                End If
            End If
        End If


        ' Both branches call the same routine; the flag is simply passed through.
        If utiliseAdrPourMutuelle Then
            initializeADRMutuelleFromVitale(True)
        Else
            initializeADRMutuelleFromVitale(False)
        End If


    End Sub
    ''' <summary>
    ''' Reads the complementary record at the global index windcomp, not the last one. It decodes
    ''' its packed EDI field by position, and only first characters "1" and "2" lead to a message.
    ''' </summary>
    Sub affiche_infos_complementaire(ByVal index_beneficiaire As Short)
        Dim msg As String
        If VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI) <> "" Then
            ' "1" carries one convention type in characters 2–3 and one secondary criterion in
            ' 4–6.
            Select Case Left(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 1)
                Case "1"
                    msg = "Type de convention : "
                    msg = msg & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 2, 2)
                    msg = msg & vbCrLf
                    msg = msg & "Critère secondaire : "
                    msg = msg & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 4, 3)
                    MsgBox(msg)
                Case "2"
                    ' "2" carries two convention types in characters 2–3 and 4–5, then up to four
                    ' 3-character criteria starting at 6, 9, 12 and 15.
                    msg = "Types de conventions : "
                    msg = msg & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 2, 2)
                    msg = msg & " / " & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 4, 2)
                    msg = msg & vbCrLf
                    msg = msg & "Critères secondaires : "
                    msg = msg & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 6, 3)
                    ' Mid returns an empty string past the end of the field, so a shorter field
                    ' simply drops the trailing criteria without separators.
                    If Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 9, 3) <> "" Then
                        msg = msg & " / " & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 9, 3)
                    End If
                    If Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 12, 3) <> "" Then
                        msg = msg & " / " & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 12, 3)
                    End If
                    If Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 15, 3) <> "" Then
                        msg = msg & " / " & Mid(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI), 15, 3)
                    End If
                    MsgBox(msg)
            End Select
        End If


    End Sub
#End Region

End Module
'Extrait les données de Vitale
