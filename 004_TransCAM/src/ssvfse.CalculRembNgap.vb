' Computes the reimbursement figures for one billed act line and writes them back into the shared
' facfse prestation record: the base (baseremb), the rate (tauxremb), the AMO amount (rembamo) and
' the complementary part (rembcomp). CalculBaseTauxRembW_140_NGAP first picks a base routine by
' act code, then gets the rate from Tauremb.tauxremb using the beneficiary's regime, ALD and
' situation. It then applies the qualifier overrides and calculmtmhorsparcours before the rembamo
' formula. The indexes connect three structures: indicework selects a facfse.wprest entry, its
' wnoprestfac selects the facfse.prest record, and wwindfse1/wwindfse2 select the entry line in
' saisiefse. The steps must run in this order, because the rate step reads the act data set up
' before it, and rembamo reads both the base and the mtm written before it. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text

Imports System.io
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ssvfse

#Region "Calcul base de remb TAUX REMB 140 NGAP"
    ''' <summary>
    ''' All results are written into module-level structures, not returned. The three indexes must
    ''' point at an existing working line, prestation and entry line.
    ''' </summary>
    Public Sub CalculBaseTauxRembW_140_NGAP(ByRef indicework As Integer, ByRef wwindfse1 As Integer, ByRef wwindfse2 As Integer)

        Dim wcodejustifM As String
        Dim wjustificatif As String
        Dim e903 As Integer
        Dim ouvrantDroit As String
        Dim flaginform As String = ""
        Dim wtyperand As String = ""
        Dim fsanfin As String
        Dim wcodesejour As String = ""
        Dim tauxrembcomplem As Double
        ' Takes a snapshot of the prestation's current rembcomp before any rate call. The no-card,
        ' single-situation and dental/other-regime branches pass this local to tauxremb. The
        ' two-situation branch passes the rembcomp field itself.
        tauxrembcomplem = facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp
        Dim varpresta As String
        Dim vcoderegimeweb As Short
        Dim varwmajornuitferie As Double
        Dim tauxrembcpsComp As Short
        Dim tauxrembcpsComp1 As Double
        Dim varwcodejustifP As Short
        ' Empty ALD and accident flags are normalised to "N", so tauxremb and later tests see an
        ' explicit value instead of an empty string.
        If facfse.ident.aldfse = "" Then
            facfse.ident.aldfse = "N"
        End If
        If facfse.ident.accfse = "" Then
            facfse.ident.accfse = "N"
        End If
        wcodejustifM = ""
        wjustificatif = ""
        fsanfin = ""

        ' Calculation runs only when both a beneficiary and a practitioner situation are selected.
        ' Otherwise the final Else zeroes the base and the rate, and rembamo is left as it is.
        If vbcartevitale.benec > 0 And vbcartecps.situec > 0 Then
            'saisie de la nature de l'acte
            If facfse.wprest(indicework).wnoprestfac = 0 Then
                ' Exits before the base is reset below, so an unlinked working line keeps whatever
                ' values it already had.
                Exit Sub
            End If
            ' A zero prestation index on the entry line also aborts, again without touching the
            ' stored amounts.
            If saisiefse(wwindfse1).prestfac(wwindfse2) = 0 Then
                Exit Sub
            End If
            ' An empty act code skips every calculation, and the existing base and rate are kept.
            If facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed <> "" Then
                ' Specialty and tariff zone come from fields 13 and 14 of the CPS situation when
                ' no executing-practitioner identifier is entered; Trim makes a blank-only
                ' identifier count as empty. Otherwise they come from the executant line.
                If Trim(saisiefse(wwindfse1).executantligne.numident) = "" Then
                    wtyperand = vbcartecps.situcps(vbcartecps.situec).Fields(13)
                    wcodesejour = vbcartecps.situcps(vbcartecps.situec).Fields(14)
                Else
                    wtyperand = saisiefse(wwindfse1).executantligne.specia
                    wcodesejour = saisiefse(wwindfse1).executantligne.zonetarif
                End If
                ' The base is cleared before it is recomputed, so a base from an earlier pass on
                ' this prestation cannot leak into this one.
                facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb = 0
                '****CALCUL DE LA BASE DE REMBOURSEMENT
                'calcul de la base de remb

                varpresta = facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed

                ' Each branch fills baseremb. Only the travel-code branch forces the rate at this
                ' stage.
                Select Case varpresta
                    'signifie qu'il s'agit des regles de calcul "helicoptere ou kilometres parcourus"
                    Case "IK", "IKM", "IKS"
                        ' The travel codes go through the kilometric routine, which gets the
                        ' invoice date, CPS field 12, the specialty, the zone, the quantity, the
                        ' amount paid and the count.
                        e903 = Rembkilo.rembkilom1(facfse.ident.datfse, typps, vbcartecps.situcps(vbcartecps.situec).Fields(12), wtyperand, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, wcodesejour, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, facfse.prest(facfse.wprest(indicework).wnoprestfac).quantite, facfse.wprest(indicework).wmontantpaye, facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb, facfse.wprest(indicework).wdenombrement)

                        If e903 < 0 Then
                        Else
                        End If
                        ' The rate is set to 100 here, but it is still passed to the rate step
                        ' below, so this rembamo is only provisional.
                        facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = 100
                        ' When forcagerembamoacteNGAP is true for this prestation, the forced
                        ' rembamo stays as it is. Otherwise rembamo is base times rate over 100:
                        ' for example, base 20 at rate 100 gives 20.
                        If forcagerembamoacteNGAP(facfse.wprest(indicework).wnoprestfac) Then
                        Else
                            facfse.prest(facfse.wprest(indicework).wnoprestfac).rembamo = arrondi1(arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb) * facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb / 100)
                        End If

