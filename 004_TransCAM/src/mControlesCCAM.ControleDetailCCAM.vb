' Checks the CCAM act lines and the ordinary prestation lines of the current claim, and returns 1
' when the claim may be stored or moins_1 when the user must correct something. The work runs in
' stages: act-level controls for each CCAM line, then invoice-level controls, then the executant
' entry, then blocking format checks on facfse.wprest, and last the forcing review. The act and
' invoice controls never stop the function: a failed control sets ok on its tControles_Renamed
' entry and records an entry through AjouterForcage, and those entries are judged only at the end
' through forcageOK and frmForcage. The format checks in the later loop stop at the first failure
' with a message box. Option Compare Text makes every string comparison here case-insensitive, so
' "d" passes the qualifier check as "D" does.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mControlesCCAM
    Function controle_detailCCAM() As Short
        Dim i As Integer
        Dim j As Short, k As Short, p As Short, x As Short, codeb As Short
        Dim dentv As Double
        Dim wic As Integer
        Dim infocomp As String = ""
        Dim wtexte(4) As String
        Dim champ(4) As String
        Dim justif As String = ""
        Dim codejustification As String = ""
        ' nForcages is zeroed on every call, so the count tested before the forcing dialog covers
        ' only this run.
        nForcages = 0 'initialiser le nob de forcages
        ' The array is redimensioned to index nForcages, which is 0 here, so earlier entries are
        ' dropped.
        ReDim tForcages_Renamed(nForcages)
        Dim modrem As String = ""
        Dim dateregroupement As Date
        ' r and codejustification are shared by cases 7, 8 and 9 across every line and are never
        ' cleared between calls.
        Dim r As Short
        ' nb is shared by cases 27 and 32 and is not reset between lines or cases, so each use
        ' starts from whatever value the previous one left.
        Dim nb As Integer
        Dim chercher_tarification As Boolean
        Dim qstepourfse As Integer

        ' For each CCAM line the control flags are reset, then every act-level control (NiveauActe
        ' True) runs in ascending index order. A control already marked Effectue is skipped, which
        ' lets a failing control suppress later ones on the same line.
        For wic = 1 To wmaxLignCCAM
            ' The reset marks every control as not run and passing. A control that is later
            ' suppressed keeps ok = True, so suppression never counts as a failure.
            For i = 1 To 42
                facfse.wprestCCAM(wic).tControles_Renamed(i).Effectue = False
                facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
            Next i
            For i = 1 To 41
                With facfse.wprestCCAM(wic)
                    ' A line with an empty act code is skipped completely, so its flags keep their
                    ' reset values.
                    If .wacteCCAM <> "" And .tControles_Renamed(i).NiveauActe And .tControles_Renamed(i).Effectue = False Then
                        .tControles_Renamed(i).Effectue = True
                        Select Case i
                            Case 1, 0
                                If i = 0 Then
                                    chercher_tarification = CCAM_ActeExiste(frmdetailCCAM.datprest(0).Text, .wacteCCAM)
                                Else
                                    ' The Boolean returned by CC8 for the prestation date text and
                                    ' the act decides whether the line passes.
                                    chercher_tarification = CC8(frmdetailCCAM.datprest(0).Text, .wacteCCAM)
                                End If
                                If chercher_tarification = True Then
                                    .tControles_Renamed(i).ok = True
                                Else
                                    ' When the lookup fails, every control marked below has a
                                    ' higher index than 1. Each is therefore flagged done before
                                    ' the loop reaches it and does not run for this line. The line
                                    ' carries a single forcing entry for the act.
                                    AjouterForcage(.wacteCCAM, wic, i, "")
                                    .tControles_Renamed(i).ok = False
                                    .tControles_Renamed(4).Effectue = True
                                    .tControles_Renamed(31).Effectue = True
                                    .tControles_Renamed(32).Effectue = True
                                    .tControles_Renamed(33).Effectue = True
                                    .tControles_Renamed(34).Effectue = True
                                    .tControles_Renamed(13).Effectue = True
                                    .tControles_Renamed(15).Effectue = True
                                    .tControles_Renamed(19).Effectue = True
                                    .tControles_Renamed(20).Effectue = True
                                    .tControles_Renamed(24).Effectue = True
                                    .tControles_Renamed(25).Effectue = True
                                    .tControles_Renamed(26).Effectue = True
                                    .tControles_Renamed(27).Effectue = True
                                    .tControles_Renamed(29).Effectue = True
                                    .tControles_Renamed(30).Effectue = True
                                    .tControles_Renamed(35).Effectue = True

                                    .tControles_Renamed(2).Effectue = True 'FSE
                                    .tControles_Renamed(3).Effectue = True 'FSE
                                    .tControles_Renamed(12).Effectue = True 'FSE
                                    .tControles_Renamed(14).Effectue = True 'FSE
                                    .tControles_Renamed(16).Effectue = True 'FSE
                                    .tControles_Renamed(17).Effectue = True 'FSE
                                    .tControles_Renamed(18).Effectue = True 'FSE
                                    .tControles_Renamed(21).Effectue = True 'FSE
                                    .tControles_Renamed(22).Effectue = True 'FSE
                                    .tControles_Renamed(9).Effectue = True 'FSE

                                    .tControles_Renamed(6).Effectue = True
                                    .tControles_Renamed(36).Effectue = True
                                    .tControles_Renamed(37).Effectue = True

                                End If

                            Case 2
                                ' The RC1 result becomes ok directly. On failure, controls 3, 12,
                                ' 14, 18, 21, 22, 24, 27 and 29 are suppressed for this line.
                                .tControles_Renamed(i).ok = RC1(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM, justif)
                                If .tControles_Renamed(i).ok = False Then
                                    AjouterForcage(.wacteCCAM, wic, i, "")
                                    .tControles_Renamed(3).Effectue = True
                                    .tControles_Renamed(12).Effectue = True
                                    .tControles_Renamed(14).Effectue = True
                                    .tControles_Renamed(18).Effectue = True
                                    .tControles_Renamed(21).Effectue = True
                                    .tControles_Renamed(22).Effectue = True
                                    .tControles_Renamed(24).Effectue = True
                                    .tControles_Renamed(27).Effectue = True
                                    .tControles_Renamed(29).Effectue = True
                                End If
                            Case 3
                                ' Val turns the phase text into a number, so an empty phase gives
                                ' 0 and never exceeds the limit. For example, phase "2" against an
                                ' RC2 result of 1 fails and suppresses 21, 22, 24 and 27.
                                If Val(.wphasetraitementCCAM) > RC2(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM) Then
                                    .tControles_Renamed(i).ok = False
                                    AjouterForcage(.wacteCCAM, wic, i, "")
                                    .tControles_Renamed(21).Effectue = True
                                    .tControles_Renamed(22).Effectue = True
                                    .tControles_Renamed(24).Effectue = True
                                    .tControles_Renamed(27).Effectue = True
                                Else
                                    .tControles_Renamed(i).ok = True
                                End If

                            Case 4
                                ' Case 4 sends to CC9 only the modifiers for which
                                ' CCAM_ModificateurTarifant is True, and case 5 sends the rest, so
                                ' each non-blank slot is checked once between them. Each failing
                                ' modifier adds its own entry and suppresses 12, 13, 20, 25 and
                                ' 32.
                                .tControles_Renamed(i).ok = True
                                For k = 1 To 4
                                    If Trim(.wmodCCAM.modAMO(k)) = "" Then
                                    Else
                                        If CCAM_ModificateurTarifant(frmdetailCCAM.datprest(0).Text, .wmodCCAM.modAMO(k)) = True Then
                                            .tControles_Renamed(i).ok = CC9(frmdetailCCAM.datprest(0), .wmodCCAM.modAMO(k))
                                            If .tControles_Renamed(i).ok = False Then
                                                .tControles_Renamed(i).ok = False
                                                AjouterForcage(.wmodCCAM.modAMO(k), wic, i, "")
                                                .tControles_Renamed(20).Effectue = True
                                                .tControles_Renamed(25).Effectue = True
                                                .tControles_Renamed(12).Effectue = True
                                                .tControles_Renamed(13).Effectue = True
                                                .tControles_Renamed(32).Effectue = True
                                            End If
                                        End If
                                    End If
                                Next k
                            Case 7
                                ' This runs only when a beneficiary is selected (benec > 0) and
                                ' one of the two ident flags is set; otherwise the control passes.
                                ' After TC2TC3_LigneWork returns, a non-empty code that differs
                                ' from the line's code adds an entry, and so does an r that
                                ' differs from the entered rate, even when ok is True.
                                If benec > 0 And (facfse.ident.actenouveaune = True Or facfse.ident.acteexoneranthorsfact = True) Then
                                    ' The prestation date text goes through CType to Date, so it
                                    ' must hold a valid date when this case runs.
                                    .tControles_Renamed(i).ok = TC2TC3_LigneWork(situcps(situec).Fields(12), wic, CType(frmdetailCCAM.datprest(0).Text, Date), r, codejustification)
                                    'si code justificatif n'est pas vide et différent du code justificatif figurant sur la ligne alors c'est que CARTE VITALE a forcé = On vérifie le code justificatif donné par la carte vitale
                                    If codejustification <> "" Then
                                        If codejustification <> .wcodjustifccam Then
                                            AjouterForcage(codejustification, wic, 7, "")
                                        End If
                                        If r <> .wtauxremb Then
                                            AjouterForcage("", wic, 7, "Taux de remboursement saisi différent du taux de remboursement calculé : " & r)
                                        End If
                                    End If
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If
                            Case 8
                                ' VB's And binds tighter than Or, so the last group reads as
                                ' (neither ident flag set And justification "0") Or the first
                                ' forced-data flag is set. A line with justification "0" under any
                                ' of the SMG, acct or mat "O" flags is never checked here. Entries
                                ' are filed under control 7, as in case 7.
                                If benec > 0 And (Not (facfse.ident.SMGfse = "O" And (facfse.wprestCCAM(wic).wcodjustifccam = "0")) And Not (facfse.ident.acctfse = "O" And (facfse.wprestCCAM(wic).wcodjustifccam = "0")) And Not (facfse.ident.matfse = "O" And (facfse.wprestCCAM(wic).wcodjustifccam = "0")) And ((Not facfse.ident.actenouveaune And Not facfse.ident.acteexoneranthorsfact) And facfse.wprestCCAM(wic).wcodjustifccam = "0" Or facfse.wprestCCAM(wic).wdonneeforcee(0) = True)) Then
                                    .tControles_Renamed(i).ok = TC2TC3_LigneWork(situcps(situec).Fields(12), wic, CType(frmdetailCCAM.datprest(0).Text, Date), r, codejustification)
                                    'si code justificatif n'est pas vide et différent du code justificatif figurant sur la ligne alors c'est que CARTE VITALE a forcé = On vérifie le code justificatif donné par la carte vitale
                                    If codejustification <> "" Then
                                        If codejustification <> .wcodjustifccam Then
                                            AjouterForcage(codejustification, wic, 7, "")
                                        End If
                                        If r <> .wtauxremb Then
                                            AjouterForcage("", wic, 7, "Taux de remboursement saisi différent du taux de remboursement calculé : " & r)
                                        End If
                                    End If
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If
                            Case 5
                                .tControles_Renamed(i).ok = True
                                For k = 1 To 4
                                    If Trim(.wmodCCAM.modAMO(k)) = "" Then
                                    Else
                                        ' Non-tariff modifiers go through the same CC9 call and
                                        ' the same suppressions as in case 4.
                                        If Not CCAM_ModificateurTarifant(frmdetailCCAM.datprest(0).Text, .wmodCCAM.modAMO(k)) Then
                                            .tControles_Renamed(i).ok = CC9(frmdetailCCAM.datprest(0), .wmodCCAM.modAMO(k))
                                            If .tControles_Renamed(i).ok = False Then
                                                .tControles_Renamed(i).ok = False
                                                AjouterForcage(.wmodCCAM.modAMO(k), wic, i, "")
                                                .tControles_Renamed(20).Effectue = True
                                                .tControles_Renamed(25).Effectue = True
                                                .tControles_Renamed(12).Effectue = True
                                                .tControles_Renamed(13).Effectue = True
                                                .tControles_Renamed(32).Effectue = True
                                            End If
                                        End If
                                    End If
                                Next k
                            Case 12
                                ' Each non-blank modifier, after videsichrz, goes to RC3 with the
                                ' act and activity. Every refused modifier adds its own message,
                                ' so two bad modifiers give two entries.
                                .tControles_Renamed(i).ok = True
                                For k = 1 To 4
                                    If Trim(videsichrz(.wmodCCAM.modAMO(k))) <> "" Then
                                        If RC3(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM, videsichrz(.wmodCCAM.modAMO(k)), justif) = False Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage("", wic, i, "Le code modificateur " & videsichrz(.wmodCCAM.modAMO(k)) & " n'est pas compatible avec l'acte " & .wacteCCAM)
                                        End If
                                    End If
                                Next k
                            Case 13
                                .tControles_Renamed(i).ok = True
                                For k = 1 To 4
                                    ' This needs a selected beneficiary. The birth date field is
                                    ' cut to its first 8 characters and padded with "0000", giving
                                    ' a 12-character value, before RC4 receives it with each
                                    ' non-blank modifier.
                                    If benec > 0 And Trim(videsichrz(.wmodCCAM.modAMO(k))) <> "" Then
                                        If RC4(frmdetailCCAM.datprest(0), facfse.wprestCCAM(wic).wmodCCAM.modAMO(k), Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) & "0000") = False Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage(.wmodCCAM.modAMO(k), wic, i, "")
                                        End If
                                    End If
                                Next k
                            Case 14
                                ' Format pads the value from Fields(13) to two digits, so 1
                                ' becomes "01". A failure adds the act as an entry but suppresses
                                ' nothing.
                                .tControles_Renamed(i).ok = RC5(frmdetailCCAM.datprest(0), VB6.Format(situcps(situec).Fields(13), "00"), .wacteCCAM, .wactiviteCCAM)
                                If .tControles_Renamed(i).ok = False Then
                                    AjouterForcage(.wacteCCAM, wic, i, "")
                                End If
                            Case 15
                                ' Every ordinary prestation line is scanned. Each line coded ID or
                                ' IK repeats the RC6 check, so two IK lines give two identical
                                ' entries when the act is refused.
                                .tControles_Renamed(i).ok = True
                                For k = 1 To wmaxlign
                                    If facfse.prest(facfse.wprest(k).wnoprestfac).presta_Renamed = "ID" Then
                                        If RC6(frmdetailCCAM.datprest(0), .wacteCCAM, "ID") = False Then
                                            AjouterForcage("", wic, i, "Acte " & .wacteCCAM & " incompatible avec prestation ID")
                                            .tControles_Renamed(i).ok = False
                                        End If
                                    End If
                                    If facfse.prest(facfse.wprest(k).wnoprestfac).presta_Renamed = "IK" Then
                                        If RC6(frmdetailCCAM.datprest(0), .wacteCCAM, "IK") = False Then
                                            AjouterForcage("", wic, i, "Acte " & .wacteCCAM & " incompatible avec prestation IK")
                                            .tControles_Renamed(i).ok = False
                                        End If
                                    End If
                                Next
                            Case 16
                                ' When RC7 is False, ok keeps its reset value True. Only when RC7
                                ' is True must the EP field be neither empty nor a single space.
                                If RC7(frmdetailCCAM.datprest(0), .wacteCCAM) Then
                                    If .wep = "" Or .wep = " " Then
                                        .tControles_Renamed(i).ok = False
                                        AjouterForcage(.wacteCCAM, wic, i, "")
                                    Else
                                        .tControles_Renamed(i).ok = True
                                    End If
                                End If
                            Case 17
                                ' A refused act fails the control. The message repeats the nature
                                ' code from a second CodeNatureAssurance call.
                                If Not RC8(frmdetailCCAM.datprest(0), CodeNatureAssurance(), .wacteCCAM) Then
                                    AjouterForcage("", wic, i, "L'acte CCAM " & .wacteCCAM & " n'est pas compatible avec la nature d'assurance " & CodeNatureAssurance())
                                    .tControles_Renamed(i).ok = False
                                Else
                                    .tControles_Renamed(i).ok = True
                                End If
                            Case 18
                                .tControles_Renamed(i).ok = True
                                ' A non-zero agrementradio key in the FORCAGE_DEBUG section of the
                                ' ini file (default 0) turns this check off. Even when RC9
                                ' refuses, ok stays True and only an entry is recorded.
                                If GetPrivateProfileint("FORCAGE_DEBUG", "agrementradio", 0, tcecini) = 0 Then
                                    If RC9(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM, situcps(situec).Fields(16)) = False Then
                                        AjouterForcage(.wacteCCAM, wic, i, "")
                                    End If
                                End If
                            Case 19
                                .tControles_Renamed(i).ok = True
                                For k = 1 To 4
                                    ' Because of Option Compare Text, "f" matches as well. Each F
                                    ' slot re-runs controleokferie on the same date, and each
                                    ' refusal adds an entry holding the date text.
                                    If .wmodCCAM.modAMO(k) = "F" Then
                                        If Not controleokferie("", frmdetailCCAM.datprest(0).Text, Val(situcps(situec).Fields(13))) Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage(frmdetailCCAM.datprest(0).Text, wic, i, "")
                                        End If
                                    End If
                                Next
                            Case 20
                                .tControles_Renamed(i).ok = True
                                ' p starts at k and the k = p case is skipped, so each unordered
                                ' pair of slots is tested once: six pairs for four slots. Pairs
                                ' with a blank slot, or with two equal modifiers, are skipped; the
                                ' rest go to RC12.
                                For k = 1 To 4
                                    For p = k To 4
                                        If k <> p Then
                                            If Trim(.wmodCCAM.modAMO(k)) = "" Then
                                            Else
                                                If Trim(.wmodCCAM.modAMO(p)) = "" Then GoTo saut7
                                                If .wmodCCAM.modAMO(k) <> .wmodCCAM.modAMO(p) Then
                                                    If RC12(frmdetailCCAM.datprest(0), .wmodCCAM.modAMO(k), .wmodCCAM.modAMO(p)) = False Then
                                                        .tControles_Renamed(i).ok = False
                                                        AjouterForcage("", wic, i, "Le modificateur " & .wmodCCAM.modAMO(k) & " est incompatible avec le modificateur " & .wmodCCAM.modAMO(p))
                                                    End If
                                                End If
                                            End If
