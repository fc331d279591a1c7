' Builds the opening records of an electronic care sheet (FSE) and the records of each CCAM act
' line, and saves a summary row of the sheet. creation_stockage_fse gathers invoice identity from
' Strfse.facfse.ident, beneficiary and insured data from the VITALE card and practitioner data
' from situcps(situec), then derives classification codes and saves the row through CreerStockage.
' mise_en_forme_debut_fse and mise_en_forme_ligne_fse_CCAM call mef_ routines in a fixed order,
' stop at the first negative return and return 1 when every step passes. They share module-level
' indexes (benec, situec, indicefse, indfse1, indfse2) and running totals (montantf1910,
' montantr1910, montanta1910, montantc1910, noprest), so callers must set them before each call.
Partial Public Module ssvfse


#Region "Déclaration de champs static venant du source périmé ssvcfse.vb"

    '(v5.30)

#End Region


    ''' <summary>
    ''' Fills Stockage.sto_fse for the current sheet and writes it to the "stockage" table. The
    ''' beneficiary comes from VITALE.benef(benec), the practitioner situation from situcps(situec)
    ''' and the sheet slot from indicefse, so those indexes must already be set.
    ''' </summary>
    Public Sub creation_stockage_fse()
        Stockage.sto_fse.datfse = Strfse.facfse.ident.datfse
        Stockage.sto_fse.nopatient = identpatient
        Stockage.sto_fse.nompatient = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
        Stockage.sto_fse.prenompatient = VITALE.benef(benec).Fields(VITALE_PRENOM)
        Stockage.sto_fse.nosecu = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        Stockage.sto_fse.aldfse = Strfse.facfse.ident.aldfse  '(20/04/2012)
        Stockage.sto_fse.accfse = Strfse.facfse.ident.accfse  '(20/04/2012)
        Stockage.sto_fse.tpamo = Strfse.facfse.ident.tpamo    '(16/02/2010)
        Stockage.sto_fse.tpcomp = Strfse.facfse.ident.tpcomp  '(03/04/2010)
        Stockage.sto_fse.lieuexec = Strfse.facfse.ident.lieuexecfse  '(16/02/2010)
        Stockage.sto_fse.carnetm = Strfse.facfse.ident.carnetm ' (16/02/2010)
        Stockage.sto_fse.atnbjours = Strfse.facfse.ident.atnbjours '(30/04/2015)
        Stockage.sto_fse.atdatefin = Strfse.facfse.ident.atdatefin '(30/04/2015)
        Stockage.sto_fse.datpres = Strfse.facfse.ident.datpres  '(21/01/2013)
        Stockage.sto_fse.idprescripteur = Strfse.facfse.ident.idprescripteur  '(21/01/2013)
        Stockage.sto_fse.idOrdonnancier = Strfse.facfse.ident.idOrdonnancier '(10/01/2018)
        Stockage.sto_fse.numOrdonnancier = Strfse.facfse.ident.numOrdonnancier  '(10/01/2018)
        Stockage.sto_fse.idprescription = Strfse.facfse.ident.idprescription  '(08/04/2014)

        '(v5.30)
        Stockage.sto_fse.nofseann = 0
        Stockage.sto_fse.datefseann = DateTime.FromOADate(0)

        Stockage.sto_fse.nomprescrip = Strfse.facfse.ident.nomprescrip  '(22/09/2011)  '(25/01/2013)
        '(09/09/2019)
        Stockage.sto_fse.codepraticien = structures_publiques_cps.identtableprat
        Stockage.sto_fse.fsesignee = 0

        ' The first flag that is true decides typefs. If both mode_desynchro and mode_securisee
        ' are set, the result is "D". "I" is used only when none of the five flags is set.
        If Strfse.facfse.ident.mode_desynchro Then

            Stockage.sto_fse.typefs = "D"

        ElseIf Strfse.facfse.ident.mode_securisee Then

            Stockage.sto_fse.typefs = "E"

        ElseIf Strfse.facfse.ident.mode_sansVitale Then

            Stockage.sto_fse.typefs = "S"

        ElseIf Strfse.facfse.ident.fseTLA Then

            Stockage.sto_fse.typefs = "T"

        ElseIf Strfse.facfse.ident.mode_degrade Then

            Stockage.sto_fse.typefs = "G"

        Else

            Stockage.sto_fse.typefs = "I"

        End If

        Stockage.sto_fse.identps = situcps(situec).Fields(8)
        ' Val turns the key field into a number, and a non-numeric key gives 0.
        Stockage.sto_fse.cleidentps = Val(situcps(situec).Fields(9))
        Stockage.sto_fse.nomprat = bloc1cps.Fields(5)
        ' Stores the character code of the first character of situation field 0, not its digit
        ' value.
        Stockage.sto_fse.nositu = Asc(situcps(situec).Fields(0))
        ' The issuer number is the practitioner identifier joined to its key. In replacement mode
        ' below it is overwritten with the replaced practitioner's identifier.
        Stockage.sto_fse.noemetteur = situcps(situec).Fields(8) & situcps(situec).Fields(9)
        Stockage.sto_fse.raisonsoc = situcps(situec).Fields(7)
        Stockage.sto_fse.centreinfo = VITALE.centreinfo ' (22/02/2013)

        ' In replacement mode the table practitioner is recorded as the replacement, and the
        ' issuer becomes the trimmed replaced identifier plus its key.
        If structures_publiques_cps.moderemplacement = 1 Then '(03/12/2018)
            Stockage.sto_fse.idremplacant = structures_publiques_cps.identtableprat
            Stockage.sto_fse.noemetteur = Trim(identremplace) & cleidentremplace

        End If

        Stockage.sto_fse.type_ident_structure = situcps(situec).Fields(4)
        Stockage.sto_fse.ident_structure = situcps(situec).Fields(5)
        Stockage.sto_fse.cle_ident_structure = situcps(situec).Fields(6)

        ' Reads the integer key transfertversoct from section options of the INI file tcecini,
        ' with 0 as the default. When it is 1, every branch gives type "1". Otherwise a DRE
        ' without FSE gives "2", a sheet with DRE gives "3" and the rest give "1".
        If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then '(12/12/2019) numerotation des factures
            If Strfse.facfse.ident.en_dreSsFse Then
                Stockage.sto_fse.type_facture = "1"
            ElseIf Strfse.facfse.ident.avec_DRE = True Then
                Stockage.sto_fse.type_facture = "1"
            Else
                Stockage.sto_fse.type_facture = "1"
            End If
        Else
            If Strfse.facfse.ident.en_dreSsFse Then
                Stockage.sto_fse.type_facture = "2"
            ElseIf Strfse.facfse.ident.avec_DRE = True Then
                Stockage.sto_fse.type_facture = "3"
            Else
                Stockage.sto_fse.type_facture = "1"
            End If
        End If

        ' Régime "01" with caisse "999" and centre "9999" gives flow "D". Otherwise caisse "349"
        ' or centre "0349" gives "T", and everything else gives "R".
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999" Then
            Stockage.sto_fse.type_de_flux = "D"
        Else
            If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Or VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then '(07/01/2020)
                Stockage.sto_fse.type_de_flux = "T"
            Else
                Stockage.sto_fse.type_de_flux = "R"
            End If
        End If

        ' Turns the insured's régime code into a sort key through codetribordereau, for example
        ' "02" becomes "G02".
        Stockage.sto_fse.TRIBORDEREAU = codetribordereau(VITALE.assure.Fields(VITALE_CODE_REGIME)) '(13/04/2010)
        ' Reads the card birth date as YYYYMMDD by character position and rewrites it as
        ' DD/MM/YYYY. For example, "19850312" becomes "12/03/1985".
        Stockage.sto_fse.NAISSBENEF = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)  '(02/03/2010)

        ' The value returned by CreerStockage is kept in nofse(indicefse), so the in-memory
        ' invoice holds the number given to the saved row.
        Strfse.facfse.ident.nofse(indicefse) = CreerStockage(bdd, "stockage", Stockage.sto_fse)  '(05/02/2009)

    End Sub


    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    Function codetribordereau(ByRef regime) As String
        ' Prefixes the régime code with a letter: "01" gives "A01", "03" gives "I03", "95" gives
        ' "W95" and "10" gives "Z10". The "91" To "99" case compares strings, not numbers.
        Select Case regime
            Case "01"
                codetribordereau = "A" & regime
            Case "02"
                codetribordereau = "G" & regime
            Case "03"
                codetribordereau = "I" & regime
            Case "91" To "99"  '(10/11/2011)
                codetribordereau = "W" & regime '(20/03/2014)
            Case Else  '(20/03/2014)
                codetribordereau = "Z" & regime '(20/03/2014)
        End Select
    End Function

    ''' <summary>
    ''' Formats the opening groups of the sheet. poursts is True when the sheet is prepared for the
    ''' STS computation, which changes the parcours condition and skips group 1450. Returns 1 on
    ''' success, or the first negative code from a step.
    ''' </summary>
    Public Function mise_en_forme_debut_fse(ByRef poursts As Boolean) As Short

        Dim err As Short

        Dim i As Short

        ' Computed before the steps because later conditions for groups 1321, 1330 and 1450 depend
        ' on it.
        fseEnrichie = utiliserFseEnrichie()

        err = mef_1110()
        If err < 0 Then GoTo erreur_mef

        i = Asc(fsessv(0).Fields(3))

        err = mef_1120()
        If err < 0 Then GoTo erreur_mef

        err = mef_1130()
        If err < 0 Then GoTo erreur_mef

        ' Group 1140 is written only when situation field 5 is filled, and groups 1150 and 1151
        ' only when field 10 is filled.
        If Not situcps(situec).Fields(5) = "" Then
            err = mef_1140()
            If err < 0 Then GoTo erreur_mef
        End If

        '(01/07/2013)
        If Not situcps(situec).Fields(10) = "" Then
            err = mef_1150()
            If err < 0 Then GoTo erreur_mef

            err = mef_1151()
            If err < 0 Then GoTo erreur_mef
        End If

        ' Group 1160 needs a card that is present, a certified-NIR field index other than zero,
        ' reading type 2, and a non-empty certified NIR for the beneficiary.
        If VITALE_PRESENTE And VITALE_NIR_CERTIFIE <> 0 And VITALE_TYPE_LECTURE = 2 Then
            If Not VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) = "" Then
                err = mef_1160()
                If err < 0 Then GoTo erreur_mef
            End If
        End If

        '(08/01/2014)
        If psconcerneparcours AndAlso (poursts Or (dernieremiseenforme And Strfse.facfse.ident.couvfse(indicefse).soumisparcours)) _
                                   AndAlso (Trim(Strfse.facfse.ident.IPS) <> "" Or Trim(Strfse.facfse.ident.topMT) <> "" Or Strfse.facfse.ident.parcours_de_soins = Strfse.ParcoursDeSoin.choixurgence) Then

            err = mef_1180()
            If err < 0 Then GoTo erreur_mef

        End If
        ' For types "A" and "H", or specialty "21", the prescription group depends on the
        ' practitioner's status: 1214, 1213 or 1211. It is written only when datpres is a valid
        ' date.
        If (TYPPS = "A" Or TYPPS = "H" Or situcps(situec).Fields(13) = "21") Then
            If Strfse.facfse.ident.benevole Then
                If IsDate(Strfse.facfse.ident.datpres) Then
                    err = mef_1214()
                    If err < 0 Then GoTo erreur_mef
                End If
            Else
                If Strfse.facfse.ident.salarie Then
                    If IsDate(Strfse.facfse.ident.datpres) Then
                        ' If datpres is not a date, err keeps the last non-negative value, so the
                        ' check after End If does not stop the run.
                        err = mef_1213()
                    End If
                Else

                    If IsDate(Strfse.facfse.ident.datpres) Then
                        err = mef_1211()
                    End If

                End If
                If err < 0 Then GoTo erreur_mef
            End If
        End If

        ' For type "R" outside specialty "21", specialties "18", "19" and "36" and series acts use
        ' group 1212. Other cases use group 1211, but only with a valid prescription date.
        If TYPPS = "R" And Not situcps(situec).Fields(13) = "21" Then

            '(02/06/2014)
            If situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" _
                                Or (Strfse.facfse.ident.actes_en_serie And TYPPS = "R" And Not situcps(situec).Fields(13) = "21") Then '(02/06/2014)
                err = mef_1212()
                If err < 0 Then GoTo erreur_mef
            Else
                If Not Strfse.facfse.ident.datpres = "" Then
                    If IsDate(Strfse.facfse.ident.datpres) Then

                        If Not Strfse.facfse.ident.idprescripteur = "" Then  '(23/05/2011)
                            err = mef_1211()
                        Else
                            ' With no prescriber, the practitioner's own identifier and key are
                            ' written into idprescripteur. This changes the shared invoice, so
                            ' later readers such as creation_stockage_fse see the filled value.
                            Strfse.facfse.ident.idprescripteur = situcps(situec).Fields(8) & situcps(situec).Fields(9) '(05/02/2012) 
                            err = mef_1211()
                        End If
                        If err < 0 Then GoTo erreur_mef

                    End If
                End If
            End If
        End If

        If TYPPS = "R" Then
            err = mef_1220()
            If err < 0 Then GoTo erreur_mef

        End If


        err = mef_1230()
        If err < 0 Then GoTo erreur_mef

        err = mef_1310()
        If err < 0 Then GoTo erreur_mef

        ' When gestiontopm is set and there is a complementary or DRE, a top_m_b sheet gets group
        ' 1322. Otherwise it gets group 1321, then group 1330 unless one of the listed CMU,
        ' coordinated, referring-doctor or AME-contract cases applies. The check at the end covers
        ' whichever of these ran last.
        If gestiontopm Then
            If Strfse.facfse.ident.tpcomp = "O" Or Strfse.facfse.ident.avec_DRE = True _
                                 Or Strfse.facfse.ident.en_dreSsFse = True Then

                If Strfse.facfse.ident.top_m_b Then
                    err = mef_1322()
                Else
                    err = mef_1321()
                    If err < 0 Then GoTo erreur_mef

                    If Not (Strfse.facfse.ident.topcmu And Strfse.facfse.ident.cc.modegestion = 1 Or Strfse.facfse.ident.tpcoordonne Or (Strfse.facfse.ident.patientmedecinreferent And Strfse.facfse.ident.cc.modegestion = 1) Or (interface_entree_vitale.nocontratcomp(benec, date_de_reference_AMC, Strfse.facfse.ident.en_AME) = NO_CONTRAT_AME And Strfse.facfse.ident.cc.modegestion = 1)) Then
                        err = mef_1330()
                    End If
                End If
                If err < 0 Then GoTo erreur_mef

            End If
        Else
            'et avec DRE (01/09/2011)
            If Strfse.facfse.ident.tpcomp = "O" Or Strfse.facfse.ident.avec_DRE = True Or Strfse.facfse.ident.en_dreSsFse = True Or fseEnrichie _
                                 Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then

                err = mef_1321()
                If err < 0 Then GoTo erreur_mef

                '(09/09/2019)
                err = mef_1330()
                If err < 0 Then GoTo erreur_mef
            End If
        End If
        err = mef_1410()
        If err < 0 Then GoTo erreur_mef

        ' mod 8.60.10  8862
        If Strfse.facfse.ident.avecAdr Or Not Strfse.facfse.ident.fsevalid = "O" Or Strfse.facfse.ident.SMGfse = "O" Then

            err = mef_1420()
            If err < 0 Then GoTo erreur_mef

        End If

        If Not Strfse.facfse.ident.mode_degrade Then
            ' Forced AMO/AMC invoicing is written only outside degraded mode, and only when at
            ' least one forcing exists.
            If Strfse.facfse.ident.nbforcageFACAMO > 0 Or Strfse.facfse.ident.nbforcageFACAMC > 0 Then '(09/10/2014)
                err = mef_1440()
                If err < 0 Then GoTo erreur_mef
            End If
        End If

        '(30/07/2014) lot stockage d'une fse , on n'a pas les infos necessaires : code posant , refbeneficiaire, MdP
        If Not poursts Then '(16/01/2014) transco  '(20/03/2014)
            ' Group 1450 needs STS in use. It is skipped when poursts is True.
            If Strfse.facfse.ident.tpcomp = "O" Or Strfse.facfse.ident.en_dreSsFse = True Or Strfse.facfse.ident.avec_DRE = True Or fseEnrichie Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then '(03/02/2015)
                If structures_publiques_sts.utilisationSTS Then ' (30/08/2016)
                    err = mef_1450()
                    If err < 0 Then GoTo erreur_mef
                End If
            End If
        End If

        err = mef_1511()
        If err < 0 Then GoTo erreur_mef


        err = mef_1512()
        If err < 0 Then GoTo erreur_mef

        ' MOD 8.60.10 Suite evolution 5610 et 5748
        err = mef_1513()
        If err < 0 Then GoTo erreur_mef

        err = mef_1515()
        If err < 0 Then GoTo erreur_mef

        ' Reached only when no step returned a negative value. The label below is shared by every
        ' early exit.
        err = 1