#Region "facturation hors parcours de soins"

                    Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                        ' These codes also use the kilometric routine, but the rate is not forced,
                        ' so rembamo is computed with whatever tauxremb the prestation already
                        ' holds.
                        e903 = Rembkilo.rembkilom1(facfse.ident.datfse, typps, vbcartecps.situcps(vbcartecps.situec).Fields(12), wtyperand, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, wcodesejour, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, facfse.prest(facfse.wprest(indicework).wnoprestfac).quantite, facfse.wprest(indicework).wmontantpaye, facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb, facfse.wprest(indicework).wdenombrement)
                        If e903 < 0 Then
                        Else
                        End If
                        If forcagerembamoacteNGAP(facfse.wprest(indicework).wnoprestfac) Then
                        Else
                            facfse.prest(facfse.wprest(indicework).wnoprestfac).rembamo = arrondi1(arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb) * facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb / 100)
                        End If
                        ' flaginform is "O" only when the justification code is 3 and Check4 is
                        ' unchecked. It is passed to tauxremb later.
                        If facfse.wprest(indicework).wcodjustif = 3 And Formsoin.Check4.CheckState <> CheckState.Checked Then
                            flaginform = "O"
                        Else
                            flaginform = "N"
                        End If
#End Region

                    Case Else
                        'signifie que ce n'est ni IK ni EXT soit l'Acte a un code
                        'Soit l'acte n'a pas de code
                        If varpresta <> "" Then

                            ' "HN" forces the qualifier to "N", and that qualifier later zeroes
                            ' both the base and the rate.
                            If facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed = "HN" Then
                                facfse.wprest(indicework).wqualifdep = "N"
                            End If

                            ' This is the same flaginform rule as for the ID/IF codes, so every
                            ' coded act reaches the rate step with the flag set.
                            If facfse.wprest(indicework).wcodjustif = 3 And Formsoin.Check4.CheckState <> CheckState.Checked Then
                                flaginform = "O"
                            Else
                                flaginform = "N"
                            End If

                            ' The coefficient is divided by the divisor and rounded before it is
                            ' passed: coefficient 3 with divisor 2 gives 1.5. The night/holiday
                            ' surcharge comes back in varwmajornuitferie.
                            e903 = Mbaseremb.baseremb(CDate(saisiefse(wwindfse1).datesaisie), CDate(saisiefse(wwindfse1).datesaisie), Now, "01/01/1997", typps, wtyperand, vbcartecps.situcps(vbcartecps.situec).Fields(12), facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), Trim(facfse.wprest(indicework).wcomplementp), "", wcodesejour, "", "", facfse.prest(facfse.wprest(indicework).wnoprestfac).prixunitaire, facfse.prest(facfse.wprest(indicework).wnoprestfac).quantite, facfse.wprest(indicework).wmontantpaye, facfse.prest(facfse.wprest(indicework).wnoprestfac).naturemajo, varwmajornuitferie, facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb, facfse.wprest(indicework).wdenombrement)
                            If e903 < 0 Then
                            Else
                            End If
                        End If
                End Select
                ' varwmajornuitferie is a local Double assigned only by the general branch, so
                ' after the travel or ID/IF branches the module value becomes 0.
                wmajornuitferie = varwmajornuitferie
                'calcul du taux de remboursement
                'calcul de la prise en charge

                If facfse.wprest(indicework).wcodjustif = 1 Then
                    ' wcodejustifM is "O" only for justification code 1. It is passed to every
                    ' tauxremb call.
                    wcodejustifM = "O"
                Else
                    wcodejustifM = "N"
                End If

                ' wjustificatif mirrors the Check4 box. It is the same box that suppresses
                ' flaginform above.
                If Formsoin.Check4.CheckState = CheckState.Checked Then
                    wjustificatif = "O"
                Else
                    wjustificatif = "N"
                End If

                If Formsoin.actserie.CheckState = CheckState.Checked Then
                    ' fsanfin is a String, so these Boolean assignments store the text "False"
                    ' when actserie is checked and "True" when it is not.
                    fsanfin = False
                Else
                    fsanfin = True
                End If

                ' When the "testsituationjc" key in section "general" of tcecini equals 1 and
                ' VITALE_TYPE_LECTURE is 0, input boxes let the user override the regime, ALD and
                ' situation before the rate step.
                If GetPrivateProfileint("general", "testsituationjc", 0, tcecini) = 1 Then
                    If VITALE_TYPE_LECTURE = 0 Then
                        VITALE.assure.Fields(VITALE_CODE_REGIME) = InputBox("Test code Régime", "Tests JC", VITALE.assure.Fields(VITALE_CODE_REGIME))
                        VITALE.benef((benec)).Fields(VITALE_ALD) = InputBox("Test code ALD", "Tests JC", VITALE.benef((benec)).Fields(VITALE_ALD))
                        VITALE.benef((benec)).Fields(VITALE_SITUATION) = InputBox("Test situation", "Tests JC", VITALE.benef((benec)).Fields(VITALE_SITUATION))
                    End If
                End If
                'if saisie manuelle du code régime ou absence de carte vitale alors il faut différencie si on traite un ouvrant droit
                'ou un ayant droit
                If facfse.ident.fsesansvitale Or Formsoin.mdfse(2).Checked = True And vitpresente = False Then