saut7:
                                        End If
                                    Next p
                                Next k
                            Case 21
                                ' Without a selected beneficiary the control keeps ok = True. The
                                ' birth date is built as in case 13.
                                If benec > 0 Then
                                    .tControles_Renamed(i).ok = RC13(frmdetailCCAM.datprest(0).Text, Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) & "0000", .wacteCCAM, .wactiviteCCAM, .wphasetraitementCCAM)
                                    If .tControles_Renamed(i).ok = False Then
                                        AjouterForcage(.wacteCCAM, wic, i, "")
                                    End If
                                End If

                            Case 32
                                ' nb is set from CCAM_NbreModificateursAMC and then passed to CC13
                                ' together with the whole modifier set.
                                nb = CCAM_NbreModificateursAMC(frmdetailCCAM.datprest(0).Text)
                                .tControles_Renamed(i).ok = CC13(frmdetailCCAM.datprest(0).Text, .wmodCCAM, nb)
                                If .tControles_Renamed(i).ok = False Then
                                    AjouterForcage("", wic, i, "")
                                End If
                            Case 22
                                ' The RC14 result is stored, but this case adds no forcing entry
                                ' of its own.
                                .tControles_Renamed(i).ok = RC14(frmdetailCCAM.datprest(0), wic)
                            Case 25
                                .tControles_Renamed(i).ok = True
                                ' This compares the modifiers of line wic with those of every
                                ' other CCAM line. A repeated modifier refused by RC18 fails line
                                ' wic, and its forcing entry is filed under line wic.
                                For j = wic To wic
                                    For x = 1 To wmaxLignCCAM
                                        If j <> x Then
                                            For k = 1 To 4
                                                For p = 1 To 4
                                                    If Trim(facfse.wprestCCAM(j).wmodCCAM.modAMO(k)) = "" Then
                                                    Else
                                                        If Trim(facfse.wprestCCAM(x).wmodCCAM.modAMO(p)) = "" Then GoTo saut13
                                                        ' Each matching pair adds one entry, so a modifier
                                                        ' that also appears on two other lines, or twice on
                                                        ' one line, can be listed several times.
                                                        If facfse.wprestCCAM(j).wmodCCAM.modAMO(k) = facfse.wprestCCAM(x).wmodCCAM.modAMO(p) Then
                                                            'executer RC18
                                                            If RC18(frmdetailCCAM.datprest(0), facfse.wprestCCAM(j).wmodCCAM.modAMO(k)) = False Then
                                                                facfse.wprestCCAM(wic).tControles_Renamed(i).ok = False
                                                                AjouterForcage(facfse.wprestCCAM(j).wmodCCAM.modAMO(k), wic, i, "")
                                                            End If
                                                        End If
                                                    End If
