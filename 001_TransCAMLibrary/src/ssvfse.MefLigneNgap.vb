Partial Public Module ssvfse

    ''' <summary>
    ''' Formats the line saisiefse(indfse1).prestfac(indfse2). It returns 1 when every helper it
    ''' calls succeeds or when the line needs no segments. Otherwise it returns the first negative
    ''' helper result. modeCalculSTS is only passed on, to mef_1610 and mef_3710.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_NGAP(ByRef modeCalculSTS As Boolean) As Short
        Dim indactderen As Short
        Dim indforfaitat As Short
        Dim typeprestation As String
        Dim etape As Short
        Dim indicedent As Short
        Dim indice_dent As Short
        Dim detailprest(50) As String
        Dim i As Short
        Dim valRetour As Short

        ' When rsmg is set, the billed total takes the rounded SMGRMT instead of montantpaye.
        ' montanta1910 is worked out again from the running totals, so it holds the cumulative
        ' difference, not this line's. These totals are updated for every line, including the
        ' excluded codes below and Z lines that are later skipped.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True Then
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT)
        Else
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye)
        End If
        montantr1910 = montantr1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo)
        montanta1910 = montantf1910 - montantr1910

        ' The complementary amount is only added when tpcomp is "O" or either DRE flag is set.
        If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE = True Or facfse.ident.en_dreSsFse = True Then
            montantc1910 = montantc1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp)
        End If

        typeprestation = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed

        ' A line whose code starts with IK, or is IF, IFA, IFN, IFO, IFP, IFR, IFS or ID, gets no
        ' segments and no auto-prestations: only the totals above change, and the routine returns
        ' 1.
        If Left(typeprestation, 2) <> "IK" And typeprestation <> "IF" And typeprestation <> "IFA" And typeprestation <> "IFN" And typeprestation <> "IFO" And typeprestation <> "IFP" And typeprestation <> "IFR" And typeprestation <> "IFS" And typeprestation <> "ID" Then

            ' noprest numbers the formatted line, and corr_prest maps that number back to its
            ' (indfse1, indfse2) pair.
            noprest = noprest + 1
            corr_prest(1, noprest) = indfse1
            corr_prest(2, noprest) = indfse2

            ' HN writes qualifdep "N" into the stored line itself, so every helper called later
            ' reads the changed value.
            If typeprestation = "HN" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep = "N"

            ' Z lines with coefficient 1 or 2 are merged. The first one met while wdenombrement is
            ' 0 scans the following lines, up to index 201 or the first empty code, and sums their
            ' coefficients and amounts; if it finds any, it adds its own. Example: Z1, Z2, Z1
            ' gives wcoefz1z2 = 4 and wdenombrement = 3. A lone Z line leaves the count at 0.
            If typeprestation = "Z" And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
                If wdenombrement = 0 Then
                    For indicedent = indfse2 + 1 To 201
                        If facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed = "" Then Exit For
                        If facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed = "Z" And (facfse.prest(saisiefse(indfse1).prestfac(indicedent)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indicedent)).coefficient = 2) Then
                            wcoefz1z2 = wcoefz1z2 + facfse.prest(saisiefse(indfse1).prestfac(indicedent)).coefficient
                            wmontZ1Z2 = wmontZ1Z2 + facfse.prest(saisiefse(indfse1).prestfac(indicedent)).montantpaye
                            wdenombrement = wdenombrement + 1
                        End If
                    Next
                    If wdenombrement <> 0 Then
                        wcoefz1z2 = wcoefz1z2 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient
                        wmontZ1Z2 = wmontZ1Z2 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                        wdenombrement = wdenombrement + 1
                    End If
                Else
                    ' Later lines of a merged group undo the noprest increment and jump to label
                    ' 1. They emit no segments of their own, but their auto-prestations are still
                    ' formatted.
                    noprest = noprest - 1
                    GoTo 1
                End If
            End If


            ' Same merging for Z at coefficient 0.8, summing quantities instead of coefficients.
            ' Example: quantities 2 and 3 give wqteZ080 = 5 and wnombrez080 = 2.
            If typeprestation = "Z" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
                If wnombrez080 = 0 Then
                    For indicedent = indfse2 + 1 To 201
                        If facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed = "" Then Exit For
                        If facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed = "Z" And facfse.prest(saisiefse(indfse1).prestfac(indicedent)).coefficient = 0.8 Then
                            wqteZ080 = wqteZ080 + facfse.prest(saisiefse(indfse1).prestfac(indicedent)).quantite
                            wmontZ080 = wmontZ080 + facfse.prest(saisiefse(indfse1).prestfac(indicedent)).montantpaye
                            wnombrez080 = wnombrez080 + 1
                        End If
                    Next
                    If wnombrez080 <> 0 Then
                        wqteZ080 = wqteZ080 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
                        wmontZ080 = wmontZ080 + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                        wnombrez080 = wnombrez080 + 1
                    End If
                Else
                    noprest = noprest - 1
                    GoTo 1
                End If
            End If

            forfaitat = 0
            ' Forfait al seules
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto IsNot Nothing AndAlso UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto) > 0 Then
                For indforfaitat = 1 To UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto)
                    forfaitat = forfaitat + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(indforfaitat).montantfacture
                Next
            End If
            ' Rounds up to the cent: 12.341 becomes 1234.1, then 1235, then 12.35.
            forfaitat = Math.Ceiling(forfaitat * 100) / 100

            wforfaitdentaire = 0

            ' When field 13 is "37", detaildent is split on "+" into detailprest(1..etape) for the
            ' mef_1710 calls further down.
            If situcps(situec).Fields(13) = "37" Then

                etape = 0

                If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then
                    indice_dent = 1
                    indactderen = InStr(1, facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, "+")

                    If indactderen > 0 Then

                        ' The loop stops when no "+" is left or the "+" is the last character.
                        ' "A+B+C" gives A, B and C, but "A+B+" gives A and "B+", because a
                        ' trailing "+" stays in the last piece.
                        Do Until indactderen = 0 Or indactderen >= Len(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent)
                            etape = etape + 1
                            detailprest(etape) = Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, indice_dent, indactderen - indice_dent)
                            indice_dent = indactderen + 1
                            indactderen = InStr(indice_dent, facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, "+")
                        Loop

                        etape = etape + 1
                        detailprest(etape) = Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, indice_dent, Len(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) - indice_dent + 1)
                    Else
                        etape = etape + 1
                        detailprest(etape) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent
                    End If
                End If
                ' This replaces any Z merge count with the number of pieces, so for field 37 the Z
                ' skip test on the next line sees this value.
                wdenombrement = etape
            End If

            ' This runs only on the first line of a group (indfse2 = 0). CMU dental flat rates are
            ' then added to the billed total once per group, not once per line. typeprestation is
            ' set back to this line's code after the loop, for the later tests on it.
            If soinsdentaires = True And indfse2 = 0 Then
                For indicedent = indfse2 + 1 To 201
                    If facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed = "" Then Exit For
                    typeprestation = Trim(facfse.prest(saisiefse(indfse1).prestfac(indicedent)).presta_Renamed)
                    If estforfaitdentaireCMU(typeprestation) = True Then
                        wforfaitdentaire = wforfaitdentaire + facfse.prest(saisiefse(indfse1).prestfac(indicedent)).montantpaye
                    End If
                Next
                typeprestation = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
                montantf1910 = montantf1910 + wforfaitdentaire
                cumulforfaitdentaire = cumulforfaitdentaire + wforfaitdentaire
            End If

            ' mef_1610 always runs first. Each negative result jumps to maj_table, and the helpers
            ' after it are skipped.
            valRetour = mef_1610(modeCalculSTS)
            If valRetour < 0 Then GoTo maj_table

            ' mef_1820 runs only when none of matfse, acctfse or SMGfse is "O". The same test
            ' guards it for the auto-prestations below.
            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
                valRetour = mef_1820()
                If valRetour < 0 Then GoTo maj_table
            End If

            ' Val makes "06" and "6" match alike.
            If (Val(situcps(situec).Fields(13)) = 6 Or Val(situcps(situec).Fields(13)) = 76) And (typeprestation = "FTR" Or typeprestation = "FTN") Then
                If saisiefse(indfse1).appasaisi Then
                    valRetour = mef_1830()
                    If valRetour < 0 Then GoTo maj_table
                End If
            End If

            If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).ep) <> "" Then
                valRetour = mef_1840()
                If valRetour < 0 Then GoTo maj_table
            End If

            If situcps(situec).Fields(13) = "50" Then
                valRetour = mef_1850()
                If valRetour < 0 Then GoTo maj_table
            End If

            ' And binds tighter than Or, so codes 19, 36, 45 and 18 qualify whatever the
            ' prestation code is, while "01" qualifies only for SCM. All of them also need a
            ' non-blank detaildent.
            If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" Or situcps(situec).Fields(13) = "45" Or situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "01" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "SCM" Then
                If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then
                    valRetour = mef_1860()
                    If valRetour < 0 Then GoTo maj_table
                End If
            End If

            If typps = "R" Or typps = "B" Then
                If Trim(saisiefse(indfse1).executantligne.numident) <> "" Then
                    valRetour = mef_1870()
                    If valRetour < 0 Then GoTo maj_table
                End If
            End If

            If Trim(saisiefse(indfse1).lieuexercice) <> "" Then
                valRetour = mef_1880()
                If valRetour < 0 Then GoTo maj_table
            End If

            If Trim(saisiefse(indfse1).identreseau) <> "" Then
                valRetour = mef_1890()
                If valRetour < 0 Then GoTo maj_table
            End If

            ' mef_2000, mef_2010 and mef_2020 run for every line that reaches this point. mef_2020
            ' gets the indices explicitly.
            valRetour = mef_2000()
            If valRetour < 0 Then GoTo maj_table

            valRetour = mef_2010()
            If valRetour < 0 Then GoTo maj_table

            valRetour = mef_2020(indfse1, indfse2)
            If valRetour < 0 Then GoTo maj_table

            If saisiefse(indfse1).preventioncommune Then
                valRetour = mef_2030()
                If valRetour < 0 Then GoTo maj_table
            End If

            ' This second mef_1830 call needs Z or ZN, while the earlier one needs FTR or FTN, so
            ' one line never triggers both.
            If typps = "R" Then
                If (typeprestation = "Z" Or typeprestation = "ZN") Then
                    If saisiefse(indfse1).appasaisi Then
                        valRetour = mef_1830()
                        If valRetour < 0 Then GoTo maj_table
                    End If
                End If
            End If

            If situcps(situec).Fields(13) = "27" Then
                If typenomenclature(typeprestation) = "LPP" Then
                    valRetour = mef_1730()
                    If valRetour < 0 Then GoTo maj_table
                End If
            End If

            ' Calls mef_1710 once per split piece, in order. etape stays 0 when field 13 was not
            ' 37 or detaildent was blank, so then no call is made.
            If Val(situcps(situec).Fields(13)) = "37" Then

                For i = 1 To etape
                    valRetour = mef_1710(detailprest(i))
                    If valRetour < 0 Then GoTo maj_table
                Next
            End If

            ' mef_3710 is the last step for the line's own segments.
            valRetour = mef_3710(modeCalculSTS, indfse1, indfse2)
            If valRetour < 0 Then GoTo maj_table