#Region "Test code regime et situation OD"
                    ' This branch is reached when fsesansvitale is set, or when mdfse(2) is
                    ' checked and no card is present; And binds tighter than Or. The birth date is
                    ' rebuilt from characters 7-8, 5-6 and 1-4, turning YYYYMMDD into DD/MM/YYYY.
                    vcoderegimeweb = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
                    e903 = Tauremb.tauxremb(vcoderegimeweb, typps, Val(wtyperand), situationsansvitale, saisiefse(wwindfse1).wald, facfse.ident.accfse, CDate(saisiefse(wwindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, fsanfin, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), wcodejustifM, flaginform, wjustificatif, facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb, tauxrembcomplem, facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif)
                    ' The coverage line is split from situationsansvitale: its first character
                    ' becomes the ALD and its last four characters the situation. For example,
                    ' "ABCDE" gives "A" and "BCDE".
                    saisiefse(wwindfse1).couvertureligne.ald = Left(situationsansvitale, 1)
                    saisiefse(wwindfse1).couvertureligne.situation = Right(situationsansvitale, 4)

#End Region
                Else
#Region "Soins non dentaires"
                    ' This branch covers non-dental care outside regimes 3 and 4. Dental care and
                    ' those regimes use the single reference-date calculation in the final Else.
                    If declare32.soinsdentaires = False And Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 4 And Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 3 Then
                        'permet de savoir si le benef en cours est ouvrant droit ou ayant droit
                        'dans le cas d'un AD récupere les informations de son OD
                        'recupere les couvertures de l'Od et de l'AD

                        ouvrantDroit = voiraldbis(benec, VITALE.benef(benec).Fields(VITALE_ALD), facfse.ident.datpres, CDate(saisiefse(wwindfse1).datesaisie))
                        ouvrantDroit = voirsitubis(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), facfse.ident.datpres, saisiefse(wwindfse1).datesaisie)

                        ' Compares ALD plus four-digit situation as of date_de_reference_AMO with
                        ' the same pair as of the entry date. Format "0000" pads the situation, so
                        ' 12 becomes "0012". If the two pairs differ, both rates are computed.
                        If voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie) & VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000") <> voiraldbis(benec, VITALE.benef((benec)).Fields(VITALE_ALD), CDate(saisiefse(wwindfse1).datesaisie), CDate(saisiefse(wwindfse1).datesaisie)) & VB6.Format(voirsitubis(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), CDate(saisiefse(wwindfse1).datesaisie), saisiefse(wwindfse1).datesaisie), "0000") Then
                            vcoderegimeweb = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
                            ' The first call uses the reference-date coverage and puts its rate,
                            ' complementary rate and justification code into locals. The code
                            ' falls back on those locals or compares against them afterwards.
                            e903 = Tauremb.tauxremb(vcoderegimeweb, typps, Val(wtyperand), voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie) & VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000"), saisiefse(wwindfse1).wald, facfse.ident.accfse, CDate(saisiefse(wwindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, fsanfin, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), wcodejustifM, flaginform, wjustificatif, tauxrembcpsComp, tauxrembcpsComp1, varwcodejustifP)
                            If e903 < 0 Then
                            Else

                                ' When the first call succeeds, the coverage line first records
                                ' the reference-date ALD and situation, and is replaced only if
                                ' the entry-date rate wins.
                                saisiefse(wwindfse1).couvertureligne.ald = voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie)
                                saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000")

                                vcoderegimeweb = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
                                ' The second call uses the entry-date coverage and writes straight
                                ' into the prestation's tauxremb, rembcomp and codjustif.
                                e903 = Tauremb.tauxremb(vcoderegimeweb, typps, Val(wtyperand), voiraldbis(benec, VITALE.benef((benec)).Fields(VITALE_ALD), CDate(saisiefse(wwindfse1).datesaisie), CDate(saisiefse(wwindfse1).datesaisie)) & VB6.Format(voirsitubis(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), CDate(saisiefse(wwindfse1).datesaisie), saisiefse(wwindfse1).datesaisie), "0000"), saisiefse(wwindfse1).wald, facfse.ident.accfse, CDate(saisiefse(wwindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, fsanfin, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), wcodejustifM, flaginform, wjustificatif, facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb, facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp, facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif)
                                If e903 < 0 Then

                                    ' If the entry-date call fails, the reference-date results are
                                    ' restored. tauxrembcpsComp is a Short, so the restored rate
                                    ' is whole-numbered.
                                    facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = tauxrembcpsComp
                                    facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp = tauxrembcpsComp1
                                    facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif = varwcodejustifP
                                Else

                                    ' The higher rate wins. If the entry-date call gives 70 and
                                    ' the reference-date call gave 100, the 100 is kept with its
                                    ' complementary rate and justification code, and the
                                    ' reference-date coverage stays recorded.
                                    If facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb < tauxrembcpsComp Then
                                        'permet de conserver le tauxremb de l'assure ayant droit à la cmu

                                        facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = tauxrembcpsComp
                                        facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp = tauxrembcpsComp1
                                        facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif = varwcodejustifP
                                    Else
                                        ' The entry-date rate is at least as high, so the coverage
                                        ' line is switched to the entry-date ALD and situation to
                                        ' match it.
                                        saisiefse(wwindfse1).couvertureligne.ald = voiraldbis(benec, VITALE.benef((benec)).Fields(VITALE_ALD), CDate(saisiefse(wwindfse1).datesaisie), CDate(saisiefse(wwindfse1).datesaisie))
                                        saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(voirsitubis(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), CDate(saisiefse(wwindfse1).datesaisie), saisiefse(wwindfse1).datesaisie), "0000")
                                    End If
                                End If
                            End If
                        Else
                            'on prend la situation de l'ayant droit
                            'rappel des caisses imp OD ET AD
                            vcoderegimeweb = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
                            ' When both dates give the same coverage, one call with the
                            ' reference-date pair is enough. Its complementary output goes into
                            ' the local snapshot, not into rembcomp.
                            e903 = Tauremb.tauxremb(vcoderegimeweb, typps, Val(wtyperand), voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie) & VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000"), saisiefse(wwindfse1).wald, facfse.ident.accfse, CDate(saisiefse(wwindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, fsanfin, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), wcodejustifM, flaginform, wjustificatif, facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb, tauxrembcomplem, facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif)
                            saisiefse(wwindfse1).couvertureligne.ald = voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie)
                            saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000")
                        End If

