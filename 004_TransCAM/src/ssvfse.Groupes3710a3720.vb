Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module ssvfse
	
	' Declarations communes aux programmes
	
    ''' <summary>
    ''' This appends 3710 blocks to Strfse.fsessv for the act at
    ''' saisiefse(indfse1).prestfac(indfse2). The parameters hide the module fields of the same
    ''' name. It always returns 1.
    ''' </summary>
    Function mef_3710(ByRef modeCalculSTS As Boolean, ByRef indfse1 As Short, ByRef indfse2 As Short) As Object
		
		Dim b, L, M, i As Integer
        Dim c, e As String
		Dim definitif As Boolean
		
		' This is true only when modeCalculSTS is set and the claim is CMU or the STS module is
		' "U". Otherwise the Else branch uses the imported, invoice or act formulas.
		definitif = (Strfse.facfse.ident.topcmu Or Strfse.facfse.ident.STSidentModule = "U") And modeCalculSTS
		If definitif Then
			
			'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.prest().presta_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			c = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
			' The CMU dental flat rate is tested first, so it takes precedence over "HN" and
			' coordinated third-party cover.
			If donfds.estforfaitdentaireCMU(c) Then
				'Cette ligne a été copiée en bas de mef_3480
                indfsessv = ajouteindfsessv(indfsessv)
				' ReDim to 4 gives indexes 0..4, which matches FieldsCount = 5. The two must
				' change together.
				ReDim Strfse.fsessv(indfsessv).Fields(4)
				Strfse.fsessv(indfsessv).FieldsCount = 5
				Strfse.fsessv(indfsessv).Type = 3710
				'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
				Strfse.fsessv(indfsessv).Fields(1) = "011"
				Strfse.fsessv(indfsessv).Fields(2) = "1"
				Strfse.fsessv(indfsessv).Fields(3) = "1"
				'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.prest().montantpaye. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Strfse.fsessv(indfsessv).Fields(4) = VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "#####000")
			ElseIf Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) = "HN" Then 
				If modeCalculSTS Then
					'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.prest(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type Then
						'Cette ligne a été copiée en bas de mef_3480
                        indfsessv = ajouteindfsessv(indfsessv)
						'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.prest(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
						Strfse.fsessv(indfsessv) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte
						' The act's stored formula is copied whole. Field 0 is then padded to 4
						' digits and field 1 to 3 digits.
						Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(Strfse.fsessv(indfsessv).Fields(0), "0000")
						Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.fsessv(indfsessv).Fields(1), "000")
					End If
				End If
			ElseIf Strfse.facfse.ident.tpcoordonne Then 
                ' And binds tighter than Or, so this reads: ACS contract set And ((non-CCAM act
                ' whose code is dental) Or (CCAM act whose grouping is dental)). Regrouping the Or
                ' would change which acts get the 02A block.
                If (Strfse.facfse.ident.ACScontratTPI <> "") And ((Not Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM) And estsoinsdentaires(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) Or Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM And estsoinsdentaires(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM)) Then
                    ' CARTE ACS
                    'Cette ligne a été copiée en bas de mef_3480
                    indfsessv = ajouteindfsessv(indfsessv)
                    ReDim Strfse.fsessv(indfsessv).Fields(4)
                    Strfse.fsessv(indfsessv).FieldsCount = 5
                    Strfse.fsessv(indfsessv).Type = 3710
                    'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    Strfse.fsessv(indfsessv).Fields(1) = "02A"
                    Strfse.fsessv(indfsessv).Fields(2) = "1"
                    Strfse.fsessv(indfsessv).Fields(3) = "3"
                    ' The contract level alone picks field 4. Only A, B and C assign it.
                    Select Case Strfse.facfse.ident.ACScontratTPI
                        Case "A"
                            Strfse.fsessv(indfsessv).Fields(4) = "12500"
                        Case "B"
                            Strfse.fsessv(indfsessv).Fields(4) = "22500"
                        Case "C"
                            Strfse.fsessv(indfsessv).Fields(4) = "30000"
                    End Select
                Else
                    'Cette ligne a été copiée en bas de mef_3480
                    indfsessv = ajouteindfsessv(indfsessv)
                    ' Indexes 0..2 match FieldsCount = 3.
                    ReDim Strfse.fsessv(indfsessv).Fields(2)
                    Strfse.fsessv(indfsessv).FieldsCount = 3
                    Strfse.fsessv(indfsessv).Type = 3710
                    'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    Strfse.fsessv(indfsessv).Fields(1) = "052"
                    Strfse.fsessv(indfsessv).Fields(2) = "0"
                End If
			End If
		Else
			If encoursxml And modeCalculSTS Then
				'UPGRADE_WARNING: Couldn't resolve default property of object trfsexml.facxml.ident.stsformule. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                'UPGRADE_WARNING: Couldn't resolve default property of object trfsexml.facxml.prest().FormuleSTSacte. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If (trfsexml.facxml.ident.stsformule <> "") And Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0 Then
                    'Cette ligne a été copiée en bas de mef_3480
                    indfsessv = ajouteindfsessv(indfsessv)
                    ReDim Strfse.fsessv(indfsessv).Fields(2)
                    Strfse.fsessv(indfsessv).FieldsCount = 3
                    Strfse.fsessv(indfsessv).Type = 3710
                    'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    'UPGRADE_WARNING: Couldn't resolve default property of object trfsexml.facxml.ident.stsformule. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(trfsexml.facxml.ident.stsformule, "000")
                    Strfse.fsessv(indfsessv).Fields(2) = "0"
                End If
                ' The imported arrays are indexed one higher than indfse1 and indfse2. This guard
                ' keeps formule(indfse2 + 1) within the formulas the import actually holds for
                ' this entry.
                If trfsexml.indformulexml(indfse1 + 1) > indfse2 Then
                    ' Formatting before comparing makes "52" and "052" match alike.
                    If (VB6.Format(trfsexml.saisiexml(indfse1 + 1).formule(indfse2 + 1), "000") = "052") And (Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0) Then
                        'Cette ligne a été copiée en bas de mef_3480
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim Strfse.fsessv(indfsessv).Fields(2)
                        Strfse.fsessv(indfsessv).FieldsCount = 3
                        Strfse.fsessv(indfsessv).Type = 3710
                        'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        'UPGRADE_WARNING: Couldn't resolve default property of object trfsexml.saisiexml().formule. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(trfsexml.saisiexml(indfse1 + 1).formule(indfse2 + 1), "000")
                        Strfse.fsessv(indfsessv).Fields(2) = "0"
                    End If
                End If
            End If
            ' This runs after the imported-claim block, not instead of it, so one act can receive
            ' two 3710 blocks: one from the import and one from here.
            If modeCalculSTS Then
                ' The order of the branches sets priority. A dental ACS contract wins. The invoice
                ' formula is used only when the act has none. The act's own formula comes last.
                If (Strfse.facfse.ident.ACScontratTPI <> "") And Strfse.facfse.ident.tpcoordonne Then
                    If ((Not Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM) And estsoinsdentaires(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) Or Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM And estsoinsdentaires(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).regroupementCCAM)) Then
                        ' CARTE ACS
                        'Cette ligne a été copiée en bas de mef_3480
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim Strfse.fsessv(indfsessv).Fields(4)
                        Strfse.fsessv(indfsessv).FieldsCount = 5
                        Strfse.fsessv(indfsessv).Type = 3710
                        'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        Strfse.fsessv(indfsessv).Fields(1) = "02A"
                        Strfse.fsessv(indfsessv).Fields(2) = "1"
                        Strfse.fsessv(indfsessv).Fields(3) = "3"
                        Select Case Strfse.facfse.ident.ACScontratTPI
                            Case "A"
                                Strfse.fsessv(indfsessv).Fields(4) = "12500"
                            Case "B"
                                Strfse.fsessv(indfsessv).Fields(4) = "22500"
                            Case "C"
                                Strfse.fsessv(indfsessv).Fields(4) = "30000"
                        End Select

                    Else
                        'Cette ligne a été copiée en bas de mef_3480
                        indfsessv = ajouteindfsessv(indfsessv)
                        ReDim Strfse.fsessv(indfsessv).Fields(2)
                        Strfse.fsessv(indfsessv).FieldsCount = 3
                        Strfse.fsessv(indfsessv).Type = 3710
                        'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                        Strfse.fsessv(indfsessv).Fields(1) = "052"
                        Strfse.fsessv(indfsessv).Fields(2) = "0"
                    End If

                ElseIf (Strfse.facfse.ident.FormuleSTSfacture.Type > 0) And (Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type = 0) Then
                    'on prend la formule de la Facture si elle existe et si la formule de l'acte n'existe pas
                    'Cette ligne a été copiée en bas de mef_3480
                    indfsessv = ajouteindfsessv(indfsessv)
                    ' ReDim to FieldsCount gives FieldsCount + 1 slots because field 0 holds the
                    ' act number and every formula field moves up one. For example, an invoice
                    ' formula with 3 fields (0..2) becomes 4 slots: 0 = noprest, 1 = formula field
                    ' 0 padded to 3 digits, and 2..3 = formula fields 1..2. If FieldsCount is 1,
                    ' the loop is empty.
                    ReDim Strfse.fsessv(indfsessv).Fields(Strfse.facfse.ident.FormuleSTSfacture.FieldsCount)
                    Strfse.fsessv(indfsessv).Type = 3710
                    Strfse.fsessv(indfsessv).FieldsCount = Strfse.facfse.ident.FormuleSTSfacture.FieldsCount + 1
                    'UPGRADE_WARNING: Couldn't resolve default property of object noprest. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
                    'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.ident.FormuleSTSfacture.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.facfse.ident.FormuleSTSfacture.Fields(0), "000")
                    For i = 1 To Strfse.facfse.ident.FormuleSTSfacture.FieldsCount - 1
                        'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.ident.FormuleSTSfacture.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Strfse.fsessv(indfsessv).Fields(i + 1) = Strfse.facfse.ident.FormuleSTSfacture.Fields(i)
                    Next i
                ElseIf Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte.Type Then
                    ' cas actes présents sur la facture
                    'Cette ligne a été copiée en bas de mef_3480
                    indfsessv = ajouteindfsessv(indfsessv)
                    'UPGRADE_WARNING: Couldn't resolve default property of object Strfse.facfse.prest(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    Strfse.fsessv(indfsessv) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).FormuleSTSacte
                    ' Field 0 is re-padded to 4 digits and field 1 to 3 digits.
                    Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(Strfse.fsessv(indfsessv).Fields(0), "0000")
                    Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.fsessv(indfsessv).Fields(1), "000")
                End If
            End If
        End If
        mef_3710 = CShort(1)
    End Function

	''' <summary>
	''' This adds no block and always returns 1.
	''' </summary>
	Function mef_3720(ByRef modeCalculSTS As Boolean) As Short
		Dim i As Integer
		
        mef_3720 = 1
		
	End Function
End Module
