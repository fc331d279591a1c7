' Builds SESAM-Vitale invoice groups (2000, 2010, 2020, 2030, 2100, 2200, 3470, 3530) for one
' billed line by appending records to the shared fsessv array. Each function calls ajouteindfsessv
' with the current indfsessv, stores the returned index back in indfsessv, then fills Type,
' FieldsCount and Fields on that record, so the call must come before any field write. Most
' functions read the current line through the shared indices indfse1 and indfse2, or deplafse2 in
' the IDIK variants, so callers must set these first. Every record starts with noprest as four
' digits (7 gives "0007"), and every function returns 1 whether or not it added a record.
Imports System.Data.OleDb
Imports Fisigrille
Imports Microsoft.VisualBasic.Compatibility
Partial Public Module ssvfse

    Function mef_2000() As Object
        ' EN SESAM-VITALE POUR UNE PRESTATION ON CREE AUTANT
        ' DE GROUPE 2000 QU'IL Y A DANS LES FORCAGES
        Dim i As Short
        ' Holds the old index only to pass it to ajouteindfsessv; the result replaces indfsessv.
        Dim z
        ' CCAM lines take their 2000 groups from the AMO forcings; other lines fall through to the
        ' NGAP forcing count below.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
            ' When donneeforcee(4) is set, the stored AMO codes are never written: the second
            ' field is only "7" or "5", depending on the fee-cap forcing.
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).donneeforcee(4) Then
                ' Zero AMO forcings still produce exactly one group here, unlike the final Else
                ' branch, which produces none for a zero count.
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO = 0 Then
                    z = indfsessv
                    indfsessv = ajouteindfsessv(z)
                    fsessv(indfsessv).Fields = New String(1) {}
                    fsessv(indfsessv).FieldsCount = 2
                    fsessv(indfsessv).Type = 2000
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcagePlafondDesHonoraires Then
                        fsessv(indfsessv).Fields(1) = "7"
                    Else
                        fsessv(indfsessv).Fields(1) = "5"
                    End If
                Else
                    ' One group per AMO forcing, each carrying the same "7" or "5" code; with 2
                    ' forcings and no fee cap, two groups both hold "5".
                    For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO
                        z = indfsessv
                        indfsessv = ajouteindfsessv(z)
                        fsessv(indfsessv).Fields = New String(1) {}
                        fsessv(indfsessv).FieldsCount = 2
                        fsessv(indfsessv).Type = 2000
                        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcagePlafondDesHonoraires Then
                            fsessv(indfsessv).Fields(1) = "7"
                        Else
                            fsessv(indfsessv).Fields(1) = "5"
                        End If
                    Next
                End If
            ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcagePlafondDesHonoraires And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO = 0 Then
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2000
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = "6"
            Else
                ' Example: CCAM, donneeforcee(4) false, no fee cap, nbforcageAMO = 2 gives two
                ' groups holding forcageAMO(1) and forcageAMO(2); with a count of 0 nothing is
                ' added.
                For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO
                    z = indfsessv
                    indfsessv = ajouteindfsessv(z)
                    fsessv(indfsessv).Fields = New String(1) {}
                    fsessv(indfsessv).FieldsCount = 2
                    fsessv(indfsessv).Type = 2000
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    ' A fee-cap forcing overrides every per-forcing code with "6".
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcagePlafondDesHonoraires Then
                        fsessv(indfsessv).Fields(1) = "6"
                    Else
                        fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMO(i)
                    End If
                Next
            End If
        ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageacteNGAP > 0 Then
            ' The NGAP branch runs only for a positive count and follows the same rule: "6" under
            ' a fee cap, otherwise forcageacteNGAP(i).
            For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageacteNGAP
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2000
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcagePlafondDesHonoraires Then
                    fsessv(indfsessv).Fields(1) = "6"
                Else
                    fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageacteNGAP(i)
                End If
            Next
        End If
        ' The result is boxed as Object because of the return type; it carries no success
        ' information.
        Return CShort(1)
    End Function

    ''' <summary>
    ''' Même chose que le mef mais utilisé dans le cadre de IDIK
    ''' </summary>
    Function mef_2000_IDIK() As Object
        ' EN SESAM-VITALE POUR UNE PRESTATION ON CREE AUTANT
        ' DE GROUPE 2000 QU'IL Y A DANS LES FORCAGES
        Dim i As Short
        ' Unlike mef_2000, this version has no fee-cap or donneeforcee(4) branches and always
        ' copies forcageAMO(i). A CCAM line with zero AMO forcings adds nothing.
        Dim z As Object
        If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).prestaCCAM Then
            For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMO
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2000
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMO(i)
            Next
        ElseIf facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageacteNGAP > 0 Then
            For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageacteNGAP
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2000
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageacteNGAP(i)
            Next
        End If
        Return CShort(1)
    End Function
    ''' <summary>
    ''' Emits one 2010 group per AMC forcing of the line at indfse1 and indfse2.
    ''' </summary>
    Function mef_2010() As Object
        ' EN SESAM-VITALE POUR UNE PRESTATION ON CREE AUTANT
        ' DE GROUPE 2010 QU'IL Y A DANS LES FORCAGES
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC = 1 AndAlso facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMC(1) = " " Then
            ' ON EST DANS LE CAS CCAM : 1 FORCAGE AVEC UN BLANC EN OTP ET
            ' CACHE uniquement : PAS DE GROUPE 2010
        Else
            Dim i As Short
            Dim z As Object
            ' A count of 0 also gives no group, because the loop body never runs.
            For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2010
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageAMC(i)
            Next
        End If

        Return CShort(1)
    End Function
    ''' <summary>
    ''' Idem mais au format IDIK
    ''' </summary>
    Function mef_2010_IDIK() As Object
        ' EN SESAM-VITALE POUR UNE PRESTATION ON CREE AUTANT
        ' DE GROUPE 2010 QU'IL Y A DANS LES FORCAGES
        If facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMC = 1 AndAlso facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMC(1) = " " Then
            ' ON EST DANS LE CAS CCAM : 1 FORCAGE AVEC UN BLANC EN OTP ET
            ' CACHE uniquement : PAS DE GROUPE 2010
        Else
            ' Same skip rule and loop as mef_2010, but it reads the line through deplafse2.
            Dim i As Short
            Dim z As Object
            For i = 1 To facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).nbforcageAMC
                z = indfsessv
                indfsessv = ajouteindfsessv(z)
                fsessv(indfsessv).Fields = New String(1) {}
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 2010
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(deplafse2)).forcageAMC(i)
            Next
        End If

        Return CShort(1)
    End Function
    ''' <summary>
    ''' Adds one 2020 group only when afaire is truthy; the amount comes from baseremb of the
    ''' current line.
    ''' </summary>
    Function mef_2020_NGAP_SPECIALBUG(ByRef afaire) As Object
        Dim Z As Object
        If afaire Then
            Z = indfsessv
            indfsessv = ajouteindfsessv(Z)
            fsessv(indfsessv).Fields = New String(1) {}
            fsessv(indfsessv).FieldsCount = 2
            fsessv(indfsessv).Type = 2020
            fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
            ' The amount is converted to a whole number of hundredths: baseremb 23.5 becomes
            ' "2350", and 0 becomes "0" because the last placeholder is a 0.
            fsessv(indfsessv).Fields(1) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
        End If
        Return CShort(1)
    End Function
    ''' <summary>
    ''' Same 2020 layout, but the caller supplies the amount; baseRemb is passed ByRef yet never
    ''' modified.
    ''' </summary>
    Function mef_2020_Direct(ByRef baseRemb As Double) As Short
        Dim Z As Object

        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 2020
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = VB6.Format(baseRemb * 100, "######0")
        Return 1
    End Function
    ''' <summary>
    ''' Reads baserembthAMO through the explicit i1 and i2 indices rather than the shared indfse1
    ''' and indfse2, so it can target any line.
    ''' </summary>
    Function mef_2020(ByRef i1 As Short, ByRef i2 As Short) As Short
        Dim Z As Object

        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 2020
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = VB6.Format(facfse.prest(saisiefse(i1).prestfac(i2)).baserembthAMO * 100, "######0")
        Return 1
    End Function
    ''' <summary>
    ''' Takes the amount from the passed line record itself, so it needs no shared line indices.
    ''' </summary>
    Public Function mef_2020SMG(ByRef lignefacture As Strfse.prestation_facturee) As Short
        Dim Z As Object
        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 2020
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = VB6.Format(lignefacture.baserembthAMO * 100, "######0")
        Return 1

    End Function
    ''' <summary>
    ''' Three-field group: prestation number, the fixed flag "O", and cpreventionc of the current
    ''' saisiefse entry passed through ucasejc.
    ''' </summary>
    Function mef_2030() As Short
        Dim Z As Object
        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        fsessv(indfsessv).Fields = New String(2) {}
        fsessv(indfsessv).Type = 2030
        fsessv(indfsessv).FieldsCount = 3
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = "O"
        fsessv(indfsessv).Fields(2) = interface_entree_generale_librairie.ucasejc(saisiefse(indfse1).cpreventionc)
        Return 1
    End Function
    Function mef_2100() As Short
        ' The counter is incremented on every call, before the group is added, so it counts calls
        ' rather than non-empty groups.
        nbgroup2100 += 1
        Dim i As Short
        ' génération du groupe 2100
        Dim z As Object
        z = indfsessv
        indfsessv = ajouteindfsessv(z)
        ' ReDim leaves all 13 slots as Nothing until they are assigned below.
        ReDim fsessv(indfsessv).Fields(12)
        fsessv(indfsessv).FieldsCount = 13
        fsessv(indfsessv).Type = 2100
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' Text fields 1 to 4, 9 and 11 are trimmed; the modAMO codes and field 10 are copied as
        ' stored.
        fsessv(indfsessv).Fields(1) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
        fsessv(indfsessv).Fields(2) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).extensionCCAM)
        fsessv(indfsessv).Fields(3) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).activiteCCAM)
        fsessv(indfsessv).Fields(4) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).phasetraitementCCAM)
        fsessv(indfsessv).Fields(5) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(1)
        fsessv(indfsessv).Fields(6) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(2)
        fsessv(indfsessv).Fields(7) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(3)
        fsessv(indfsessv).Fields(8) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(4)
        fsessv(indfsessv).Fields(9) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).associationCCAM)
        fsessv(indfsessv).Fields(10) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).remboursementexceptionnelCCAM
        fsessv(indfsessv).Fields(11) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).supplementchargeCCAM)
        ' Field 12 joins the non-blank AMC modifiers without separators: "A", "", "B ", "" gives
        ' "AB". If all four are blank, the field stays Nothing.
        For i = 1 To 4
            If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMC(i)) <> "" Then
                fsessv(indfsessv).Fields(12) = fsessv(indfsessv).Fields(12) & Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMC(i))
            End If
        Next
        Return 1
    End Function
    Function mef_2200() As Short
        ' génération du groupe 2200, détail des dents traitées
        ' PRESENT QUE POUR LES ACTES DENTAIRES
        If Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then
            Dim i As Integer
            Dim z As Object
            z = indfsessv
            indfsessv = ajouteindfsessv(z)
            ' Seventeen fields: the prestation number, then up to 16 tooth numbers.
            ReDim fsessv(indfsessv).Fields(16)
            fsessv(indfsessv).FieldsCount = 17
            fsessv(indfsessv).Type = 2200
            fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
            ' Entry i is read as two characters at position (i-1)*3+1 (1, 4, 7, ..., 46), so
            ' entries are 3 characters apart. Val followed by "00" pads "5 " to "05"; an empty,
            ' blank or "00" entry, including one past the end of the string, leaves the field
            ' empty.
            For i = 1 To 16
                If VB6.Format(Val(Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, (i - 1) * 3 + 1, 2)), "00") <> "00" Then
                    fsessv(indfsessv).Fields(i) = VB6.Format(Val(Mid(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, (i - 1) * 3 + 1, 2)), "00")
                Else
                    fsessv(indfsessv).Fields(i) = ""
                End If
            Next i
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Fills both tariff context fields from mControlesCCAM, using the entry date of the current
    ''' saisiefse record.
    ''' </summary>
    Function mef_3470() As Short
        Dim Z As Object
        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        ReDim fsessv(indfsessv).Fields(2)
        fsessv(indfsessv).FieldsCount = 3
        fsessv(indfsessv).Type = 3470
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = mControlesCCAM.contextetarifairePS(saisiefse(indfse1).datesaisie)
        fsessv(indfsessv).Fields(2) = mControlesCCAM.contextetarifaireBS(saisiefse(indfse1).datesaisie)
        Return 1
    End Function
    ''' <summary>
    ''' Num is an untyped ByRef value used as the index into forcageCCAM of the current line; a
    ''' single group is added per call.
    ''' </summary>
    Function mef_3530(ByRef Num) As Short
        Dim Z As Object
        Z = indfsessv
        indfsessv = ajouteindfsessv(Z)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 3530
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(Num)
        Return 1
    End Function

End Module
