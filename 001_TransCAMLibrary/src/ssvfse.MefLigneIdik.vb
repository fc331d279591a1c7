Imports Fctsecurite
Imports Facturation
Imports ClasseIndusante
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Partial Public Module ssvfse

    ''' <summary>
    ''' Each known enum value gets its code; any other value yields an empty string.
    ''' </summary>
    Public Function getNomPrestaAuto(typePresta As Strfse.typeprestaagenererenum) As String
        Select Case typePresta
            Case Strfse.typeprestaagenererenum.dht
                Return "DHT"
            Case Strfse.typeprestaagenererenum.atd
                Return "ATD"
            Case Strfse.typeprestaagenererenum.atl
                Return "ATL"
            Case Strfse.typeprestaagenererenum.ddt
                Return "DDT"
            Case Strfse.typeprestaagenererenum.dlt
                Return "DLT"
            Case Else
                Return ""
        End Select
    End Function
    Public Function mise_en_forme_ligne_fse_PrestaAuto(presta As String, ind1 As Short, ind2 As Short, indpresta As Short) As Short
        noprest += 1

        Return mef_1610_PrestaAuto(presta, CDate(saisiefse(indfse1).datesaisie), facfse.ident.lieuexecfse, facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(indpresta))
    End Function

    ''' <summary>
    ''' Appends a slot via ajouteindfsessv, counts it in nbgroup1610 and fills all 16 fields, then
    ''' returns 1 unconditionally.
    ''' </summary>
    Public Function mef_1610_PrestaAuto(presta As String, datesaisie As Date, lieuexec As Object, ByRef lignefacture As Strfse.prestaagenerer) As Short

        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup1610 += 1
        ReDim fsessv(indfsessv).Fields(15)
        fsessv(indfsessv).FieldsCount = 16
        fsessv(indfsessv).Type = 1610
        ' The caller must already have incremented noprest; for example, 7 is written as "0007".
        fsessv(indfsessv).Fields(0) = Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = Format(datesaisie, "yyyyMMddHHmm")
        fsessv(indfsessv).Fields(2) = lieuexec
        fsessv(indfsessv).Fields(3) = presta
        fsessv(indfsessv).Fields(4) = ""
        ' Amounts are written in cents without separators, so a montantfacture of 12.5 becomes
        ' "1250".
        fsessv(indfsessv).Fields(5) = Format(lignefacture.montantfacture * 100, "######0")
        fsessv(indfsessv).Fields(6) = ""
        fsessv(indfsessv).Fields(7) = "100"
        fsessv(indfsessv).Fields(8) = "01"
        fsessv(indfsessv).Fields(9) = "01"
        fsessv(indfsessv).Fields(10) = Format(lignefacture.montantfacture * 100, "######0")
        fsessv(indfsessv).Fields(11) = Format(lignefacture.baseremb * 100, "######0")
        fsessv(indfsessv).Fields(12) = Format(100, "##0")
        fsessv(indfsessv).Fields(13) = Format(lignefacture.baseremb * 100, "######0")
        fsessv(indfsessv).Fields(14) = ""
        fsessv(indfsessv).Fields(15) = ""
        Return 1
    End Function

    Public Function mise_en_forme_ligne_fse_IDIK(ByRef modeCalculSTS As Boolean) As Short
        Dim r As Short, qq As Integer, nbi As Integer, i1 As ssvfse.appel_1630
        r = 0
        ' And binds tighter than Or here. The block runs when indfse2 is 0 and entry 0 is not a
        ' parcours indicator, or when indfse2 is 1 and it is one.
        If indfse2 = 0 And Not indicateurdeparcours(facfse.prest(saisiefse(indfse1).prestfac(0)).presta_Renamed) Or
            (indfse2 = 1 And indicateurdeparcours(facfse.prest(saisiefse(indfse1).prestfac(0)).presta_Renamed)) Then
            deplafse2 = 1
            ' The scan starts at index 1 and ends at the first empty service name or after index
            ' 201.
            Do While facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed <> ""
                If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "ID" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IF" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFA" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFN" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFO" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFP" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFR" Or
                    facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed = "IFS" Then

                    ' The new line number is mapped to the invoice (row 1) and entry (row 2)
                    ' before its records are built.
                    noprest += 1
                    corr_prest(1, noprest) = indfse1
                    corr_prest(2, noprest) = deplafse2
                    r = mef_1620()
                    If r < 0 Then Exit Do
                    ' A 1820 record is added only when neither matfse nor acctfse is "O".
                    If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
                        r = mef_1820()
                        If r < 0 Then Exit Do
                    End If

                    r = mef_2000_IDIK()
                    If r < 0 Then Exit Do
                    r = mef_2010_IDIK()
                    If r < 0 Then Exit Do
                    r = mef_2020(indfse1, deplafse2)
                    If r < 0 Then Exit Do
                    r = mef_3710(modeCalculSTS, indfse1, deplafse2)
                    If r < 0 Then Exit Do
                End If
                deplafse2 += 1
                If deplafse2 > 201 Then Exit Do
            Loop
            ' A failure in the first pass skips the IK pass entirely.
            If r < 0 Then Return r
            deplafse2 = 1
            Do While facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed <> ""
                If Left$(facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed, 2) = "IK" Then
                    qq = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).quantite
                    ' Quantities of 100000 or more are rejected with a message and end the IK
                    ' pass, leaving r unchanged.
                    Dim limiteIKunSeulLigneFSE As Integer = 100000
                    If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).quantite < limiteIKunSeulLigneFSE Then
                        nbi = qq
                        i1 = New ssvfse.appel_1630
                        With i1
                            ' Amounts are spread per unit; for example, a baseremb of 30 with a
                            ' quantity of 150 gives 0.2 per unit.
                            .baseRembUnitaire = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).baseremb / qq
                            .rembamoUnitaire = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).rembamo / qq
                            .rembcompUnitaire = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).rembcomp / qq
                            .mtmUnitaire = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).mtm / qq
                        End With
                        ' The quantity is split into lines of at most 99, so 150 gives 99 then 51.
                        ' Each line gets its own noprest, corr_prest entry and full record chain.
                        Do
                            noprest += 1
                            If nbi > 99 Then
                                i1.quantite = 99
                            Else
                                i1.quantite = nbi
                            End If
                            nbi -= i1.quantite
                            corr_prest(1, noprest) = indfse1
                            corr_prest(2, noprest) = deplafse2
                            r = mef_1630(i1)
                            If r < 0 Then Exit Do
                            If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
                                r = mef_1820()
                                If r < 0 Then Exit Do
                            End If

                            r = mef_2000_IDIK()
                            If r < 0 Then Exit Do
                            r = mef_2010_IDIK()
                            If r < 0 Then Exit Do
                            r = mef_2020(indfse1, deplafse2)
                            If r < 0 Then Exit Do
                            r = mef_3710(modeCalculSTS, indfse1, deplafse2)
                            If r < 0 Then Exit Do
                        Loop While nbi > 0
                        ' This carries an inner-loop failure out of the outer scan.
                        If r < 0 Then Exit Do
                    Else
                        MessageBox.Show("Coefficient IK invalide : " & qq)
                        Exit Do
                    End If

                End If
                deplafse2 += 1
                If deplafse2 > 201 Then Exit Do
            Loop

        End If

        ' Returns 0 when the opening condition fails or no entry matches; otherwise the last mef_
        ' result, which is negative on failure.
        Return r
    End Function


End Module