erreur_mef:
        mise_en_forme_debut_fse = err

    End Function

    ''' <summary>
    ''' Formats one CCAM act line, chosen by indfse1 (the entry) and indfse2 (its act). It updates
    ''' the sheet totals, then writes the line groups and the lines of any automatic sub-services.
    ''' modeCalculSTS is passed on to group 3710.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_CCAM(ByRef modeCalculSTS As Boolean) As Short
        '(26/11/2010)

        Dim err As Short
        Dim j As Short


        ' The invoiced total adds the SMG amount when the act is flagged rsmg, and otherwise adds
        ' the paid amount.
        If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rsmg Then
            montantf1910 += arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).SMGRMT)
        Else
            montantf1910 += arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye) '(04/09/2012) '(14/05/2014)
        End If

        montantr1910 += arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembamo)
        ' The remaining amount is always recomputed from both running totals. For example, if
        ' 30.00 is invoiced and 21.00 reimbursed, it is 9.00.
        montanta1910 = montantf1910 - montantr1910
        ' The complementary total grows only when there is a complementary or a DRE.
        If Strfse.facfse.ident.tpcomp = "O" Or Strfse.facfse.ident.avec_DRE = True Or Strfse.facfse.ident.en_dreSsFse = True Then '(28/07/2010)
            montantc1910 += arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembcomp) '(28/07/2010)   '(04/09/2013) ajout dernier test
        End If

        ' noprest numbers the formatted lines, and corr_prest maps each number back to its (entry,
        ' act) pair.
        noprest += 1
        corr_prest(1, noprest) = indfse1
        corr_prest(2, noprest) = indfse2

        Dim i As Short

        forfaitat = 0

        ' Sums the invoiced amounts of the automatic sub-services from index 1, so element 0 is
        ' never counted. It is then rounded up to the cent: 12.341 becomes 12.35.
        If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto IsNot Nothing Then

            If UBound(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto) > 0 Then
                For i = 1 To UBound(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto)
                    forfaitat = forfaitat + Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).montantfacture
                Next
            End If

        End If

        forfaitat = Math.Ceiling(forfaitat * 100) / 100.0  '(08/10/2015)

        err = mef_1610CCAM()
        If err < 0 Then GoTo erreur_mef


        ' Group 1820 is skipped when matfse or acctfse is "O".
        If Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then

            err = mef_1820CCAM()
            If err < 0 Then GoTo erreur_mef

        End If

        If Not Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).ep) = "" Then
            err = mef_1840()
            If err < 0 Then GoTo erreur_mef
        End If


        ' The performing practitioner group is written for types "R" and "B" when that
        ' practitioner's identifier is filled.
        If TYPPS = "R" Or TYPPS = "B" Then
            If Not Trim(Strfse.saisiefse(indfse1).executantligne.numident) = "" Then
                err = mef_1870()
                If err < 0 Then GoTo erreur_mef
            End If
        End If

        If Not Trim(Strfse.saisiefse(indfse1).lieuexercice) = "" Then

            err = mef_1880()
            If err < 0 Then GoTo erreur_mef
        End If

        If Not Trim(Strfse.saisiefse(indfse1).identreseau) = "" Then

            err = mef_1890()
            If err < 0 Then GoTo erreur_mef
        End If


        err = mef_2000()
        If err < 0 Then GoTo erreur_mef
        '(23/08/2011)
        If Not (Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0 And Strfse.facfse.ident.tpAmc_b = True And Strfse.facfse.ident.cc.referencejustif = "") Then

            err = mef_2010()
            If err < 0 Then GoTo erreur_mef

        End If

        err = mef_2020(indfse1, indfse2)
        If err < 0 Then GoTo erreur_mef


        If Strfse.saisiefse(indfse1).preventioncommune Then

            err = mef_2030()
            If err < 0 Then GoTo erreur_mef

        End If

        err = mef_2100()
        If err < 0 Then GoTo erreur_mef
        '(26/01/2011)
        err = mef_2200()
        If err < 0 Then GoTo erreur_mef

        err = mef_3710(modeCalculSTS, indfse1, indfse2)
        If err < 0 Then GoTo erreur_mef

        err = mef_3470()
        If err < 0 Then GoTo erreur_mef

        ' One group 3530 is written for each non-empty CCAM forcing, from 1 to nbforcageCCAM. With
        ' a count of 0 nothing is written.
        For j = 1 To Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).nbforcageCCAM      '(25/09/2009)

            If Not Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(j) = "" Then

                err = mef_3530(j)
                If err < 0 Then GoTo erreur_mef
            End If
        Next

        ' Each sub-service from index 1 is formatted as its own line. Its base is added to the
        ' reimbursed total and the remaining amount is recomputed, while the invoiced total is
        ' left unchanged. Group 1820 is written unless matfse, acctfse or SMGfse is "O", then
        ' group 2020 with that base.
        If Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto IsNot Nothing Then

            If UBound(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto) > 0 Then
                For i = 1 To UBound(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto)

                    err = mise_en_forme_ligne_fse_PrestaAuto(getNomPrestaAuto(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).typepresta), indfse1, indfse2, i)
                    If err < 0 Then GoTo erreur_mef
                    montantr1910 += arrondi1(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                    montanta1910 = montantf1910 - montantr1910
                    If Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" And Strfse.facfse.ident.SMGfse <> "O" Then

                        err = mef_1820CCAM()
                        If err < 0 Then GoTo erreur_mef
                    End If
                    err = mef_2020_Direct(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).prestaauto(i).baseremb)
                    If err < 0 Then GoTo erreur_mef

                Next
            End If

        End If

        ' Success code. Any earlier failure jumps to the label below and returns its negative
        ' code.
        err = 1

erreur_mef:
        mise_en_forme_ligne_fse_CCAM = err

    End Function


End Module