saut13:
                                                Next p
                                            Next k
                                        End If
                                    Next x
                                Next j
                            Case 27
                                .tControles_Renamed(i).ok = True
                                ' nb is passed to CC5, and the loop bound is the nb value read
                                ' after the call. wdetaildent holds 3-character slots whose first
                                ' two characters are a tooth number; slot codeb starts at
                                ' (codeb-1)*3+1, so "11 21 " gives "11" and then "21".
                                If CC5(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM, .wphasetraitementCCAM, nb) = True Then
                                    For codeb = 1 To nb
                                        ' A slot that is blank or zero formats to "00" and fails.
                                        ' Exit For keeps this to one entry per line.
                                        If (VB6.Format(Val(Mid(.wdetaildent, (codeb - 1) * 3 + 1, 2)), "00")) = "00" Then
                                            AjouterForcage("", wic, i, "Le nombre minimum de dents à indiquer pour l'acte " & .wacteCCAM & " est " & nb)
                                            .tControles_Renamed(i).ok = False
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' For a non-dental act, any non-blank tooth detail is an
                                    ' error.
                                    If Len(Trim(.wdetaildent)) <> 0 Then
                                        AjouterForcage("", wic, i, "L'acte " & .wacteCCAM & " n'est pas un acte dentaire, vous ne devez pas indiquer de numéro de dent")
                                        .tControles_Renamed(i).ok = False
                                    End If
                                End If
                            Case 29
                                ' CC7 is called with modrem and dateregroupement. modrem, as it
                                ' stands after the call, is compared with the line's grouping
                                ' code, with both sides trimmed.
                                chercher_tarification = CC7(frmdetailCCAM.datprest(0), .wacteCCAM, .wactiviteCCAM, modrem, dateregroupement)
                                If Trim(modrem) <> Trim(.wregroupementCCAM) Then
                                    AjouterForcage(.wacteCCAM, wic, i, "Le code regroupement indiqué pour l'acte " & .wacteCCAM & " ne correspond pas à celui indiqué dans le référentiel")
                                    .tControles_Renamed(i).ok = False
                                Else
                                    .tControles_Renamed(i).ok = True
                                End If
                            Case 30
                                .tControles_Renamed(i).ok = True
                                ' The CC11 result picks the rule. Results 1 and 2 forbid O or N in
                                ' RE ("o" and "n" match too), result 3 requires a non-blank value,
                                ' and any other result leaves ok True.
                                Select Case CC11(frmdetailCCAM.datprest(0), .wacteCCAM)
                                    Case 1
                                        If .wremboursementexceptionnelCCAM = "O" Or .wremboursementexceptionnelCCAM = "N" Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage("", wic, i, "L'acte " & .wacteCCAM & " est remboursable, vous ne devez rien indiquer dans la colonne Remboursement Exceptionnel (RE)")
                                        End If
                                    Case 2
                                        If .wremboursementexceptionnelCCAM = "O" Or .wremboursementexceptionnelCCAM = "N" Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage("", wic, i, "L'acte " & .wacteCCAM & " n'est pas remboursable, vous ne devez rien indiquer dans la colonne Remboursement Exceptionnel (RE)")
                                        End If
                                    Case 3
                                        ' An empty string or spaces count as empty here and are
                                        ' rejected.
                                        If Trim(.wremboursementexceptionnelCCAM) = "" Then
                                            .tControles_Renamed(i).ok = False
                                            AjouterForcage("", wic, i, "L'acte CCAM " & .wacteCCAM & " est remboursable selon circonstances, indiquez O ou N dans la colonne Remboursement Exceptionnel (RE)")
                                        End If
                                End Select
                            Case 33
                                ' When detlieuexecdetail() returns 0, the CC14 result decides.
                                ' Otherwise a non-blank supplement only adds an entry, and ok
                                ' keeps its reset value True.
                                If detlieuexecdetail() = 0 Then
                                    .tControles_Renamed(i).ok = CC14(frmdetailCCAM.datprest(0).Text, .wacteCCAM, .wactiviteCCAM, .wphasetraitementCCAM, .wsupplementchargeCCAM)
                                    If .tControles_Renamed(i).ok = False Then
                                        AjouterForcage("", wic, i, "Acte " & .wacteCCAM & " avec supplément de charge en cabinet. Vous devez indiquer C dans la colonne Supplément de Charges en Cabinet (SC)")
                                    End If
                                Else
                                    If Trim(.wsupplementchargeCCAM) <> "" Then AjouterForcage(.wacteCCAM, wic, i, "Le supplément de charge en cabinet ne peut être indiqué que si l'acte est effectué en cabinet.")
                                End If
                            Case 34
                                ''Rien
                            Case 31
                                ''rien
                            Case 9

                                ' This applies only when the actionprevention flag is set. The r
                                ' and codejustification comparisons match case 7 but are filed
                                ' under 9, and a failed ok adds a further entry for the act.
                                If facfse.ident.actionprevention = True Then
                                    .tControles_Renamed(i).ok = TC1_LigneWork(wic, CType(frmdetailCCAM.datprest(0).Text, Date), r, codejustification)
                                    'si code justificatif n'est pas vide et différent du code justificatif figurant sur la ligne alors c'est que CARTE VITALE a forcé = On vérifie le code justificatif donné par la carte vitale
                                    If codejustification <> "" Then
                                        If codejustification <> .wcodjustifccam Then
                                            AjouterForcage(codejustification, wic, 9, "")
                                        End If
                                        If r <> .wtauxremb Then
                                            AjouterForcage("", wic, 9, "Taux de remboursement saisi différent du taux de remboursement calculé : " & r)
                                        End If
                                    End If
                                    If .tControles_Renamed(i).ok = False Then
                                        AjouterForcage(.wacteCCAM, wic, i, "")
                                    End If
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If

                            Case 26
                                .tControles_Renamed(i).ok = CC3(frmdetailCCAM.datprest(0).Text, .wacteCCAM)
                                If .tControles_Renamed(i).ok = False Then
                                    AjouterForcage(.wacteCCAM, wic, i, "")
                                End If
                            Case 38
                                .tControles_Renamed(i).ok = CCAM_DentOK(.wdetaildent)
                                If .tControles_Renamed(i).ok = False Then
                                    AjouterForcage("", wic, i, "")
                                End If
                            Case 39
                                ' Cases 39 and 40 both reject a blank or space-only grouping code,
                                ' each under its own control number.
                                If Len(Trim(.wregroupementCCAM)) = 0 Then
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = False
                                    facfse.wprestCCAM(wic).tControles_Renamed(29).Effectue = True
                                    AjouterForcage(.wacteCCAM, wic, 39, "")
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If
                            Case 40
                                If Len(Trim(.wregroupementCCAM)) = 0 Then
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = False
                                    AjouterForcage(.wacteCCAM, wic, 40, "")
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If
                            Case 41
                                ' A blank EP passes without looking at the date. A set EP needs
                                ' wdatep to pass IsDate.
                                If Trim(.wep) = "" Then
                                    .tControles_Renamed(i).ok = True
                                ElseIf Not IsDate(.wdatep) Then
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = False
                                    AjouterForcage(.wacteCCAM, wic, 41, "")
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                End If

                        End Select
                    End If
                End With
            Next i

        Next wic

        ' The second pass runs the invoice-level controls (NiveauActe False) from index 0 to 41,
        ' again skipping any control already marked done.
        For wic = 1 To wmaxLignCCAM
            For i = 0 To 41
                With facfse.wprestCCAM(wic)
                    If .wacteCCAM <> "" And .tControles_Renamed(i).NiveauActe = False And .tControles_Renamed(i).Effectue = False Then
                        .tControles_Renamed(i).Effectue = True
                        Select Case i
                            Case 36
                                If wic = 1 Then
                                    .tControles_Renamed(i).ok = RC15RC17(frmdetailCCAM.datprest(0).Text, frmdetailCCAM.datprest(0).Text)
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = facfse.wprestCCAM(1).tControles_Renamed(i).ok
                                End If
                            Case 37, 24
                                'Laisser à vide
                            Case 6
                                If wic = 1 Then
                                    .tControles_Renamed(i).ok = CC1(frmdetailCCAM.datprest(0).Text, frmdetailCCAM.datprest(0).Text)
                                Else
                                    facfse.wprestCCAM(wic).tControles_Renamed(i).ok = facfse.wprestCCAM(1).tControles_Renamed(i).ok
                                End If
                            Case 35
                                facfse.wprestCCAM(wic).tControles_Renamed(i).ok = True
                                If wic = 1 Then
                                    If benec > 0 Then
                                        If Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) > VB6.Format(frmdetailCCAM.datprest(0).Text, "yyyymmdd") Then
                                            facfse.wprestCCAM(wic).tControles_Renamed(i).ok = False
                                            AjouterForcage("", wic, i, "")
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End With
            Next i

        Next wic


        ' The executant checks run only when an identifier has been typed. Each failure shows a
        ' message and returns moins_1 at once.
        If Trim(frmdetailCCAM.Text1.Text) <> "" Then
            If donnps.controlecle(frmdetailCCAM.Text1.Text) < 0 Then
                MsgBox("Identification exécutant ou clé invalide")
                controle_detailCCAM = moins_1
                Exit Function
            ElseIf Convert.ToInt32(frmdetailCCAM.Text1.Text) = 0 Then
                MsgBox("Identification exécutant ou clé invalide")
                controle_detailCCAM = moins_1
                Exit Function
            ElseIf Not (IsNumeric(FrmDetailsExecutant.specialite)) Then
                MsgBox("Spécialité exécutant invalide")
                controle_detailCCAM = moins_1
                Exit Function
            ElseIf Not (IsNumeric(FrmDetailsExecutant.zoneTarifaire)) Then
                MsgBox("Zone tarifaire exécutant invalide")
                controle_detailCCAM = moins_1
                Exit Function
            Else
                If frmdetailCCAM.Combo1.Text <> "" Then
                    ' The last character of the identifier is taken as its key. For "123456789",
                    ' identfac "12345678" is looked up. When no row exists and Combo1 holds a
                    ' name, a row is inserted with cleidentfac "9" and the FrmDetailsExecutant
                    ' details; an existing row is left unchanged.
                    With bdd.OpenRecordset("select * from executants where identfac ='" & Left(frmdetailCCAM.Text1.Text, Len(frmdetailCCAM.Text1.Text) - 1) & "' order by identfac", DAO.RecordsetTypeEnum.dbOpenDynaset)
                        If .EOF And .BOF Then
                            .AddNew()
                            .Fields("identfac").Value = Left(Trim(frmdetailCCAM.Text1.Text), Len(frmdetailCCAM.Text1.Text) - 1)
                            .Fields("cleidentfac").Value = Right(frmdetailCCAM.Text1.Text, 1)
                            .Fields("specialite").Value = FrmDetailsExecutant.specialite
                            .Fields("zonetarif").Value = FrmDetailsExecutant.zoneTarifaire
                            .Fields("nomexecutant").Value = frmdetailCCAM.Combo1.Text
                            .Fields("modeexercice").Value = FrmDetailsExecutant.conditionExercice
                            ' Val followed by Format "0" stores a whole-number string, so text
                            ' that is not numeric becomes "0".
                            .Fields("codeconvention").Value = VB6.Format(Val(FrmDetailsExecutant.codeConvention), "0")
                            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                        Else
                        End If
                        .Close()
                    End With
                End If

            End If
        End If

        ' The allowed overrun comes from the depass key in the options section of the ini file,
        ' and is 9999 when the key is absent.
        Dim wdepassement As Double = GetPrivateProfileint("options", "depass", 9999, tcecini)

        ''' 1) Contrôle du numéro de dent
        For wic = 1 To wmaxlign
            ' Every prestation line's untrimmed tooth detail goes through controleprestadetCCAM
            ' first. For specialty 37, the trimmed value is checked again below.
            If Not mdetailCCAM.controleprestadetCCAM(facfse.wprest(wic).wdetaildent) Then
                MsgBox("Détail prestation invalide")
                controle_detailCCAM = moins_1
                Exit Function
            End If

            'qualifdep
            infocomp = Trim(facfse.wprest(wic).wqualifdep)
            ' Allowed qualifiers are blank or one of D, G, F, E, N, A, B, M, C and L.
            If infocomp <> "" And infocomp <> "D" And infocomp <> "G" And infocomp <> "F" And infocomp <> "E" And infocomp <> "N" And infocomp <> "A" And infocomp <> "B" And infocomp <> "M" And infocomp <> "C" And infocomp <> "L" Then
                MsgBox("Qualificatif dépense invalide")
                controle_detailCCAM = moins_1
                Exit Function
            End If

            'codjustif
            infocomp = Trim(facfse.wprest(wic).wcodjustif)
            ' Blank is not in this list, so an empty justification code is rejected.
            If infocomp <> "0" And infocomp <> "3" And infocomp <> "4" And infocomp <> "5" And infocomp <> "6" And infocomp <> "7" And infocomp <> "9" And infocomp <> "999" Then
                MsgBox("Code justificatif d'exonération invalide")
                controle_detailCCAM = moins_1
                Exit Function
            End If

            'compl prest
            infocomp = Trim(facfse.wprest(wic).wcomplementp)
            ' A blank complement is allowed; otherwise only N, F or U is accepted.
            If infocomp <> "" And infocomp <> "N" And infocomp <> "F" And infocomp <> "U" Then
                MsgBox("Complément prestation invalide")
                controle_detailCCAM = moins_1
                Exit Function
            End If

            'numero dent traitee
            If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" Or situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "01" Or situcps(situec).Fields(13) = "45" Then 'Particularite Numéro de dent
                infocomp = Trim(facfse.wprest(wic).wdetaildent)
                If infocomp <> "" Then
                    If Not IsNumeric(infocomp) Then
                        MsgBox("Numéro dent traitée invalide")
                        controle_detailCCAM = moins_1
                        Exit Function
                    End If
                    dentv = Val(infocomp)
                    If dentv >= 11 AndAlso dentv <= 88 Then
                    ElseIf dentv = 0 Then
                    Else
                        MsgBox("Numéro dent traitée invalide")
                        controle_detailCCAM = moins_1
                        Exit Function
                    End If
                End If
            End If

            ''controle detail pour les consultations
            If situcps(situec).Fields(13) = "37" Then 'Particularite Numéro de dent
                infocomp = Trim(facfse.wprest(wic).wdetaildent)
                If infocomp <> "" Then
                    If Not mdetailCCAM.controleprestadetCCAM(infocomp) Then
                        MsgBox("Détail prestation invalide")
                        controle_detailCCAM = moins_1
                        Exit Function
                    End If
                End If
            End If

            'LPP
            If situcps(situec).Fields(13) = "27" Then 'LPP
                ' For specialty 27, a line whose prestation code typenomenclature maps to "LPP"
                ' needs exactly seven digits. "1234567" passes; "123456" or "12345AB" fails.
                If typenomenclature(facfse.prest(facfse.wprest(wic).wnoprestfac).presta_Renamed) = "LPP" Then
                    infocomp = Trim(facfse.wprest(wic).wdetaildent)
                    If Len(infocomp) <> 7 Or Not IsNumeric(infocomp) Then
                        MsgBox("Code LPP invalide")
                        controle_detailCCAM = moins_1
                        Exit Function
                    End If
                End If
            End If

            ''contrôle du montant
            If Not IsNumeric(facfse.wprest(wic).wmontantpaye) Then
                MsgBox("Montant invalide")
                controle_detailCCAM = moins_1
                Exit Function
            End If
            ' A forced code "5" in the line's forcing list requires the paid amount to be at least
            ' rembamo.
            For i = 1 To facfse.prest(facfse.wprest(wic).wnoprestfac).nbforcageacteNGAP
                If facfse.prest(facfse.wprest(wic).wnoprestfac).forcageacteNGAP(i) = "5" Then
                    If facfse.wprest(wic).wmontantpaye < facfse.prest(facfse.wprest(wic).wnoprestfac).rembamo Then
                        MsgBox("Montant forcé invalide")
                        controle_detailCCAM = moins_1
                        Exit Function
                    End If
                End If
            Next
            ' The overrun is the paid amount minus baseremb. For example, a payment of 120 on a
            ' base of 100 with depass 10 gives 20 > 10, and the user is asked.
            If facfse.wprest(wic).wmontantpaye - facfse.prest(facfse.wprest(wic).wnoprestfac).baseremb > wdepassement Then
                qstepourfse = MsgBox("Attention montant en dépassement : " & VB6.Format(facfse.wprest(wic).wmontantpaye, "#########0.00"), MsgBoxStyle.OkCancel)
                ' Cancel sets the result to moins_1 and leaves the function.
                If qstepourfse = vbCancel Then
                    controle_detailCCAM = moins_1
                    Exit Function
                End If
            End If
            ''EP
            Select Case facfse.wprest(wic).wep
                Case "0", "4"
                Case "5", "", " "
                Case Else
                    MsgBox("Code entente préalable invalide")
                    controle_detailCCAM = moins_1
                    Exit Function
            End Select
            ' Any non-blank EP needs a valid date in wdatep.
            If facfse.wprest(wic).wep <> " " And facfse.wprest(wic).wep <> "" Then
                If Not IsDate(facfse.wprest(wic).wdatep) Then
                    MsgBox("Entente préalable avec date invalide")
                    controle_detailCCAM = moins_1
                    Exit Function
                ElseIf facfse.wprest(wic).wep = "1" And DateDiff(DateInterval.Day, facfse.wprest(wic).wdatep, facfse.ident.datfse) < 10 Then
                    qstepourfse = MsgBox("Entente préalable avec date invalide", MsgBoxStyle.OkCancel)
                    controle_detailCCAM = moins_1
                    Exit Function
                End If
            End If


            If facfse.prest(facfse.wprest(wic).wnoprestfac).presta_Renamed <> "" Then
                ' For each line with a prestation code, CC6 receives the date, the two-digit
                ' specialty and the code. A False result stops with the message that the code must
                ' be coded in CCAM.
                If CC6(frmdetailCCAM.datprest(0), VB6.Format(situcps(situec).Fields(13), "00"), facfse.prest(facfse.wprest(wic).wnoprestfac).presta_Renamed) = False Then
                    MsgBox("Le code prestation '" & facfse.prest(facfse.wprest(wic).wnoprestfac).presta_Renamed & "' doit obligatoirement être codé en CCAM", MsgBoxStyle.Information)
                    controle_detailCCAM = moins_1
                    Exit Function
                End If
            End If
        Next wic

        ' The entries gathered in the first two passes are judged here. If forcageOK is False,
        ' frmForcage is shown modally and forcageOK is asked again; a second False returns
        ' moins_1.
        If nForcages > 0 Then
            If Not forcageOK() Then
                frmForcage.ShowDialog()
                If Not forcageOK() Then
                    controle_detailCCAM = moins_1
                    Exit Function
                End If
            End If
        End If
        'pendant le controle il y a des dents incompatibles ce qui fait que set.fse plante
        Call DET_StockageTravail()
        ' 1 is returned only after every blocking check has passed and any forcing list has been
        ' accepted.
        controle_detailCCAM = 1


    End Function

End Module
