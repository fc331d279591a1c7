' Builds, for each coverage group of the invoice, the input groups for a complete CCAM control,
' runs that control, and turns the returned proposals into forcing codes stored on the
' prestations. Entry lines whose coverage matches the current group are formatted by the mef_* and
' mise_en_forme_* routines into Strfse.fsessv. tb_coord records which entry line and prestation
' each sequence number stands for. After the control, the returned groups are read back, and
' returned numbers are mapped through tb_coord to store AMO forcings and to show CCAM forcing
' proposals. Forcings the user accepts are appended to forcageCCAM, which the formatting loop
' turns into forcing groups on a later run.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Module ssvfse

    ''' <summary>
    ''' Any negative value from a step stops processing at once and is returned. The function
    ''' returns 1 on success, or -1 when an error occurs or when the control proposed at least one
    ''' CCAM forcing.
    ''' </summary>
    Public Function mise_en_forme_fse_pour_controle_CCAM(ByRef modeCalculSTS As Boolean) As Short
        Dim Ident As String
        ' Iforc and Ib are reused as 1-based counters for AMO forcings, CCAM forcing groups and
        ' proposed forcings.
        Dim Iforc As Short, Ib As Short
        'ATTENTION !!!!!!!!!!!!!!!!!!!!!!!!!!!
        'Variables Globales et Non locales
        Dim tb_coord(,) As Short
        ' tb_coord(1, n) and tb_coord(2, n) hold the entry-line index and prestation index of the
        ' n-th prestation sent in the current FSE. This lets numbers returned by the control be
        ' traced back to Strfse entries.
        ReDim tb_coord(201, 201)

        Dim vrai As Boolean
        Dim f As Short
        Dim ii As Integer
        Dim indsv As Integer
        ' Receives each returned structure; it is refilled with 10000 spaces before every read so
        ' no data from a longer earlier structure remains.
        Dim strBuffer As VB6.FixedLengthString
        Dim trouve As Boolean = False
        ' Stays True once any FSE returns a 3520 proposal, so the final result is -1 even if later
        ' FSEs succeed.
        Dim propositionForcage As Boolean = False

        Dim trace As Boolean = False
        ' Runs before the loop, whose upper bound is nombrefse.
        Call calcul_nombre_fse(trace)
        strBuffer = New VB6.FixedLengthString(10000)
        ' Each pass handles one coverage couvfse(indicefse) and sends it as a separate control.
        For indicefse = 1 To nombrefse
            ' Group counters restart for each FSE; their sum is checked against the 499 limit
            ' before sending.
            nbgroup18xx = 0
            nbgroup17101720 = 0
            nbgroup1610 = 0
            nbgroup16201630 = 0
            nbgroup2100 = 0
            nb17101720 = 0

            ' initialisation des groupes de SV
            On Error GoTo L1
            ' With indfsessv at -1 and the array reset, the send loop over 0..indfsessv starts
            ' from an empty group list for this FSE.
            indfsessv = -1
            ReDim Strfse.fsessv(0)

            ' debut fse
            trace = False
            ' Opening groups come first, so the line groups that follow are appended after them in
            ' fsessv.
            mise_en_forme_fse_pour_controle_CCAM = mise_en_forme_debut_fse(trace)
            If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
            ' Ligne de facture NGAP

            noprest = 0

            montantf1910 = 0
            montantr1910 = 0
            montanta1910 = 0
            montantc1910 = 0
            montanttf1910 = 0
            cumulforfaitdentaire = 0

            ' At most 202 entry lines are scanned; the first one with an empty prestasaisie ends
            ' the list.
            For indfse1 = 0 To 201
                If Strfse.saisiefse(indfse1).prestasaisie = "" Then Exit For

                ' Only entry lines whose ald and situation equal those of the current coverage
                ' belong to this FSE.
                If Strfse.saisiefse(indfse1).couvertureligne.ald = Strfse.facfse.ident.couvfse(indicefse).ald And Strfse.saisiefse(indfse1).couvertureligne.situation = Strfse.facfse.ident.couvfse(indicefse).situation Then
                    wdenombrement = 0
                    wnombrez080 = 0
                    wmontZ1Z2 = 0
                    wcoefz1z2 = 0
                    wqteZ080 = 0
                    wmontZ080 = 0
                    ' 0911
                    If Strfse.saisiefse(indfse1).prestasaisie <> "" Then
                        For indfse2 = 0 To 201
                            ' The prestations of an entry line are reached through prestfac; the
                            ' first empty code ends that line's list.
                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit For
                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
                                ' vrai becomes True only for CCAM acts whose type-of-act lookup
                                ' returns a group 3118 with field 0 equal to "2".
                                vrai = False
                                If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
                                    Dim Ligne As GroupeSV
                                    Dim motcle As GroupeSV
                                    Dim sCCAM9 As String
                                    Dim sTypeDActe As String
                                    Ligne = New GroupeSV()
                                    motcle = New GroupeSV()
                                    ' The lookup key is a one-field group 3100 carrying the
                                    ' prestation code.
                                    Ligne.TypeDeGroupe = 3100
                                    Ligne.NombreDeChamps = 1
                                    Ligne(0) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
                                    sCCAM9 = "CCAM-9"
                                    sTypeDActe = "Type d'acte"
                                    trace = False
                                    motcle = RechercherValeurCCAMLocal(sCCAM9, sTypeDActe, trace, Ligne)

                                    If Not motcle Is Nothing Then
                                        If motcle.TypeDeGroupe = 3118 AndAlso motcle.Champ(0) = "2" Then
                                            vrai = True
                                        End If
                                    End If
                                End If

                                ' A prestation is kept when its soumisparcours value matches the
                                ' coverage, or when vrai was set above, and the coverage of its
                                ' line still matches.
                                If (actepatientsoumisparcours(indfse1, indfse2) = Strfse.facfse.ident.couvfse(indicefse).soumisparcours Or vrai = True) And Strfse.saisiefse(indfse1).couvertureligne.ald = Strfse.facfse.ident.couvfse(indicefse).ald And Strfse.saisiefse(indfse1).couvertureligne.situation = Strfse.facfse.ident.couvfse(indicefse).situation Then
                                    If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
                                        ' Amounts are rounded with arrondi1 before being added.
                                        ' montanta1910 is rebuilt each time as the difference of
                                        ' the two running totals, so it always equals paid minus
                                        ' AMO reimbursement so far.
                                        montantf1910 = montantf1910 + arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye)
                                        montantr1910 = montantr1910 + arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembamo)
                                        montanta1910 = montantf1910 - montantr1910
                                        ' The complementary amount is only accumulated when tpcomp
                                        ' is "O" or either DRE flag is set.
                                        If Strfse.facfse.ident.tpcomp = "O" Or Strfse.facfse.ident.avec_DRE Or Strfse.facfse.ident.en_dreSsFse Then
                                            montantc1910 = montantc1910 + arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembcomp)
                                        End If

                                        ' noprest numbers the CCAM prestations from 1 within this
                                        ' FSE. Example: the third one sent stores its indices at
                                        ' tb_coord(1,3) and tb_coord(2,3), and a returned "3"
                                        ' resolves back to it.
                                        noprest = noprest + 1
                                        tb_coord(1, noprest) = indfse1
                                        tb_coord(2, noprest) = indfse2
                                        mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1610CCAM())
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                            Exit Function
                                        End If
                                        ' Group 1820 is skipped when matfse or acctfse is "O".
                                        If Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then
                                            mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1820CCAM())
                                            If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                                Exit Function
                                            End If

                                        End If
                                        If Val(situcps(situec).Fields(13)) = 6 Or Val(situcps(situec).Fields(13)) = 76 Then
                                        End If

                                        If Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).ep) <> "" Then
                                            mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1840())
                                            If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                                Exit Function
                                            End If
                                        End If

                                        ' Executant group 1870 is only written for typps "R" or
                                        ' "B" and only when the line's executant number is filled.
                                        If vbcartecps.typps = "R" Or vbcartecps.typps = "B" Then
                                            If Trim(Strfse.saisiefse(indfse1).executantligne.numident) <> "" Then
                                                mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1870())
                                                If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                                    Exit Function
                                                End If
                                            End If
                                        End If

                                        If Trim(Strfse.saisiefse(indfse1).lieuexercice) <> "" Then
                                            mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1880())
                                            If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                                Exit Function
                                            End If
                                        End If

                                        If Trim(Strfse.saisiefse(indfse1).identreseau) <> "" Then
                                            mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1890())
                                            If mise_en_forme_fse_pour_controle_CCAM < 0 Then
                                                Exit Function
                                            End If
                                        End If

                                        ' si Melderen-FSE envoi au MRI pour calcul soins courants
                                        mise_en_forme_fse_pour_controle_CCAM = mef_2020(indfse1, indfse2)
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' Calcul du RSS et LPP Connus
                                        mise_en_forme_fse_pour_controle_CCAM = mef_2100()
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' pose des SV de Facturation
                                        mise_en_forme_fse_pour_controle_CCAM = mef_2200()
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' modeCalculSTS is passed through unchanged, as it is to
                                        ' the NGAP formatter below.
                                        mise_en_forme_fse_pour_controle_CCAM = CShort(mef_3710(modeCalculSTS, indfse1, indfse2))
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' Ligne 1EA
                                        trace = False
                                        mise_en_forme_fse_pour_controle_CCAM = mise_en_forme_ligne_fse_IDIK(trace)
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function

                                        ' Ligne 3M et suivantes
                                        mise_en_forme_fse_pour_controle_CCAM = mef_3470()
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' Forcages CCAM
                                        For Ib = 1 To Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).nbforcageCCAM
                                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(Ib) <> "" Then
                                                mise_en_forme_fse_pour_controle_CCAM = mef_3530(Ib)
                                                If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                            End If
                                        Next
                                        '------------------------------
                                    Else
                                        ' Non-CCAM prestations go through the NGAP formatter
                                        ' instead and do not get a tb_coord entry.
                                        mise_en_forme_fse_pour_controle_CCAM = mise_en_forme_ligne_fse_NGAP(modeCalculSTS)
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function
                                        ' Ligne 1EA
                                        trace = False
                                        mise_en_forme_fse_pour_controle_CCAM = mise_en_forme_ligne_fse_IDIK(trace)
                                        If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function

                                    End If
                                End If
                            End If
                        Next indfse2
                        ' Int((n + 4) / 5) rounds n up to a multiple of five. Example: n = 7 gives
                        ' Int(11 / 5) = 2, n = 5 gives 1, n = 0 gives 0.
                        nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)
                    End If
                End If
            Next indfse1
            ' ouverture des totaux facture TF

            montanttf1910 = totalcompfac

            mise_en_forme_fse_pour_controle_CCAM = CShort(mef_1910())
            If mise_en_forme_fse_pour_controle_CCAM < 0 Then Exit Function

            ' The FSE is refused when the counted groups total more than 499. Example: 300 + 200 =
            ' 500 fails, while 499 passes.
            If nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100 > 499 Then
                MsgBox(" Trop de données dans la FSE")
                mise_en_forme_fse_pour_controle_CCAM = -1
                Exit Function
            End If
            ' preparation du buffer d'échange
            ret = FISISV_SRT_CommencerZoneEntree()
            ' presentation du volume et
            For indsv = 0 To indfsessv
                Ident = SSVBloc2Buffer(Strfse.fsessv(indsv))
                ret = FISISV_SRT_CompleterZoneEntree(Ident, Len(SSVBloc2Buffer(Strfse.fsessv(indsv))))
            Next

            Dim un_identifiant As SSVBloc
            un_identifiant.Fields = New String(0) {}
            un_identifiant.FieldsCount = 1
            un_identifiant.Type = 3500
            ' The executant fund code is padded to three digits, for example 5 becomes "005".
            un_identifiant.Fields(0) = VB6.Format(vbcartecps.CaisseExecutant, "000")
            Ident = SSVBloc2Buffer(un_identifiant)
            ret = FISISV_SRT_CompleterZoneEntree(Ident, Len(SSVBloc2Buffer(un_identifiant)))

            ' appel a FISI32
            ret = FISISV_SRT_ControleComplet()
            ' Besides 0, the return codes 53537 and 53538 are accepted so that the returned
            ' structures are still read.
            If ret <> 0 And ret <> 53537 And ret <> 53538 Then
                TrapSSVError(ret, -1, "")
                mise_en_forme_fse_pour_controle_CCAM = -1
                Exit Function
            End If

            ' The proposal list is rebuilt for each FSE; index 0 is unused, and entries run from 1
            ' to nForcages.
            mControlesCCAM.nForcages = 0
            ReDim mControlesCCAM.tForcages_Renamed(0)

            '------ Extraction du detail des controles sur le BUFFER
            For ii = 1 To 99
                strBuffer.Value = New String(" ", 10000)
                ' Returned structures are read by zero-based index, up to 99 of them; -4 ends the
                ' reading early.
                ret = FisiSv32.FISISV_RecupStruct(ii - 1, strBuffer.Value, 10000)
                If ret = -4 Then Exit For
                gsvmotcle.Buffer = strBuffer.Value

                Select Case gsvmotcle.TypeDeGroupe
                    Case 2000
                        ' Field 0 of a 2000 group is a prestation sequence number, resolved
                        ' through tb_coord to the prestation it refers to.
                        With Strfse.facfse.prest(Strfse.saisiefse(tb_coord(1, CInt(Val(gsvmotcle(0))))).prestfac(tb_coord(2, CInt(Val(gsvmotcle(0))))))
                            trouve = False
                            ' The AMO forcing code in field 1 is appended only if that prestation
                            ' does not already hold it, so repeated controls add no duplicates.
                            For Iforc = 1 To .nbforcageAMO
                                If .forcageAMO(Iforc) = gsvmotcle(1) Then
                                    trouve = True
                                End If
                            Next
                            If Not trouve Then
                                .nbforcageAMO = .nbforcageAMO + 1
                                ' The first addition allocates the array without Preserve; later
                                ' ones keep existing codes. Both keep element 0 unused.
                                If .nbforcageAMO = 1 Then
                                    ReDim .forcageAMO(.nbforcageAMO)
                                Else
                                    ReDim Preserve .forcageAMO(.nbforcageAMO)
                                End If
                                .forcageAMO(.nbforcageAMO) = gsvmotcle(1)
                            End If

                        End With

                    Case 3520
                        ' Each 3520 group adds one proposal, growing the list by one entry.
                        mControlesCCAM.nForcages = mControlesCCAM.nForcages + 1
                        ReDim Preserve mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages)
                        mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).Regle = gsvmotcle(0)
                        ' The label combines field 2 with field 3 in parentheses, and field 1
                        ' equal to "O" marks the proposal as forcible.
                        mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).libelle = gsvmotcle(2) & "   (" & gsvmotcle(3) & ")"

                        If gsvmotcle(1) = "O" Then
                            mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).Forcable = True
                        Else
                            mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).Forcable = False
                        End If

                        ' Proposals start unforced; only entries with CC_Force True after the
                        ' dialog are applied below.
                        mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).CC_Force = False
                        mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).CC_nbPrestas = Val(gsvmotcle(4))
                        ' Field 4 gives the count n of affected prestations, and fields 5 to 4+n
                        ' give their sequence numbers. Example: "2", "1", "3" stores
                        ' CC_Prestas(1)=1 and CC_Prestas(2)=3.
                        ReDim mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).CC_Prestas(mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).CC_nbPrestas)
                        For f = 1 To Val(gsvmotcle(4))
                            mControlesCCAM.tForcages_Renamed(mControlesCCAM.nForcages).CC_Prestas(f) = Val(gsvmotcle(f + 4))
                        Next

                        ' A proposal makes this FSE's result -1, and propositionForcage carries
                        ' that to the final result.
                        mise_en_forme_fse_pour_controle_CCAM = -1
                        propositionForcage = True

                    Case 3531
                        MsgBox("Pb ICI")

                End Select
            Next
            '--------------------------------------------
            If mControlesCCAM.nForcages > 0 Then
                ' The default cursor is shown while the dialog is open, and the wait cursor is
                ' restored afterward.
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                interface_librairie.montrerControleCompletCCAM()

                For Iforc = 1 To mControlesCCAM.nForcages
                    ' For each accepted proposal, its rule code is appended to forcageCCAM on
                    ' every listed prestation, found again through tb_coord. The formatting loop
                    ' then sends these codes as forcing groups on the next run.
                    If mControlesCCAM.tForcages_Renamed(Iforc).CC_Force Then
                        For Ib = 1 To mControlesCCAM.tForcages_Renamed(Iforc).CC_nbPrestas
                            With Strfse.facfse.prest(Strfse.saisiefse(tb_coord(1, mControlesCCAM.tForcages_Renamed(Iforc).CC_Prestas(Ib))).prestfac(tb_coord(2, mControlesCCAM.tForcages_Renamed(Iforc).CC_Prestas(Ib))))
                                .nbforcageCCAM = .nbforcageCCAM + 1
                                ReDim Preserve .forcageCCAM(.nbforcageCCAM)
                                .forcageCCAM(.nbforcageCCAM) = mControlesCCAM.tForcages_Renamed(Iforc).Regle
                            End With
                        Next
                    End If
                Next

                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor


            End If

        Next indicefse

        ' Any non-negative result becomes 1, but a forcing proposal in any FSE overrides it with
        ' -1.
        If mise_en_forme_fse_pour_controle_CCAM >= 0 Then mise_en_forme_fse_pour_controle_CCAM = 1
        If propositionForcage Then mise_en_forme_fse_pour_controle_CCAM = -1
        Exit Function
' Any runtime error after On Error GoTo lands here, so the function returns -1.
L1:
        mise_en_forme_fse_pour_controle_CCAM = -1
    End Function
End Module
