' Builds type 3710 records for one billed act and appends them to the shared fsessv array. Each
' new slot index comes from ajouteindfsessv and is kept in the module-level indfsessv. The act is
' read as facfse.prest(saisiefse(indfse1).prestfac(indfse2)). Each record written from scratch
' puts the module-level noprest in four digits in its first field, so the caller must set noprest
' before each call. The records chosen depend on the invoice identity flags, on any formula
' already attached to the act or the invoice, and on modeCalculSTS; when that flag is False
' nothing is added.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Public Module ssvfse
	''' <summary>
	''' Index of the last filled slot in fsessv; every new record is written at the index returned
	''' by ajouteindfsessv from this value.
	''' </summary>
	Public indfsessv As Short
    ''' <summary>
    ''' Inside mef_3710 the parameters named indfse1 and indfse2 hide these module fields, so that
    ''' function reads its arguments; noprest is read there as the act number.
    ''' </summary>
    Public indfse1, indfse2, noprest As Short

    ''' <summary>
    ''' Returns 1 boxed as Object on every path, so callers cannot tell from it whether any record
    ''' was added.
    ''' </summary>
    Public Function mef_3710(ByRef modeCalculSTS As Boolean, ByRef indfse1 As Short, ByRef indfse2 As Short) As Object
        Dim i As Integer
        ' CMU or U-module branch: it adds at most one record, and only for a CMU dental lump sum,
        ' an HN act carrying its own formula, or coordinated third party payment.
        If ((facfse.ident.topcmu = True) Or facfse.ident.STSidentModule = "U") And modeCalculSTS = True Then
            Dim typprest As String = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
            If estforfaitdentaireCMU(typprest) Then
                indfsessv = ajouteindfsessv(indfsessv)
                ReDim fsessv(indfsessv).Fields(4)
                fsessv(indfsessv).FieldsCount = 5
                fsessv(indfsessv).Type = 3710
                fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                fsessv(indfsessv).Fields(1) = "011"
                'enregistrement prise en charge
                fsessv(indfsessv).Fields(2) = "1"
                fsessv(indfsessv).Fields(3) = "1"
                ' Amount paid in cents, with at least three digits: 12.5 gives 1250, and 0.05
                ' gives 5, shown as 005.
                fsessv(indfsessv).Fields(4) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "#####000")
            ElseIf Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) = "HN" Then
                If modeCalculSTS = True Then
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type <> 0 Then
                        indfsessv = ajouteindfsessv(indfsessv)
                        ' The act's own formula record is reused whole; only its first two fields
                        ' are reformatted, to four and three digits.
                        fsessv(indfsessv) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte
                        fsessv(indfsessv).Fields(0) = VB6.Format(fsessv(indfsessv).Fields(0), "0000")
                        fsessv(indfsessv).Fields(1) = VB6.Format(fsessv(indfsessv).Fields(1), "000")
                    End If
                End If
            ElseIf facfse.ident.tpcoordonne = True Then
                ' Dental care is tested on the act code for non-CCAM acts and on the CCAM grouping
                ' code for CCAM acts.
                If facfse.ident.ACScontratTPI <> "" And ((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = False And estsoinsdentaires(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)) Or (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = True And estsoinsdentaires(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM))) Then
                    indfsessv = ajouteindfsessv(indfsessv)
                    ReDim fsessv(indfsessv).Fields(4)
                    fsessv(indfsessv).FieldsCount = 5
                    fsessv(indfsessv).Type = 3710
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    fsessv(indfsessv).Fields(1) = "02A"
                    'enregistrement prise en charge
                    fsessv(indfsessv).Fields(2) = "1"
                    fsessv(indfsessv).Fields(3) = "3"
                    ' A contract letter other than A, B or C leaves Fields(4) unassigned while
                    ' FieldsCount still says 5.
                    Select Case facfse.ident.ACScontratTPI
                        Case "A"
                            fsessv(indfsessv).Fields(4) = "12500"
                        Case "B"
                            fsessv(indfsessv).Fields(4) = "22500"
                        Case "C"
                            'ID00590
                            fsessv(indfsessv).Fields(4) = "30000"
                    End Select
                Else
                    ' Coordinated payment without a contract, or for a non-dental act, gets the
                    ' three-field 052 record with 0 as its last field.
                    indfsessv = ajouteindfsessv(indfsessv)
                    ReDim fsessv(indfsessv).Fields(2)
                    fsessv(indfsessv).FieldsCount = 3
                    fsessv(indfsessv).Type = 3710
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    fsessv(indfsessv).Fields(1) = "052"
                    fsessv(indfsessv).Fields(2) = "0"
                End If
            End If
        Else

            ' Both XML checks below can each add a record for the same act, and the block further
            ' down can add another.
            If facfse.ident.encoursXml = True And modeCalculSTS = True Then
                'RECUPERATION legende forfait dentaire dans xml
                If facfse.ident.stsFormuleXML <> "" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0 Then
                    indfsessv = ajouteindfsessv(indfsessv)
                    ReDim fsessv(indfsessv).Fields(2)
                    fsessv(indfsessv).FieldsCount = 3
                    fsessv(indfsessv).Type = 3710
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    fsessv(indfsessv).Fields(1) = VB6.Format(facfse.ident.stsFormuleXML, "000")
                    fsessv(indfsessv).Fields(2) = "0"
                End If
                'ID01012 dents absentes - HN facture prennent en compte la legende forfait dentaire
                If indformulexml(indfse1 + 1) > indfse2 Then
                    If VB6.Format(saisiexml(indfse1 + 1).formule(indfse2 + 1), "000") = "052" And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0 Then
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim fsessv(indfsessv).Fields(2)
                        fsessv(indfsessv).FieldsCount = 3
                        fsessv(indfsessv).Type = 3710
                        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        fsessv(indfsessv).Fields(1) = VB6.Format(saisiexml(indfse1 + 1).formule(indfse2 + 1), "000")
                        fsessv(indfsessv).Fields(2) = "0"
                    End If
                End If

            End If

            If modeCalculSTS = True Then
                ' Same ACS dental or 052 choice as in the first branch; here it takes priority
                ' over both the invoice formula and the act formula.
                If facfse.ident.ACScontratTPI <> "" And facfse.ident.tpcoordonne = True Then
                    If (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = False And estsoinsdentaires(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)) Or (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM = True And estsoinsdentaires(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM)) Then
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim fsessv(indfsessv).Fields(4)
                        fsessv(indfsessv).FieldsCount = 5
                        fsessv(indfsessv).Type = 3710
                        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        fsessv(indfsessv).Fields(1) = "02A"
                        'enregistrement prise en charge
                        fsessv(indfsessv).Fields(2) = "1"
                        fsessv(indfsessv).Fields(3) = "3"
                        Select Case facfse.ident.ACScontratTPI
                            Case "A"
                                fsessv(indfsessv).Fields(4) = "12500"
                            Case "B"
                                fsessv(indfsessv).Fields(4) = "22500"
                            Case "C"
                                fsessv(indfsessv).Fields(4) = "30000"
                        End Select
                    Else
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim fsessv(indfsessv).Fields(2)
                        fsessv(indfsessv).FieldsCount = 3
                        fsessv(indfsessv).Type = 3710
                        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        fsessv(indfsessv).Fields(1) = "052"
                        fsessv(indfsessv).Fields(2) = "0"
                    End If
                ElseIf facfse.ident.FormuleSTSfacture.Type > 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0 Then
                    indfsessv = ajouteindfsessv(indfsessv)
                    ' The invoice formula is shifted one place right to make room for noprest.
                    ' With FieldsCount 3, Fields is redimensioned to 0..3 and the record's
                    ' FieldsCount becomes 4. Invoice Fields(0) goes to slot 1 as three digits, and
                    ' Fields(1..2) go to slots 2..3.
                    ReDim fsessv(indfsessv).Fields(facfse.ident.FormuleSTSfacture.FieldsCount)
                    fsessv(indfsessv).Type = 3710
                    fsessv(indfsessv).FieldsCount = facfse.ident.FormuleSTSfacture.FieldsCount + 1
                    fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    fsessv(indfsessv).Fields(1) = VB6.Format(facfse.ident.FormuleSTSfacture.Fields(0), "000")
                    For i = 1 To facfse.ident.FormuleSTSfacture.FieldsCount - 1
                        fsessv(indfsessv).Fields(i + 1) = facfse.ident.FormuleSTSfacture.Fields(i)
                    Next i
                ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type <> 0 Then
                    'ID0306
                    indfsessv = ajouteindfsessv(indfsessv)
                    fsessv(indfsessv) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte
                    fsessv(indfsessv).Fields(0) = VB6.Format(fsessv(indfsessv).Fields(0), "0000")
                    fsessv(indfsessv).Fields(1) = VB6.Format(fsessv(indfsessv).Fields(1), "000")
                End If
            End If
        End If
        mef_3710 = CShort(1)
        Exit Function
    End Function
    ''' <summary>
    ''' Takes the mode flag but adds no record and always returns 1.
    ''' </summary>
    Public Function mef_3720(ByRef modeCalculSTS As Boolean) As Short
        mef_3720 = 1
        Exit Function
    End Function
End Module
