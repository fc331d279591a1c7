Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Imports VB = Microsoft.VisualBasic

Partial Public Module ssvfse
    ''' <summary>
    ''' For each entered line and each of its acts, computes base, rate, AMO amount and
    ''' complementary amount, and stores them in Strfse.facfse.prest. A first pass handles NGAP and
    ''' CCAM acts. After TC4TC5, a second pass recomputes CCAM coverage, AMO and complementary
    ''' amounts. trindfse1 and trindfse2 are not local and keep their final values after the call.
    ''' </summary>
    Sub calculbasetauxremb()

        ' Local flag read only after both passes, where it decides whether initSTSfds runs ahead
        ' of STS_Tarification. It starts False here, and the kilometric and displacement branches
        ' of the first pass set it to False again for each of their acts.
        Dim mtgenerebrstspl As Boolean
        ' Complementary indicator handed to tauxremb and tauxrembCCAM, either "O" or "N". It is
        ' declared once for the whole call, so it is reassigned for every act, from that act's
        ' justification code, before the act's rate lookup reads it.
        Dim c_cpl As String = ""
        ' Receives the result of every lookup call in this routine. Only the dual-coverage NGAP
        ' rate lookup tests it, where a negative value stops the comparison. Everywhere else the
        ' value is overwritten by the next call without being read.
        Dim i As Integer
        ' Executant specialty used for the current line: field 13 of the current situcps entry
        ' when the line has no executant identifier, otherwise the line's own specialty. Every
        ' lookup receives it through Val, so text that does not start with digits is passed as 0.
        Dim executantcalcule As String = ""
        ' Tariff zone paired with executantcalcule and chosen by the same rule. It is passed to
        ' the kilometric lookup and the tariff base lookup, but no rate lookup receives it.
        Dim zonetarifactecalcule As String = ""

        ' Cleared once per call. The loops only ever set it to True, from an NGAP forcing code "5"
        ' or a forced CCAM amount.
        forcagemontantaindiquer = False

        ' With no selected situation the routine returns before the cursor changes; only
        ' forcagemontantaindiquer has been reset.
        If situec = 0 Then Exit Sub

        'Modif 161107
        Dim mtbase As Double
        ' Short counter over an act's NGAP forcing codes, running from slot 1 to
        ' nbforcageacteNGAP. Slot 0 of forcageacteNGAP is never examined by this routine.
        Dim compte As Short
        ' Declared once for the whole call and refreshed per act. Every NGAP and CCAM rate lookup
        ' of the first pass receives this copy, not the act's rembcomp field, except the second
        ' dual lookup's partner, which writes the act's fields directly.
        Dim mtrembcpl As Double
        ' True for a claim that is not in series. Every rate lookup receives it. In the NGAP
        ' branch it also chooses between the dual-coverage, regime-3 and plain lookups.
        Dim enleve_garde_malade_winnt As Boolean
        ' Rate returned by the first of the two NGAP lookups when the reference-date coverage
        ' differs from the care-date coverage. It is compared with the act's care-date rate, and
        ' the higher of the two is kept.
        Dim tauxrembcouverture As Short
        ' Complementary amount from that same first lookup. It is copied into the act only when
        ' the reference-date result is kept, or when the second lookup fails.
        Dim rembcompcouverture As Short
        ' Justification code from the first lookup. It always moves into the act together with
        ' tauxrembcouverture, never on its own.
        Dim codjustifcouverture As Short

        ' The wait cursor covers the whole calculation. The early exit on situec = 0 comes before
        ' this line, so that path leaves the cursor as it was. Every later path goes through
        ' Finally, which puts the default cursor back.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The Try has no Catch. An exception from any lookup propagates to the caller and leaves
        ' the acts and lines updated so far as they are; only the cursor is reset on the way out.
        Try

        'Ajout 13/05/2021
        BC1(situcps(situec).Fields(12))
        ' BC1 and then BC99 both receive field 12 of the current situcps entry before any line is
        ' read. The routine later passes the same field as the convention to
        ' calculbaserembthAMO_NGAP, to every base lookup and to TC4TC5.
        BC99(situcps(situec).Fields(12))
        ' Set to "O" for an NGAP act whose justification code is 1, else "N". The CCAM branch
        ' passes nocpl without setting it, so a CCAM act receives the value left by the last NGAP
        ' act handled in this call, or an empty string when no NGAP act came first.
        Dim nocpl As String = ""
        ' Same life span as nocpl. It is set for each NGAP act from the claim-wide newborn flag,
        ' and the CCAM branch passes it unchanged, so a CCAM act sees the last NGAP value or an
        ' empty string.
        Dim dernierjourdumois As String = ""
        'Ajout 13/05/2021

        If Not VITALE.benef Is Nothing Then
            ' FieldsCount is used as a Boolean: any non-zero count enters.
            If VITALE.benef(benec).FieldsCount Then
                ' First pass starts at entry 0 of saisiefse. trindfse1 and trindfse2 are shared
                ' module state, not locals. Together they are passed as arguments to
                ' calculmtmhorsparcours, genereforcagePAV, prestasoinsdentairesat, prestaLPPat and
                ' the generators for extra acts.
                trindfse1 = 0
                ' The loop stops at the first entry with both code and date empty. Entries with
                ' only one of them filled are skipped without stopping it.
                Do While Not (Strfse.saisiefse(trindfse1).prestasaisie = "" And Strfse.saisiefse(trindfse1).datesaisie = "")
                    ' Both code and date must be filled for the entry's acts to be computed. This
                    ' test is stricter than the loop condition, which keeps running as long as
                    ' either field is filled.
                    If Strfse.saisiefse(trindfse1).prestasaisie <> "" And Strfse.saisiefse(trindfse1).datesaisie <> "" Then
                        ' A date that does not parse is skipped silently. Its acts keep whatever
                        ' base, rate and amounts an earlier calculation gave them, because the
                        ' second pass also requires a valid date.
                        If VB.IsDate(Strfse.saisiefse(trindfse1).datesaisie) Then
                            ' Dates before 1900 are treated as not entered.
                            If CDate(Strfse.saisiefse(trindfse1).datesaisie).Year >= 1900 Then
                                ' A line with no executant identifier uses fields 13 and 14 of the
                                ' current situcps entry. Otherwise it uses the line's own
                                ' executant specialty and tariff zone.
                                If Trim(Strfse.saisiefse(trindfse1).executantligne.numident) = "" Then
                                    executantcalcule = situcps(situec).Fields(13)
                                    zonetarifactecalcule = situcps(situec).Fields(14)
                                Else
                                    executantcalcule = Strfse.saisiefse(trindfse1).executantligne.specia
                                    zonetarifactecalcule = Strfse.saisiefse(trindfse1).executantligne.zonetarif
                                End If
                                ' Slot index into the line's prestfac list, from 0 to 201. Each
                                ' slot holds an index into the single facfse.prest table, which is
                                ' where all acts of the claim are stored.
                                trindfse2 = 0
                                ' The acts of a line are listed in prestfac, and slot value 0 ends
                                ' the list, so prest(0) is never processed in this pass.
                                Do While trindfse2 <= 201
                                    ' When benec is not positive, the slot index still runs up to
                                    ' 202 but no act is touched.
                                    If benec > 0 And situec > 0 Then
                                        'Recup du montant de la base de remb
                                        If Strfse.saisiefse(trindfse1).prestfac(trindfse2) = 0 Then
                                            ' Leaves only the slot loop. Control then continues
                                            ' with the next saisiefse entry.
                                            Exit Do
                                        End If
                                        ' Resets this act's automatic list to a single slot with
                                        ' default values every time the claim is recalculated.
                                        ReDim Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaauto(0)
                                        ' Complementary amount as it stood before this pass. It is
                                        ' passed to the rate lookups in place of the act's own
                                        ' field.
                                        mtrembcpl = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp


                                        ' NGAP path: an act with a non-empty code and no CCAM
                                        ' flag. A CCAM act goes to the ElseIf branch whatever its
                                        ' code. Only a non-CCAM act with an empty code reaches the
                                        ' final Else, which zeroes its base and rate.
                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" And Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM = False Then
                                            ' Codes outside the LPP nomenclature restart from a
                                            ' zero base, so an amount from an earlier calculation
                                            ' does not carry into the lookups below. LPP codes
                                            ' keep their stored base.
                                            If typenomenclature(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed) <> "LPP" Then
                                                Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                            End If

                                            ' Must run before the c_cpl tests below. A
                                            ' terror-victim act coded "0" becomes "3", which then
                                            ' gives c_cpl "O" unless the act is for a newborn.
                                            If Strfse.facfse.ident.victimeAttentat = True Then
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = "0" Then
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = "3"
                                                End If
                                            End If

                                            ' Codes fall into three groups. The kilometric codes
                                            ' and the displacement codes use rembkilom1. Every
                                            ' other code gets a tariff base lookup. Only that last
                                            ' group goes through the HN and prevention handling.
                                            Select Case Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed

                                                ' Under convention "0", calculbaserembthAMO_NGAP
                                                ' returns 0 as base thAMO for these codes, since
                                                ' each starts with IK. Under any other convention it
                                                ' returns the base that rembkilom1 just produced.
                                                Case "IK", "IKM", "IKS"
                                                    mtgenerebrstspl = False
                                                    ' The kilometric lookup takes the claim date datfse,
                                                    ' not the line's care date, together with the
                                                    ' specialty and tariff zone chosen for this line.
                                                    ' The act's code goes in twice, and its result in i
                                                    ' is never tested.
                                                    i = Rembkilo.rembkilom1(Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(12), Val(executantcalcule), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, zonetarifactecalcule, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                                    ' Justification 3 gives "O" only when the claim is
                                                    ' not for a newborn. For example, codjustif 3 with
                                                    ' actenouveaune True gives "N".
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 3 And Not Strfse.facfse.ident.actenouveaune Then
                                                        c_cpl = "O"
                                                    Else
                                                        c_cpl = "N"
                                                    End If
                                                    ' Base thAMO is derived from the base just computed,
                                                    ' so this call must follow rembkilom1.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(Strfse.saisiefse(trindfse1).datesaisie))

                                                ' Displacement codes follow exactly the same steps
                                                ' as the kilometric ones; only the list of codes
                                                ' differs.
                                                Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                                                    mtgenerebrstspl = False
                                                    ' Same call and arguments as for the kilometric
                                                    ' codes, including the claim date in place of the
                                                    ' care date.
                                                    i = Rembkilo.rembkilom1(Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(12), Val(executantcalcule), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, zonetarifactecalcule, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                                    ' Displacement codes get c_cpl from the
                                                    ' justification like other NGAP acts; newborn acts
                                                    ' always get "N".
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 3 And Not Strfse.facfse.ident.actenouveaune Then
                                                        c_cpl = "O"
                                                    Else
                                                        c_cpl = "N"
                                                    End If
                                                    ' Under convention "0" every code in this group
                                                    ' starts with ID or IF, so base thAMO is 0. For
                                                    ' example, "IFA" gives Left "IF". Under any other
                                                    ' convention it copies the base just returned.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                Case ""
                                                ' Every other non-empty NGAP code gets its base from
                                                ' Mbaseremb.baseremb. Before this lookup, the base
                                                ' was zeroed just above unless the code belongs to
                                                ' the LPP nomenclature.
                                                Case Else 'Rech base remb 

                                                    'Modif 30/08/2017 - correction Mantis 15772
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "HN" Then
                                                        ' HN is marked with qualifier "N". After the rate
                                                        ' lookup that qualifier zeroes the base, rate and
                                                        ' base thAMO. Unless its AMO amount is forced, an HN
                                                        ' act then ends with only the rounded mtm subtracted
                                                        ' from a zero product.
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N"
                                                    End If

                                                    'Modif 161107
                                                    If (Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 3 Or (typps = "H" And Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7)) _
                                                        And Not Strfse.facfse.ident.actenouveaune Then
                                                        c_cpl = "O"
                                                    Else
                                                        c_cpl = "N"
                                                    End If
                                                    'Modif 240516
                                                    If Strfse.facfse.ident.actionprevention Then
                                                        ' On a prevention claim every act of this group is
                                                        ' given justification 7, replacing whatever code was
                                                        ' entered.
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7
                                                    Else
                                                        ' Without prevention, a 7 goes back to 0, so
                                                        ' justification 7 lasts only while actionprevention
                                                        ' is set. Any other code is kept as entered.
                                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 7 Then Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 0
                                                    End If
                                                    If VB.IsDate(Strfse.saisiefse(trindfse1).datesaisie) Then
                                                        ' The lookup gets the care date as both start and
                                                        ' end date, the current date, and the coefficient
                                                        ' over the divisor rounded by arrondi1. E.g.
                                                        ' coefficient 3 and divisor 2 give 1.5.
                                                        i = Mbaseremb.baseremb(CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie), Date.Now, "01/01/1997", typps, Val(executantcalcule), situcps(situec).Fields(12), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), Trim(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).complementp), "", zonetarifactecalcule, "", "", Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).naturemajo, mtbase, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).denombrement)
                                                        ' Must follow the base lookup. Under a convention
                                                        ' other than "0", base thAMO is a copy of the base
                                                        ' just found. Under "0" it comes from traitB2 with
                                                        ' the care date, or is 0 for a code beginning with
                                                        ' ID, IK or IF.
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = calculbaserembthAMO_NGAP(situcps(situec).Fields(12), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                    End If

                                            End Select

                                            'Recup taux de remb
                                            If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 1 Then
                                                ' nocpl reads the justification as it stands now,
                                                ' after the attack-victim and prevention rewrites.
                                                ' For example, an entered 1 on a prevention claim in
                                                ' the general group has already become 7, so nocpl
                                                ' is "N".
                                                nocpl = "O"
                                            Else
                                                nocpl = "N"
                                            End If
                                            ' dernierjourdumois is "O" only for newborn acts.
                                            If Strfse.facfse.ident.actenouveaune Then
                                                dernierjourdumois = "O"
                                            Else
                                                'MANTIS 8739: Facturation avec dates de soins sur deux mois consécutifs
                                                'Modification du 23/11/2012
                                                dernierjourdumois = "N"
                                            End If
                                            ' True for claims not in series. This flag also
                                            ' selects the coverage branch below.
                                            If Not Strfse.facfse.ident.actes_en_serie Then
                                                enleve_garde_malade_winnt = True
                                            Else
                                                enleve_garde_malade_winnt = False
                                            End If
                                            If VB.IsDate(Strfse.saisiefse(trindfse1).datesaisie) Then
                                                Dim chemmess As String
                                                Dim keymess As String
                                                Dim reps As Integer

                                                chemmess = "general"
                                                keymess = "testsituationjc"
                                                ' Test hook. When key testsituationjc in section
                                                ' general of tcecini is 1 and VITALE_TYPE_LECTURE is
                                                ' 0, each act prompts for regime, ALD and situation.
                                                ' The answers are written back into the card data,
                                                ' so they persist for later acts. A cancelled prompt
                                                ' returns an empty string, which is written as well.
                                                reps = GetPrivateProfileint(chemmess, keymess, 0, tcecini)
                                                If reps = 1 Then
                                                    If VITALE_TYPE_LECTURE = 0 Then
                                                        ' Each prompt offers the current card value as its
                                                        ' default.
                                                        VITALE.assure.Fields(VITALE_CODE_REGIME) = InputBox("Test code Régime", "Tests JC", VITALE.assure.Fields(VITALE_CODE_REGIME))
                                                        VITALE.benef(benec).Fields(VITALE_ALD) = InputBox("Test code ALD", "Tests JC", VITALE.benef(benec).Fields(VITALE_ALD))
                                                        VITALE.benef(benec).Fields(VITALE_SITUATION) = InputBox("Test situation", "Tests JC", VITALE.benef(benec).Fields(VITALE_SITUATION))
                                                    End If
                                                End If

                                                'gestion des SALD en cas d'ALD par prestation
                                                Dim PassageThalassoSansAlerte As String = ""
                                                ' The line-level ALD value is used by default; with
                                                ' aldParPrestation the act's own ALD value replaces
                                                ' it.
                                                PassageThalassoSansAlerte = Strfse.saisiefse(trindfse1).ald
                                                If aldParPrestation = True Then
                                                    PassageThalassoSansAlerte = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).ald
                                                End If
                                                ' No-card claims, and degraded mode with no card
                                                ' present, use the situation typed for the claim
                                                ' instead of the card coverage. The birth date is
                                                ' still read from the card data of beneficiary
                                                ' benec.
                                                If (Strfse.facfse.ident.fsesansvitale Or (Strfse.facfse.ident.mode_degrade And Not vitale_presente)) Then
                                                    ' Characters 7-8, 5-6 and 1-4 of the card birth date
                                                    ' are joined with slashes, e.g. "19800315" gives
                                                    ' "15/03/1980".
                                                    i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), Strfse.facfse.ident.situationsansvitale, PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif)

                                                    ' The no-card situation holds the ALD code in its
                                                    ' first character and the situation in its last
                                                    ' four, e.g. "00100" gives ALD "0" and situation
                                                    ' "0100".
                                                    If Strfse.facfse.ident.situationsansvitale <> "" Then
                                                        Strfse.saisiefse(trindfse1).couvertureligne.ald = Left(Strfse.facfse.ident.situationsansvitale, 1)
                                                        Strfse.saisiefse(trindfse1).couvertureligne.situation = Right(Strfse.facfse.ident.situationsansvitale, 4)
                                                    End If
                                                Else
                                                    ' The dual lookup always applies to typps "H" or
                                                    ' "B". Otherwise it applies only to acts in series,
                                                    ' without dental care, on regimes other than 3 and
                                                    ' 4. enleve_garde_malade_winnt is False exactly for
                                                    ' acts in series.
                                                    If typps = "H" Or typps = "B" Or (enleve_garde_malade_winnt = False And soinsdentaires = False And Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 4 And Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 3) Then
                                                        ' When the coverage found with date_de_reference_AMO
                                                        ' differs from the coverage found with the care date
                                                        ' alone, the rate is computed under both and the
                                                        ' higher one is kept. Each coverage is the ALD code
                                                        ' followed by the situation padded to four digits,
                                                        ' e.g. ALD "0" and situation 100 give "00100".
                                                        If interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000") <> voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000") Then
                                                            ' First lookup, with the reference-date coverage.
                                                            ' Its rate, complementary amount and justification
                                                            ' land in the three local ...couverture variables,
                                                            ' not in the act, and are read back below.
                                                            i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, tauxrembcouverture, rembcompcouverture, codjustifcouverture)
                                                            ' When this first lookup returns a negative result
                                                            ' nothing below runs, so the act and the line
                                                            ' coverage are left as they were.
                                                            If i >= 0 Then
                                                                ' Reached only when the first lookup succeeded. The
                                                                ' line coverage is set to the reference-date values
                                                                ' before the second lookup, and the outcome below
                                                                ' may replace them.
                                                                Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                                Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                                ' Second lookup, with the care date in both date
                                                                ' arguments. It writes straight into the act's rate,
                                                                ' complementary amount and justification.
                                                                i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                                                ' Outcome of the two lookups: with a reference-date
                                                                ' rate of 100 and a care-date rate of 80, the act
                                                                ' takes 100 with the reference-date justification,
                                                                ' and the line keeps the reference-date coverage set
                                                                ' above. With 80 and 100, the act keeps 100 and the
                                                                ' line coverage switches to the care-date values.
                                                                ' Equal rates keep the care-date result. A negative
                                                                ' second result also falls back to the
                                                                ' reference-date values.
                                                                If i < 0 Then
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = tauxrembcouverture
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = rembcompcouverture
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = codjustifcouverture
                                                                ElseIf Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb < tauxrembcouverture Then
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = tauxrembcouverture
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = rembcompcouverture
                                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = codjustifcouverture
                                                                Else
                                                                    Strfse.saisiefse(trindfse1).couvertureligne.ald = voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                                    Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), CDate(Strfse.saisiefse(trindfse1).datesaisie), CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                                End If
                                                            End If
                                                        Else
                                                            ' Both coverage strings are equal, so a single
                                                            ' lookup with the reference-date coverage is enough.
                                                            ' Its rate, complementary amount and justification
                                                            ' go straight into the act, and its return value is
                                                            ' not tested.
                                                            i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                                            ' The line coverage follows the coverage just used,
                                                            ' split into its ALD part and its four-digit
                                                            ' situation.
                                                            Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                            Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                        End If
                                                    ElseIf Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 3 And enleve_garde_malade_winnt = False Then
                                                        ' Regime 3 on a claim in series, with typps neither
                                                        ' "H" nor "B". voirald and voirsitu get
                                                        ' date_de_reference_AMO as both dates, so the
                                                        ' coverage ignores the care date, though the care
                                                        ' date is still passed as the act date.
                                                        i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), interface_entree_vitale.voirald(benec, date_de_reference_AMO, date_de_reference_AMO) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                                        ' The line coverage is taken with the same two
                                                        ' reference dates as the lookup just above.
                                                        Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, date_de_reference_AMO)
                                                        Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000")
                                                    Else
                                                        ' Remaining cases with typps neither "H" nor "B": a
                                                        ' claim not in series, or one in series with dental
                                                        ' care or regime 4. A single lookup uses the
                                                        ' reference-date coverage at the care date, with no
                                                        ' comparison against the care-date coverage.
                                                        i = Tauremb.tauxremb(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif)
                                                        Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                        Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                    End If
                                                End If
                                                'MANTIS 7153
                                                'Modification du 15/02/2012
                                                'Modif 05/11/2013
                                                'MANTIS 0006247: Taux de remboursement non saisissable pour prestation avec QD = G et automatique sinon
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "G" Then
                                                    ' Qualifier "G" keeps the base but zeroes the rate
                                                    ' and the complementary amount. The AMO formula
                                                    ' below then multiplies by a zero rate, leaving only
                                                    ' the subtraction of the rounded mtm, unless the
                                                    ' amount is forced.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                                End If
                                                'MANTIS 8592: QD N : ne pas ajouter à la FSE / exportéer la prestation si prestation = HN et ALD
                                                'Modif 30/08/2017 - modif précédente qui forçait tous les HN codés NON QD à 0% => correction Mantis 15772
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N" Then
                                                    ' Qualifier "N" zeroes base, rate and base thAMO.
                                                    ' The justification is also reset to 0, but only for
                                                    ' codes that estforfaitdentaireCMU recognises; other
                                                    ' "N" acts keep theirs.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                                    'Modif 21/11/2017 - correction Mantis 17992 
                                                    If donfds.estforfaitdentaireCMU((Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed)) Then
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustif = 0
                                                    End If
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO = 0
                                                End If

                                                ' Must run before the AMO amount, which subtracts
                                                ' the rounded mtm. E.g. base 25.00 at 70 % with mtm
                                                ' 5.00 gives 17.50 - 5.00 = 12.50, before any effect
                                                ' of arrondi1.
                                                i = mparcoursdesoins.calculmtmhorsparcours(trindfse1, trindfse2)
                                                'modif 20060320
                                                If (Not donfds.forcagerembamoacteNGAP(Strfse.saisiefse(trindfse1).prestfac(trindfse2))) Then
                                                    ' Skipped when forcagerembamoacteNGAP reports a
                                                    ' forced AMO amount for this act's index, so a
                                                    ' forced rembamo survives recalculation. The cap for
                                                    ' rates above 100 just below applies to it either
                                                    ' way.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1(arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100) - arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                                End If
                                                ' Only rates above 100 % are capped, and only down
                                                ' to the amount paid. Base 30 at 110 % gives 33, cut
                                                ' to 30 when 30 was paid. At 100 % or less no cap
                                                ' applies.
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo > Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                                End If

                                                'Modif 02/02/2018 - correction Mantis 18394 - Ajout du forçage au montant indiqué sur la feuille
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).nbforcageacteNGAP > 0 Then
                                                    ' A "5" in any slot from 1 to nbforcageacteNGAP
                                                    ' raises the claim-wide flag. The loop always runs
                                                    ' to its end, which changes nothing once the flag is
                                                    ' set.
                                                    For compte = 1 To Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).nbforcageacteNGAP
                                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).forcageacteNGAP(compte) = "5" Then
                                                            forcagemontantaindiquer = True
                                                        End If
                                                    Next
                                                End If

                                                'Modif 11/01/2018
                                                'MANTIS 18017: Facturation PAV pas d'interface
                                                If niveaupav >= 3 Then

                                                    ' A PAV act forces the act in the slot before it on
                                                    ' the same line. That act was computed earlier in
                                                    ' this pass, so genereforcagePAV works from its
                                                    ' final base, rate and mtm. A PAV in slot 0 forces
                                                    ' nothing.
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "PAV" Then
                                                        If trindfse2 > 0 Then

                                                            'MANTIS 18576 - 12/03/2018
                                                            genereforcagePAV(trindfse1, trindfse2 - 1, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2 - 1)).prestaCCAM)
                                                        End If
                                                    End If
                                                End If

                                                'recherche remboursement complementaire
                                                If Not ((convention_trouvee = False And fseEnrichie = True) Or utilisationSTS = True) Then

                                                    ' Reached only outside STS, and not when the claim
                                                    ' is enriched with no convention found; in those
                                                    ' excluded cases the act's rembcomp keeps its
                                                    ' previous value. Inside, tpcomp "O" computes the
                                                    ' amount and any other value clears it.
                                                    If Strfse.facfse.ident.tpcomp = "O" Then
                                                        ' A forced complementary amount is neither
                                                        ' recomputed nor given the forcing code "1".
                                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                                            ' The forcing code "1" is recorded before the amount
                                                            ' is computed, for every act whose complementary
                                                            ' amount is not forced.
                                                            AjouterForcageAMC(Strfse.saisiefse(trindfse1).prestfac(trindfse2), "1")
                                                            ' AME contract. Under AME, the complementary amount
                                                            ' equals the nominal tariff when more than that was
                                                            ' paid, and the amount paid otherwise; the AMO
                                                            ' amount is not subtracted. E.g. unit price 10,
                                                            ' quantity 1, denombrement 1, coefficient 2.5 and
                                                            ' complementp "N" give 25 plus the night supplement.
                                                            If enrmut.nocontrat = NO_CONTRAT_AME Then
                                                                ' AME contract with the claim flagged en_AME. The
                                                                ' same contract without that flag falls to the
                                                                ' base-minus-AMO rule below instead.
                                                                If Strfse.facfse.ident.en_AME Then
                                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye > (Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).denombrement * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient _
                                                                        + IIf(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).complementp = "N", complementprestationnuit, 0) _
                                                                        + IIf(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).complementp = "F", complementprestationferie, 0)) Then
                                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prixunitaire * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).denombrement * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient _
                                                                        + IIf(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).complementp = "N", complementprestationnuit, 0) _
                                                                        + IIf(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).complementp = "F", complementprestationferie, 0)
                                                                    Else
                                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                                                    End If
                                                                Else
                                                                    ' Outside AME, the complementary amount is the
                                                                    ' smaller of amount paid and base, less the AMO
                                                                    ' amount. Base 30, AMO 21 and paid 40 give 9; paid
                                                                    ' 25 gives 4.
                                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye > Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb Then
                                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb - Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo
                                                                    Else
                                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye - Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Other contracts go through rembcomp with enrmut. A
                                                                ' forced complementary amount is never recomputed
                                                                ' here.
                                                                res = rembcomp(enrmut, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                                            End If
                                                        End If
                                                    Else
                                                        ' When tpcomp is not "O" the complementary amount is
                                                        ' cleared, even if it had been forced.
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                                    End If
                                                End If
                                            End If
                                        ElseIf Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM = True Then

                                            'clé cam : Mantis 2040
                                            If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" Then
                                                'Modif 30/05/2017
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM <> "" Then
                                                    ' The non-empty test above is required because Asc
                                                    ' raises an error on an empty string. A leading
                                                    ' Chr(0) is turned into a space.
                                                    If Asc(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM) = 0 Then
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = " "
                                                    End If
                                                End If

                                                ' Same terror-victim rule as for NGAP, applied to
                                                ' the CCAM justification before c_cpl is derived
                                                ' from it below.
                                                If Strfse.facfse.ident.victimeAttentat = True Then
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = "0" Then
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = "3"
                                                    End If
                                                End If


                                                'Ajout 13/05/2021
                                                If VITALE.benef(benec).FieldsCount = 0 Then
                                                    ' Default coverage ALD "0" and situation "0100" when
                                                    ' the beneficiary entry has no fields; otherwise the
                                                    ' card coverage at the care date. In the no-card
                                                    ' case, the typed situation may replace either
                                                    ' below.
                                                    Strfse.saisiefse(trindfse1).couvertureligne.ald = "0"
                                                    Strfse.saisiefse(trindfse1).couvertureligne.situation = "0100"
                                                Else
                                                    Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                    Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                End If
                                                'Ajout 13/05/2021

                                                'Modif 01/08/2016
                                                If Trim(Strfse.saisiefse(trindfse1).executantligne.numident) = "" Then
                                                    ' Recomputed for each CCAM act from the same line
                                                    ' fields used at the start of the line, so the
                                                    ' values match those already chosen for it.
                                                    executantcalcule = situcps(situec).Fields(13)
                                                    zonetarifactecalcule = situcps(situec).Fields(14)
                                                Else
                                                    executantcalcule = Strfse.saisiefse(trindfse1).executantligne.specia
                                                    zonetarifactecalcule = Strfse.saisiefse(trindfse1).executantligne.zonetarif
                                                End If


                                                ' For CCAM only code "3" gives c_cpl "O"; the
                                                ' newborn test of the NGAP branch is not applied
                                                ' here.
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM = "3" Then
                                                    c_cpl = "O"
                                                Else
                                                    c_cpl = "N"
                                                End If

                                                If Strfse.facfse.ident.actes_en_serie = False Then
                                                    enleve_garde_malade_winnt = True
                                                Else
                                                    enleve_garde_malade_winnt = False
                                                End If

                                                'gestion des SALD en cas d'ALD par prestation
                                                Dim PassageThalassoSansAlerte As String = ""
                                                ' Same ALD choice as in the NGAP branch: the line's
                                                ' ALD, replaced by the act's own ALD when
                                                ' aldParPrestation is set.
                                                PassageThalassoSansAlerte = Strfse.saisiefse(trindfse1).ald
                                                If aldParPrestation = True Then
                                                    PassageThalassoSansAlerte = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).ald
                                                End If

                                                ' No-card or degraded mode without a card uses the
                                                ' typed situation, as for NGAP. On top of the usual
                                                ' arguments, tauxrembCCAM receives the act's index
                                                ' in facfse.prest and the line index.
                                                If (Strfse.facfse.ident.fsesansvitale Or (Strfse.facfse.ident.mode_degrade And Not vitale_presente)) Then
                                                    ' CCAM acts get no separate base lookup. The base,
                                                    ' base hors forfait and base thAMO fields go to
                                                    ' tauxrembCCAM together with the forced tariff
                                                    ' indicator, the regroupement and the forced-amount
                                                    ' flag.
                                                    i = Tauremb.tauxrembCCAM(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), Strfse.facfse.ident.situationsansvitale, PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, Strfse.saisiefse(trindfse1).prestfac(trindfse2), trindfse1, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.IndicateurTarifaireCAM), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM))

                                                    ' The typed situation replaces the coverage set
                                                    ' above only when it is non-empty. Otherwise the
                                                    ' card or default values stay on the line.
                                                    If Strfse.facfse.ident.situationsansvitale <> "" Then
                                                        Strfse.saisiefse(trindfse1).couvertureligne.ald = Left(Strfse.facfse.ident.situationsansvitale, 1)
                                                        Strfse.saisiefse(trindfse1).couvertureligne.situation = Right(Strfse.facfse.ident.situationsansvitale, 4)
                                                    End If
                                                ElseIf (VITALE.benef(benec).FieldsCount = 0) Then
                                                    ' "00100" is ALD "0" followed by situation "0100",
                                                    ' the same values written to the line just below.
                                                    i = Tauremb.tauxrembCCAM(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), "00100", PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, Strfse.saisiefse(trindfse1).prestfac(trindfse2), trindfse1, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.IndicateurTarifaireCAM), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM))

                                                    'Ajout 13/05/2021
                                                    Strfse.saisiefse(trindfse1).couvertureligne.ald = "0"
                                                    Strfse.saisiefse(trindfse1).couvertureligne.situation = "0100"
                                                    'Ajout 13/05/2021

                                                Else
                                                    ' Card present and beneficiary data filled: one
                                                    ' lookup with the reference-date coverage. CCAM acts
                                                    ' get no dual-coverage comparison, unlike NGAP acts.
                                                    i = Tauremb.tauxrembCCAM(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), typps, Val(executantcalcule), interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)) & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000"), PassageThalassoSansAlerte, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(trindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, date_de_reference_AMO, enleve_garde_malade_winnt, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembhorsforfait, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baserembthAMO, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), nocpl, c_cpl, dernierjourdumois, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, mtrembcpl, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).codjustifCCAM, Strfse.saisiefse(trindfse1).prestfac(trindfse2), trindfse1, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.IndicateurTarifaireCAM), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).regroupementCCAM, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM))

                                                    'Ajout 13/05/2021
                                                    Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                                    Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")
                                                    'Ajout 13/05/2021

                                                End If

                                                ' As in the NGAP branch, mtm is recomputed for the
                                                ' act before the AMO amount below subtracts it.
                                                i = mparcoursdesoins.calculmtmhorsparcours(trindfse1, trindfse2)
                                                'modif 20060320
                                                If (Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM) = False) Then
                                                    ' A forced amount is kept when the MontantCCAM flag
                                                    ' is set. Otherwise the NGAP formula applies. For
                                                    ' example, base 40.00 at 80 % with mtm 0 gives
                                                    ' 32.00.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1(arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100) - arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                                End If
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo > Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                                End If

                                                ' For CCAM acts the claim-wide flag follows the
                                                ' forced-amount flag, not a forcing code "5".
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM) Then
                                                    forcagemontantaindiquer = True
                                                End If

                                                'Modif 11/01/2018
                                                'MANTIS 18017: Facturation PAV pas d'interface
                                                If niveaupav >= 3 Then

                                                    ' Same PAV rule as for NGAP acts: the preceding slot
                                                    ' is forced, and its own CCAM flag picks the CCAM or
                                                    ' NGAP path inside genereforcagePAV.
                                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed = "PAV" Then
                                                        If trindfse2 > 0 Then

                                                            'MANTIS 18576
                                                            genereforcagePAV(trindfse1, trindfse2 - 1, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2 - 1)).prestaCCAM)
                                                        End If
                                                    End If
                                                End If

                                                'recherche remboursement complementaire
                                                If utilisationSTS = False Then
                                                    ' CCAM complementary step. Only STS use excludes it,
                                                    ' since the enriched-claim condition of the NGAP
                                                    ' branch is absent. There is no AME case: every
                                                    ' non-forced act goes through rembcomp with enrmut.
                                                    If Strfse.facfse.ident.tpcomp = "O" Then
                                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                                            AjouterForcageAMC(Strfse.saisiefse(trindfse1).prestfac(trindfse2), "1")
                                                            res = rembcomp(enrmut, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                                        End If
                                                    Else
                                                        Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                                    End If
                                                End If

                                                'MANTIS 7153
                                                'Modification du 15/02/2012
                                                'Modif 05/11/2013
                                                'MANTIS 0006247: Taux de remboursement non saisissable pour prestation avec QD = G et automatique sinon
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "G" Then
                                                    ' For CCAM acts the "G" and "N" qualifiers are
                                                    ' applied after rembamo and rembcomp were computed.
                                                    ' rembamo therefore still reflects the rate or base
                                                    ' from before the zeroing until the second pass
                                                    ' recomputes it.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                                End If
                                                'MANTIS 8592: QD N : ne pas ajouter à la FSE / exportéer la prestation si prestation = HN et ALD
                                                'Modif 30/08/2017 - modif précédente qui forçait tous les HN codés NON QD à 0% => correction Mantis 15772
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).qualifdep = "N" Then
                                                    ' Unlike NGAP, qualifier "N" leaves base thAMO and
                                                    ' the justification untouched for CCAM acts.
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                                    Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                                End If

                                            End If

                                        Else
                                            ' mise a zero de la base de remboursement pour les actes non CCAM
                                            Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb = 0
                                            ' Reached only for a non-CCAM act with an empty code.
                                            ' rembamo and rembcomp are not touched here.
                                            Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb = 0
                                        End If

                                        ' AndAlso keeps prestasoinsdentairesat from running unless
                                        ' acctfse is "O" or the claim is for a terror victim.
                                        If (Strfse.facfse.ident.acctfse = "O" Or Strfse.facfse.ident.victimeAttentat = True) AndAlso prestasoinsdentairesat(trindfse1, trindfse2) = True Then
                                            ' Generates the related dental act for this slot. It
                                            ' runs whenever acctfse is "O" or the claim is for an
                                            ' attack victim, for every act kind, once
                                            ' prestasoinsdentairesat agrees.
                                            atgenereprestaatd(trindfse1, trindfse2)
                                        End If

                                        'Modif 25/04/2016
                                        'Prestation de PEC montant restant
                                        If Strfse.facfse.ident.victimeAttentat = True Then
                                            ' Attack-victim claims also get a remaining-amount
                                            ' act. A dental act gets type ddt, after
                                            ' prestasoinsdentairesat is evaluated again. An LPP
                                            ' act gets dlt only when the line also holds an ATL
                                            ' act. Every other slot reaching here gets dht.
                                            If prestasoinsdentairesat(trindfse1, trindfse2) = True Then
                                                generePrestaPriseEnChargeMontantRestant(trindfse1, trindfse2, typeprestaagenererenum.ddt)
                                            ElseIf prestaLPPat(trindfse1, trindfse2) = True Then
                                                Dim qteATL As Boolean

                                                qteATL = False
                                                ' Scans the line's acts up to the first empty slot,
                                                ' where prestfac is 0.
                                                For n As Integer = 0 To 201
                                                    If Strfse.saisiefse(trindfse1).prestfac(n) <> 0 Then
                                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(n)).presta_Renamed = "ATL" Then
                                                            qteATL = True
                                                            Exit For
                                                        End If
                                                    Else
                                                        Exit For
                                                    End If
                                                Next
                                                ' An LPP act on a line without an ATL act gets no
                                                ' remaining-amount act at all.
                                                If qteATL = True Then
                                                    generePrestaPriseEnChargeMontantRestant(trindfse1, trindfse2, typeprestaagenererenum.dlt)
                                                End If
                                            Else
                                                generePrestaPriseEnChargeMontantRestant(trindfse1, trindfse2, typeprestaagenererenum.dht)
                                            End If
                                        End If
                                    End If

                                    ' Moves on to the next slot. The loop ends after slot 201 or
                                    ' at the first slot holding 0.
                                    trindfse2 = trindfse2 + 1
                                Loop
                            End If
                        End If
                    End If
                    trindfse1 = trindfse1 + 1
                    ' Caps the first pass at 202 entries (0 to 201) even when no empty entry ends
                    ' it.
                    If trindfse1 > 201 Then Exit Do
                Loop

                'Modif 04/08/2016
                TC4TC5(situcps(situec).Fields(12))

                ' In the second pass all 202 entries are visited, with no stop at the first empty
                ' one. NGAP acts are not recomputed here.
                trindfse1 = 0
                ' Second pass, run after TC4TC5. It has no check on the year being 1900 or later,
                ' so a line skipped in the first pass for its early date is visited here.
                Do While trindfse1 <= 201
                    If Strfse.saisiefse(trindfse1).prestasaisie <> "" And Strfse.saisiefse(trindfse1).datesaisie <> "" And VB.IsDate(Strfse.saisiefse(trindfse1).datesaisie) Then
                        If Trim(Strfse.saisiefse(trindfse1).executantligne.numident) = "" Then
                            executantcalcule = situcps(situec).Fields(13)
                            zonetarifactecalcule = situcps(situec).Fields(14)
                        Else
                            executantcalcule = Strfse.saisiefse(trindfse1).executantligne.specia
                            zonetarifactecalcule = Strfse.saisiefse(trindfse1).executantligne.zonetarif
                        End If
                        ' The second pass only needs benec to differ from 0, whereas the first
                        ' pass required both benec and situec to be positive.
                        If benec <> 0 Then
                            trindfse2 = 0
                            ' There is no stop at an empty slot here. All 202 slot values are used
                            ' as indices, and a slot holding 0 refers to prest(0).
                            Do While trindfse2 <= 201
                                ' Only CCAM acts with a code are recomputed here. The first-pass
                                ' amounts of NGAP acts stand.
                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).prestaCCAM = True Then
                                    If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed <> "" Then
                                        ' Overwrites the line coverage from the first pass with
                                        ' the card coverage at the care date.
                                        Strfse.saisiefse(trindfse1).couvertureligne.ald = interface_entree_vitale.voirald(benec, date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie))
                                        Strfse.saisiefse(trindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(Strfse.saisiefse(trindfse1).datesaisie)), "0000")

                                        ' mtm is computed again after the line coverage was
                                        ' rewritten, and the AMO amount and its cap follow as in
                                        ' the first pass. This is where a CCAM act zeroed by
                                        ' qualifier "G" or "N" gets its AMO amount from the zeroed
                                        ' rate or base.
                                        i = mparcoursdesoins.calculmtmhorsparcours(trindfse1, trindfse2)
                                        'modif 20060320
                                        If (Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).donneeforcee(typedonneeForcee.MontantCCAM) = False) Then
                                            Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = arrondi1(arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb) * Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb / 100) - arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).mtm)
                                        End If
                                        If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb > 100 And Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo > Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye Then
                                            Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembamo = Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye
                                        End If

                                        'recherche remboursement complementaire
                                        If utilisationSTS = False Then
                                            If Strfse.facfse.ident.tpcomp = "O" Then
                                                If Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcompforce = False Then
                                                    ' A non-forced complementary amount is recomputed
                                                    ' with the act's current base and rate. Unlike the
                                                    ' first pass, no forcing code "1" is added here.
                                                    res = rembcomp(enrmut, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).montantpaye, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).tauxremb, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).presta_Renamed, arrondi1(Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).diviseur), Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp)
                                                End If
                                            Else
                                                ' Without tpcomp "O" the complementary amount is
                                                ' cleared again, forced or not.
                                                Strfse.facfse.prest(Strfse.saisiefse(trindfse1).prestfac(trindfse2)).rembcomp = 0
                                            End If
                                        End If
                                    End If
                                End If
                                trindfse2 = trindfse2 + 1
                            Loop
                        End If

                    End If
                    ' Every entry from 0 to 201 is visited, so trindfse1 is 202 once this loop
                    ' ends.
                    trindfse1 = trindfse1 + 1
                Loop

                ' With STS, the complementary amounts come from one STS_Tarification call for the
                ' whole claim. It is made after both passes, so it sees their final AMO amounts.
                If Strfse.facfse.ident.tpcomp = "O" And utilisationSTS = True Then
                    If mtgenerebrstspl Then
                        initSTSfds()
                    End If
                    ' One STS_Tarification call covers the whole claim with tpcomp "O". Outside
                    ' STS, the complementary amounts computed in the two passes stand as final.
                    STS_Tarification(False, STS_DernierMotifAppel, 0, False)
                End If


                ' Resets the cursor on the normal path. Finally resets it again and also covers
                ' the paths where benef is Nothing or the beneficiary has no fields.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
        Finally
            ' Runs on every exit once the wait cursor was set, including when an exception
            ' propagates.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub
End Module
