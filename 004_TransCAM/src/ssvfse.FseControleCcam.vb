' Builds each invoice sheet (FSE) group by group from the entered service lines, submits the
' groups to the FISISV complete CCAM control, and turns the control's answer into forcing lists
' the user can act on. For every sheet the header is formatted first, then each matching entered
' line's linked services, either as CCAM acts through a fixed series of group builders or as NGAP
' lines, and finally the 1910 totals group. Shared module state carries the results: the builders
' append to Strfse.fsessv, and the per-act forcing arrays on Strfse.facfse.prest are reset here,
' then filled from the control's 2000 groups and from the dialog's choices. With Option Compare
' Text, string tests such as = "O" ignore case.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Module ssvfse

    ''' <summary>
    ''' Returns 1 when every sheet is formatted and controlled with no reported rule. Returns -1 on
    ''' a reported rule (group 3520), a rejected control code, too many groups or a runtime error,
    ''' and otherwise the first negative code from a builder. modeCalculSTS is only passed on to the
    ''' NGAP and 3710 builders.
    ''' </summary>
    Public Function mise_en_forme_fse_pour_controle_CCAM(ByRef modeCalculSTS As Boolean) As Short

        ' indicseriefse(1, n) and indicseriefse(2, n) hold the entry index and link index of the
        ' n-th CCAM act of the current sheet. Act numbers reported back by the control can then be
        ' mapped to a service. More than 201 acts in one sheet raises a runtime error, which is
        ' handled at Err_Renamed.
        Dim indicseriefse(201, 201) As Short, indtab As Integer
        Dim codransv, i, y As Short, y1, y2 As Short
        Dim x As Short
        ' Stays True once any sheet's control reports a rule, even though codransv is reassigned
        ' while formatting the following sheets.
        Dim controleEchec As Boolean
        ' Receives each structure returned by FISISV_RecupStruct; 10000 is both its length and the
        ' size passed to that call.
        Dim fsesdtbuff As New VB6.FixedLengthString(10000)
        calcul_nombre_fse(False)
        For indicefse = 1 To nombrefse      'nb fse créée

            ' These counters are per sheet; their sum is checked against the 499 limit before the
            ' sheet is sent to the control.
            nbgroup18xx = 0
            nbgroup17101720 = 0
            nbgroup1610 = 0
            nbgroup16201630 = 0
            nbgroup2100 = 0
            nb17101720 = 0

            On Error GoTo Err_Renamed
            ' indfsessv = -1 with a one-slot fsessv means the sheet has no groups yet. The
            ' submission loop below runs from 0 to indfsessv, so it sends nothing if no builder
            ' added a group.
            indfsessv = -1
            ReDim Strfse.fsessv(0)  'reinitialisation du tableau de chaine

            ' Header groups come first; a negative code stops this sheet and all remaining ones.
            codransv = mise_en_forme_debut_fse(False)

            If codransv < 0 Then
                Return codransv
            End If
            ' noprest numbers the sheet's CCAM acts from 1, and the 1910 amounts accumulate over
            ' those acts only.
            noprest = 0
            montantf1910 = 0
            montantr1910 = 0
            montanta1910 = 0
            montantc1910 = 0
            montanttf1910 = 0
            cumulforfaitdentaire = 0

            ' Entered lines are scanned in order, and the first empty prestasaisie ends the list,
            ' so lines after a blank one are never formatted.
            For indfse1 = 0 To 201

                If Strfse.saisiefse(indfse1).prestasaisie = "" Then

                    Exit For

                Else

                    'le tableau de saisie contient une prestation
                    'on vérifie qu'elle fait partie de la fse en cours

                    If Strfse.saisiefse(indfse1).couvertureligne.ald = Strfse.facfse.ident.couvfse(indicefse).ald And Strfse.saisiefse(indfse1).couvertureligne.situation = Strfse.facfse.ident.couvfse(indicefse).situation Then

                        ' Only lines whose ALD flag and situation both match the current sheet's
                        ' coverage reach here; these working values are cleared for each such
                        ' line.
                        wdenombrement = 0
                        wnombrez080 = 0
                        wmontZ1Z2 = 0
                        wcoefz1z2 = 0
                        wqteZ080 = 0
                        wmontZ080 = 0

                        If Strfse.saisiefse(indfse1).prestasaisie <> "" Then
                            For indfse2 = 0 To 201

                                ' prestfac(indfse2) is an index into Strfse.facfse.prest; the
                                ' first link that points at an empty presta ends this line's
                                ' services.
                                If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then
                                    Exit For
                                ElseIf Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then


                                    If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then

                                        ' Paid and AMO-reimbursed amounts are rounded by
                                        ' donfds.arrondi1 before summing. montanta1910 is
                                        ' recomputed from the running totals each time, e.g. 30
                                        ' paid and 21 reimbursed gives 9.
                                        montantf1910 = montantf1910 + donfds.arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye)
                                        montantr1910 = montantr1910 + donfds.arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembamo)
                                        montanta1910 = montantf1910 - montantr1910
                                        ' The complementary amount is added only when tpcomp is
                                        ' "O" or either of the two form checkboxes is ticked.
                                        If Strfse.facfse.ident.tpcomp = "O" Or formsoin.DRE.CheckState = System.Windows.Forms.CheckState.Checked Or formsoin.dressfse.CheckState = System.Windows.Forms.CheckState.Checked Then
                                            montantc1910 = montantc1910 + donfds.arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembcomp)
                                        End If
                                        noprest = noprest + 1
                                        ' Example: if the third CCAM act comes from entry 4, link
                                        ' 1, then indicseriefse(1, 3) = 4 and indicseriefse(2, 3)
                                        ' = 1.
                                        indicseriefse(1, noprest) = indfse1
                                        indicseriefse(2, noprest) = indfse2

                                        ' AMO and AMC forcings are cleared so that the control's
                                        ' fresh 2000 groups rebuild them. forcageCCAM is kept, and
                                        ' its entries are emitted as 3530 groups further down.
                                        Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).nbforcageAMO = 0
                                        ReDim Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageAMO(0)

                                        Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).nbforcageAMC = 0
                                        ReDim Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageAMC(0)

                                        ' The act's groups are built in a fixed order, each call
                                        ' appending to the sheet; the first negative code aborts
                                        ' the whole function.
                                        codransv = mef_1610CCAM()

                                        If codransv < 0 Then
                                            Return codransv
                                        End If
                                        ' The 1820 group is skipped when matfse or acctfse is "O".
                                        If Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then

                                            codransv = mef_1820CCAM()
                                            If codransv < 0 Then
                                                Return codransv
                                            End If

                                        End If
                                        If Val(situcps(situec).Fields(13)) = 6 Or Val(situcps(situec).Fields(13)) = 76 Then

                                        End If

                                        ' Trim makes a field holding only spaces count as empty,
                                        ' so 1840 is built only for a real ep value.
                                        If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).ep <> "" And Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).ep) <> "" Then

                                            codransv = mef_1840() 'date d'acte

                                            If codransv < 0 Then
                                                Return codransv
                                            End If
                                        End If

                                        ' Executant details (1870) are added only for typps R or
                                        ' B, and only when the executant has a non-blank
                                        ' identifier.
                                        If typps = "R" Or typps = "B" Then


                                            If Trim(Strfse.saisiefse(indfse1).executantligne.numident) <> "" Then

                                                codransv = mef_1870() 'numident exec, structure, lieu dexé, u reseau
                                                If codransv < 0 Then
                                                    Return codransv
                                                End If

                                            End If
                                        End If

                                        If Trim(Strfse.saisiefse(indfse1).lieuexercice) <> "" Then

                                            codransv = mef_1880() 'lieu d'execution

                                            If codransv < 0 Then
                                                Return codransv
                                            End If
                                        End If
                                        If Trim(Strfse.saisiefse(indfse1).identreseau) <> "" Then

                                            codransv = mef_1890() ' identifiant reseau
                                            If codransv < 0 Then
                                                Return codransv
                                            End If
                                        End If
                                        ' mef_2020 and mef_3710 receive the entry and link indices
                                        ' as arguments.
                                        codransv = mef_2020(indfse1, indfse2)

                                        If codransv < 0 Then
                                            Return codransv
                                        End If
                                        codransv = mef_2100() 'mise en forme du 2100
                                        If codransv < 0 Then
                                            Return codransv
                                        End If
                                        codransv = mef_2200() 'mise en forme du 2200
                                        If codransv < 0 Then
                                            Return codransv
                                        End If

                                        codransv = mef_3710(modeCalculSTS, indfse1, indfse2) 'mise en forme du 3710

                                        If codransv < 0 Then
                                            Return codransv
                                        End If

                                        codransv = mise_en_forme_ligne_fse_IDIK(False)
                                        If codransv < 0 Then
                                            Return codransv
                                        End If


                                        ' CCAM rules chosen in the control dialog on an earlier
                                        ' call sit in forcageCCAM from index 1; each non-empty one
                                        ' becomes a 3530 group through mef_3530(y).
                                        For y = 1 To Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).nbforcageCCAM
                                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(y) <> "" Then


                                                codransv = mef_3530(y)
                                                If codransv < 0 Then
                                                    Return codransv
                                                End If

                                            End If
                                        Next


                                    Else
                                        ' Non-CCAM services go through the NGAP line formatter and
                                        ' then the same IDIK step used for CCAM acts.
                                        codransv = mise_en_forme_ligne_fse_NGAP(modeCalculSTS)
                                        If codransv < 0 Then
                                            Return codransv
                                        Else
                                            codransv = mise_en_forme_ligne_fse_IDIK(False)
                                            If codransv < 0 Then
                                                Return codransv
                                            End If
                                        End If
                                    End If
                                End If
                            Next indfse2
                            ' Adds the number of five-item 1710/1720 groups, rounded up: with
                            ' nb17101720 = 7, Int(11 / 5) = 2; with 0 it adds nothing.
                            nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)

                        End If
                    End If

                End If              'on a traité toutes les prestations
            Next indfse1

            ' montanttf1910 takes the invoice-wide complementary total, while the other 1910
            ' amounts are the per-act sums built above.
            montanttf1910 = Strfse.totalcompfac

            codransv = mef_1910() 'mise en forme du 1910

            If codransv < 0 Then
                Return codransv
            End If

            'Controle du nombre de données pour ne pas planter
            If nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100 > 499 Then
                ' More than 499 counted groups is refused with a message before anything is sent
                ' to the control.
                MsgBox(" Trop de données dans la FSE")
                Return -1
            End If


            'CONTROLE ICI 
            ret = FISISV_SRT_CommencerZoneEntree
            ' Each stored group is serialised by SSVBloc2Buffer and appended to the control's
            ' input zone, in the order the builders produced them.
            For indtab = 0 To indfsessv
                ret = FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(Strfse.fsessv(indtab)), Len(SSVBloc2Buffer(Strfse.fsessv(indtab))))
            Next indtab

            Dim cpSSV As SSVBloc

            'Depuis V1.3.7, la caisse d'exécutant n'est plus systématiquement renseignée
            ' avec la valeur par défaut 320. Si la zone n'est pas renseignée, pas de crainte
            ' ça ne remplacera pas la valeur déjà présente dans les features.

            cpSSV.Fields = New String() {VB6.Format(CaisseExecutant, "000")}

            cpSSV.FieldsCount = 1

            ' Type 10 * 350 = 3500 carries CaisseExecutant padded to three digits, e.g. 5 becomes
            ' "005".
            cpSSV.Type = 10 * 350

            ret = FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(cpSSV), Len(SSVBloc2Buffer(cpSSV)))
            ' The complete control runs over the whole input zone, and its results are then read
            ' back one structure at a time.
            ret = FISISV_SRT_ControleComplet()


            ' 0, 53537 and 53538 are all taken as a completed control whose results are read. Any
            ' other code is shown, passed to TrapSSVError, and ends the function with -1.
            If ret <> 0 And ret <> 53537 And ret <> 53538 Then

                MsgBox("Erreur rencontrée dans le contrôle complet CCAM : " & Trim(Str(ret)))
                TrapSSVError(ret, -1, "")
                Return -1

            Else


                ' The forcing list is rebuilt for each sheet; its entries start at index 1.
                nForcages = 0
                ReDim tForcages_Renamed(0)


                indtab = 1

                Dim wForcage As Boolean

                ' At most 99 structures are read, at indices 0 to 98; a return of -4 from
                ' FISISV_RecupStruct ends the list earlier.
                While indtab < 100
                    ' Refilling with spaces keeps characters of a previous, longer structure out
                    ' of the buffer.
                    fsesdtbuff.Value = StrDup(10000, " ")

                    ret = FISISV_RecupStruct(indtab - 1, fsesdtbuff.Value, 10000)

                    If ret = -4 Then

                        Exit While

                    Else
                        gsvmotcle.Buffer = fsesdtbuff.Value

                        ' Setting gsvmotcle.Buffer exposes the structure's fields by index, and
                        ' TypeDeGroupe selects how they are handled.
                        Select Case gsvmotcle.TypeDeGroupe
                            Case 2000
                                Dim sa As Integer
                                ' Field 0 is an act number as counted by noprest. With
                                ' indicseriefse entries (4, 1) for act 3, sa is
                                ' Strfse.saisiefse(4).prestfac(1).
                                sa = Strfse.saisiefse(indicseriefse(1, Val(gsvmotcle(0)))).prestfac(indicseriefse(2, Val(gsvmotcle(0))))
                                wForcage = False
                                ' Field 1 is appended to the act's AMO forcings only if it is not
                                ' already there, so repeated 2000 groups with the same value add
                                ' it once.
                                For y = 1 To Strfse.facfse.prest(sa).nbforcageAMO
                                    If Strfse.facfse.prest(sa).forcageAMO(y) = gsvmotcle(1) Then
                                        wForcage = True

                                    End If
                                Next

                                If Not wForcage Then
                                    Strfse.facfse.prest(sa).nbforcageAMO = Strfse.facfse.prest(sa).nbforcageAMO + 1
                                    ' The arrays are 1-based. The first entry replaces the cleared
                                    ' array, and later entries keep the existing values through
                                    ' Preserve.
                                    If Strfse.facfse.prest(sa).nbforcageAMO = 1 Then
                                        ReDim Strfse.facfse.prest(sa).forcageAMO(Strfse.facfse.prest(sa).nbforcageAMO)
                                    Else
                                        ReDim Preserve Strfse.facfse.prest(sa).forcageAMO(Strfse.facfse.prest(sa).nbforcageAMO)

                                    End If
                                    Strfse.facfse.prest(sa).forcageAMO(Strfse.facfse.prest(sa).nbforcageAMO) = gsvmotcle(1)
                                End If
                                Debug.Print("Indicateur de forcage AMO niveau acte : " & gsvmotcle(1))

                            Case 3520
                                ' Each 3520 group adds one rule. Field 0 is the rule, field 1 is
                                ' "O" if it can be forced, and fields 2 and 3 form the label.
                                ' Field 4 is the count n of acts, and fields 5 to 4 + n are their
                                ' act numbers.
                                nForcages = nForcages + 1
                                ReDim Preserve tForcages_Renamed(nForcages)
                                tForcages_Renamed(nForcages).Regle = gsvmotcle(0)
                                tForcages_Renamed(nForcages).libelle = gsvmotcle(2) & "   (" & gsvmotcle(3) & ")"

                                If gsvmotcle(1) = "O" Then tForcages_Renamed(nForcages).Forcable = True Else tForcages_Renamed(nForcages).Forcable = False
                                tForcages_Renamed(nForcages).CC_Force = False
                                tForcages_Renamed(nForcages).CC_nbPrestas = Val(gsvmotcle(4))
                                ReDim tForcages_Renamed(nForcages).CC_Prestas(tForcages_Renamed(nForcages).CC_nbPrestas)
                                For y = 1 To Val(gsvmotcle(4))
                                    tForcages_Renamed(nForcages).CC_Prestas(y) = Val(gsvmotcle(y + 4))
                                Next

                                ' This is overwritten when the next sheet starts formatting, so the
                                ' flag keeps the result for the final check below.
                                codransv = -1
                                controleEchec = True

                            Case 3531
                                ' A 3531 group only shows a message; all other group types are
                                ' ignored.
                                MsgBox("Pb ICI")
                            Case Else

                        End Select
                    End If
                    indtab = indtab + 1
                End While

                ' The dialog is shown modally with the normal cursor. Afterwards, each entry whose
                ' CC_Force is True has its rule appended to forcageCCAM of every listed act, so a
                ' later formatting pass emits it as a 3530 group.
                If nForcages > 0 Then

                    Cursor.Current = Cursors.Default
                    frmControleComplet.ShowDialog()

                    For x = 1 To nForcages
                        If tForcages_Renamed(x).CC_Force Then

                            For y1 = 1 To tForcages_Renamed(x).CC_nbPrestas
                                ' The act numbers stored in CC_Prestas are mapped through
                                ' indicseriefse the same way as field 0 of a 2000 group.
                                y2 = Strfse.saisiefse(indicseriefse(1, tForcages_Renamed(x).CC_Prestas(y1))).prestfac(indicseriefse(2, tForcages_Renamed(x).CC_Prestas(y1)))
                                Strfse.facfse.prest(y2).nbforcageCCAM = Strfse.facfse.prest(y2).nbforcageCCAM + 1
                                ReDim Preserve Strfse.facfse.prest(y2).forcageCCAM(Strfse.facfse.prest(y2).nbforcageCCAM)
                                Strfse.facfse.prest(y2).forcageCCAM(Strfse.facfse.prest(y2).nbforcageCCAM) = tForcages_Renamed(x).Regle

                            Next
                        End If
                    Next
                    ' Restores the wait cursor for the remaining sheets.
                    Cursor.Current = Cursors.WaitCursor

                End If
            End If

        Next indicefse

        ' A negative codransv here comes from the last sheet, including the -1 set by a 3520
        ' group; controleEchec covers a rule reported on any earlier sheet.
        If codransv < 0 Then
            Return codransv
        End If
        If controleEchec Then
            Return -1
        End If

        Return 1

' Any runtime error returns the last stored code when it is negative, and -1 otherwise.
Err_Renamed:
        If codransv >= 0 Then codransv = -1
        Return codransv
    End Function
End Module
