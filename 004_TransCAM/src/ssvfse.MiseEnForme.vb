' Builds, for each FSE counted by calcul_nombre_fse, an ordered list of typed SSV blocks in
' Strfse.fsessv, submits that list to the Fisisv32 input zone for a complete check, and stores it
' under the FSE number. mise_en_forme_fse drives the process: it validates the fields, applies
' parameter-driven forcing, then for each FSE calls mise_en_forme_debut_fse and the per-act line
' builders, keeping only the acts that match the current coverage. The mef_11xx functions each
' append at most one block, advancing the shared index indfsessv through ajouteindfsessv and
' filling Fields from card data (situcps, bloc1cps, VITALE) and Strfse. All of this state lives in
' module-level variables, so indfsessv and fsessv are reset before each FSE is built.
Option Compare Text

Imports LordeRia.LordeRia

Imports System.Data.SqlClient

Imports System.ServiceModel
Imports LordeRia
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse

    ''' <summary>
    ''' Returns 1 once every FSE has been built, checked and stored. On failure it returns -1, or
    ''' the negative code passed up by a sub-builder.
    ''' </summary>
    Public Function mise_en_forme_fse() As Short

        Dim ret As Short
        Dim stru As InterfaceSSV.SSVBloc
        Dim i As Integer
        Dim retstockage As Integer


        ' Group counters are cleared here and again for each FSE further down. nb17101720 is
        ' cleared only here.
        nbgroup18xx = 0
        nbgroup17101720 = 0
        nbgroup1610 = 0
        nbgroup16201630 = 0
        nbgroup2100 = 0

        nb17101720 = 0

        controleprov = False
        controledef = True


        ' The information-display flag is turned off while controlechampsfse runs. It is restored
        ' before the result is tested, so it comes back even when the check fails.
        Dim STSaffichageInformation As Boolean = vbcartecps.STSaffichageInformation

        vbcartecps.STSaffichageInformation = False

        ret = controlechampsfse()
        vbcartecps.STSaffichageInformation = STSaffichageInformation

        If ret < 0 Then mise_en_forme_fse = -1 : Exit Function


        ' Each FORCAGEx parameter equal to "1" adds AMO forcing for that letter, in the order T,
        ' N, A, U, W, Z. The message box appears only while encoursagrement is 1.
        If LireParametre(bdd, "FORCAGET", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture T")
            ajouteforcageAMO("T")
        End If


        If LireParametre(bdd, "FORCAGEN", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture N")
            ajouteforcageAMO("N")
        End If

        If LireParametre(bdd, "FORCAGEA", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture A")
            ajouteforcageAMO("A")
        End If

        If LireParametre(bdd, "FORCAGEU", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture U")
            ajouteforcageAMO("U")
        End If

        If LireParametre(bdd, "FORCAGEW", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture W")
            ajouteforcageAMO("W")
        End If

        If LireParametre(bdd, "FORCAGEZ", "") = "1" Then
            If encoursagrement = 1 Then MsgBox("Forcage facture Z")
            ajouteforcageAMO("Z")
        End If

        ' calcul_nombre_fse(True) sets nombrefse, the loop bound below. couvfse is indexed by
        ' indicefse starting at 1.
        Call calculbasetauxremb()
        Call calcul_nombre_fse(True)


        dernieremiseenforme = True

        For indicefse = 1 To nombrefse

            Call creation_stockage_fse()

            ' From here on, any runtime error jumps to erreurmef, which deletes the stored entry
            ' for the current indicefse.
            On Error GoTo erreurmef

            ' indfsessv = -1 marks that no block exists yet. ajouteindfsessv then supplies each
            ' new index, and the ReDim drops the blocks left over from the previous FSE.
            indfsessv = -1

            ReDim Strfse.fsessv(0)

            ret = mise_en_forme_debut_fse(False)
            If ret < 0 Then mise_en_forme_fse = ret : Exit Function

            ' SMG amounts are computed before the lines are built, because SMG lines are appended
            ' after all acts.
            If Strfse.facfse.ident.SMGfse = "O" Then
                ret = calcul_montants_smg(True)
            End If

            ' These per-FSE accumulators must start at zero for each FSE, since the line builders
            ' and mef_1910 add to them.
            noprest = 0
            montantf1910 = 0 : montantr1910 = 0 : montanta1910 = 0 : montantc1910 = 0
            montanttf1910 = 0 : cumulforfaitdentaire = 0
            nbgroup1610 = 0
            nbgroup18xx = 0
            nbgroup16201630 = 0
            nbgroup17101720 = 0
            nbgroup2100 = 0
            indfse1 = 0
      
            Do

                If (Strfse.saisiefse(indfse1).couvertureligne.ald = Strfse.facfse.ident.couvfse(indicefse).ald) And (Strfse.saisiefse(indfse1).couvertureligne.situation = Strfse.facfse.ident.couvfse(indicefse).situation) Then

                    ' Z080 and Z1/Z2 accumulators are reset for each entered line.
                    wdenombrement = 0
                    wnombrez080 = 0
                    wmontZ1Z2 = 0
                    wcoefz1z2 = 0
                    wqteZ080 = 0
                    wmontZ080 = 0

                    If Strfse.saisiefse(indfse1).prestasaisie <> "" Then

                        ' Walks the line's prestfac indexes 0 to 201 and stops at the first one
                        ' that points to an empty act code.
                        indfse2 = 0
                        Do

                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit Do

                            If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then

                                Dim prestataireModuleComplementaire As Boolean
                                prestataireModuleComplementaire = False

                                If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then

                                    Dim GSVCriteres As New GroupeSV
                                    Dim GSVValeur As New GroupeSV
                                    Dim gsv As GroupeSV


                                    ' For CCAM acts, looks up group 3100 with the act code as its
                                    ' single criterion. A 3118 result whose first field is "2"
                                    ' marks a complementary-module act.
                                    GSVCriteres.TypeDeGroupe = 3100
                                    GSVCriteres.NombreDeChamps = 1

                                    GSVCriteres.Champs(0) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed

                                    gsv = RechercherValeurCCAMLocal("CCAM-9", "Type d'acte", False, GSVCriteres)

                                    If Not gsv Is Nothing Then
                                        If gsv.TypeDeGroupe = 3118 Then
                                            If gsv.Champs(0) = "2" Then
                                                prestataireModuleComplementaire = True
                                            End If
                                        End If
                                    End If

                                End If

                                ' An act is built when its parcours status equals the coverage's
                                ' soumisparcours, or when it is a complementary-module act. The
                                ' coverage must match in either case.
                                If (actepatientsoumisparcours(indfse1, indfse2) = Strfse.facfse.ident.couvfse(indicefse).soumisparcours Or prestataireModuleComplementaire) And (Strfse.saisiefse(indfse1).couvertureligne.ald = Strfse.facfse.ident.couvfse(indicefse).ald) And (Strfse.saisiefse(indfse1).couvertureligne.situation = Strfse.facfse.ident.couvfse(indicefse).situation) Then

                                    If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then

                                        ret = mise_en_forme_ligne_fse_CCAM(False)
                                        If ret < 0 Then mise_en_forme_fse = ret : Exit Function

                                    Else

                                        ret = mise_en_forme_ligne_fse_NGAP(False)
                                        If ret < 0 Then mise_en_forme_fse = ret : Exit Function

                                    End If

                                    ' The IDIK builder runs after every CCAM or NGAP line, and its
                                    ' own failure aborts as well.
                                    ret = mise_en_forme_ligne_fse_IDIK(False)

                                    If ret < 0 Then mise_en_forme_fse = ret : Exit Function

                                End If

                            End If

                            indfse2 = indfse2 + 1

                        Loop While indfse2 <= 201

                        ' Rounds nb17101720 up to whole groups of five. For example, 7 gives
                        ' Int(11/5) = 2, 5 gives Int(9/5) = 1, and 0 gives 0.
                        nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)

                    End If

                End If

                indfse1 = indfse1 + 1

            Loop While indfse1 <= 201


            ' Up to two SMG lines are appended after all acts: the R line when SMGSDR is set with
            ' a non-empty act, then the NR line under the same condition.
            If Strfse.facfse.ident.SMGfse = "O" Then

                If Strfse.facfse.ident.SMGSDR And Strfse.facfse.prestSMGR.presta_Renamed <> "" Then

                    ret = mise_en_forme_ligne_fse_SMG(False, Strfse.facfse.ident.SMGDATR, Strfse.facfse.prestSMGR)
                    If ret < 0 Then mise_en_forme_fse = ret : Exit Function

                End If

                If Strfse.facfse.ident.SMGSDNR And Strfse.facfse.prestSMGNR.presta_Renamed <> "" Then

                    ret = mise_en_forme_ligne_fse_SMG(False, Strfse.facfse.ident.SMGDATNR, Strfse.facfse.prestSMGNR)
                    If ret < 0 Then mise_en_forme_fse = ret : Exit Function

                End If

            End If

            ' Passes the invoice's complementary total to mef_1910 through the shared variable
            ' montanttf1910.
            montanttf1910 = Strfse.totalcompfac

            ret = mef_1910()

            If ret < 0 Then Return ret


            ' Stops when the five group counters sum to more than 500, for example 300 + 201.
            If nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100 > 500 Then

                Log(" Trop de données dans la FSE")

                MsgBox(" Trop de données dans la FSE")

                mise_en_forme_fse = -1
                Exit Function

            End If


            ' Opens the input zone and sends blocks 0 to indfsessv in order.
            vbcartecps.ret = Fisisv32.FISISV_SRT_CommencerZoneEntree

            For i = 0 To indfsessv

                If Strfse.fsessv(i).FieldsCount = 16 Then
                    vbcartecps.ret = Fisisv32.FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(Strfse.fsessv(i)), Len(SSVBloc2Buffer(Strfse.fsessv(i))))
                Else
                    vbcartecps.ret = Fisisv32.FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(Strfse.fsessv(i)), Len(SSVBloc2Buffer(Strfse.fsessv(i))))
                End If

            Next i

            ' Closes the zone with a one-field 3500 block carrying CaisseExecutant padded to three
            ' digits, so 5 becomes "005". A full check follows, and any non-zero return aborts.
            stru.Fields = New String() {""}

            stru.FieldsCount = 1
            stru.Type = 3500
            stru.Fields(0) = VB6.Format(CaisseExecutant, "000")
            vbcartecps.ret = Fisisv32.FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(stru), Len(SSVBloc2Buffer(stru)))

            vbcartecps.ret = Fisisv32.FISISV_SRT_ControleComplet

            If vbcartecps.ret <> 0 Then
                Log("Erreur controle complet FSE CCAM " & VB6.Format(vbcartecps.ret, "#######0"))

                MsgBox("Erreur controle complet FSE CCAM " & VB6.Format(vbcartecps.ret, "#######0"))

                mise_en_forme_fse = -1
                Exit Function
            End If


            ' For SMG FSEs the zone is opened again and refilled with the same blocks and the same
            ' 3500 block. No second complete check is run.
            If Strfse.facfse.ident.SMGfse = "O" Then

                vbcartecps.ret = Fisisv32.FISISV_SRT_CommencerZoneEntree

                For i = 0 To indfsessv

                    vbcartecps.ret = Fisisv32.FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(Strfse.fsessv(i)), Len(SSVBloc2Buffer(Strfse.fsessv(i))))

                Next i

                stru.Fields = New String() {""}
                stru.FieldsCount = 1
                stru.Type = 3500
                stru.Fields(0) = VB6.Format(CaisseExecutant, "000")
                vbcartecps.ret = Fisisv32.FISISV_SRT_CompleterZoneEntree(SSVBloc2Buffer(stru), Len(SSVBloc2Buffer(stru)))

            End If


            ' Appends a terminating block of type 0 with no fields before the list is saved.
            indfsessv = ajouteindfsessv(indfsessv)

            ReDim Strfse.fsessv(indfsessv).Fields(0)

            Strfse.fsessv(indfsessv).FieldsCount = 0
            Strfse.fsessv(indfsessv).Type = 0


            ' Saves the whole fsessv array under the FSE number. On failure it restores the
            ' default cursor, logs the error and returns -1.
            If Not Stocker(bdd, "stockage", Strfse.facfse.ident.nofse(indicefse), Strfse.fsessv) Then

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                Log("Erreur stockage")
                MsgBox("Erreur stockage")
                ret = -1
                mise_en_forme_fse = ret : Exit Function
            End If

        Next indicefse

        mise_en_forme_fse = 1
        On Error GoTo 0

        Exit Function


