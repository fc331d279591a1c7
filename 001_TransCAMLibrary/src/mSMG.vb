' Computes the extra amounts of the current invoice held in the shared facfse and saisiefse
' structures. calcul_montants_smg first calls initprestaSMG to clear flags, both extra lines
' (prestSMGR, prestSMGNR) and per-line results. It then walks each dated entry and its linked
' invoice lines to total paid and base amounts, set flags and latest dates, and query
' SMGprestaforcegeneration against prestadiv through bdd. Those totals, compared with
' facfse.ident.mttotsmg, fill one or both extra lines. On request, the remainders are spread back
' over the lines in walk order by SMG_montant_paye_R and SMG_montant_paye_NR, which consume a
' ByRef remainder.
Imports System.Data.OleDb
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports VB6 = Microsoft.VisualBasic.Compatibility

Public Module mSMG
    ''' <summary>
    ''' Reset to 0 at each calcul_montants_smg run, then set to the summed base of reimbursable
    ''' lines, prestaauto extensions included.
    ''' </summary>
    Public montamosmg As Double
    ''' <summary>
    ''' Uses the gap mtpaye − baseremb as what this line can absorb; e.g. paid 50, base 30,
    ''' remainder 40: gap 20 &lt; 40, returns 30, remainder becomes 20; with remainder 10 instead it
    ''' returns 50 − 10 = 40 and zeroes the remainder.
    ''' </summary>
    Public Function SMG_montant_paye_R(ByVal mtpaye As Double, ByVal baseremb As Double, ByRef restearepartir As Double) As Double
        'la fonction calcule si la presta est réduite ou non par rapport a la baseremb
        If mtpaye - baseremb < restearepartir Then
            SMG_montant_paye_R = baseremb
            restearepartir = restearepartir - (mtpaye - baseremb)
        Else
            SMG_montant_paye_R = mtpaye - restearepartir
            restearepartir = 0
        End If
    End Function
    ''' <summary>
    ''' Gives the whole paid amount while the remainder strictly exceeds it, else returns the
    ''' remainder and zeroes it; e.g. remainder 40 over two lines of 25 yields 25 (remainder 15),
    ''' then 15 (remainder 0).
    ''' </summary>
    Public Function SMG_montant_paye_NR(ByVal mtpaye As Double, ByRef restearepartir As Double) As Double

        If mtpaye < restearepartir Then
            SMG_montant_paye_NR = mtpaye
            restearepartir = restearepartir - mtpaye
        Else
            SMG_montant_paye_NR = restearepartir
            restearepartir = 0
        End If
    End Function
    Public Function SMGprestaforcegeneration(ByRef presta As String) As Boolean
        Dim rst As DAO.Recordset
        ' Quotes in the code are doubled so it stays inside the SQL string literal; presta is
        ' passed ByRef but never changed.
        Dim strsql As String = "select sdsmg from prestadiv where codeprestation='" & Replace(presta, "'", "''") & "'"
        rst = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' No matching row means False; otherwise the stored sdsmg value converted to Boolean
        ' decides.
        If rst.EOF And rst.BOF Then
            SMGprestaforcegeneration = False
        Else
            SMGprestaforcegeneration = CBool(rst.Fields("SDSMG").Value)
        End If
        rst.Close()
        rst = Nothing
    End Function
    ''' <summary>
    ''' Returns 1 whenever it completes; avecmodiffacture only decides whether per-line SMGRMT and
    ''' rsmg are written at the end.
    ''' </summary>
    Public Function calcul_montants_smg(ByVal avecmodiffacture As Boolean) As Int16
        montamosmg = 0
        Dim mtaremboursertotal, mtremboursementperssante As Double
        Dim mtrestenonremboursable, mtrestepourSMG As Double
        Dim montantpayeavantsmg As Double = 0
        Dim montantpayeavantsmgnr As Double = 0
        Dim mtdejaattribuerNR As Double = 0
        Dim mtdejapayeNR As Double = 0

        mtremboursementperssante = 0
        mtrestenonremboursable = 0
        'la première chose à faire initialiser l'objet SMG.
        initprestaSMG()
        ' Walks entries until the first empty prestasaisie, at most 202; entries whose datesaisie
        ' is not a date are skipped.
        For indfse1 = 0 To 201
            If saisiefse(indfse1).prestasaisie = "" Then Exit For
            'controler date
            If IsDate(saisiefse(indfse1).datesaisie) Then
                For indfse2 = 0 To 201
                    ' prestfac holds indexes into facfse.prest; the first index pointing at an
                    ' empty code ends this entry's list.
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit For
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
                        ' SMGSGSU starts True and survives only if every visited line has code
                        ' "SGS".
                        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "SGS" Then facfse.ident.SMGSGSU = False
                        ' Lines qualified "N" count wholly as non-reimbursable; SMGDATNR keeps the
                        ' latest date seen, since DateDiff > 0 means the entry is later than the
                        ' stored one.
                        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep = "N" Then
                            'dépense non remboursable 
                            facfse.ident.SMGSDNR = True
                            If SMGprestaforcegeneration(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) Then
                                If facfse.ident.SMGFNR = False Then facfse.ident.SMGFNR = True
                            End If
                            If (DateDiff(DateInterval.Day, facfse.ident.SMGDATNR, CType(saisiefse(indfse1).datesaisie, DateTime))) > 0 Then facfse.ident.SMGDATNR = CType(saisiefse(indfse1).datesaisie, DateTime)
                            mtrestenonremboursable = mtrestenonremboursable + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                        Else
                            'dépense remboursable
                            facfse.ident.SMGSDR = True
                            If SMGprestaforcegeneration(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) Then
                                If facfse.ident.SMGFR = False Then facfse.ident.SMGFR = True
                            End If
                            ' For a reimbursable line the base goes to montantpayeavantsmg and the
                            ' paid excess to mtdejaattribuerNR; e.g. paid 50, base 30 adds 30 and
                            ' 20.
                            montantpayeavantsmg = montantpayeavantsmg + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
                            mtdejaattribuerNR = mtdejaattribuerNR + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye - facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
                            If (DateDiff(DateInterval.Day, facfse.ident.SMGDATR, CType(saisiefse(indfse1).datesaisie, DateTime))) > 0 Then facfse.ident.SMGDATR = CType(saisiefse(indfse1).datesaisie, DateTime)
                        End If
                        ' Sums the paid amount of every line, reimbursable or not.
                        mtremboursementperssante = mtremboursementperssante + facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
                        '**g8.10 modif 2013 en cas de presta autorisée par l'AMO
                        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto IsNot Nothing Then
                            ' Only extensions from index 1 add their base; an array holding just
                            ' element 0 adds nothing.
                            If UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto) > 0 Then
                                For extension As Int16 = 1 To UBound(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto)
                                    montantpayeavantsmg += facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaauto(extension).baseremb
                                Next extension
                            End If
                        End If
                    End If
                Next indfse2
            End If
        Next indfse1
        ' Caps the total at the smaller of mttotsmg and everything paid; e.g. mttotsmg 100, paid
        ' 80 gives 80.
        If facfse.ident.mttotsmg > mtremboursementperssante Then
            mtaremboursertotal = mtremboursementperssante
        Else
            mtaremboursertotal = facfse.ident.mttotsmg
        End If
        montamosmg = montantpayeavantsmg

        Dim smgG As Boolean = False
        ' Extra lines are considered when the capped total exceeds the base total or a forced flag
        ' is set, but never when all lines were "SGS".
        If ((mtaremboursertotal - montantpayeavantsmg) > 0) = True Or facfse.ident.SMGFNR Or facfse.ident.SMGFR Then
            If facfse.ident.SMGSGSU = False Then
                smgG = True
            End If
        End If
        ' si action sur SMG
        If smgG = True Then
            ' With SMGfse "O" a "DAP" line and possibly an "SGA" line are built; any other value
            ' builds only a "DAT" line.
            If facfse.ident.SMGfse = "O" Then
                If facfse.ident.SMGSDR = True And (facfse.ident.SMGFR = True Or facfse.ident.mttotsmg > montantpayeavantsmg) Then
                    facfse.prestSMGR.presta_Renamed = "DAP"
                    facfse.prestSMGR.tauxremb = 100  ' pour mode saisie 
                    ' l'amo doit un dû
                    If facfse.ident.mttotsmg >= montantpayeavantsmg Then
                        ' 20030110
                        If mtdejaattribuerNR + mtrestenonremboursable + montantpayeavantsmg < facfse.ident.mttotsmg Then
                            ' Everything still below mttotsmg: the line carries excess plus
                            ' non-reimbursable; otherwise it is capped at mttotsmg − base. E.g.
                            ' base 60, excess 20, non-reimbursable 10: mttotsmg 100 gives 30,
                            ' mttotsmg 80 gives 20.
                            facfse.prestSMGR.montantpaye = mtdejaattribuerNR + mtrestenonremboursable
                            facfse.prestSMGR.baseremb = mtdejaattribuerNR + mtrestenonremboursable
                        Else
                            facfse.prestSMGR.montantpaye = (facfse.ident.mttotsmg - montantpayeavantsmg)
                            facfse.prestSMGR.baseremb = (facfse.ident.mttotsmg - montantpayeavantsmg)
                        End If
                    Else
                        ' mttotsmg below the base total leaves nothing to add.
                        facfse.prestSMGR.montantpaye = 0
                        facfse.prestSMGR.baseremb = 0
                    End If
                    facfse.prestSMGR.prixunitaire = facfse.prestSMGR.montantpaye
                    facfse.prestSMGR.baserembthAMO = facfse.prestSMGR.baseremb
                    ' Kept as the amount to spread over reimbursable lines in the final pass.
                    mtrestepourSMG = facfse.prestSMGR.montantpaye
                End If
                '***** SMG NON REMBOURSABLE
                If facfse.ident.SMGSDNR = True Then
                    ' montantpayeavantsmgnr stays 0 in this function, so the second test reduces
                    ' to mttotsmg exceeding the base total.
                    If (facfse.ident.SMGFNR = True Or facfse.ident.mttotsmg > (montantpayeavantsmg + montantpayeavantsmgnr)) Then
                        facfse.prestSMGNR.presta_Renamed = "SGA"
                        facfse.prestSMGNR.tauxremb = 100  ' pour mode saisie 
                        If facfse.ident.SMGSDR = True Then
                            '** pas de smg non remboursable car reste à payer > toutes les dépenses
                            facfse.prestSMGNR.montantpaye = 0
                            facfse.prestSMGNR.baseremb = 0
                            facfse.prestSMGNR.prixunitaire = 0
                            ' With reimbursable lines present, the "SGA" line stays at zero and
                            ' mtdejapayeNR takes the overflow of all amounts above mttotsmg; e.g.
                            ' 60 + 10 + 20 against 80 gives 10.
                            If montantpayeavantsmg + mtrestenonremboursable + mtdejaattribuerNR < facfse.ident.mttotsmg Then
                                mtdejapayeNR = 0
                            Else
                                mtdejapayeNR = montantpayeavantsmg + mtrestenonremboursable + mtdejaattribuerNR - facfse.ident.mttotsmg
                            End If
                        Else
                            If facfse.ident.mttotsmg >= montantpayeavantsmgnr Then
                                facfse.prestSMGNR.montantpaye = facfse.ident.mttotsmg - montantpayeavantsmgnr
                            Else
                                facfse.prestSMGNR.montantpaye = 0
                            End If
                            facfse.prestSMGNR.prixunitaire = facfse.prestSMGNR.montantpaye
                            facfse.prestSMGNR.baseremb = facfse.prestSMGNR.prixunitaire
                            mtdejapayeNR = mtrestenonremboursable - facfse.prestSMGNR.montantpaye
                        End If
                        facfse.prestSMGNR.baserembthAMO = facfse.prestSMGNR.baseremb
                    End If
                End If
            Else
                If facfse.ident.SMGSDR = True Then
                    ' Requires mttotsmg to exceed the base total by more than 0.000001, so a
                    ' floating-point tie does not build a line; amounts then follow the same rules
                    ' as the "DAP" case.
                    If facfse.ident.SMGFR = True Or facfse.ident.mttotsmg > (montantpayeavantsmg + 0.000001) Then
                        facfse.prestSMGR.presta_Renamed = "DAT"
                        facfse.prestSMGR.tauxremb = 100  ' pour mode saisie 
                        If facfse.ident.mttotsmg >= montantpayeavantsmg Then
                            ' 20030110
                            If mtdejaattribuerNR + mtrestenonremboursable + montantpayeavantsmg < facfse.ident.mttotsmg Then
                                facfse.prestSMGR.montantpaye = mtdejaattribuerNR + mtrestenonremboursable
                                facfse.prestSMGR.baseremb = mtdejaattribuerNR + mtrestenonremboursable
                            Else
                                facfse.prestSMGR.montantpaye = (facfse.ident.mttotsmg - montantpayeavantsmg)
                                facfse.prestSMGR.baseremb = (facfse.ident.mttotsmg - montantpayeavantsmg)
                            End If
                        Else
                            facfse.prestSMGR.montantpaye = 0
                            facfse.prestSMGR.baseremb = 0
                        End If
                        facfse.prestSMGR.prixunitaire = facfse.prestSMGR.montantpaye
                        facfse.prestSMGR.baserembthAMO = facfse.prestSMGR.baseremb
                        mtrestepourSMG = facfse.prestSMGR.montantpaye
                    End If
                End If
            End If
        End If

        ' Runs only when asked and mttotsmg is positive; it repeats the first walk's order, so
        ' remainders are used up from the earliest lines.
        If avecmodiffacture = True Then
            If facfse.ident.mttotsmg > 0.0# Then

                For indfse1 = 0 To 201
                    If saisiefse(indfse1).prestasaisie = "" Then Exit For
                    'controler date
                    If IsDate(saisiefse(indfse1).datesaisie) Then
                        For indfse2 = 0 To 201
                            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit For
                            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
                                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep <> "N" Then
                                    ' rsmg marks each line that received a share;
                                    ' SMG_montant_paye_R lowers mtrestepourSMG as it goes.
                                    If mtrestepourSMG > 0.0# Then
                                        facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT = SMG_montant_paye_R(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye, facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb, mtrestepourSMG)
                                        facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True
                                    End If
                                Else
                                    ' Non-reimbursable lines draw on mtdejapayeNR the same way
                                    ' until it reaches zero.
                                    If mtdejapayeNR > 0.0# Then
                                        facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT = SMG_montant_paye_NR(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye, mtdejapayeNR)
                                        facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True
                                    Else
                                        ' Both extra codes set implies the reimbursable branch at
                                        ' 136 ran, so mtdejapayeNR here is zero and the line is
                                        ' marked with a zero share.
                                        If facfse.prestSMGNR.presta_Renamed <> "" And facfse.prestSMGR.presta_Renamed <> "" Then
                                            ' le montant est attribuer
                                            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg = True
                                            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT = mtdejapayeNR
                                        End If
                                    End If
                                End If
                            End If
                        Next indfse2
                    End If
                Next indfse1
            End If
        End If
        calcul_montants_smg = 1
    End Function
    Public Sub initprestaSMG()
        ' FromOADate(0) is the OLE Automation zero date, so any real entry date compares as later
        ' when the latest dates are taken.
        facfse.ident.SMGDATNR = DateTime.FromOADate(0)
        facfse.ident.SMGDATR = DateTime.FromOADate(0)
        facfse.ident.SMGSDNR = False
        facfse.ident.SMGSDR = False
        ' Starts True so that a single non-"SGS" line during the walk turns it off.
        facfse.ident.SMGSGSU = True
        facfse.ident.SMGFR = False
        facfse.ident.SMGFNR = False
        facfse.prestSMGNR.presta_Renamed = ""
        facfse.prestSMGNR.montantpaye = 0
        facfse.prestSMGNR.baseremb = 0
        facfse.prestSMGNR.prixunitaire = 0
        facfse.prestSMGNR.tauxremb = 0
        facfse.prestSMGR.presta_Renamed = ""
        facfse.prestSMGR.montantpaye = 0
        facfse.prestSMGR.baseremb = 0
        facfse.prestSMGR.prixunitaire = 0
        facfse.prestSMGR.tauxremb = 0
        'on réinit TOUS les rsmg pour montants fe à 0
        For i As Integer = 0 To 201
            If saisiefse(i).prestasaisie = "" Then Exit For
            For k As Integer = 0 To 201
                If facfse.prest(saisiefse(i).prestfac(k)).presta_Renamed = "" Then Exit For
                If facfse.prest(saisiefse(i).prestfac(k)).presta_Renamed <> "" Then
                    facfse.prest(saisiefse(i).prestfac(k)).SMGRMT = 0
                    facfse.prest(saisiefse(i).prestfac(k)).rsmg = False
                End If
            Next
        Next
    End Sub

End Module
