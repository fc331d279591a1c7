Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports structures_publiques_cartevitale
Imports structures_publiques_cps
Imports TransCAM_Library.structures_publiques_librairie
Partial Module mControlesCCAM

#Region "controle_detailCCAM"
    ''' <summary>
    ''' Runs all CCAM detail controls for date_prestation, which is handed to the referential
    ''' checks; auCabinet matters only to control 33, the in-office surcharge check. The function
    ''' returns 1 in every case, so callers learn the outcome from the ok flags in
    ''' tControles_Renamed and from the forcing list, not from the return value.
    ''' </summary>
    Function controle_detailCCAM(ByVal date_prestation As Date, ByVal auCabinet As Boolean) As Short

        Dim i As Integer
        Dim j As Integer
        Dim preposeacte(4) As String
        Dim prepose_externe(4) As String
        ' Starts empty and is passed to both RC1 (control 2) and RC3 (control 12), so RC3 receives
        ' whatever value the variable holds after control 2. It is not cleared between lines, so a
        ' value left by one line carries into the next.
        Dim codeprepose As String = ""
        Dim codeprepose_externe As String
        Dim prepose_acte, prepose_acte_externe As Boolean
        ' wtauxremb and wcodtarifjustif are read back after TC2TC3_LigneWork or TC1_LigneWork and
        ' compared with the values entered on the line. Both are declared once for the whole call,
        ' so controls 7, 8 and 9 share them across all lines.
        Dim wtauxremb As Short
        Dim result As Boolean
        Dim k As Integer
        Dim m As Short
        Dim n As Short
        Dim o As Short
        Dim p As Short
        Dim v As Short
        Dim wcodtarifjustif As String = ""
        Dim w_retour_fonction As Short
        Dim wdateappendicectomieRK9 As Date
        Dim Nb_X_supp As Integer
        ' Once CC5 accepts the act, this holds the number of leading tooth slots in wdetaildent
        ' that control 27 requires to be filled.
        Dim wNombreDeDents_CCAM As Integer
        Dim w As Short
        Dim wregroupementCCAM As String
        Dim j0 As Integer
        Dim verifDents As Integer

        ' Resets the module-level forcing counter and array before any control runs, so this call
        ' starts its forcing list from zero; every failure below is recorded through
        ' AjouterForcage.
        nForcages = 0
        ReDim tForcages_Renamed(nForcages)

        ' First pass. For each line, every control state is reset, then the act-level controls 1
        ' to 41 run in ascending order. The order matters because a failure can mark
        ' higher-numbered controls as already done, which only takes effect if they have not run
        ' yet.
        For i = 1 To wmaxLignCCAM
            'Pour chaque ligne de prestation
            For j = 1 To 42
                'Vérifier chaque contrôle
                With Strfse.facfse.wprestCCAM(i).tControles_Renamed(j)
                    ' Clearing Effectue and presetting ok to True means a control that is skipped,
                    ' or whose case writes nothing, reports success. Only a case that explicitly
                    ' writes False marks a failure.
                    .Effectue = False
                    .ok = True
                End With
            Next j
            ' Only lines carrying an act code are checked, and only controls flagged NiveauActe
            ' that no earlier failure on this line has marked done. That same Effectue flag is how
            ' a failure suppresses later checks.
            For j = 1 To 41
                'Vérifier chaque contrôle
                If Strfse.facfse.wprestCCAM(i).wacteCCAM <> "" And Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).NiveauActe = True And Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).Effectue = False Then
                    ' Set before the case runs, so each control executes at most once per line in
                    ' this call, even if a later failure marks it again.
                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).Effectue = True
                    Select Case j
                        Case 0, 1
                            If j = 0 Then
                                result = CCAMmod.CCAM_ActeExiste(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM)
                            Else
                                ' Control 1 asks CC8 about the act code at the prestation date.
                                ' The result decides whether the rest of the line is worth
                                ' checking.
                                result = CC8(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM)
                            End If
                            If result = True Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            Else
                                ' When the act itself fails, the long list below marks the act,
                                ' modifier, tarification and referential controls of this line as
                                ' done. Controls 6, 36 and 37 are in the list too, so the second
                                ' pass also skips them for this line.
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                ' The list includes controls 2 and 3 as well as higher numbers.
                                ' Since j is 1 here, every listed control is still ahead in the
                                ' loop, so each of them is skipped.
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(4).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(31).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(32).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(33).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(34).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(13).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(15).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(19).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(20).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(24).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(25).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(26).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(27).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(29).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(30).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(35).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(2).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(3).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(12).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(14).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(16).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(17).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(18).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(21).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(22).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(9).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(6).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(36).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(37).Effectue = True
                            End If
                        Case 2
                            With Strfse.facfse.wprestCCAM(i).tControles_Renamed(j)
                                ' RC1 checks the act together with its activity code. codeprepose
                                ' goes along and is the same variable that control 12 later hands
                                ' to RC3.
                                .ok = RC1(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, codeprepose)
                            End With
                            If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                ' A failure here skips controls 3, 12, 14, 18, 21, 22, 24, 27 and
                                ' 29 for this line. Most of them take the act together with its
                                ' activity code, which has just failed.
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(3).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(12).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(14).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(18).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(21).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(22).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(24).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(27).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(29).Effectue = True
                            End If
                        Case 3
                            Dim tempwphasetraitementCCAM As Double
                            ' Val turns the phase text into a number, and an empty or non-numeric
                            ' phase gives 0. The control therefore fails only when the entered
                            ' phase exceeds RC2's result. Example: phase "2" with RC2 returning 1
                            ' gives 2 > 1, a failure, while phase "1" passes.
                            tempwphasetraitementCCAM = Val(Strfse.facfse.wprestCCAM(i).wphasetraitementCCAM)
                            Dim resultRC2 = RC2(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM)
                            If tempwphasetraitementCCAM > resultRC2 Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                ' On failure, controls 21, 22, 24 and 27 are marked done. Of
                                ' these, 21 and 27 also take the phase as input.
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(21).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(22).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(24).Effectue = True
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(27).Effectue = True
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 4
                            ' Control 4 covers the tarifying modifiers. Each of the four modifier
                            ' slots that is not blank and that CCAM_ModificateurTarifant accepts
                            ' must pass CC9. Each bad modifier adds its own forcing, so one line
                            ' can produce several, and ok stays False from the first failure on.
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            For m = 1 To 4 'Vérifier les 4 modificateurs tarifants
                                If Trim(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) <> "" Then
                                    If CCAM_ModificateurTarifant(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) Then
                                        If Not CC9(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) Then
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                            AjouterForcage(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m), i, j, "")
                                            ' A bad modifier makes controls 12, 13, 20, 25 and 32
                                            ' pointless for this line, since each of them works on
                                            ' the modifiers, so they are marked done.
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(20).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(25).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(12).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(13).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(32).Effectue = True
                                        End If
                                    End If
                                End If
                            Next m
                        Case 5
                            ' Control 5 mirrors control 4, with the same loop and the same skipped
                            ' controls, but it handles the modifiers that
                            ' CCAM_ModificateurTarifant does not accept. When both controls run,
                            ' each non-blank modifier goes to CC9 once, split by that test.
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            For m = 1 To 4 'Vérifier les 4 modificateurs tarifants
                                If Trim(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) <> "" Then
                                    If Not CCAM_ModificateurTarifant(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) Then
                                        If Not CC9(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) Then
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                            ' The forcing carries the offending modifier code
                                            ' itself rather than the act code.
                                            AjouterForcage(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m), i, j, "")
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(20).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(25).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(12).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(13).Effectue = True
                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(32).Effectue = True
                                        End If
                                    End If
                                End If
                            Next m
                        ' Control 6 does no work in this pass; the second pass has its own
                        ' handling for it.
                        Case 6
                            'TEO V4 Stricte (_USITEO)
                        Case 7
                            ' Control 7 runs the rate calculation only when a beneficiary is
                            ' selected and the invoice is flagged actenouveaune or
                            ' acteexoneranthorsfact; otherwise it passes. A mismatch between the
                            ' computed and entered justification code, or between the computed and
                            ' entered rate, adds a forcing, but ok keeps the function's own return
                            ' value.
                            If benec > 0 And (Strfse.facfse.ident.actenouveaune = True Or Strfse.facfse.ident.acteexoneranthorsfact = True) Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = TC2TC3_LigneWork(situcps(situec).Fields(12), i, date_prestation, wtauxremb, wcodtarifjustif)
                                ' When the computed justification code is empty, no comparison is
                                ' made at all, so a rate mismatch then goes unreported as well.
                                If wcodtarifjustif <> "" Then
                                    If wcodtarifjustif <> Strfse.facfse.wprestCCAM(i).wcodjustifccam Then
                                        AjouterForcage(wcodtarifjustif, i, 7, "")
                                    End If
                                    If wtauxremb <> Strfse.facfse.wprestCCAM(i).wtauxremb Then
                                        ' The message ends with the computed rate converted to
                                        ' text, so the user sees the expected value next to the
                                        ' one entered.
                                        AjouterForcage("", i, 7, "Taux de remboursement saisi différent du taux de remboursement calculé : " & CStr(wtauxremb))
                                    End If
                                End If
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 8
                            ' VB's And binds tighter than Or, so the last group reads as (neither
                            ' flag set and justification "0") Or wdonneeforcee(0). With
                            ' justification "0", the check also needs SMGfse, acctfse and matfse
                            ' all different from "O". With any other justification, it runs only
                            ' when wdonneeforcee(0) is True. Example: justification "2" with
                            ' wdonneeforcee(0) False leaves ok True without calling
                            ' TC2TC3_LigneWork.
                            If benec > 0 And Not (Strfse.facfse.ident.SMGfse = "O" And Strfse.facfse.wprestCCAM(i).wcodjustifccam = "0") And Not (Strfse.facfse.ident.acctfse = "O" And Strfse.facfse.wprestCCAM(i).wcodjustifccam = "0") And Not (Strfse.facfse.ident.matfse = "O" And Strfse.facfse.wprestCCAM(i).wcodjustifccam = "0") And (Strfse.facfse.ident.actenouveaune = False And Strfse.facfse.ident.acteexoneranthorsfact = False And Strfse.facfse.wprestCCAM(i).wcodjustifccam = "0" Or Strfse.facfse.wprestCCAM(i).wdonneeforcee(0) = True) Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = TC2TC3_LigneWork(situcps(situec).Fields(12), i, date_prestation, wtauxremb, wcodtarifjustif)
                                If wcodtarifjustif <> "" Then
                                    If wcodtarifjustif <> Strfse.facfse.wprestCCAM(i).wcodjustifccam Then
                                        ' Forcings from this control are recorded under control
                                        ' number 7, the same number that control 7 uses, not under
                                        ' 8.
                                        AjouterForcage(wcodtarifjustif, i, 7, "")
                                    End If
                                    If wtauxremb <> Strfse.facfse.wprestCCAM(i).wtauxremb Then
                                        AjouterForcage("", i, 7, "Taux de remboursement saisi différent du taux de remboursement calculé : " & CStr(wtauxremb))
                                    End If
                                End If
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 9
                            ' Control 9 applies only to invoices flagged actionprevention and uses
                            ' TC1_LigneWork instead of TC2TC3_LigneWork. Unlike controls 7 and 8,
                            ' a False result here also adds a forcing carrying the act code.
                            If Strfse.facfse.ident.actionprevention Then '29022016 ajout action de prévention
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = TC1_LigneWork(i, date_prestation, wtauxremb, wcodtarifjustif)
                                If wcodtarifjustif <> "" Then
                                    If wcodtarifjustif <> Strfse.facfse.wprestCCAM(i).wcodjustifccam Then
                                        AjouterForcage(wcodtarifjustif, i, 9, "")
                                    End If
                                    If wtauxremb <> Strfse.facfse.wprestCCAM(i).wtauxremb Then
                                        AjouterForcage("", i, 9, "Taux de remboursement saisi différent du taux de remboursement calculé : " & CStr(wtauxremb))
                                    End If
                                End If
                                ' The Then branch is empty, so only a False result acts.
                                If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok Then
                                Else
                                    AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                End If
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        ' Controls 10 and 11 are marked done without any work, so they keep the ok
                        ' = True set by the reset.
                        Case 10, 11
                        Case 12
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' Each non-blank modifier, taken through videsichrz, must be accepted
                            ' by RC3 against the modifiers compatible with the act and activity.
                            ' The compatible list is fetched again for every modifier slot. Each
                            ' incompatible modifier gives one forcing, with its code in the
                            ' message.
                            For m = 1 To 4 'Vérifier les 4 modificateurs
                                If Trim(videsichrz(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m))) <> "" Then
                                    'Trouver les modificateurs compatibles avec l'acte
                                    Dim Listemodificateurcptible As List(Of tModificateurs) = getModificateursCompatibles(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM)
                                    If RC3(Listemodificateurcptible, videsichrz(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)), codeprepose) = False Then
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage("", i, j, "Le code modificateur " & videsichrz(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) & " n'est pas compatible avec l'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM)
                                    End If
                                End If
                            Next m
                        Case 13
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            For m = 1 To 4 'Vérifier les 4 modificateurs
                                ' A beneficiary is required because RC4 receives the birth date:
                                ' the first 8 characters of the Vitale birth-date field followed
                                ' by "0000", so a field starting "19800115" becomes
                                ' "198001150000". Without a beneficiary, the control passes.
                                If benec > 0 And Trim(videsichrz(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m))) <> "" Then
                                    If Not RC4(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m), Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) & "0000") Then
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m), i, j, "")
                                    End If
                                End If
                            Next m
                        Case 14
                            ' The value in situcps(situec).Fields(13) is formatted on two digits
                            ' for RC5, so 1 becomes "01" and 12 stays "12".
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = RC5(date_prestation, VB6.Format(situcps(situec).Fields(13), "00"), Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM)
                            If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                            End If
                        Case 15
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            Dim lowind_prestation As Short
                            ' Control 15 scans the header prestation lines up to wmaxlign. Each
                            ' one is mapped through wnoprestfac to its prest entry, and when that
                            ' entry is ID or IK, RC6 must accept the act with it. Two such header
                            ' lines produce two forcings for the same act.
                            For m = 1 To wmaxlign 'Contrôle prestation en entête // prestation ligne de détail
                                If Strfse.facfse.prest(Strfse.facfse.wprest(m).wnoprestfac).presta_Renamed = "ID" Then
                                    If Not RC6(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, "ID") Then
                                        AjouterForcage("", i, j, "Acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " incompatible avec prestation ID")
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                    End If
                                End If
                                If Strfse.facfse.prest(Strfse.facfse.wprest(m).wnoprestfac).presta_Renamed = "IK" Then
                                    If Not RC6(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, "IK") Then
                                        AjouterForcage("", i, j, "Acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " incompatible avec prestation IK")
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                    End If
                                End If
                            Next m
                        Case 16
                            ' When RC7 is True for the act, wep must be neither empty nor a single
                            ' space. When RC7 returns False, the control keeps the ok = True from
                            ' the reset.
                            If RC7(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM) Then
                                If Strfse.facfse.wprestCCAM(i).wep = "" Or Strfse.facfse.wprestCCAM(i).wep = " " Then
                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                    AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                Else
                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                                End If
                            End If
                        Case 17
                            ' CodeNatureAssurance() is called again when the failure message is
                            ' built, so the message shows the nature that was tested.
                            If RC8(date_prestation, CodeNatureAssurance(), Strfse.facfse.wprestCCAM(i).wacteCCAM) Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            Else
                                AjouterForcage("", i, j, "L'acte CCAM " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " n'est pas compatible avec la nature d'assurance " & CodeNatureAssurance())
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                            End If
                        Case 18
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' A nonzero agrementradio key in section FORCAGE_DEBUG of the tcecini
                            ' ini file skips this check, and Exit Select leaves ok at True. When
                            ' the key is absent, the default 0 applies and RC9 runs with
                            ' situcps(situec).Fields(16).
                            If GetPrivateProfileint("FORCAGE_DEBUG", "agrementradio", 0, tcecini) Then Exit Select  '290517
                            If RC9(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, situcps(situec).Fields(16)) Then
                            Else
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                            End If
                        Case 19
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            For m = 1 To 4 'Vérifier les 4 modificateurs
                                ' Only a slot holding exactly "F" triggers controleokferie, which
                                ' receives the prestation date and the Val of Fields(13). The
                                ' failure forcing carries the date, and "F" in two slots gives two
                                ' forcings.
                                If Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m) = "F" Then
                                    If Not controleokferie("", date_prestation, Val(situcps(situec).Fields(13))) Then
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage(date_prestation, i, j, "")
                                    End If
                                End If
                            Next m
                        Case 20
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' Each unordered pair of slots is visited once, because n starts at m
                            ' and m = n is skipped. For the modifiers A, B, blank, C, the pairs
                            ' sent to RC12 are (A,B), (A,C) and (B,C). Two slots holding the same
                            ' code are never sent to RC12.
                            For m = 1 To 4
                                For n = m To 4
                                    If m <> n Then
                                        If Trim(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m)) <> "" And Trim(Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(n)) <> "" Then
                                            If Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m) <> Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(n) Then
                                                If Not RC12(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m), Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(n)) Then
                                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                                    AjouterForcage("", i, j, "Le modificateur " & Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(m) & " est incompatible avec le modificateur " & Strfse.facfse.wprestCCAM(i).wmodCCAM.modAMO(n))
                                                End If
                                            End If
                                        End If
                                    End If
                                Next n
                            Next m
                        Case 21
                            ' Without a beneficiary, RC13 is not called and ok stays True.
                            ' Otherwise RC13 gets the padded birth date, the act, the activity and
                            ' the phase.
                            If benec > 0 Then
                                With Strfse.facfse.wprestCCAM(i).tControles_Renamed(j)
                                    .ok = RC13(date_prestation, Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) & "0000", Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, Strfse.facfse.wprestCCAM(i).wphasetraitementCCAM)
                                End With
                                If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                    AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                                End If
                            End If
                        Case 22
                            With Strfse.facfse.wprestCCAM(i).tControles_Renamed(j)
                                ' RC14 receives the line index itself rather than individual
                                ' fields. This case adds no forcing of its own.
                                .ok = RC14(date_prestation, i)
                            End With
                        Case 23
                        ' Controls 23 and 24 do no work in this pass.
                        Case 24
                            'TEO Stricte (_USITEO)
                        Case 25
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' This compares the modifiers of line i with those of every other
                            ' line. RC18 decides whether the same modifier may appear on two acts,
                            ' and a failure marks line i.
                            For o = i To i 'Croiser chaque ligne de CCAM
                                ' Each line runs this control, so a shared modifier that RC18
                                ' refuses is reported on both lines. A modifier of line i shared
                                ' with two other lines adds two forcings. Blanks are skipped
                                ' through Trim, but the equality test compares the untrimmed
                                ' values.
                                For p = 1 To wmaxLignCCAM
                                    If o <> p Then
                                        For m = 1 To 4 'avec chacun des 4 modificateurs
                                            For n = 1 To 4 'Vérifier les 4 modificateurs du deuxième acte
                                                If Trim(Strfse.facfse.wprestCCAM(o).wmodCCAM.modAMO(m)) <> "" And Trim(Strfse.facfse.wprestCCAM(p).wmodCCAM.modAMO(n)) <> "" Then
                                                    If (Strfse.facfse.wprestCCAM(o).wmodCCAM.modAMO(m) = Strfse.facfse.wprestCCAM(p).wmodCCAM.modAMO(n)) Then
                                                        If Not RC18(date_prestation, Strfse.facfse.wprestCCAM(o).wmodCCAM.modAMO(m)) Then
                                                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                                            AjouterForcage(Strfse.facfse.wprestCCAM(o).wmodCCAM.modAMO(m), i, j, "")
                                                        End If
                                                    End If
                                                End If
                                            Next n
                                        Next m
                                    End If
                                Next p
                            Next o
                        Case 26
                            ' CC3 judges the act at the prestation date. On failure, the act code
                            ' becomes the forcing's code.
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = CC3(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM)
                            If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "")
                            End If
                        Case 27 '260517
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' When CC5 accepts the act, the first wNombreDeDents_CCAM tooth slots
                            ' of wdetaildent must each hold a nonzero number. When CC5 refuses it,
                            ' the line must carry no tooth detail.
                            If CC5(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, Strfse.facfse.wprestCCAM(i).wphasetraitementCCAM, wNombreDeDents_CCAM) Then '18102016
                                'La liste de dents doit contenir au moins wNombreDeDents_CCAM nombre de dents
                                For v = 1 To wNombreDeDents_CCAM
                                    ' Each tooth takes three characters, with its number in the
                                    ' first two, so slot v starts at (v-1)*3+1. Example: "11 12 "
                                    ' with three teeth required reads "11", then "12", then "" at
                                    ' position 7; Val gives 0, formatted as "00", so the check
                                    ' fails. Exit For keeps it to one forcing.
                                    If VB6.Format(Val(Mid(Strfse.facfse.wprestCCAM(i).wdetaildent, (v - 1) * 3 + 1, 2)), "00") = "00" Then
                                        AjouterForcage("", i, j, "Le nombre minimum de dents à indiquer pour l'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " est " & wNombreDeDents_CCAM)
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        Exit For
                                    End If
                                Next
                            Else
                                'L'acte n'est pas dentaire, on ne doit pas indiquer de numéro de dent
                                If Len(Trim(Strfse.facfse.wprestCCAM(i).wdetaildent)) <> 0 Then
                                    AjouterForcage("", i, j, "L'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " n'est pas un acte dentaire, vous ne devez pas indiquer de numéro de dent")
                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                End If
                            End If
                        ' Control 28 does no work in this pass.
                        Case 28

                        Case 29
                            Dim tempRegroupmentacte As String
                            Dim tempdateeffet As Date
                            ' Only the grouping code returned by CC7 is compared. Both sides are
                            ' trimmed, so trailing spaces do not count, and two blank values count
                            ' as a match.
                            result = CC7(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, tempRegroupmentacte, tempdateeffet)
                            If Trim(tempRegroupmentacte) <> Trim(Strfse.facfse.wprestCCAM(i).wregroupementCCAM) Then
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "Le code regroupement indiqué pour l'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " ne correspond pas à celui indiqué dans le référentiel")
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 30
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ' CC11 returns 1 for a reimbursable act and 2 for a non-reimbursable
                            ' one. With either result, "O" or "N" in the RE column is flagged.
                            ' With 3, an empty value or spaces count as not filled. Any other
                            ' return adds nothing.
                            Select Case CC11(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM) '260517
                                Case 1
                                    ' The test is exact, so lower-case "o" or "n" is not flagged.
                                    If Strfse.facfse.wprestCCAM(i).wremboursementexceptionnelCCAM = "O" Or Strfse.facfse.wprestCCAM(i).wremboursementexceptionnelCCAM = "N" Then
                                        'Acte remboursable
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage("", i, j, "L'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " est remboursable, vous ne devez rien indiquer dans la colonne Remboursement Exceptionnel (RE)")
                                    End If
                                Case 2
                                    If Strfse.facfse.wprestCCAM(i).wremboursementexceptionnelCCAM = "O" Or Strfse.facfse.wprestCCAM(i).wremboursementexceptionnelCCAM = "N" Then
                                        'Acte pas remboursable
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage("", i, j, "L'acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " n'est pas remboursable, vous ne devez rien indiquer dans la colonne Remboursement Exceptionnel (RE)")
                                    End If
                                Case 3
                                    'Acte remboursable selon circonstance
                                    If Trim(Strfse.facfse.wprestCCAM(i).wremboursementexceptionnelCCAM) = "" Then
                                        Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                        AjouterForcage("", i, j, "L'acte CCAM " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " est remboursable selon circonstances, indiquez O ou N dans la colonne Remboursement Exceptionnel (RE)")
                                    End If
                            End Select
                        Case 31
                        Case 32
                            ' CCAM_NbreModificateursAMC gives a count for the prestation date,
                            ' which CC13 uses together with the line's whole modifier set. The
                            ' count is fetched again for each line, although it depends only on
                            ' the date.
                            Nb_X_supp = CCAM_NbreModificateursAMC(date_prestation)
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = CC13(date_prestation, Strfse.facfse.wprestCCAM(i).wmodCCAM, Nb_X_supp)
                            If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                AjouterForcage("", i, j, "")
                            End If
                        Case 33
                            ' In the office, CC14 decides whether the surcharge field suits the
                            ' act, activity and phase, and a failure asks for C in the SC column.
                            ' Outside the office, any non-blank surcharge fails.
                            If auCabinet = True Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = CC14(date_prestation, Strfse.facfse.wprestCCAM(i).wacteCCAM, Strfse.facfse.wprestCCAM(i).wactiviteCCAM, Strfse.facfse.wprestCCAM(i).wphasetraitementCCAM, Strfse.facfse.wprestCCAM(i).wsupplementchargeCCAM)
                                If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok <> True Then
                                    AjouterForcage("", i, j, "Acte " & Strfse.facfse.wprestCCAM(i).wacteCCAM & " avec supplément de charge en cabinet. Vous devez indiquer C dans la colonne Supplément de Charges en Cabinet (SC)")
                                End If
                            Else
                                If Trim(Strfse.facfse.wprestCCAM(i).wsupplementchargeCCAM) <> "" Then
                                    AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, j, "Le supplément de charge en cabinet ne peut être indiqué que si l'acte est effectué en cabinet.")
                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                End If
                            End If
                        Case 34
                        ' Controls 34 to 37 do no work in this pass.
                        Case 35
                        Case 36
                        Case 37
                        Case 38
                            ' CCAM_DentOK judges the raw wdetaildent string. A failure adds a
                            ' forcing with neither a code nor a message.
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = CCAMmod.CCAM_DentOK(Strfse.facfse.wprestCCAM(i).wdetaildent)
                            If Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False Then
                                AjouterForcage("", i, j, "")
                            End If
                        Case 39
                            ' Controls 39 and 40 make the same test, an empty or blank grouping
                            ' code, and each logs under its own number. Control 39 also marks
                            ' control 29 as done.
                            If Len(Trim(Strfse.facfse.wprestCCAM(i).wregroupementCCAM)) = 0 Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(29).Effectue = True
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, 39, "")
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 40
                            If Len(Trim(Strfse.facfse.wprestCCAM(i).wregroupementCCAM)) = 0 Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, 40, "")
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case 41 'Introduction v2.3.1.0
                            ' Control 41 requires wdatep to be something IsDate accepts, but only
                            ' when wep is not blank.
                            If Trim(Strfse.facfse.wprestCCAM(i).wep) = "" Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            ElseIf Not IsDate(Strfse.facfse.wprestCCAM(i).wdatep) Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False
                                AjouterForcage(Strfse.facfse.wprestCCAM(i).wacteCCAM, i, 41, "")
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            End If
                        Case Else
                            'TEO Stricte (_USITEO)
                    End Select
                End If
            Next j
        Next i
        For i = 1 To wmaxLignCCAM
            For j = 0 To 41
                'Vérifier chaque contrôle
                If Strfse.facfse.wprestCCAM(i).wacteCCAM <> "" And Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).NiveauActe = False And Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).Effectue = False Then
                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).Effectue = True
                    Select Case j
                        Case 6
                            If i = 1 Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = CC1(date_prestation, date_prestation)
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = Strfse.facfse.wprestCCAM(1).tControles_Renamed(j).ok
                            End If

                        Case 24
                        Case 35
                            Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = True
                            If i = 1 And benec > 0 Then
                                If Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) > VB6.Format(date_prestation, "yyyymmdd") Then
                                    Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = False '211209
                                    AjouterForcage("", i, j, "")
                                End If
                            End If
                        Case 36
                            If i = 1 Then
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = RC15RC17(date_prestation, date_prestation)
                            Else
                                Strfse.facfse.wprestCCAM(i).tControles_Renamed(j).ok = Strfse.facfse.wprestCCAM(1).tControles_Renamed(j).ok
                            End If
                        Case 37
                        Case 38

                        Case 39
                            'TEO Stricte (_USITEO)
                        Case Else
                    End Select
                End If
            Next
        Next
        ' The function returns 1 in every case; the results of the controls live only in the ok
        ' flags and the forcing list.
        controle_detailCCAM = 1
    End Function

#End Region


End Module