1:

            ' Label 1 comes here. Each auto-prestation from index 1 is formatted under the name
            ' given by getNomPrestaAuto, and its baseremb is added to the reimbursed total, which
            ' changes the difference as well.
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto IsNot Nothing AndAlso UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto) > 0 Then
                For i = 1 To UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto)
                    valRetour = mise_en_forme_ligne_fse_PrestaAuto(getNomPrestaAuto(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).typepresta), indfse1, indfse2, i)
                    If valRetour < 0 Then GoTo maj_table

                    montantr1910 = montantr1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                    montanta1910 = montantf1910 - montantr1910

                    ' The three listed types take identical extra steps: mef_1820 under the same
                    ' flag test, then mef_2020_Direct with baseremb. Any other type gets only the
                    ' general formatting call.
                    Select Case facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).typepresta
                        Case typeprestaagenererenum.forfait_at
                            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
                                valRetour = mef_1820()
                                If valRetour < 0 Then GoTo maj_table
                            End If
                            valRetour = mef_2020_Direct(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                            If valRetour < 0 Then GoTo maj_table

                        Case typeprestaagenererenum.allocations_familiales
                            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
                                valRetour = mef_1820()
                                If valRetour < 0 Then GoTo maj_table
                            End If
                            valRetour = mef_2020_Direct(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                            If valRetour < 0 Then GoTo maj_table

                        Case typeprestaagenererenum.indemnite_journaliere
                            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
                                valRetour = mef_1820()
                                If valRetour < 0 Then GoTo maj_table
                            End If
                            valRetour = mef_2020_Direct(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                            If valRetour < 0 Then GoTo maj_table
                    End Select
                Next
            End If

        End If

        Return (1)

maj_table:

        Return (valRetour)

    End Function

    ''' <summary>
    ''' Adds montantpaye to both the billed and the reimbursed totals, so this line leaves
    ''' montanta1910 unchanged. noprest is bumped, but no corr_prest entry is written. mef_1610_SMG
    ''' receives the entry date and facfse's execution place. A negative result from either helper
    ''' is returned at once, otherwise 1.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_SMG(ByRef modeCalculSTS As Boolean, ByRef datesaisie As Object, ByRef lignefacture As prestation_facturee) As Short

        montantf1910 = montantf1910 + arrondi1(lignefacture.montantpaye)
        montantr1910 = montantr1910 + arrondi1(lignefacture.montantpaye)

        montanta1910 = montantf1910 - montantr1910

        noprest = noprest + 1

        Dim valRetour As Short
        valRetour = mef_1610_SMG(datesaisie, facfse.ident.lieuexecfse, lignefacture)
        If valRetour < 0 Then Return (valRetour)

        valRetour = mef_2020SMG(lignefacture)
        If valRetour < 0 Then Return (valRetour)

        Return (1)

    End Function

End Module
