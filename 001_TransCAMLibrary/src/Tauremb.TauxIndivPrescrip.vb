' Works out reimbursement rates for a care sheet. tauxindiv sets the rate and justification code
' for an individual act, and tauxprescrip runs a prescription through a chain of coverage checks.
' Both read the shared facfse.ident flags and pass the actual rate rules to traitt* routines.
' Those routines fill the ByRef rate and justification arguments, while the function result
' carries a status code. tauxindiv picks one routine from the professional type, specialty and
' regime. tauxprescrip chains AMC, prestation, exoneration, CMU/ACS and base-rate steps, and stops
' early once a step yields a rate of 100.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Tauremb

    ''' <summary>
    ''' Results come back through tauxindividus and justindividus. The return value is 1 for the
    ''' regime 7 shortcut, -6 or -2 for rejected specialty or type, and otherwise whatever the
    ''' chosen traitt routine returns.
    ''' </summary>
    Public Function tauxindiv(ByRef indregimepat As Object, ByRef indtypeprofs As Object, ByRef indcc As Object, ByRef indALD As Object, ByRef indacc As Object, ByRef inddate As Object, ByRef indpresta As Object, ByRef indspecia As Object, ByRef tauxindividus As Single, ByRef tauxcomindividus As Object, ByRef justindividus As Short) As Short
        ' Val converts the Object argument, so "07" and 7 both match regime 7. Without ALD "O",
        ' the rate is fixed at 100 with justification 6 before any card checks run.
        If Val(indregimepat) = 7 And indALD <> "O" Then 'cas des amo
            tauxindividus = 100 : justindividus = 6
            tauxindiv = 1
            Exit Function
        End If

        ' Degraded mode with avecAdr presets the rate to 90 for Alsace-Moselle and 0 otherwise.
        ' Because mode_degrade is True, the next If fails and control enters its Else branch,
        ' where the dispatch runs with these preset values.
        If facfse.ident.fsevalid <> "O" And facfse.ident.fsesansvitale = False And facfse.ident.fseTLA = False And facfse.ident.mode_degrade = True And facfse.ident.avecAdr = True Then
            'alsace moselle
            If facfse.ident.alsacemoselle = "O" Then tauxindividus = 90 Else tauxindividus = 0
            justindividus = 0
        End If

        ' This is the card-problem path: no valid FSE, a card was expected, no TLA and no degraded
        ' mode. It only sets the 90/0 preset, skips the whole dispatch and reaches Return res.
        If facfse.ident.fsevalid <> "O" And facfse.ident.fsesansvitale = False And facfse.ident.fseTLA = False And facfse.ident.mode_degrade = False Then ' pb de carte
            'alsace moselle
            If facfse.ident.alsacemoselle = "O" Then tauxindividus = 90 Else tauxindividus = 0
            justindividus = 0
        Else
            Dim patientbase As donnpatass
            ' The patient-base lookup happens only for sheets without Vitale or in degraded mode.
            If facfse.ident.fsesansvitale Or facfse.ident.mode_degrade Then
                patientbase = interface_librairie.getInfosPatientBase
                If interface_librairie.okPatientBase Then
                    ' When the base record has libellecv 28, the rate is set to 100 with
                    ' justification 5. The dispatch below still runs with these values.
                    If patientbase.libellecv = 28 Then
                        tauxindividus = 100 : justindividus = 5
                    End If
                ElseIf indregimepat = 16 Then
                    ' This keeps the first and last two digits of the five-digit code and puts the
                    ' regime in the middle. For example, indcc 12345 gives "12345", then 16*100 +
                    ' 45 + 10000*1 = 11645, and indcc 1234 gives "01234", then 1600 + 34 + 0 =
                    ' 1634.
                    indcc = (indregimepat * 100) + Val(Right(VB6.Format(indcc, "00000"), 2)) + 10000 * (Val(Left(VB6.Format(indcc, "00000"), 1)))
                Else 'si lecture impossible de carte vitale papier
                    ' The value returned by traitfsesansvitale replaces indregimepat, so the
                    ' regime Select below branches on that returned value.
                    indregimepat = traitfsesansvitale(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                End If
            End If

            Select Case indtypeprofs
                Case Is = "H"
                    Select Case indspecia
                        ' Type H is only handled for specialty 50. Any other specialty returns -6
                        ' without setting a rate here.
                        Case Is <> 50
                            tauxindiv = -6
                        Case Else
                            ' Regime 3 uses the same traitt32bis routine as type A. Regimes 4 and
                            ' 5 use the "ter" variants, and all other regimes use traitt2ter.
                            Select Case indregimepat

                                Case Is = 3
                                    'Traitement T hors NGAP
                                    tauxindiv = traitt32bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                                Case Is = 4

                                    tauxindiv = traitt42ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                                Case Is = 5
                                    tauxindiv = traitt52ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                                Case Else
                                    tauxindiv = traitt2ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                            End Select
                    End Select
                ' Types A and R branch on the same regimes (3, 4, 9, else). A calls the "bis"
                ' routines and R calls the plain ones.
                Case Is = "A"
                    Select Case indregimepat
                        Case Is = 3
                            tauxindiv = traitt32bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Is = 4
                            tauxindiv = traitt42bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Is = 9
                            tauxindiv = traitt92bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Else
                            tauxindiv = traitt2bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                    End Select
                Case "R"
                    Select Case indregimepat
                        Case Is = 3
                            tauxindiv = traitt32(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Is = 4
                            tauxindiv = traitt42(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Is = 9
                            tauxindiv = traitt92(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                        Case Else
                            tauxindiv = traitt2(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia, tauxindividus, tauxcomindividus, justindividus)
                    End Select
                Case Else
                    ' Any professional type other than H, A or R returns -2.
                    tauxindiv = -2
            End Select
            ' Exiting here keeps the dispatch result from being replaced by the Return res below.
            Exit Function
        End If
        Return res
    End Function

    ''' <summary>
    ''' Fills three rate/justification pairs: AMC (assurp), prestation (prestap) and base (basep).
    ''' It returns -20 for a non-numeric coefficient and 1 when a step yields 100 or the regime is 4
    ''' or 7. Otherwise it returns the last non-positive status assigned.
    ''' </summary>
    Public Function tauxprescrip(ByRef preregimepat, ByRef pretypeprofs, ByRef precc, ByRef preALD, ByRef preacc, ByRef predate, ByRef predatnai, ByRef pretrentej, ByRef prepresta, ByRef precoeffk, ByRef prebudget, ByRef preactexo, ByRef pretraitexo, ByRef tauxassurp, ByRef tauxprestap, ByRef tauxbasep, ByRef justassurp, ByRef justprestap, ByRef justbasep) As Short
        ' The caller's regime is ignored and replaced with wregimpat. Because the parameter is
        ' ByRef, the caller's variable receives that value too.
        preregimepat = wregimpat
        ' The coefficient is passed to traitt4 below. When it is non-numeric, the base rate is
        ' cleared and the function returns before any other step.
        If Not IsNumeric(precoeffk) Then
            tauxbasep = 0 : justbasep = 0
            Return -20
        End If

        'traitement couverture AMC dans un second temps
        If facfse.ident.matfse = "O" Or facfse.ident.acctfse = "O" Then
            ' Regime 4 uses traitt43 and every other regime uses traitt3.
            If preregimepat <> 4 Then
                Res = traitt3(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            Else
                Res = traitt43(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            End If
            ' This is the pattern repeated after each step. A non-positive Res becomes the
            ' provisional return value, and a rate of 100 ends the function with 1. Otherwise
            ' processing continues, and later steps can overwrite both values.
            If Res <= 0 Then
                tauxprescrip = Res
                If tauxassurp = 100 Then
                    tauxprescrip = 1
                    Exit Function
                End If
            End If
        End If
        ' Si l'assuré a opté pour la pénalité
        If prepresta = "D" Or prepresta = "DC" Or prepresta = "K" Or prepresta = "KC" Or prepresta = "KCC" Or prepresta = "KE" Or prepresta = "Z" Or prepresta = "ZN" Or prepresta = "ORT" Or prepresta = "TO" Or prepresta = "SF" Then

            ' This only runs for the listed prestation codes, and it is the only step that
            ' receives the coefficient.
            Res = traitt4(preregimepat, pretypeprofs, precc, predate, prepresta, precoeffk, tauxprestap, justprestap)
            If Res <= 0 Then
                tauxprescrip = Res
                If tauxprestap = 100 Then
                    tauxprescrip = 1
                    Exit Function
                End If
            End If
        End If
        ' Si l'assuré possède une couverture Maladie et Maternité pour savoir s'il peut être repper au régime général
        If preactexo = "O" Or pretraitexo = "O" Then
            ' For regime 3, the routine depends on the date. On or after datealignementampi it
            ' uses the general traitt5; before that date it uses traitt35. Regimes 5 and 7 share
            ' traitt55.
            Select Case preregimepat
                Case Is = 3
                    If date_de_reference_AMO >= datealignementampi Then
                        Res = traitt5(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                    Else
                        Res = traitt35(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                    End If
                Case Is = 4
                    Res = traitt45(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                Case Is = 5
                    Res = traitt55(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                Case Is = 7
                    Res = traitt55(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                Case Else
                    Res = traitt5(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
            End Select
        End If
        ' This check sits outside the exoneration If. When that branch is skipped, Res still holds
        ' the value from an earlier step.
        If Res <= 0 Then
            tauxprescrip = Res
            If tauxprestap = 100 Then
                tauxprescrip = 1
                Exit Function
            End If
        End If

        ' Si l'assuré possède une couverture CMU ou ACS ou MTSH
        If pretrentej = "O" Then 'prestation Traite ToRs
            ' Regime 7 always uses traitt36 regardless of date. Regimes 4 and 10 share traitt46.
            Select Case preregimepat
                Case Is = 3
                    If date_de_reference_AMO >= datealignementampi Then
                        Res = traitt6(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                    Else
                        Res = traitt36(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                    End If
                Case Is = 7
                    Res = traitt36(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                Case Is = 4, 10 'Indépendant -  étudiant
                    Res = traitt46(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                Case Else
                    Res = traitt6(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
            End Select
            If Res <= 0 Then
                tauxprescrip = Res
                If tauxprestap = 100 Then
                    tauxprescrip = 1
                    Exit Function
                End If
            End If
        End If

        'calcul du taux de base
        If preregimepat = 4 Or preregimepat = 7 Then '20140701 gerer le taux de base amo 
            Return 1 'on est deja rentrese un taux de base ou le remboursement associe (cabinet)
        ElseIf preregimepat = 3 And date_de_reference_AMO < datealignementampi Then
            ' Only regime 3 before the alignment date passes prebudget to its base-rate routine.
            Res = traitt37(preregimepat, pretypeprofs, precc, predate, prepresta, prebudget, tauxbasep, justbasep)
        Else
            Res = traitt7(preregimepat, pretypeprofs, predate, prepresta, tauxbasep, justbasep)
        End If

        ' If the final Res is positive, the function returns whatever an earlier step last
        ' assigned to tauxprescrip. If no step assigned it, the Short default of 0 is returned.
        If Res <= 0 Then
            tauxprescrip = Res
            If tauxbasep = 100 Then
                tauxprescrip = 1
            End If

        End If

    End Function
End Module