' Reached through On Error. It reports a possible excess of acts and removes anything already
' stored for the FSE being built.
erreurmef:

        Dim messageErrFse As String
        messageErrFse = "Erreur lors de la mise en forme de la feuille de soins." & vbLf & vbCr & "Le nombre d'actes est peut-être trop important !"
        Log(messageErrFse)
        MsgBox(messageErrFse)

        retstockage = SupprimerStockage(bdd, "stockage", Strfse.facfse.ident.nofse(indicefse))

        mise_en_forme_fse = -1

    End Function



    ''' <summary>
    ''' Appends block 1110 with six fields. The FSE number is padded to nine digits (42 becomes
    ''' "000000042"), followed by the operation nature and the FSE date as yyyymmdd followed by
    ''' "0000".
    ''' </summary>
    Public Function mef_1110() As Object

        indfsessv = ajouteindfsessv(indfsessv)

        ReDim Strfse.fsessv(indfsessv).Fields(5)

        Strfse.fsessv(indfsessv).FieldsCount = 6
        Strfse.fsessv(indfsessv).Type = 1110

        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(Strfse.facfse.ident.nofse(indicefse), "000000000")
        Strfse.fsessv(indfsessv).Fields(1) = Strfse.facfse.ident.natop
        Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(Strfse.facfse.ident.datfse, "yyyymmdd0000")
        ' Keeps only the first character of situcps field 0. Asc raises an error on an empty
        ' string.
        Strfse.fsessv(indfsessv).Fields(3) = Chr(Asc(situcps(situec).Fields(0)))
        Strfse.fsessv(indfsessv).Fields(4) = ""
        Strfse.fsessv(indfsessv).Fields(5) = ""

        mef_1110 = CShort(1)

    End Function

    ''' <summary>
    ''' Appends block 1120 from the current CPS situation. The first four fields hold either the
    ''' replaced practitioner's identity or the card holder's own identity.
    ''' </summary>
    Public Function mef_1120() As Object

        indfsessv = ajouteindfsessv(indfsessv)

        ReDim Strfse.fsessv(indfsessv).Fields(14)

        Strfse.fsessv(indfsessv).FieldsCount = 14
        Strfse.fsessv(indfsessv).Type = 1120

        ' moderemplacement 1 takes the identity from the replacement globals. Any other value uses
        ' situcps fields 8 and 9 and the names in bloc1cps, uppercased by ucasejc.
        Select Case moderemplacement

            Case 1

                Strfse.fsessv(indfsessv).Fields(0) = identremplace
                Strfse.fsessv(indfsessv).Fields(1) = cleidentremplace
                Strfse.fsessv(indfsessv).Fields(2) = nomremplace
                Strfse.fsessv(indfsessv).Fields(3) = prenomremplace

            Case Else

                Strfse.fsessv(indfsessv).Fields(0) = situcps(situec).Fields(8)
                Strfse.fsessv(indfsessv).Fields(1) = situcps(situec).Fields(9)
                Strfse.fsessv(indfsessv).Fields(2) = ucasejc(bloc1cps.Fields(5))
                Strfse.fsessv(indfsessv).Fields(3) = ucasejc(bloc1cps.Fields(6))

        End Select

        Strfse.fsessv(indfsessv).Fields(4) = situcps(situec).Fields(12)
        ' Situation field 13 is padded to two digits, so 3 becomes "03".
        Strfse.fsessv(indfsessv).Fields(5) = VB6.Format(situcps(situec).Fields(13), "00")
        Strfse.fsessv(indfsessv).Fields(6) = situcps(situec).Fields(14)
        Strfse.fsessv(indfsessv).Fields(7) = situcps(situec).Fields(15)
        Strfse.fsessv(indfsessv).Fields(8) = situcps(situec).Fields(16)
        Strfse.fsessv(indfsessv).Fields(9) = situcps(situec).Fields(17)
        Strfse.fsessv(indfsessv).Fields(10) = situcps(situec).Fields(18)

        ' "01" or "1" in situcps field 1 gives "S"; any other value gives "L".
        If situcps(situec).Fields(1) = "01" Or situcps(situec).Fields(1) = "1" Then
            Strfse.fsessv(indfsessv).Fields(11) = "S"
        Else
            Strfse.fsessv(indfsessv).Fields(11) = "L"
        End If

        ' Only when bloc1cps field 1 is "6" or "8" are fields 12 and 13 filled, from the first 10
        ' characters of bloc1cps field 2 and the first character of field 3. Otherwise both are
        ' empty.
        If bloc1cps.Fields(1) = "6" Or bloc1cps.Fields(1) = "8" Then
            Strfse.fsessv(indfsessv).Fields(12) = Left(bloc1cps.Fields(2), 10)
            Strfse.fsessv(indfsessv).Fields(13) = Mid(bloc1cps.Fields(3), 1, 1)
        Else
            Strfse.fsessv(indfsessv).Fields(12) = ""
            Strfse.fsessv(indfsessv).Fields(13) = ""
        End If

        mef_1120 = CShort(1)

    End Function

    ''' <summary>
    ''' Appends block 1130 identifying the insured person from VITALE.assure and the beneficiary
    ''' selected by benec.
    ''' </summary>
    Public Function mef_1130() As Object

        indfsessv = ajouteindfsessv(indfsessv)

        ReDim Strfse.fsessv(indfsessv).Fields(8)

        Strfse.fsessv(indfsessv).FieldsCount = 9
        Strfse.fsessv(indfsessv).Type = 1130

        Strfse.fsessv(indfsessv).Fields(0) = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
        Strfse.fsessv(indfsessv).Fields(1) = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        ' Val then "00" turns "7" into "07". A non-numeric key becomes "00".
        Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CLE_MATRICULE)), "00")
        Strfse.fsessv(indfsessv).Fields(3) = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
        Strfse.fsessv(indfsessv).Fields(4) = VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
        Strfse.fsessv(indfsessv).Fields(5) = VITALE.benef(benec).Fields(VITALE_QUALITE)

        ' ALD and situation are sent when mdfse(0) is checked without mdfse(4), or when avecAdr is
        ' set. Failing that, they are sent when fsessvitale, mdfse(4) or signature140(2) is
        ' checked. In all other cases both fields are left empty.
        If (Formsoin.mdfse(0).Checked And Not Formsoin.mdfse(4).Checked) Or Strfse.facfse.ident.avecAdr Then

            Strfse.fsessv(indfsessv).Fields(6) = Strfse.facfse.ident.couvfse(indicefse).ald
            ' Situation is padded to four digits, so 10 becomes "0010".
            Strfse.fsessv(indfsessv).Fields(7) = VB6.Format(Strfse.facfse.ident.couvfse(indicefse).situation, "0000")

        Else

            If Formsoin.fsessvitale.CheckState = System.Windows.Forms.CheckState.Checked Or Formsoin.mdfse(4).Checked Or Formsoin.signature140(2).Checked Then

                Strfse.fsessv(indfsessv).Fields(6) = Strfse.facfse.ident.couvfse(indicefse).ald
                Strfse.fsessv(indfsessv).Fields(7) = VB6.Format(Strfse.facfse.ident.couvfse(indicefse).situation, "0000")

            Else

                Strfse.fsessv(indfsessv).Fields(6) = ""
                Strfse.fsessv(indfsessv).Fields(7) = ""

            End If

        End If

        ' Only the value "O" is passed on; anything else becomes empty.
        If Strfse.facfse.ident.carnetm = "O" Then
            Strfse.fsessv(indfsessv).Fields(8) = Strfse.facfse.ident.carnetm
        Else
            Strfse.fsessv(indfsessv).Fields(8) = ""
        End If

        mef_1130 = CShort(1)

    End Function

    ''' <summary>
    ''' Block 1140 is appended only when situcps fields 5 and 7 are both non-empty. Field 4 is
    ''' copied without being tested. The function returns 1 either way.
    ''' </summary>
    Public Function mef_1140() As Object

        If situcps(situec).Fields(5) <> "" And situcps(situec).Fields(7) <> "" Then

            indfsessv = ajouteindfsessv(indfsessv)

            ReDim Strfse.fsessv(indfsessv).Fields(2)

            Strfse.fsessv(indfsessv).FieldsCount = 3
            Strfse.fsessv(indfsessv).Type = 1140

            Strfse.fsessv(indfsessv).Fields(0) = situcps(situec).Fields(4)
            Strfse.fsessv(indfsessv).Fields(1) = situcps(situec).Fields(5)
            Strfse.fsessv(indfsessv).Fields(2) = ucasejc(situcps(situec).Fields(7))

        End If

        mef_1140 = CShort(1)

    End Function

    ''' <summary>
    ''' Block 1150 is appended only when situcps field 10 is non-empty. It repeats the card holder's
    ''' identity and names, used in the non-replacement branch of mef_1120, with a constant "2" last
    ''' field. The function returns 1 either way.
    ''' </summary>
    Public Function mef_1150() As Object

        If situcps(situec).Fields(10) <> "" Then

            indfsessv = ajouteindfsessv(indfsessv)

            ReDim Strfse.fsessv(indfsessv).Fields(4)

            Strfse.fsessv(indfsessv).FieldsCount = 5
            Strfse.fsessv(indfsessv).Type = 1150

            Strfse.fsessv(indfsessv).Fields(0) = situcps(situec).Fields(8)
            Strfse.fsessv(indfsessv).Fields(1) = situcps(situec).Fields(9)
            Strfse.fsessv(indfsessv).Fields(2) = ucasejc(bloc1cps.Fields(5))
            Strfse.fsessv(indfsessv).Fields(3) = ucasejc(bloc1cps.Fields(6))
            Strfse.fsessv(indfsessv).Fields(4) = "2"

        End If

        mef_1150 = CShort(1)
    End Function



End Module
