' Works out per-person and per-prescription reimbursement rates by sending each case to one of
' many traitt routines, chosen by regime, professional type, prescription flags and reference
' date. tauxindiv first tries early exits for special cases and the non-payment case, then picks
' one routine by professional type and regime and returns its code. tauxprescrip runs a fixed
' series of stages and stops with 1 as soon as a stage yields a rate of 100. Both read
' module-level state (facfse, Formsoin, ssvfse, dyna_patient, res, wregimpat), and callers get
' rates and justification codes back through the ByRef parameters. Option Compare Text makes
' string tests ignore case, so "o" matches "O" and "h" matches "H".
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module Tauremb

#Region "Variables communes aux subroutines de calcul par individu"

#End Region

#Region "calcul des taux de remboursements individus ( plus aucune acces aux tables tarifaires )"

    ''' <summary>
    ''' Returns 1 for the early full-rate case, -6 or -2 for rejected input, or else the code of the
    ''' chosen traitt routine. Because the routines get the same ByRef arguments, they can change
    ''' indregimepat, indcc and the output rates seen by the caller.
    ''' </summary>
    Public Function tauxindiv(ByRef indregimepat,
               ByRef indtypeprofs,
               ByRef indcc,
               ByRef indALD,
               ByRef indacc,
               ByRef inddate,
               ByRef indpresta,
               ByRef indspecia,
               ByRef tauxindividus As Single,
               ByRef tauxcomindividus,
               ByRef justindividus As Short) As Short

        'tarification et taux de remboursement insoin 3495 exoneration des fonds CMUC
        If Val(indregimepat) = 7 And indALD <> "O" Then
            ' Regime 7 without ALD "O" gets a fixed 100 with justification 6 and skips every other
            ' check.
            tauxindividus = 100
            justindividus = 6
            Return (1)
        End If

        'tarification et taux de remboursement insoin2055 ne paiement des assures sociaux
        If facfse.ident.fsevalid <> "O" And Not facfse.ident.fsesansvitale _
               And Not Formsoin.mdfse(4).Checked And Not Formsoin.mdfse(2).Checked Then
            ' Reached only when the FSE is not valid, is not flagged sans Vitale, and neither
            ' mdfse(4) nor mdfse(2) is checked. The rate is then 90 or 0, depending only on the
            ' alsacemosnew box.
            If Formsoin.alsacemosnew.CheckState = CheckState.Checked Then
                tauxindividus = 90
            Else : tauxindividus = 0
            End If
            ' This branch calls no routine, so control goes straight to the final Return res.
            justindividus = 0


        Else
            'ajout d'une couverture de la securite sociale ( droits ouverts ) si patient carte a 1 ou 4 et fse doit avoir un regime de securite sociale (pas de couverture ) 2055
            If facfse.ident.fsesansvitale Or Formsoin.mdfse(2).Checked Then
                ' A current patient record exists only when the recordset is at neither BOF nor
                ' EOF. Otherwise the Else branch below rebuilds the inputs.
                If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                    ' If the card field is not 28, nothing is set here and dispatch goes on with
                    ' the rates the caller passed in.
                    If dyna_patient.Fields("libellecartevitale").Value = 28 Then
                        tauxindividus = 100
                        justindividus = 5
                    End If
                Else
                    'creer un n de feuille composé des différents champs de la base cam
                    Select Case indregimepat
                        Case 16
                            ' Builds a number from regime 16 and indcc padded to five digits.
                            ' Example: indcc 12345 gives 16*100 + 45 + 10000*1 = 11645.
                            indcc = indregimepat * 100 + Val(Right(Support.Format(indcc, "00000"), 2)) + 10000 * Val(Left(Support.Format(indcc, "00000"), 1))
                        Case Else
                            ' The result is stored in the function's own return variable and then
                            ' copied into indregimepat. The regime used by the dispatch below is
                            ' therefore whatever traitfsesansvitale returns, not the caller's
                            ' value.
                            tauxindiv = traitfsesansvitale(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                                       , tauxindividus, tauxcomindividus, justindividus)
                            indregimepat = tauxindiv
                    End Select
                End If
            End If

            ' Every branch of this Select returns, so nothing after it in this Else block runs.
            Select Case indtypeprofs
                Case "H"
                    ' Type H is rejected with -6 unless the specialty is 50, before any regime
                    ' routine runs.
                    If indspecia <> 50 Then Return (-6) ' pas de traitement infirmiere avec specialite differente de 50


                    ' For type H, regimes 3, 4 and 5 have their own routines, and every other
                    ' regime uses traitt2ter. Regime 3 shares traitt32bis with type A.
                    Select Case indregimepat
                        Case 3
                            Return (traitt32bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                      , tauxindividus, tauxcomindividus, justindividus))


                        Case 4
                            Return (traitt42ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                            , tauxindividus, tauxcomindividus, justindividus))

                        Case 5
                            Return (traitt52ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                                        , tauxindividus, tauxcomindividus, justindividus))


                        Case Else
                            Return (traitt2ter(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                                       , tauxindividus, tauxcomindividus, justindividus))

                    End Select

                Case "A"
                    ' Type A uses separate routines for regimes 3, 4 and 9, and traitt2bis for all
                    ' other regimes.
                    Select Case indregimepat
                        Case 3
                            Return (traitt32bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                    , tauxindividus, tauxcomindividus, justindividus))
                        Case 4

                            Return (traitt42bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                       , tauxindividus, tauxcomindividus, justindividus))

                        Case 9

                            Return (traitt92bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                               , tauxindividus, tauxcomindividus, justindividus))

                        Case Else
                            Return (traitt2bis(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                              , tauxindividus, tauxcomindividus, justindividus))

                    End Select
                Case "R"
                    ' Type R follows the same regime split as type A, but uses the plain traitt
                    ' routines.
                    Select Case indregimepat
                        Case 3
                            Return (traitt32(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                  , tauxindividus, tauxcomindividus, justindividus))

                        Case 4
                            Return (traitt42(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                               , tauxindividus, tauxcomindividus, justindividus))

                        Case 9 ' medecin d'outre mer 11/09/2015
                            Return (traitt92(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                                                       , tauxindividus, tauxcomindividus, justindividus))

                        Case Else
                            Return (traitt2(indregimepat, indtypeprofs, indcc, indALD, indacc, inddate, indpresta, indspecia _
                                                                  , tauxindividus, tauxcomindividus, justindividus))

                    End Select


                Case Else

                    ' Any professional type other than H, A or R is rejected with -2.
                    Return (-2)
            End Select

        End If
        ' Reached only from the non-payment branch above. It returns the module-level res
        ' unchanged.
        Return res

    End Function

    ''' <summary>
    ''' Each stage may store a non-positive res as the function result. A later stage can overwrite
    ''' it. With no final Return, the function yields the last value stored in tauxprescrip, or 0 if
    ''' none was stored.
    ''' </summary>
    Public Function tauxprescrip(ByRef preregimepat,
               ByRef pretypeprofs,
               ByRef precc,
               ByRef preALD,
               ByRef preacc,
               ByRef predate,
               ByRef predatnai,
               ByRef pretrentej,
               ByRef prepresta,
               ByRef precoeffk,
               ByRef prebudget,
               ByRef preactexo,
               ByRef pretraitexo,
               ByRef tauxassurp,
               ByRef tauxprestap,
               ByRef tauxbasep,
               ByRef justassurp,
               ByRef justprestap,
               ByRef justbasep) As Short


        ' The caller's regime is ignored. Because the parameter is ByRef, the caller's variable is
        ' overwritten with wregimpat.
        preregimepat = wregimpat

        ' A non-numeric coefficient stops everything with -20, and only the base rate and its
        ' justification are cleared.
        If Not IsNumeric(precoeffk) Then
            tauxbasep = 0
            justbasep = 0
            Return (-20)
        End If


        ' Runs when either the matfse or the acctfse flag is "O". Regime 4 uses traitt43, and all
        ' other regimes use traitt3.
        If facfse.ident.matfse = "O" Or facfse.ident.acctfse = "O" Then
            If preregimepat <> 4 Then
                res = traitt3(preregimepat, pretypeprofs, precc, predate, prepresta _
                          , tauxassurp, justassurp)
            Else
                res = traitt43(preregimepat, pretypeprofs, precc, predate, prepresta _
                                                   , tauxassurp, justassurp)
            End If
            ' A result of zero or less is kept as the return code. Only a full rate of 100 ends
            ' the calculation early. Any other rate lets the later stages run.
            If res <= 0 Then
                tauxprescrip = res
                If tauxassurp = 100 Then
                    Return (1)
                End If
            End If
        End If

        'traitement de l 'assurance complementaires
        Select Case prepresta
            ' Only these prestation codes go through traitt4 with the coefficient. Other codes
            ' leave tauxprestap as it was.
            Case "D", "DC", "K", "KC", "KCC", "KE", "Z", "ZN", "ORT", "TO", "SF"
                res = traitt4(preregimepat, pretypeprofs, precc, predate, prepresta, precoeffk, tauxprestap, justprestap)
                If res <= 0 Then
                    tauxprescrip = res
                    If tauxprestap = 100 Then
                        Return (1)
                    End If
                End If
        End Select

        'traitement de la prise en charge exceptionnelle
        If preactexo = "O" Or pretraitexo = "O" Then
            Select Case preregimepat
                Case 3
                    ' For regime 3, the AMO reference date picks the routine. On or after
                    ' datealignementampi it uses the general traitt5, and before that date it uses
                    ' traitt35.
                    If ssvfse.date_de_reference_AMO >= datealignementampi Then
                        res = traitt5(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                    Else
                        res = traitt35(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                    End If

                Case 4
                    res = traitt45(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                Case 5
                    res = traitt55(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                ' Regimes 5 and 7 both use traitt55.
                Case 7
                    res = traitt55(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
                Case Else
                    res = traitt5(preregimepat, pretypeprofs, precc, predate, prepresta, preactexo, pretraitexo, tauxprestap, justprestap)
            End Select
        End If

        ' Runs whether or not the exemption block ran, so it tests whatever res holds at this
        ' point, which may come from an earlier stage.
        If res <= 0 Then
            tauxprescrip = res
            If tauxprestap = 100 Then
                Return (1)
            End If
        End If

        '       traitement des rentes de rapport du tiers payant social jusqu'a l'annee universelle
        If pretrentej = "O" Then
            Select Case preregimepat
                Case 3
                    ' The same date rule as the exemption stage applies: from datealignementampi
                    ' onward, regime 3 uses the general traitt6.
                    If ssvfse.date_de_reference_AMO >= datealignementampi Then
                        res = traitt6(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                    Else
                        res = traitt36(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                    End If

                Case 7
                    res = traitt36(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                ' Regimes 4 and 10 share traitt46. Regime 7 uses traitt36 whatever the date.
                Case 4, 10
                    res = traitt46(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
                Case Else
                    res = traitt6(preregimepat, pretypeprofs, precc, predate, predatnai, prepresta, pretrentej, tauxprestap, justprestap)
            End Select

            If res <= 0 Then
                tauxprescrip = res
                If tauxprestap = 100 Then
                    Return (1)
                End If
            End If
        End If

        ' traitement des placements exceptionnels gestes par le regime personnel

        If preregimepat = 4 Or preregimepat = 7 Then
            Return (1)
        End If
        '       traitement des placements au tarif de base hors traitt37
        If preregimepat = 3 And ssvfse.date_de_reference_AMO < datealignementampi Then
            res = traitt37(preregimepat, pretypeprofs, precc, predate, prepresta, prebudget, tauxbasep, justbasep)
            If res <= 0 Then
                tauxprescrip = res
                If tauxbasep = 100 Then
                    Return (1)

                End If
            End If
        Else
            ' traitt7 is called without the fund code or the coefficient, so the base rate here
            ' depends only on regime, professional type, date and prestation.
            res = traitt7(preregimepat, pretypeprofs, predate, prepresta, tauxbasep, justbasep)
            If res <= 0 Then
                tauxprescrip = res
                If tauxbasep = 100 Then
                    Return (1)

                End If

            End If
        End If


    End Function


#End Region

End Module
