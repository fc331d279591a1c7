' Turns the service lines of one entry in saisiefse into numbered output lines, and keeps running
' totals of amounts billed, reimbursed and remaining. indfse1 picks the entry, and each position
' in its prestfac list points into facfse.prest. noprest numbers the lines produced, and
' corr_prest maps each number back to its entry and position. Each line is built by calling the
' mef_ routines in a fixed order. Any negative status stops the work and is returned to the
' caller.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility

Partial Module ssvfse


    ''' <summary>
    ''' Handles only the ID/IF-family and IK lines of the entry, in two passes: all ID/IF-family
    ''' lines first, then all IK lines, so their numbers follow that order rather than list order.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_IDIK(ByRef modeCalculSTS As Boolean) As Short

        Dim wstat, i, k As Short
        Dim motif As String
        Dim detail(50) As String
        Dim iii, jjj As Short
        Dim w1, w2 As Short

        ' The block runs for one position only: index 0 when the first line is not a
        ' indicateurdeparcours code, otherwise index 1. Both passes then scan from position 1
        ' until they reach an empty code or pass 201.
        If indfse2 = 0 And Not indicateurdeparcours(facfse.prest(saisiefse(indfse1).prestfac(0)).presta_Renamed) Or (indfse2 = 1 And indicateurdeparcours(facfse.prest(saisiefse(indfse1).prestfac(0)).presta_Renamed)) Then
            deplafse2 = 1
            Do
                If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "" Then
                    Exit Do
                End If
                ' Option Compare Text makes these comparisons case-insensitive, so "id" or "Ifa"
                ' also match here.
                If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "ID" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IF" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFA" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFN" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFO" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFP" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFR" Or facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFS" Then
                    ' Each matching line gets the next noprest number, and corr_prest records its
                    ' entry index and its position.
                    noprest = noprest + 1
                    corr_prest(1, noprest) = indfse1
                    corr_prest(2, noprest) = deplafse2
                    wstat = mef_1620()
                    If wstat < 0 Then GoTo finfse_IDIK
                    ' The mef_1820 step is skipped when either matfse or acctfse is "O".
                    If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
                        wstat = mef_1820
                        If wstat < 0 Then GoTo finfse_IDIK
                    End If
                    wstat = mef_2000_IDIK
                    If wstat < 0 Then GoTo finfse_IDIK
                    wstat = mef_2010_IDIK
                    If wstat < 0 Then GoTo finfse_IDIK
                    wstat = mef_2020(indfse1, deplafse2)
                    If wstat < 0 Then GoTo finfse_IDIK
                    wstat = mef_3710(modeCalculSTS, indfse1, deplafse2)
                    If wstat < 0 Then GoTo finfse_IDIK
                End If
                deplafse2 = deplafse2 + 1
            Loop Until deplafse2 > 201

            ' The second pass starts again from position 1 and picks up every code whose first two
            ' letters are IK.
            deplafse2 = 1

            Do
                If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "" Then
                    Exit Do
                End If
                If Left(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed, 2) = "IK" Then
                    noprest = noprest + 1
                    corr_prest(1, noprest) = indfse1
                    corr_prest(2, noprest) = deplafse2
                    wstat = mef_1630()
                    ' Exit Do has the same effect as the GoTo in the first pass, because nothing
                    ' follows this loop before the exit label.
                    If wstat < 0 Then Exit Do
                    If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
                        wstat = mef_1820
                        If wstat < 0 Then Exit Do
                    End If
                    wstat = mef_2000_IDIK()
                    If wstat < 0 Then Exit Do
                    wstat = mef_2010_IDIK
                    If wstat < 0 Then Exit Do
                    wstat = mef_2020(indfse1, deplafse2)
                    If wstat < 0 Then Exit Do
                    wstat = mef_3710(modeCalculSTS, indfse1, deplafse2)
                    If wstat < 0 Then Exit Do
                End If
                deplafse2 = deplafse2 + 1
            Loop Until deplafse2 > 201
        End If

finfse_IDIK:

        ' Returns 0 if the block did not run or no line matched; otherwise it returns the status
        ' of the last step called, or the first negative one.
        mise_en_forme_ligne_fse_IDIK = wstat

    End Function


    ''' <summary>
    ''' Handles the line at position indfse2 of entry indfse1. ID/IF-family and IK lines add to the
    ''' totals but produce nothing here; their output comes from mise_en_forme_ligne_fse_IDIK.
    ''' Returns 1 on success, or the first negative status.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_NGAP(ByRef modeCalculSTS As Boolean) As Short

        Dim wstat, i, k As Short
        Dim motif As String
        Dim detail(50) As String
        Dim iii, jjj As Short
        Dim w1, w2 As Short

        ' The billed total takes SMGRMT when rsmg is set and montantpaye otherwise. Each amount is
        ' rounded with arrondi1 before it is added.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT)
        Else
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye)
        End If
        montantr1910 = montantr1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo)
        ' The remaining amount is recomputed from the two running totals, not added to. With 120
        ' billed and 84 reimbursed so far, it is 36.
        montanta1910 = montantf1910 - montantr1910
        ' The rembcomp amount is added when tpcomp is "O" or either of the two Formsoin check
        ' boxes is ticked.
        If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = System.Windows.Forms.CheckState.Checked Or Formsoin.dressfse.CheckState = System.Windows.Forms.CheckState.Checked Then montantc1910 = montantc1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp)
        motif = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
        ' Every code except IK*, ID and the IF family goes on to produce output and takes the next
        ' noprest number.
        If Left(motif, 2) <> "IK" And motif <> "IF" And motif <> "IFA" And motif <> "IFN" And motif <> "IFO" And motif <> "IFP" And motif <> "IFR" And motif <> "IFS" And motif <> "ID" Then
            noprest = noprest + 1
            corr_prest(1, noprest) = indfse1
            corr_prest(2, noprest) = indfse2
            If motif = "HN" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep = "N"
            ' Z lines with coefficient 1 or 2 are merged. The first one seen scans ahead and adds
            ' its own values last. For example, Z coefficient 1 at position 2 and Z coefficient 2
            ' at position 5 give wcoefz1z2 = 3 and wdenombrement = 2. When position 5 comes up
            ' later, wdenombrement is no longer 0, so it gives back its noprest number and
            ' produces nothing. These counters are not reset in this function.
            If motif = "Z" And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
                If wdenombrement = 0 Then
                    For w1 = indfse2 + 1 To 201
                        If facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed = "" Then Exit For
                        If facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed = "Z" And (facfse.prest(saisiefse(indfse1).prestfac(w1)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(w1)).coefficient = 2) Then
                            wcoefz1z2 = wcoefz1z2 + facfse.prest(saisiefse(indfse1).prestfac(w1)).coefficient
                            wmontZ1Z2 = wmontZ1Z2 + facfse.prest(saisiefse(indfse1).prestfac(w1)).montantpaye
                            wdenombrement = wdenombrement + 1
                        End If
                    Next w1
                    ' If no later Z line matches, the function jumps to the common exit and
                    ' returns 1 without calling any mef_ step for this line.
                    If wdenombrement = 0 Then GoTo suiteTraitementNGAP
                    wcoefz1z2 = wcoefz1z2 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient
                    wmontZ1Z2 = wmontZ1Z2 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                    wdenombrement = wdenombrement + 1

                Else
                    noprest = noprest - 1
                    GoTo suiteTraitementNGAP
                End If
            End If
            ' Z lines with coefficient 0.8 are merged the same way. Here quantities are summed in
            ' wqteZ080 and the count is kept in wnombrez080.
            If motif = "Z" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
                If wnombrez080 = 0 Then
                    For w1 = indfse2 + 1 To 201
                        If facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed = "" Then Exit For
                        If facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed = "Z" And facfse.prest(saisiefse(indfse1).prestfac(w1)).coefficient = 0.8 Then
                            wqteZ080 = wqteZ080 + facfse.prest(saisiefse(indfse1).prestfac(w1)).quantite
                            wmontZ080 = wmontZ080 + facfse.prest(saisiefse(indfse1).prestfac(w1)).montantpaye
                            wnombrez080 = wnombrez080 + 1
                        End If
                    Next w1
                    If wnombrez080 = 0 Then GoTo suiteTraitementNGAP
                    wqteZ080 = wqteZ080 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
                    wmontZ080 = wmontZ080 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                    wnombrez080 = wnombrez080 + 1

                Else
                    noprest = noprest - 1
                    GoTo suiteTraitementNGAP
                End If
            End If

            wforfaitdentaire = 0
            ' For situation code "37", detaildent is split on "+" into detail(1..i). For example,
            ' "11+12+21" gives "11", "12" and "21", so i = 3. A trailing "+" stays in the last
            ' piece: "11+" yields the single piece "11+".
            If vbcartecps.situcps(situec).Fields(13).Value = "37" Then
                i = 0
                If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then
                    iii = 1
                    jjj = InStr(1, facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, "+", CompareMethod.Text)
                    If jjj > 0 Then
                        Do While jjj > 0 And jjj < Len(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent)
                            i = i + 1
                            detail(i) = Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, iii, jjj - iii)
                            iii = jjj + 1
                            jjj = InStr(iii, facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, "+", CompareMethod.Text)
                        Loop
                        i = i + 1
                        detail(i) = Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, iii, Len(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) - iii + 1)
                    Else
                        i = i + 1
                        detail(i) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent

                    End If
                End If
                ' This writes the piece count into wdenombrement, the same counter the Z 1/2 merge
                ' tests. Later Z lines can therefore see a nonzero value.
                wdenombrement = i
            End If
            ' The scan for dental fixed-fee lines runs only at position 0, so it happens once per
            ' entry. It adds to montantf1910 and to cumulforfaitdentaire.
            If soinsdentaires And indfse2 = 0 Then
                For w1 = indfse2 + 1 To 201
                    If facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed = "" Then Exit For
                    ' Inside this loop, motif holds the trimmed code of the service scanned. It is
                    ' set back to the current service's code afterwards for the tests below.
                    motif = Trim(facfse.prest(saisiefse(indfse1).prestfac(w1)).presta_Renamed)
                    If estforfaitdentaireCMU(motif) Then wforfaitdentaire = wforfaitdentaire + facfse.prest(saisiefse(indfse1).prestfac(w1)).montantpaye
                Next
                motif = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
                montantf1910 = montantf1910 + wforfaitdentaire
                cumulforfaitdentaire = cumulforfaitdentaire + wforfaitdentaire
            End If

            wstat = mef_1610(modeCalculSTS)
            If wstat < 0 Then GoTo finfse_NGAP
            ' Compared with the IDIK path, a "O" in SMGfse also skips mef_1820 here.
            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
                wstat = mef_1820
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            ' Val makes "6", "06" and "76" match numerically. FTR/FTN lines then call mef_1830
            ' only when appasaisi is nonzero.
            If Val(vbcartecps.situcps(situec).Fields(13).Value) = 6 Or Val(vbcartecps.situcps(situec).Fields(13).Value) = 76 Then
                If motif = "FTR" Or motif = "FTN" Then
                    If Not saisiefse(indfse1).appasaisi = 0 Then
                        wstat = mef_1830()
                        If wstat < 0 Then GoTo finfse_NGAP
                    End If
                End If
            End If
            If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).ep) <> "" Then
                wstat = mef_1840()
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            If vbcartecps.situcps(situec).Fields(13).Value = "50" Then
                wstat = mef_1850()
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            ' And binds tighter than Or, so the SCM code is required only for situation "01".
            ' Codes "19", "36", "45" and "18" qualify for any service code.
            If vbcartecps.situcps(situec).Fields(13).Value = "19" Or vbcartecps.situcps(situec).Fields(13).Value = "36" Or vbcartecps.situcps(situec).Fields(13).Value = "45" Or vbcartecps.situcps(situec).Fields(13).Value = "18" Or vbcartecps.situcps(situec).Fields(13).Value = "01" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "SCM" Then
                If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then wstat = mef_1860()
                ' When mef_1860 is not called, wstat still holds the last non-negative status, so
                ' this test passes.
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            If vbcartecps.typps = "R" Or vbcartecps.typps = "B" Then
                If Trim(saisiefse(indfse1).executantligne.numident) <> "" Then
                    wstat = mef_1870()
                    If wstat < 0 Then GoTo finfse_NGAP
                End If

            End If
            If Trim(saisiefse(indfse1).lieuexercice) <> "" Then
                wstat = mef_1880()
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            If Trim(saisiefse(indfse1).identreseau) <> "" Then
                wstat = mef_1890()
                If wstat < 0 Then GoTo finfse_NGAP
            End If

            wstat = mef_2000()
            If wstat < 0 Then GoTo finfse_NGAP
            wstat = mef_2010()
            If wstat < 0 Then GoTo finfse_NGAP
            wstat = mef_2020(indfse1, indfse2)
            If wstat < 0 Then GoTo finfse_NGAP
            If saisiefse(indfse1).preventioncommune Then
                wstat = mef_2030()
                If wstat < 0 Then GoTo finfse_NGAP
            End If
            ' For typps "R", Z/ZN lines call mef_1830 after the 2000-series steps. The situation
            ' 6/76 case above calls it before them.
            If vbcartecps.typps = "R" Then
                If (motif = "Z" Or motif = "ZN") Then
                    If Not saisiefse(indfse1).appasaisi = 0 Then
                        wstat = mef_1830()
                        If wstat < 0 Then GoTo finfse_NGAP
                    End If
                End If
            End If
            If vbcartecps.situcps(situec).Fields(13).Value = "27" Then
                If typenomenclature(motif) = "LPP" Then
                    wstat = mef_1730
                    If wstat < 0 Then GoTo finfse_NGAP
                End If
            End If

            ' Val gives a number that is compared with "37" as a number. The string test at the
            ' top of the function needs exactly "37", so values like "037" pass here but were not
            ' split there, which leaves i at 0.
            If Val(vbcartecps.situcps(situec).Fields(13).Value) = "37" Then
                For k = 1 To i
                    wstat = mef_1710(detail(k))
                    If wstat < 0 Then GoTo finfse_NGAP
                Next
            End If
            wstat = mef_3710(modeCalculSTS, indfse1, indfse2)
            If wstat < 0 Then GoTo finfse_NGAP
        End If
suiteTraitementNGAP:
        ' Every path that did not fail lands here and returns 1: finished lines, merged Z lines
        ' and excluded codes alike.
        wstat = 1

finfse_NGAP:

        mise_en_forme_ligne_fse_NGAP = wstat

    End Function
    ''' <summary>
    ''' Handles one line given directly in lignefacture rather than looked up through
    ''' indfse1/indfse2. It calls mef_1610_SMG and then mef_2020SMG, and returns 1 or the first
    ''' negative status.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_SMG(ByRef modeCalculSTS As Boolean, ByRef datesaisie As Object, ByRef lignefacture As prestation_facturee) As Short
        Dim wstat As Short
        Dim motif As String


        motif = lignefacture.presta_Renamed

        montantf1910 = montantf1910 + arrondi1(lignefacture.montantpaye)
        ' The same montantpaye goes into both billed and reimbursed totals, so the remaining
        ' amount does not change. For example, 100/70 with a 15 line becomes 115/85, and the
        ' remaining amount stays 30.
        montantr1910 = montantr1910 + arrondi1(lignefacture.montantpaye)
        montanta1910 = montantf1910 - montantr1910
        noprest = noprest + 1
        wstat = mef_1610_SMG(datesaisie, facfse.ident.lieuexecfse, lignefacture)
        If wstat < 0 Then GoTo finfse_SMG

        wstat = mef_2020SMG(lignefacture)
        If wstat < 0 Then GoTo finfse_SMG

        wstat = 1
finfse_SMG:
        mise_en_forme_ligne_fse_SMG = wstat
    End Function
End Module
