' Builds type-1610 records, one per billed line, in the shared fsessv array, with 16 string fields
' each. mef_1610 finds its line through module-level indices (indfse1, indfse2) and module-level
' totals. It also writes derived values back into that line (prixunitaire, denombrement) and
' clears wforfaitdentaire. mef_1610_SMG is given the line, date and place directly and fills
' mostly fixed values. Under Option Compare Text, code comparisons such as presta_Renamed = "Z"
' ignore case.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module ssvfse

    ''' <summary>
    ''' Works on facfse.prest(saisiefse(indfse1).prestfac(indfse2)), so the caller must set indfse1,
    ''' indfse2, noprest and the Z totals first. It returns CShort(1) on every path, and
    ''' modeCalculSTS is never read.
    ''' </summary>
    Function mef_1610(modeCalculSTS As Boolean)
        Dim wmontantpaye As Double
        Dim wtempbaseremb As Double
        ' +++ Groupe 1610


        indfsessv = ajouteindfsessv(indfsessv)

        ' The counter rises once per record. New String(15) gives indices 0 to 15, which matches
        ' FieldsCount = 16.
        nbgroup1610 = nbgroup1610 + 1
        With fsessv(indfsessv)
            .Fields = New String(15) {}
            .FieldsCount = 16
            .Type = 1610
        End With

        ' A four-digit zero-padded number, e.g. noprest 7 gives "0007".
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' In VB6 Format "nn" means minutes, so the text is yyyymmdd followed by minutes and
        ' seconds.
        fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddnnss")
        fsessv(indfsessv).Fields(2) = CStr(saisiefse(indfse1).lieuexec)
        fsessv(indfsessv).Fields(3) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
        fsessv(indfsessv).Fields(4) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).complementp)


        ' Z lines with coefficient 1 or 2 take their amount, coefficient and count from the module
        ' totals, not from the line. The same test is repeated at the base/refund step so that
        ' fields 11 and 13 match.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
            ' Amounts become whole hundredths: 12.5 gives "1250", and "0" as the last digit makes
            ' zero print "0".
            fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ1Z2 * 100, "######0")
            ' Coefficients are also multiplied by 100 with at least two digits, e.g. 0.8 gives
            ' "80" and 1.5 gives "150".
            fsessv(indfsessv).Fields(7) = VB6.Format(wcoefz1z2 * 100, "####00")
            fsessv(indfsessv).Fields(9) = VB6.Format(wdenombrement, "00")
            fsessv(indfsessv).Fields(8) = "01"
        Else
            ' For Z at coefficient 0.8 the roles swap compared with the branch above: the quantity
            ' wqteZ080 goes into field 8 and field 9 is fixed at "01".
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wnombrez080 <> 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
                fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ080 * 100, "######0")
                fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient) * 100, "####00")
                fsessv(indfsessv).Fields(9) = "01"
                fsessv(indfsessv).Fields(8) = VB6.Format(wqteZ080, "00")
            Else
                If wforfaitdentaire = 0 Then 'pas de forfait dentaire, soins ou chirurgie 
                    ' For lines flagged rsmg, SMGRMT replaces montantpaye as the amount.
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True Then
                        fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT * 100, "######0")
                    Else   'pas de forfait dentaire
                        fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
                    End If

                Else   'forfait dentaire
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True Then  'pas de forfait dentaire en SMG
                        MsgBox("pas de forfait dentaire en SMG ???")
                        fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
                    Else
                        fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
                    End If
                    ' The dental flat amount is added to this line's field 5 only once. Clearing
                    ' the shared value keeps the next record from adding it again.
                    wforfaitdentaire = 0
                End If


                fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) * 100, "####00")
                If typps = "B" Or situcps(situec).Fields(13) = "37" Then
                    ' For these practitioner cases, the shared wdenombrement overwrites the line's
                    ' own count. A count of 0 is then raised to 1, so field 9 is at least "01".
                    facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = wdenombrement
                End If
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = 0 Then
                    ' A missing unit price is worked out from the amount. For example, montantpaye
                    ' 46 with quantite 1, where arrondi1(coefficient / diviseur) gives 2, stores
                    ' 23. The value is written back into the line.
                    facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye / arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
                End If
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 0 Then
                    facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 1
                End If

                fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement, "00")
                fsessv(indfsessv).Fields(8) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite, "00")

            End If
        End If

        fsessv(indfsessv).Fields(6) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep)

        ' The overrides from here on decide prixunitaire before field 10 is written at the end.
        ' They also persist in the line for any later reader.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "HN" Then
            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
        End If

        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "ATD" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "ATL" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "PA" Then
            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
        End If

        If typenomenclature(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) = "LPP" Then
            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
        End If

        ' TSF uses six times the base, e.g. a baseremb of 5 gives a prixunitaire of 30, so field
        ' 10 is "3000".
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSF" Then
            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 6
        End If
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSA" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSM" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TTE" Then
            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
        End If
        fsessv(indfsessv).Fields(10) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
        fsessv(indfsessv).Fields(11) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
        ' The rate is not scaled, so 70 prints as "70".
        fsessv(indfsessv).Fields(12) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb, "##0")
        fsessv(indfsessv).Fields(13) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo * 100, "######0")
        ' Replaces the base and refund written just above for Z lines with coefficient 1 or 2.
        ' This must come after the plain writes. For example, prixunitaire 10, quantite 1,
        ' wcoefz1z2 3 and rate 70 give "3000" and "2100", if arrondi1 leaves these values as they
        ' are.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
            wtempbaseremb = arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite * wcoefz1z2)
            wmontantpaye = arrondi1(arrondi1(wtempbaseremb) * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb / 100)
            fsessv(indfsessv).Fields(11) = VB6.Format(wtempbaseremb * 100, "######0")
            fsessv(indfsessv).Fields(13) = VB6.Format(wmontantpaye * 100, "######0")
        Else
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wnombrez080 <> 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
                ' The quantity here comes from wqteZ080, not from the line's quantite.
                wtempbaseremb = arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * wqteZ080 * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient)
                wmontantpaye = arrondi1(arrondi1(wtempbaseremb) * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb / 100)
                fsessv(indfsessv).Fields(11) = VB6.Format(wtempbaseremb * 100, "######0")
                fsessv(indfsessv).Fields(13) = VB6.Format(wmontantpaye * 100, "######0")
            End If
        End If
        ' In both modes field 14 is filled only when tpcomp is "O" or one of the two form boxes is
        ' checked, and is left empty otherwise.
        If utilisationSTS And dernieremiseenforme = False Then    ' si utilisation STS
            If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcompforce = True Then
                    ' A forced amount uses "0" so that zero still prints "0". Under "#######" a
                    ' zero amount gives an empty field.
                    fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0")
                Else
                    fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "#######")
                End If
            Else
                fsessv(indfsessv).Fields(14) = ""
            End If
        Else
            If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
                fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0")
            Else
                fsessv(indfsessv).Fields(14) = ""
            End If
        End If

        If benec > 0 Then
            If facfse.ident.tpamo = "O" And (Formsoin.CMU.CheckState = CheckState.Checked Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS) Then
            End If
        End If

        ' The "#######" format leaves this field empty when mtm is zero.
        fsessv(indfsessv).Fields(15) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")

        Return CShort(1)
    End Function

    ''' <summary>
    ''' The billed line is passed in directly, so no module indices are read and no line values are
    ''' written back. Like mef_1610, it adds a record to fsessv and raises nbgroup1610, and it
    ''' returns CShort(1).
    ''' </summary>
    Function mef_1610_SMG(ByRef datesaisie As Object, ByRef lieuexec As Object, ByRef lignefacture As prestation_facturee)
        ' +++ Groupe 1610

        indfsessv = ajouteindfsessv(indfsessv)

        nbgroup1610 = nbgroup1610 + 1
        With fsessv(indfsessv)
            .Fields = New String(15) {}
            .FieldsCount = 16
            .Type = 1610
        End With

        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = VB6.Format(datesaisie, "yyyymmddnnss")
        fsessv(indfsessv).Fields(2) = CStr(lieuexec)
        fsessv(indfsessv).Fields(3) = Trim(lignefacture.presta_Renamed)
        fsessv(indfsessv).Fields(4) = Trim(lignefacture.complementp)
        fsessv(indfsessv).Fields(5) = VB6.Format(lignefacture.montantpaye * 100, "######0")

        ' Trim plus the text comparison means " dat" also counts as DAT and leaves field 6 empty.
        ' Every other code gets "L".
        If Trim(lignefacture.presta_Renamed) = "DAT" Then
            fsessv(indfsessv).Fields(6) = ""
        Else
            fsessv(indfsessv).Fields(6) = "L"
        End If
        ' The coefficient is fixed at 100 and the quantity and count at "01", whatever is stored
        ' in the line.
        fsessv(indfsessv).Fields(7) = "100"
        fsessv(indfsessv).Fields(8) = "01"
        fsessv(indfsessv).Fields(9) = "01"
        fsessv(indfsessv).Fields(10) = VB6.Format(lignefacture.prixunitaire * 100, "######0")
        fsessv(indfsessv).Fields(11) = VB6.Format(lignefacture.baseremb * 100, "######0")
        fsessv(indfsessv).Fields(12) = VB6.Format(lignefacture.tauxremb, "##0")
        ' Field 13 repeats the base amount rather than a separate refund value, and no
        ' complementary amount is written.
        fsessv(indfsessv).Fields(13) = VB6.Format(lignefacture.baseremb * 100, "######0")
        fsessv(indfsessv).Fields(14) = ""
        fsessv(indfsessv).Fields(15) = VB6.Format(lignefacture.mtm * 100, "#######")
        Return CShort(1)
    End Function

End Module
