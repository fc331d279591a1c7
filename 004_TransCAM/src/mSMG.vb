' Computes the supplementary amounts for the invoice held in the shared facfse and saisiefse
' structures. calcul_montants_smg first resets state through initprestaSMG. It then totals paid
' amounts and reimbursement bases of the billed lines, split by expense qualifier, and fills the
' two generated lines facfse.prestSMGR and facfse.prestSMGNR. On request, it spreads what is left
' back over the billed lines in entry order through SMG_montant_paye_R and SMG_montant_paye_NR,
' which draw down a ByRef balance. SMGprestaforcegeneration reads a per-code database flag that
' forces a generated line; Option Compare Text makes the "", "N" and "SGS" tests case-insensitive.
Option Compare Text

Module mSMG
    ''' <summary>
    ''' Zeroed at the start of each calcul_montants_smg run and then set to baseR, the summed
    ''' reimbursement base of the non-"N" billed lines.
    ''' </summary>
    Public montamosmg As Double

    ''' <summary>
    ''' Gives one billed line its share while consuming the line's excess (paid minus base) from
    ''' restearepartir. Example: paid 50, base 30, balance 25: excess 20 &lt; 25, so it returns 30
    ''' and leaves 5. Next line paid 40, base 30: excess 10 &gt;= 5, so it returns 35 and sets the
    ''' balance to 0.
    ''' </summary>
    Public Function SMG_montant_paye_R(ByVal mtpaye As Double, ByVal baseremb As Double, ByRef restearepartir As Double) As Double
        If mtpaye - baseremb < restearepartir Then
            SMG_montant_paye_R = baseremb
            restearepartir = restearepartir - (mtpaye - baseremb)
        Else
            SMG_montant_paye_R = mtpaye - restearepartir
            restearepartir = 0
        End If

    End Function

    ''' <summary>
    ''' Takes the smaller of the paid amount and the balance, and subtracts it from the balance.
    ''' Example: paid 20, balance 50 returns 20 and leaves 30; paid 40, balance 30 returns 30 and
    ''' leaves 0.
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

    ''' <summary>
    ''' Reads the sdsmg column of prestadiv for a service code; True forces the generated line even
    ''' when no amount remains.
    ''' </summary>
    Public Function SMGprestaforcegeneration(ByRef presta As String) As Boolean
        Dim Rscorresp As DAO.Recordset
        Dim Qdcorresp As DAO.QueryDef
        Dim Sqlcorresp As String
        Sqlcorresp = "PARAMETERS pcodeprestation Text ( 255 ); select sdsmg from prestadiv where codeprestation=[pcodeprestation]"
        Qdcorresp = bdd.CreateQueryDef("", Sqlcorresp)
        ' A Nothing code is sent as "" so the parameter always gets a value.
        Qdcorresp.Parameters("pcodeprestation").Value = If(presta, "")
        Rscorresp = Qdcorresp.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' No matching row counts as not forced.
        If Rscorresp.EOF And Rscorresp.BOF Then
            SMGprestaforcegeneration = False
        Else
            SMGprestaforcegeneration = Rscorresp.Fields("SDSMG").Value
        End If
        Rscorresp.Close()
        Rscorresp = Nothing
        Qdcorresp.Close()
        Qdcorresp = Nothing
    End Function

    ''' <summary>
    ''' Returns 1 on every path; the results are left in facfse and montamosmg.
    ''' </summary>
    Public Function calcul_montants_smg(ByVal avecmodiffacture As Boolean) As Short
        Dim presta_SMG_R As Boolean
        Dim diffe As Double, totdemande As Double
        Dim baseR As Double, baseNR As Double, reste_verse As Double, montantSMGNR As Double
        Dim montant_paye As Double, reste_paye As Double
        Dim montantpaye_global_dep As Double

        montamosmg = 0
        montantpaye_global_dep = 0
        reste_verse = 0
        montantSMGNR = 0
        baseNR = 0
        baseR = 0
        reste_paye = 0
        montant_paye = 0
        totdemande = 0
        diffe = 0

        ' Must run first: the flags below are only ever switched one way during the scan, so they
        ' rely on their reset values.
        Call initprestaSMG()

        ' The counters are the shared ssvfse.indfse1/indfse2, not locals. The scan stops at the
        ' first entry with no service, and entries without a valid date are skipped.
        For ssvfse.indfse1 = 0 To 201 ' boucle sur les SAISIES

            If saisiefse(ssvfse.indfse1).prestasaisie = "" Then Exit For

            If IsDate(saisiefse(ssvfse.indfse1).datesaisie) Then

                For ssvfse.indfse2 = 0 To 201 'boucle sur les facturés

                    ' prestfac holds indexes into facfse.prest; the first empty service code ends
                    ' that entry's list.
                    If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed = "" Then Exit For

                    If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed <> "" Then
                        ' SMGSGSU stays True only if every scanned line is "SGS" (or none is
                        ' scanned), and that blocks both generated lines.
                        If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed <> "SGS" Then facfse.ident.SMGSGSU = False
                        ' Qualifier "N" lines feed the NR totals; every other qualifier feeds the
                        ' R totals.
                        If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).qualifdep = "N" Then
                            facfse.ident.SMGSDNR = True
                            If SMGprestaforcegeneration(facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed) = True Then

                                If Not facfse.ident.SMGFNR Then facfse.ident.SMGFNR = True

                            End If

                            ' DateDiff > 0 means the entry date is later, so SMGDATNR ends as the
                            ' latest "N" entry date.
                            If DateDiff(DateInterval.Day, facfse.ident.SMGDATNR, CDate(saisiefse(ssvfse.indfse1).datesaisie)) > 0 Then
                                facfse.ident.SMGDATNR = CDate(saisiefse(ssvfse.indfse1).datesaisie)
                            End If

                            ' Pour les assistantes sociales sous accord préalable avec MNT payé
                            montantpaye_global_dep = montantpaye_global_dep + facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).montantpaye
                        Else
                            facfse.ident.SMGSDR = True
                            If SMGprestaforcegeneration(facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed) = True Then
                                If Not facfse.ident.SMGFR Then facfse.ident.SMGFR = True

                            End If

                            baseR = baseR + facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).baseremb
                            ' Accumulates paid minus base, so a line paid below its base lowers
                            ' the total.
                            reste_verse = reste_verse + facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).montantpaye - facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).baseremb
                            If DateDiff(DateInterval.Day, facfse.ident.SMGDATR, CDate(saisiefse(ssvfse.indfse1).datesaisie)) > 0 Then
                                facfse.ident.SMGDATR = CDate(saisiefse(ssvfse.indfse1).datesaisie)
                            End If
                        End If

                        ' Total des montants payés même pour les gratuités et non payables
                        montant_paye = montant_paye + facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).montantpaye

                    End If
                Next

            End If
        Next


        ' totdemande is the smaller of the invoice's mttotsmg and the total paid on all lines.
        If facfse.ident.mttotsmg > montant_paye Then
            totdemande = montant_paye
        Else
            totdemande = facfse.ident.mttotsmg
        End If

        montamosmg = baseR

        diffe = totdemande - baseR 'CALCUL RESTE A PAYER
        ' A line is generated if something remains above baseR or either force flag is set, and
        ' never when all lines are "SGS".
        If (diffe > 0 Or facfse.ident.SMGFNR Or facfse.ident.SMGFR) And facfse.ident.SMGSGSU = False Then
            presta_SMG_R = True
        Else
            presta_SMG_R = False
        End If

        If presta_SMG_R = True Then

            If facfse.ident.SMGSDR = True Then

                ' The R line "DAP" needs R lines plus either the force flag or mttotsmg above
                ' baseR.
                If facfse.ident.SMGFR = True Or facfse.ident.mttotsmg > baseR Then
                    facfse.prestSMGR.presta_Renamed = "DAP"
                    facfse.prestSMGR.tauxremb = 100
                    If facfse.ident.mttotsmg >= baseR Then
                        ' Capped at mttotsmg - baseR. Example: baseR 60, reste_verse 30, NR paid
                        ' 20, mttotsmg 100: 110 >= 100, so the line gets 40.
                        If reste_verse + montantpaye_global_dep + baseR < facfse.ident.mttotsmg Then
                            facfse.prestSMGR.montantpaye = reste_verse + montantpaye_global_dep
                            facfse.prestSMGR.baseremb = reste_verse + montantpaye_global_dep
                        Else
                            facfse.prestSMGR.montantpaye = facfse.ident.mttotsmg - baseR
                            facfse.prestSMGR.baseremb = facfse.ident.mttotsmg - baseR
                        End If
                    Else
                        facfse.prestSMGR.montantpaye = 0
                        facfse.prestSMGR.baseremb = 0
                    End If
                    facfse.prestSMGR.prixunitaire = facfse.prestSMGR.montantpaye
                    facfse.prestSMGR.baserembthAMO = facfse.prestSMGR.baseremb

                    ' This amount is later spread back over the R billed lines.
                    reste_paye = facfse.prestSMGR.montantpaye
                End If

            End If

        End If

        If presta_SMG_R = True Then

            If facfse.ident.SMGSDNR = True Then

                ' baseNR is never added to and stays 0, so this compares mttotsmg with baseR.
                If facfse.ident.SMGFNR = True Or facfse.ident.mttotsmg > baseR + baseNR Then
                    facfse.prestSMGNR.presta_Renamed = "SGA"
                    facfse.prestSMGNR.tauxremb = 100

                    ' When R lines exist, the "SGA" line stays at zero. Any overshoot of mttotsmg
                    ' goes to montantSMGNR instead; with the numbers above, 110 - 100 = 10.
                    If facfse.ident.SMGSDR = True Then
                        facfse.prestSMGNR.montantpaye = 0
                        facfse.prestSMGNR.baseremb = 0
                        facfse.prestSMGNR.prixunitaire = 0
                        If baseR + montantpaye_global_dep + reste_verse < facfse.ident.mttotsmg Then
                            montantSMGNR = 0
                        Else
                            montantSMGNR = baseR + montantpaye_global_dep + reste_verse - facfse.ident.mttotsmg
                        End If
                    Else
                        If facfse.ident.mttotsmg >= baseNR Then
                            facfse.prestSMGNR.montantpaye = facfse.ident.mttotsmg - baseNR
                        Else
                            facfse.prestSMGNR.montantpaye = 0
                        End If

                        facfse.prestSMGNR.prixunitaire = facfse.prestSMGNR.montantpaye
                        facfse.prestSMGNR.baseremb = facfse.prestSMGNR.prixunitaire

                        ' If mttotsmg exceeds the NR paid total, this goes negative, and the
                        ' second pass then treats it as nothing to spread.
                        montantSMGNR = montantpaye_global_dep - facfse.prestSMGNR.montantpaye
                    End If
                    facfse.prestSMGNR.baserembthAMO = facfse.prestSMGNR.baseremb
                End If
            End If
        End If

        If avecmodiffacture Then

            ' The second pass repeats the same scan and writes SMGRMT and rsmg onto the billed
            ' lines.
            If facfse.ident.mttotsmg > 0 Then

                For ssvfse.indfse1 = 0 To 201 ' boucle sur les SAISIES

                    If saisiefse(ssvfse.indfse1).prestasaisie = "" Then Exit For

                    If IsDate(saisiefse(ssvfse.indfse1).datesaisie) Then

                        For ssvfse.indfse2 = 0 To 201 'boucle sur les facturés

                            If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed = "" Then Exit For

                            If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).presta_Renamed <> "" Then
                                If facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).qualifdep <> "N" Then
                                    If reste_paye > 0 Then
                                        ' R lines draw reste_paye in scan order until it reaches
                                        ' 0; later lines keep the SMGRMT of 0 set by
                                        ' initprestaSMG.
                                        facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).SMGRMT = SMG_montant_paye_R(facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).montantpaye, facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).baseremb, reste_paye)
                                        facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).rsmg = True
                                    End If
                                Else
                                    If montantSMGNR > 0 Then
                                        facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).SMGRMT = SMG_montant_paye_NR(facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).montantpaye, montantSMGNR)
                                        facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).rsmg = True
                                    Else
                                        ' With no positive NR balance, an "N" line is still
                                        ' flagged when both generated lines exist. It gets the
                                        ' current montantSMGNR, which is not positive here.
                                        If facfse.prestSMGNR.presta_Renamed <> "" And facfse.prestSMGR.presta_Renamed <> "" Then
                                            facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).rsmg = True
                                            facfse.prest(saisiefse(ssvfse.indfse1).prestfac(ssvfse.indfse2)).SMGRMT = montantSMGNR
                                        End If

                                    End If

                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If

        calcul_montants_smg = 1

    End Function

    ''' <summary>
    ''' Clears the flags, both generated lines and each billed line's SMGRMT and rsmg before a new
    ''' calculation.
    ''' </summary>
    Public Sub initprestaSMG()
        ' The zero OLE Automation date is earlier than any real entry date, so the first dated
        ' line always replaces it.
        facfse.ident.SMGDATNR = Date.FromOADate(0)
        facfse.ident.SMGDATR = Date.FromOADate(0)
        facfse.ident.SMGSDNR = False
        facfse.ident.SMGSDR = False
        ' Starts True and is cleared by any line that is not "SGS".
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

        ' Same stopping rules as the scan in calcul_montants_smg, but with local counters, so
        ' ssvfse is left untouched.
        For somit As Integer = 0 To 201
            If saisiefse(somit).prestasaisie = "" Then Exit For
            For somitfac As Integer = 0 To 201
                If facfse.prest(saisiefse(somit).prestfac(somitfac)).presta_Renamed = "" Then Exit For
                If facfse.prest(saisiefse(somit).prestfac(somitfac)).presta_Renamed <> "" Then
                    facfse.prest(saisiefse(somit).prestfac(somitfac)).SMGRMT = 0
                    facfse.prest(saisiefse(somit).prestfac(somitfac)).rsmg = False
                End If
            Next
        Next

    End Sub

End Module