#End Region
                    Else
                        ' This is the same single call as the equal-coverage case, for dental care
                        ' or regimes 3 and 4, and it also records the reference-date coverage on
                        ' the line.
                        vcoderegimeweb = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
                        e903 = Tauremb.tauxremb(vcoderegimeweb, typps, Val(wtyperand), voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie) & VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000"), saisiefse(wwindfse1).wald, facfse.ident.accfse, CDate(saisiefse(wwindfse1).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), facfse.ident.datpres, facfse.ident.datfse, date_de_reference_AMO, fsanfin, facfse.prest(facfse.wprest(indicework).wnoprestfac).presta_Renamed, arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).coefficient / facfse.prest(facfse.wprest(indicework).wnoprestfac).diviseur), VITALE.assure.Fields(VITALE_CODE_GESTION), wcodejustifM, flaginform, wjustificatif, facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb, tauxrembcomplem, facfse.prest(facfse.wprest(indicework).wnoprestfac).codjustif)
                        saisiefse(wwindfse1).couvertureligne.ald = voirald(benec, VITALE.benef((benec)).Fields(VITALE_ALD), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie)
                        saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(voirsitu(benec, VITALE.benef((benec)).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(wwindfse1).datesaisie), "0000")

                    End If
                End If
                If e903 < 0 Then
                Else

                End If
                ' Qualifier "G" keeps the base but zeroes the rate and complementary rate, so
                ' rembamo becomes zero minus any mtm.
                If facfse.wprest(indicework).wqualifdep = "G" Then
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = 0
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp = 0
                End If
                '*****
                If facfse.wprest(indicework).wqualifdep = "N" Then
                    ' Qualifier "N", which "HN" sets, zeroes both the base and the rate. It leaves
                    ' rembcomp as it is.
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb = 0
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = 0
                End If
                ' The mtm must be computed before rembamo, because the formula below subtracts it.
                ' Its return value replaces the rate-call status in e903.
                e903 = calculmtmhorsparcours(wwindfse1, wwindfse2)
                If forcagerembamoacteNGAP(facfse.wprest(indicework).wnoprestfac) Then
                Else
                    ' rembamo is the rounded base times the rate over 100, minus the rounded mtm,
                    ' rounded again. For example, base 25 at rate 70 with mtm 2 gives 17.5 − 2 =
                    ' 15.5.
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).rembamo = arrondi1(arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb) * facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb / 100 - arrondi1(facfse.prest(facfse.wprest(indicework).wnoprestfac).mtm))
                End If
                'ne pas dépasser 100% pour le calcul du montant moyen remboursé.
                If facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb > 100 And facfse.prest(facfse.wprest(indicework).wnoprestfac).rembamo > facfse.prest(facfse.wprest(indicework).wnoprestfac).montantpaye Then
                    ' The cap applies only when the rate exceeds 100. For example, base 30 at rate
                    ' 110 gives 33, which becomes 30 when the amount paid is 30. At a rate of 100
                    ' or less, no cap is applied.
                    facfse.prest(facfse.wprest(indicework).wnoprestfac).rembamo = facfse.prest(facfse.wprest(indicework).wnoprestfac).montantpaye
                End If

                ' When STS is in use, this routine leaves the complementary part to other code.
                If utilisationSTS Then

                Else
                    ' A complementary third-party payment ("O") recomputes rembcomp unless it was
                    ' forced. The result status lands in the module-level res.
                    If facfse.ident.tpcomp = "O" Then
                        If facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcompforce = False Then
                            ' This call indexes the prestation through saisiefse prestfac rather
                            ' than through the working line, and passes the coefficient over the
                            ' divisor rounded by donfds.arrondi1.
                            res = rembcomp(enrmut, facfse.wprest(indicework).wmontantpaye, facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).baseremb, facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).tauxremb, facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).presta_Renamed, donfds.arrondi1(facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).coefficient / facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).diviseur), facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).quantite, facfse.prest(saisiefse(wwindfse1).prestfac(wwindfse2)).rembcomp)
                        End If
                    Else
                        'mise en place de l'ABM alors pas de tx rembcomp sur les lignes
                        facfse.prest(facfse.wprest(indicework).wnoprestfac).rembcomp = 0

                    End If
                End If
            End If
        Else
            ' Without a selected beneficiary or practitioner situation, only the base and the rate
            ' are zeroed. rembamo and rembcomp keep their previous values.
            facfse.prest(facfse.wprest(indicework).wnoprestfac).baseremb = 0
            facfse.prest(facfse.wprest(indicework).wnoprestfac).tauxremb = 0
        End If

    End Sub
#End Region

End Module
