' Computes, for every entered invoice line and each prestation it points to, the reimbursement
' base, the compulsory-insurance (AMO) rate and amount, and the complementary amount. It also
' writes the ALD/situation coverage back to the line, and hands off to STS tarification at the end
' when that mode is on. A single routine does the work in two passes over the saisiefse lines; the
' module-level counters trindfse1 and trindfse2 index each line's prestfac slots, which point into
' facfse.prest. The first pass prices NGAP and CCAM prestations through tauxremb and tauxrembCCAM.
' TC4TC5 then runs, and the second pass recomputes AMO and complementary amounts for CCAM
' prestations only, so it works on whatever TC4TC5 left. Option Compare Text makes every string
' comparison here case-insensitive, so codes such as "ik" or "g" match their upper-case forms.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Module ssvfse
    ''' <summary>
    ''' Expects situec to select a situation in situcps and benec a beneficiary in VITALE.benef.
    ''' Results are written in place into facfse.prest entries and saisiefse lines, and
    ''' forcagemontantaindiquer reports whether a forced amount was met. The Formsoin check boxes
    ''' (Check4, actserie, checkPrevention, mdfse(2), CASAME) are read directly, so they must
    ''' reflect the current entry before this runs.
    ''' </summary>
    Public Sub calculbasetauxremb()
        Dim montantmajo As Double
        Dim guichetouvert As Boolean
        ' Temporaries for the rate computed from reference-date coverage when it differs from
        ' service-date coverage. In VB.NET the trailing As Short types both codjustifsitu and
        ' tauxrembsitu, while rembcompsitu is a Double.
        Dim rembcompsitu As Double, codjustifsitu, tauxrembsitu As Short
        Dim reponse As String
        ' Holds the prestation's rembcomp as it stood before this prestation's rate call. It is
        ' passed to tauxremb in the position where the comparison call passes rembcompsitu.
        Dim perior As Double
        Dim rr As Integer
        Dim specialite As String
        ' Flag 'O' or 'N' passed to every rate routine, set per prestation from its justification
        ' code.
        Dim neuro As String = ""
        Dim mess1 As String
        Dim actess As Boolean
        Dim zonetarif As String = ""
        Dim regime As Short
        specialite = ""
        ' Reset on each call so it reports only forced amounts met during this calculation. NGAP
        ' forcing code '5' or donneeforcee(4) on a CCAM prestation sets it True.
        forcagemontantaindiquer = False
        ' Nothing is computed when no situation is selected (situec 0), since every later step
        ' reads situcps(situec).
        If situec = 0 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        ' Empty ALD and accident flags default to 'N'; accfse is handed to each rate call below.
        If facfse.ident.aldfse = "" Then facfse.ident.aldfse = "N"
        If facfse.ident.accfse = "" Then facfse.ident.accfse = "N"
        ' BC1 and BC99 run with situation field 12 before any prestation is priced, so whatever
        ' they set up is in place for both passes.
        BC1(situcps(situec).Fields(12))
        BC99(situcps(situec).Fields(12))
        mess1 = ""
        reponse = ""
        ' Without beneficiary data there is no birth date, ALD or situation to feed the rate
        ' routines, so the routine stops here.
        If VITALE.benef Is Nothing Then Exit Sub
        If VITALE.benef(benec).FieldsCount = 0 Then Exit Sub
        trindfse1 = 0
        ' First pass: lines are scanned from index 0. The scan stops at the first line with both
        ' prestation and date empty, or after index 201. A line carrying only one of the two is
        ' passed over without stopping the scan.
        While saisiefse(trindfse1).prestasaisie <> "" Or saisiefse(trindfse1).datesaisie <> ""
            If saisiefse(trindfse1).prestasaisie = "" And saisiefse(trindfse1).datesaisie = "" Then Exit While
            ' Only lines with both a prestation and a date are priced.
            If saisiefse(trindfse1).prestasaisie <> "" And saisiefse(trindfse1).datesaisie <> "" Then

                ' A line with no executant identifier takes its specialty and tariff zone from
                ' situation fields 13 and 14. Otherwise the line's own executant supplies them, so
                ' a line performed by another practitioner is priced with that practitioner's
                ' values.
                If Trim(saisiefse(trindfse1).executantligne.numident) = "" Then
                    specialite = situcps(situec).Fields(13)
                    zonetarif = situcps(situec).Fields(14)
                Else
                    specialite = saisiefse(trindfse1).executantligne.specia
                    zonetarif = saisiefse(trindfse1).executantligne.zonetarif
                End If

                ' trindfse2 walks slots 0 to 201 of this line's prestfac array; each slot holds an
                ' index into facfse.prest.
                trindfse2 = 0
                While True
                    ' When benec or situec is not positive, no slot is processed, but the counter
                    ' still runs to its limit.
                    If benec > 0 And situec > 0 Then

                        ' A zero slot marks the end of this line's prestations, so facfse.prest
                        ' index 0 is never reached through this pass.
                        If saisiefse(trindfse1).prestfac(trindfse2) = 0 Then Exit While
                        ' Keeps the complementary amount from before this computation for the rate
                        ' call below.
                        perior = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp
                        ' Non-empty, non-CCAM prestations take the NGAP path and CCAM ones go to
                        ' the Else branch. An entry that is neither has its base and rate cleared.
                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" And Not facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM Then

                            ' The base is cleared before recomputation, except for LPP items,
                            ' which keep their existing base. If a Case Else line has no valid
                            ' date, a non-LPP base therefore stays 0.
                            If typenomenclature(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed) <> "LPP" Then
                                facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                            End If
                            ' Kilometre-type codes are priced by rembkilom1 from quantity and
                            ' tariff zone; every other non-empty code goes through baseremb.
                            Select Case facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed
                                Case "IK", "IKM", "IKS"
                                    ' rembkilom1 receives the code twice, along with quantity,
                                    ' paid amount, base and count; the base it leaves then feeds
                                    ' calculbaserembthAMO_NGAP.
                                    rr = rembkilom1(facfse.ident.datfse, typps, situcps(situec).Fields(12), Val(specialite), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, zonetarif, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                    ' baserembthAMO is derived from the fresh base, so this call
                                    ' must follow rembkilom1.
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(saisiefse(trindfse1).datesaisie))
                                Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                                    rr = rembkilom1(facfse.ident.datfse, typps, situcps(situec).Fields(12), Val(specialite), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, zonetarif, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                    ' For these codes neuro is 'O' only when the justification
                                    ' code is 3 and Check4 is unchecked.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 3 And Formsoin.Check4.CheckState <> CheckState.Checked Then
                                        neuro = "O"
                                    Else
                                        neuro = "N"
                                    End If
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(saisiefse(trindfse1).datesaisie))
                                Case ""
                                Case Else
                                    ' HN is forced to qualifdep 'N'. After the rate computation,
                                    ' that value turns into a zero base, rate and baserembthAMO.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "HN" Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N"
                                    End If
                                    ' neuro is decided here, before the prevention box can rewrite
                                    ' codjustif to 7, so it reflects the code as entered. With
                                    ' typps 'H', a code 7 also counts.
                                    If (facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 3 Or (typps = "H" And facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7)) And Formsoin.Check4.CheckState <> CheckState.Checked Then
                                        neuro = "O"
                                    Else
                                        neuro = "N"
                                    End If
                                    ' Prevention sets code 7. Without prevention a leftover 7 is
                                    ' reset to 0, so unticking the box undoes the forcing made by
                                    ' an earlier run.
                                    If Formsoin.checkPrevention.CheckState = CheckState.Checked Then
                                        'la TCEC code 7 => 0.00 % quand c'est de la prévetion
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7
                                    ElseIf facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7 Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 0
                                    End If
                                    ' baseremb and baserembthAMO are recomputed only for a valid
                                    ' date; otherwise the base cleared above stays 0.
                                    If IsDate(saisiefse(trindfse1).datesaisie) Then
                                        ' The coefficient passed is coefficient / diviseur rounded
                                        ' by arrondi1; for example, 3 / 2 gives 1.5. With diviseur
                                        ' 0, the Double division yields infinity or NaN rather
                                        ' than raising an error. The service date is given for
                                        ' both date arguments, followed by Now and a fixed date
                                        ' string.
                                        rr = baseremb(CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie), Now, "01/01/1997", typps, Val(specialite), situcps(situec).Fields(12), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), Trim(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).complementp), "", zonetarif, "", "", facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).naturemajo, montantmajo, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(saisiefse(trindfse1).datesaisie))
                                    End If
                            End Select
                            ' mess1 is 'O' when the justification code is 1. It is computed after
                            ' the Select, so it sees any prevention rewrite of the code.
                            If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 1 Then
                                mess1 = "O"
                            Else
                                mess1 = "N"
                            End If
                            ' reponse mirrors Check4; together with mess1 and neuro it is passed
                            ' to the rate routines.
                            If Formsoin.Check4.CheckState = CheckState.Checked Then
                                reponse = "O"
                            Else
                                reponse = "N"
                            End If
                            ' actess is True when the actserie box is unchecked. It feeds both the
                            ' rate calls and the choice of coverage date below.
                            If Formsoin.actserie.CheckState <> CheckState.Checked Then
                                actess = True
                            Else
                                actess = False
                            End If
                            ' Rates are computed only for a valid service date, since each branch
                            ' inside converts datesaisie with CDate.
                            If IsDate(saisiefse(trindfse1).datesaisie) Then
                                ' Test mode applies when key testsituationjc in section general of
                                ' the tcecini file is 1 and VITALE_TYPE_LECTURE is 0. The user is
                                ' then prompted to overwrite the régime, ALD and situation card
                                ' fields for each prestation, and the values typed stay in VITALE
                                ' for later prestations.
                                If GetPrivateProfileint("general", "testsituationjc", 0, tcecini) = 1 Then
                                    If VITALE_TYPE_LECTURE = 0 Then
                                        VITALE.assure.Fields(VITALE_CODE_REGIME) = InputBox("Test code Régime", "Tests QA", VITALE.assure.Fields(VITALE_CODE_REGIME))
                                        VITALE.benef(benec).Fields(VITALE_ALD) = InputBox("Test code ALD", "Tests QA", VITALE.benef(benec).Fields(VITALE_ALD))
                                        VITALE.benef(benec).Fields(VITALE_SITUATION) = InputBox("Test situation", "Tests QA", VITALE.benef(benec).Fields(VITALE_SITUATION))
                                    End If
                                End If
                                ' Invoices without a card, or with mdfse(2) ticked and no card
                                ' present, take coverage from situationsansvitale instead of the
                                ' card's ALD and situation fields.
                                If facfse.ident.fsesansvitale Or (Formsoin.mdfse(2).Checked And Not vitpresente) Then
                                    regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                    ' The birth date is rebuilt from card field characters 7-8,
                                    ' 5-6 and 1-4, so '20010315' becomes '15/03/2001'. The régime
                                    ' is the numeric value of the card's régime field converted to
                                    ' Short.
                                    rr = tauxremb(regime, typps, Val(specialite), situationsansvitale, saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                    ' A non-empty manual situation is split into its first
                                    ' character as ALD and its last four as situation; for
                                    ' example, '20100' gives '2' and '0100'.
                                    If situationsansvitale <> "" Then
                                        saisiefse(trindfse1).couvertureligne.ald = Left(situationsansvitale, 1)
                                        saisiefse(trindfse1).couvertureligne.situation = Right(situationsansvitale, 4)
                                    End If
                                Else 'FSE avec vitale
                                    ' And binds tighter than Or, so typps 'H' or 'B' always enters
                                    ' this branch. Any other type enters only when actserie is
                                    ' ticked (actess False), soinsdentaires is False, and the
                                    ' régime is neither 3 nor 4.
                                    If typps = "H" Or typps = "B" Or Not actess And Not soinsdentaires And Not Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 4 And Not Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 3 Then
                                        Dim ald As String
                                        Dim situ As String
                                        Dim aldsaisie As String
                                        ' Coverage is read twice: voirald/voirsitu against
                                        ' date_de_reference_AMO, then the bis variants with the
                                        ' service date as both dates. Each pair is joined as ALD
                                        ' plus four-digit situation; for example, '1' and '100'
                                        ' give '10100'.
                                        ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                        situ = voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                        aldsaisie = ald & VB6.Format(situ, "0000")
                                        ald = voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie))
                                        situ = voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie))
                                        Dim situligne As String
                                        situligne = ald & VB6.Format(situ, "0000")
                                        ' When the two coverages differ, a rate is computed for
                                        ' each and the higher one wins. When they match, a single
                                        ' call suffices.
                                        If aldsaisie <> situligne Then
                                            'S'il faut la situation année - 1 le code CPAM ne se met pas à jour aprés le où les renseignements sont pris ou apres la fin de l'ALD
                                            'donc ici on est dans ce cas et il faut refaire un appel lace
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            ' This call's rate, complementary and justification
                                            ' outputs go to the three temporaries rather than to
                                            ' the prestation. A negative return skips the
                                            ' comparison, and the prestation keeps its earlier
                                            ' values.
                                            rr = tauxremb(regime, typps, Val(specialite), voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, tauxrembsitu, rembcompsitu, codjustifsitu)
                                            If rr < 0 Then

                                            Else
                                                ' The line's coverage is first set to the
                                                ' reference-date values; it is replaced only if the
                                                ' service-date rate wins below.
                                                saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                                saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                                regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                                ' The second call prices the service-date coverage
                                                ' directly into the prestation's rate, perior and
                                                ' justification code.
                                                rr = tauxremb(regime, typps, Val(specialite), voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie)), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                                ' If the service-date call fails, the reference-date
                                                ' results are copied in, so the prestation still
                                                ' ends with a rate.
                                                If rr < 0 Then
                                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = tauxrembsitu
                                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = rembcompsitu
                                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = codjustifsitu
                                                Else
                                                    ' The higher rate wins, and a tie keeps the
                                                    ' service-date result. Reference 100 against service
                                                    ' date 70 keeps 100 with the reference coverage
                                                    ' already on the line. Reference 70 against service
                                                    ' date 100 keeps 100 and switches the line to
                                                    ' service-date coverage.
                                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb < tauxrembsitu Then
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = tauxrembsitu
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = rembcompsitu
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = codjustifsitu
                                                    Else
                                                        saisiefse(trindfse1).couvertureligne.ald = voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie))
                                                        saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(saisiefse(trindfse1).datesaisie), CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' The coverages agree, so one call with the
                                            ' reference-date coverage fills the prestation
                                            ' directly.
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            rr = tauxremb(regime, typps, Val(specialite), voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                            saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                            saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                        End If
                                    Else
                                        ' The remaining cases are other types with actserie
                                        ' unchecked, dental care, or régime 3 or 4. Unless the
                                        ' régime is 3 with actserie ticked, coverage is read for
                                        ' the service date against the reference date.
                                        If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 3 Or actess Then
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            rr = tauxremb(regime, typps, Val(specialite), voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                            saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                            saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                        Else
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            ' Régime 3 with actserie ticked evaluates ALD and
                                            ' situation at date_de_reference_AMO for both dates,
                                            ' and the line records that same coverage.
                                            rr = tauxremb(regime, typps, Val(specialite), voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                            saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO)
                                            saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000")
                                        End If
                                    End If
                                End If
                                ' This is applied after the rate. qualifdep 'G' removes the AMO
                                ' rate and the complementary amount, so rembamo below becomes 0
                                ' minus any mtm.
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "G" Then
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                End If
                                ' qualifdep 'N' clears base, rate and baserembthAMO before rembamo
                                ' is derived. HN codes reach here through the forcing in the
                                ' Select above.
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N" Then
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                    ' 2012 pas de remboursement AMO ni participation, ni baserembthAMO pour les forfaits du CMU pour les prestas NGAP
                                    If estforfaitdentaireCMU(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed) Then
                                        ' For CMU dental forfaits the justification code is
                                        ' cleared as well.
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 0
                                    End If
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = 0
                                End If
                                ' calculmtmhorsparcours must run before rembamo, since mtm is
                                ' subtracted from it.
                                rr = calculmtmhorsparcours(trindfse1, trindfse2)
                                'forcage de la base de remboursement par l'utilisateur
                                If forcagerembamoacteNGAP(saisiefse(trindfse1).prestfac(trindfse2)) Then

                                Else
                                    ' rembamo is the rounded (rounded base × rate / 100), minus
                                    ' the rounded mtm. For example, base 25, rate 70 and mtm 0
                                    ' give 25 × 70 / 100 = 17.5 before rounding. The step is
                                    ' skipped when the user forced this NGAP amount, so the forced
                                    ' value is kept.
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1((arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100)) - arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                End If
                                ' With a rate above 100, the AMO amount can exceed the fee, so it
                                ' is capped at montantpaye. For example, base 30 at 110 gives 33,
                                ' which is capped to a fee of 30.
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo > facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                End If

                                ' Forcing codes run 1-based up to nbforcageacteNGAP, and any code
                                ' '5' raises forcagemontantaindiquer.
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).nbforcageacteNGAP > 0 Then
                                    For j As Short = 1 To facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).nbforcageacteNGAP
                                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).forcageacteNGAP(j) = "5" Then forcagemontantaindiquer = True
                                    Next
                                End If

                                ' At niveaupav 3 or above, a PAV entry triggers genereforcagePAV
                                ' on the previous slot of the same line, passing whether that
                                ' entry is CCAM. The trindfse2 > 0 check keeps the index from
                                ' reaching -1 when PAV sits in the first slot.
                                If niveaupav >= 3 Then
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "PAV" Then
                                        If trindfse2 > 0 Then
                                            genereforcagePAV(trindfse1, trindfse2 - 1, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2 - 1)).prestaCCAM)
                                        End If
                                    End If
                                End If
                                ' With STS, complementary amounts are left to STS_Tarification at
                                ' the end of the routine, so nothing is computed or cleared per
                                ' prestation here.
                                If utilisationSTS = True Then

                                Else
                                    If facfse.ident.tpcomp = "O" Then
                                        ' A complementary amount forced by the user is kept.
                                        ' Otherwise an AMC forcing '1' is recorded and the amount
                                        ' is recomputed.
                                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                            AjouterForcageAMC(saisiefse(trindfse1).prestfac(trindfse2), "1")
                                            ' NO_CONTRAT_AME contracts are priced inline rather
                                            ' than through rembcomp.
                                            If enrmut.nocontrat = NO_CONTRAT_AME Then
                                                If Formsoin.CASAME.CheckState = CheckState.Checked Then
                                                    ' With CASAME ticked, the complementary pays the fee
                                                    ' capped at prixunitaire × quantite × denombrement ×
                                                    ' coefficient, plus the night or holiday complement
                                                    ' for complementp 'N' or 'F'. Example with no
                                                    ' complement: 25 × 2 × 1 × 1 = 50, so a fee of 60
                                                    ' gives 50 and a fee of 40 gives 40.
                                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye > (facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).denombrement * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient + IIf(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).complementp = "N", complementprestationnuit, 0) + IIf(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).complementp = "F", complementprestationferie, 0)) Then
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).denombrement * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient + IIf(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).complementp = "N", complementprestationnuit, 0) + IIf(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).complementp = "F", complementprestationferie, 0)
                                                    Else
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                                    End If
                                                Else
                                                    ' Without CASAME, the complementary covers what AMO
                                                    ' leaves of the smaller of fee and base. For
                                                    ' example, base 25, rembamo 17.5 and fee 30 give
                                                    ' 7.5, while a fee of 20 gives 2.5.
                                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye > facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb Then
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb - facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo
                                                    Else
                                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye - facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo
                                                    End If
                                                End If
                                            Else
                                                ' Other contracts go through rembcomp with the
                                                ' enrmut contract, fee, base, rate, code,
                                                ' coefficient and quantity. Its result lands in res,
                                                ' and the prestation's rembcomp is passed as the
                                                ' last argument.
                                                res = rembcomp(enrmut, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                            End If
                                        End If
                                    Else
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0 'pas de parti complémentaire si l'on est en tpcomp = N
                                    End If
                                End If
                            End If
                        Else
                            ' CCAM prestations with a code are priced here; a CCAM entry without a
                            ' code is left untouched.
                            If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM Then
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" Then
                                    ' An empty code is left alone because Asc on an empty string
                                    ' raises an error; a code starting with a null character
                                    ' becomes a single space.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = "" Then
                                    ElseIf Asc(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM) = 0 Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = " "
                                    End If
                                    ' Coverage is recorded before the rate call. It defaults to
                                    ' ALD '0' and situation '0100' when the beneficiary has no
                                    ' fields.
                                    If VITALE.benef(benec).FieldsCount = 0 Then
                                        saisiefse(trindfse1).couvertureligne.ald = "0"
                                        saisiefse(trindfse1).couvertureligne.situation = "0100"
                                    Else
                                        saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                        saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                    End If

                                    ' Specialty and zone are re-derived by the same rule as at the
                                    ' top of the line.
                                    If Trim(saisiefse(trindfse1).executantligne.numident) = "" Then
                                        specialite = situcps(situec).Fields(13)
                                        zonetarif = situcps(situec).Fields(14)
                                    Else
                                        specialite = saisiefse(trindfse1).executantligne.specia
                                        zonetarif = saisiefse(trindfse1).executantligne.zonetarif
                                    End If

                                    ' For CCAM, neuro depends only on codjustifCCAM '3', without
                                    ' the Check4 test used for NGAP. mess1 and reponse are not
                                    ' recomputed here; they keep the values from the last NGAP
                                    ' prestation, or empty strings if there was none.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = "3" Then
                                        neuro = "O"
                                    Else
                                        neuro = "N"
                                    End If

                                    If Formsoin.actserie.CheckState <> CheckState.Checked Then
                                        actess = True
                                    Else
                                        actess = False
                                    End If

                                    ' This uses the same card-less test as NGAP. tauxrembCCAM also
                                    ' receives the base, the hors-forfait base, baserembthAMO, the
                                    ' facfse.prest index, the line index, donneeforcee entries 0
                                    ' and 4, and the grouping code.
                                    If facfse.ident.fsesansvitale Or (Formsoin.mdfse(2).Checked And Not vitpresente) Then
                                        regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                        rr = tauxrembCCAM(regime, typps, CStr(Val(specialite)), situationsansvitale, saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, saisiefse(trindfse1).prestfac(trindfse2), trindfse1, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(0), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4))
                                        If situationsansvitale <> "" Then
                                            saisiefse(trindfse1).couvertureligne.ald = Left(situationsansvitale, 1)
                                            saisiefse(trindfse1).couvertureligne.situation = Right(situationsansvitale, 4)
                                        End If
                                    Else 'FSE avec vitale
                                        ' With no beneficiary fields, the fixed coverage string
                                        ' '00100' is passed, and the line gets ALD '0' and
                                        ' situation '0100'.
                                        If VITALE.benef(benec).FieldsCount = 0 Then
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            rr = tauxrembCCAM(regime, typps, CStr(Val(specialite)), "00100", saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, saisiefse(trindfse1).prestfac(trindfse2), trindfse1, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(0), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4))
                                            saisiefse(trindfse1).couvertureligne.ald = "0"
                                            saisiefse(trindfse1).couvertureligne.situation = "0100"
                                        Else
                                            regime = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))
                                            ' With card data, the rate uses ALD and situation at
                                            ' the service date relative to date_de_reference_AMO.
                                            ' Unlike NGAP, there is no comparison with the
                                            ' service-date-only coverage.
                                            rr = tauxrembCCAM(regime, typps, CStr(Val(specialite)), voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000"), saisiefse(trindfse1).ald, facfse.ident.accfse, CDate(saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, actess, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), mess1, neuro, reponse, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, perior, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, saisiefse(trindfse1).prestfac(trindfse2), trindfse1, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(0), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4))
                                            saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                            saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")

                                        End If
                                    End If
                                    'ici calcul du remboursement de la prestation
                                    rr = calculmtmhorsparcours(trindfse1, trindfse2)
                                    ' When donneeforcee(4) is set, the forced AMO amount is kept.
                                    ' Otherwise rembamo follows the NGAP formula, using the mtm
                                    ' just refreshed by calculmtmhorsparcours.
                                    If Not facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4) Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1((arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100)) - arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                    End If
                                    ' This is the same cap at montantpaye as NGAP for rates above
                                    ' 100.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo > facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                    End If


                                    ' A forced AMO amount on any CCAM prestation raises
                                    ' forcagemontantaindiquer.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4) Then forcagemontantaindiquer = True

                                    ' PAV handling is the same as for NGAP, applied to the
                                    ' previous slot of the line.
                                    If niveaupav >= 3 Then
                                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "PAV" Then
                                            If trindfse2 > 0 Then
                                                genereforcagePAV(trindfse1, trindfse2 - 1, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2 - 1)).prestaCCAM)
                                            End If
                                        End If
                                    End If

                                    ' The complementary is computed as for NGAP but without the
                                    ' AME special case, so every contract goes through rembcomp.
                                    If utilisationSTS = True Then

                                    Else
                                        If facfse.ident.tpcomp = "O" Then
                                            If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                                AjouterForcageAMC(saisiefse(trindfse1).prestfac(trindfse2), "1")
                                                res = rembcomp(enrmut, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                            End If
                                        Else
                                            facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0 'pas de parti complémentaire si l'on est en tpcomp = N
                                        End If
                                    End If

                                    ' Here qualifdep is applied after rembamo and rembcomp were
                                    ' computed, so this pass leaves those amounts as they are. The
                                    ' second pass then recomputes rembamo, and where applicable
                                    ' rembcomp, from the values as they stand after this clearing.
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "G" Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                    End If
                                    If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N" Then
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                    End If
                                End If
                            Else
                                ' A non-CCAM entry with no code has its base and rate cleared.
                                facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                            End If
                        End If
                    End If
                    ' The slot scan ends after index 201 even without a zero terminator.
                    trindfse2 = trindfse2 + 1
                    If trindfse2 > 201 Then Exit While
                End While
            End If
            ' The line scan is capped at index 201.
            trindfse1 = trindfse1 + 1
            If trindfse1 > 201 Then Exit While
        End While
        ' TC4TC5 runs between the passes, after every prestation has its base and rate, so the
        ' second pass works on what it leaves.
        TC4TC5(situcps(situec).Fields(12))
        trindfse1 = 0
        ' Second pass: every line index from 0 to 201 is visited, with no stop at the first empty
        ' line; only lines with both prestation and date are used.
        While True
            If saisiefse(trindfse1).prestasaisie <> "" And saisiefse(trindfse1).datesaisie <> "" Then
                If Trim(saisiefse(trindfse1).executantligne.numident) = "" Then
                    specialite = situcps(situec).Fields(13)
                    zonetarif = situcps(situec).Fields(14)
                Else
                    specialite = saisiefse(trindfse1).executantligne.specia
                    zonetarif = saisiefse(trindfse1).executantligne.zonetarif
                End If

                'si pas de tpt, pas de calcul d'AMO
                If benec <> 0 Then
                    ' All 202 slots are visited with no stop at a zero slot; only CCAM entries
                    ' with a code are recomputed.
                    trindfse2 = 0
                    While True


                        ' Coverage, mtm, rembamo and the cap are recomputed in the same order as
                        ' in the first pass. tauxrembCCAM is not called again, so the rate already
                        ' stored on the prestation is reused.
                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM Then
                            If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" Then
                                saisiefse(trindfse1).couvertureligne.ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie))
                                saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(trindfse1).datesaisie)), "0000")
                                rr = calculmtmhorsparcours(trindfse1, trindfse2)
                                If Not facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(4) Then
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1((arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100)) - arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                End If
                                If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo > facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                    facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembamo = facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                End If

                                ' The complementary recomputation mirrors the first pass but
                                ' records no AMC forcing.
                                If utilisationSTS = True Then

                                Else
                                    If facfse.ident.tpcomp = "O" Then
                                        If facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                            res = rembcomp(enrmut, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).baseremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).coefficient / facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).diviseur), facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).quantite, facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                        End If
                                    Else
                                        facfse.prest(saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0 'pas de parti complémentaire si l'on est en tpcomp = N
                                    End If
                                End If
                            End If
                        End If
                        trindfse2 = trindfse2 + 1
                        If trindfse2 > 201 Then Exit While
                    End While
                End If
            End If
            trindfse1 = trindfse1 + 1
            If trindfse1 > 201 Then Exit While
        End While

        ' With STS, complementary amounts for the whole invoice come from a single
        ' STS_Tarification call made after both passes.
        If facfse.ident.tpcomp = "O" And utilisationSTS Then
            If guichetouvert = True Then initSTSfds()
            STS_Tarification(False, STS_DernierMotifAppel, 0, False)
        End If


        ' Restores the cursor set to waiting at the start of the routine.
        Cursor.Current = Cursors.Default
    End Sub

End Module
