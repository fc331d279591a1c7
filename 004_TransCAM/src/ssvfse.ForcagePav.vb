' Forces the amount the mandatory insurer reimburses on a billed line down by the module-wide
' montantPAV, and clears complementary amounts across all entered lines. genereforcagePAV works on
' one line, reached as facfse.prest(saisiefse(ind1).prestfac(ind2)), and reads niveaupav,
' montantPAV and date_de_reference_AMO. Callers must set these fields first. reinitmontantscomp
' walks every entry with the public counters indfse1 and indfse2, so other code reading those
' counters sees the values the loops leave behind. Option Compare Text makes the string tests on
' "5", "6", "8" and "" case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Module ssvfse
    Structure questionentente
        Dim acte As String
        Dim coefficient As Single
    End Structure

    ''' <summary>
    ''' Below 4, each new forcing is announced in a message box.
    ''' </summary>
    Public niveaupav As Short
    ''' <summary>
    ''' Amount subtracted from the computed mandatory reimbursement when forcing.
    ''' </summary>
    Public montantPAV As Double
    Public indfse1, indfse2 As Short
    ''' <summary>
    ''' Reference date passed to voirsitu to derive the beneficiary's situation.
    ''' </summary>
    Public date_de_reference_AMO As Date

    Public Sub genereforcagePAV(ByVal ind1 As Integer, ByVal ind2 As Integer, ByVal acteCCAM As Boolean)
        Dim situation As New VB6.FixedLengthString(1)
        ' Nothing is forced unless rounded base times rate, less rounded mtm, less montantPAV
        ' stays non-negative. For example, base 25, rate 70, mtm 0 and montantPAV 2 give 17.5 − 0
        ' − 2 = 15.5, provided arrondi1 leaves those values unchanged.
        If arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV >= 0 Then
            ' Not binds tighter than And, and And tighter than Or. So CCAM acts always pass, while
            ' other acts pass only with justification code 0, 1 or 3.
            If acteCCAM Or Not acteCCAM And (facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 1 Or _
                                             facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 0 Or _
                                             facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 3) Then
                ' Formatting with "0000" pads the situation to four digits, and Right keeps the
                ' last one. A situation of 15 becomes "0015", then "5".
                situation.Value = Right(VB6.Format(voirsitu(benec, _
                VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, _
                CDate(saisiefse(ind1).datesaisie)), "0000"), 1)
                If Not (situation.Value = "5" Or situation.Value = "6" Or situation.Value = "8") Then
                    If acteCCAM Then
                        ' Flag 4 records that the CCAM line is already forced, so the message
                        ' shows only once.
                        If Not facfse.prest(saisiefse(ind1).prestfac(ind2)).donneeforcee(4) Then
                            facfse.prest(saisiefse(ind1).prestfac(ind2)).donneeforcee(4) = True
                            If niveaupav < 4 Then
                                MsgBox("PAV : Acte " & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed & " forcage du montant remboursable par l'assurance maladie obligatoire à : " & vbCrLf _
                                       & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm), "######0.00") & " moins " & VB6.Format(montantPAV, "######0.00") _
                                       & " égale " & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV, "######0.00"))
                            End If
                        End If
                    Else
                        Dim nbPAV As Integer = facfse.prest(saisiefse(ind1).prestfac(ind2)).nbforcageacteNGAP

                        Dim k As Integer = 1
                        ' Looks for an existing "5" entry among the nbPAV NGAP forcing codes,
                        ' which start at index 1.
                        Do While k <= nbPAV
                            If facfse.prest(saisiefse(ind1).prestfac(ind2)).forcageacteNGAP(k) = "5" Then Exit Do
                            k = k + 1
                        Loop
                        ' k past the count means no "5" entry exists, including when the count is
                        ' zero. Only then is one added and the message shown.
                        If k > facfse.prest(saisiefse(ind1).prestfac(ind2)).nbforcageacteNGAP Then
                            rmp5forcageacteNGAP(saisiefse(ind1).prestfac(ind2))
                            If niveaupav < 4 Then
                                MsgBox("PAV : Acte " & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed & " forcage du montant remboursable par l'assurance maladie obligatoire à : " & vbCrLf _
                                    & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm), "######0.00") & " moins " & VB6.Format(montantPAV, "######0.00") _
                                    & " égale " & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV, "######0.00"))
                            End If
                        Else
                        End If
                    End If
                    If facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo = arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) _
            - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV Then
                        Exit Sub
                    End If
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo = arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) _
            - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV
                    ' When the rate exceeds 100, the forced amount is capped at the amount paid.
                    If facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb > 100 And facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo > facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye Then facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo = facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub

    Public Sub reinitmontantscomp()
        ' Runs only when STS is in use and the complementary third-party box is checked.
        If utilisationSTS And Formsoin.tpcomp.CheckState = CheckState.Checked Then
            Dim typeMsg As MsgBoxResult
            For indfse1 = 0 To 201
                ' Entries missing a saisie code or a date are skipped.
                If Not saisiefse(indfse1).prestasaisie = "" And Not saisiefse(indfse1).datesaisie = "" Then
                    For indfse2 = 0 To 201
                        ' A zero index ends the entry's list of billed lines.
                        If saisiefse(indfse1).prestfac(indfse2) = 0 Then
                            Exit For
                        End If
                        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcompforce Then
                            'on demande si on re-initialise le montant qui était forcé 
                            typeMsg = MsgBox("Réinitialisation montant complémentaire forcé ? " & VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp, "#######0.00"), MsgBoxStyle.YesNo)
                            ' 6 is the Yes answer, so only Yes clears a forced amount. Unforced
                            ' amounts are always cleared.
                            If typeMsg = 6 Then
                                facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0
                            End If
                        Else
                            facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Module
