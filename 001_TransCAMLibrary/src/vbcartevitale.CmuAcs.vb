' Works out whether a Vitale card's beneficiary data differs from what is already stored, and
' switches an invoice (facfse) into or out of CMU/ACS complementary cover.
' informationsMiseAJourAdrParRapportAVitale gathers identity, AMO and the mutual in force today
' from the current beneficiary, adds the stored values read back, and hands the whole set to
' informationsMiseAJourAdr. setCMU checks that the CMU contracts exist, gets a choice from the XML
' data or a dialog, then writes contract number, contract type and third-party flags into the
' shared facfse.ident, wcontratcompm and enrmut. For the TOPM variants it first asks
' ACScontratvalideencarte whether the card covers the entry date, and if so defers to
' ACSforceTOPM. Both rely on the module-level benec pointing at the chosen beneficiary.
Partial Module vbcartevitale
    Public Function informationsMiseAJourAdrParRapportAVitale() As Boolean
        Dim parametres As New parametresDifferencesADRStructure
        Dim indexComplementaireVitale As Integer

        parametres.nomDeFamille = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_NOM_PATRO)
        parametres.nomUsuel = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_NOM_USUEL)
        parametres.prenom = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_PRENOM)
        parametres.qualite = Format(VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_QUALITE), "00")

        ' The treating-doctor flag starts True and is cleared when the RUF AMO field is missing,
        ' empty, or begins with "1"; any other first character keeps it True.
        Dim medecinTraitant As Boolean = True
        Dim rufAmo As String = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_RUF_AMO)
        If rufAmo Is Nothing Then
            medecinTraitant = False
        Else
            If rufAmo.Length = 0 Or Left(rufAmo, 1) = "1" Then medecinTraitant = False
        End If
        parametres.ancienMedecinTraitant = medecinTraitant
        parametres.regime = VITALE.assure.Fields(VITALE_CODE_REGIME)
        parametres.caisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        parametres.centre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        parametres.codeGestion = VITALE.assure.Fields(VITALE_CODE_GESTION)
        parametres.situationParticuliere = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_SERVICE_AMO)

        Dim maintenant As Date = Date.Now
        Dim indexAMO As Integer = -1
        Dim nbMutuelles As Integer = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
        ' These extreme dates stand in for an open start or end. They are reset on every pass so
        ' one period's bounds never leak into the next.
        Dim debutDroits As Date = "01/01/1800"
        Dim finDroits As Date = "31/12/3999"
        For i As Integer = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            Dim SSVmut As SSVBloc = VITALE.cbenef(currentAdrBeneficiaire).perdmut(i)
            Dim vmut As SSVBloc = VITALE.cbenef(currentAdrBeneficiaire).mutuelle(i)
            debutDroits = "01/01/1800"
            finDroits = "31/12/3999"
            If SSVmut.Fields(VITALE_MUT_DEBUTDROITS) IsNot Nothing Then
                If SSVmut.Fields(VITALE_MUT_DEBUTDROITS).Length > 0 Then debutDroits = CDate(cvdatejjmmaaaa(SSVmut.Fields(VITALE_MUT_DEBUTDROITS))) Else debutDroits = "01/01/1800"
            End If
            If SSVmut.Fields(VITALE_MUT_FINDROITS) IsNot Nothing Then
                If SSVmut.Fields(VITALE_MUT_FINDROITS).Length > 0 Then finDroits = CDate(cvdatejjmmaaaa(SSVmut.Fields(VITALE_MUT_FINDROITS))) Else finDroits = "31/12/3999"
            End If
            ' Periods are inclusive at both ends. The loop keeps the last period covering today,
            ' not the first. indexAMO stays -1 when no period covers today. A missing start or end
            ' field leaves the period open at that end.
            If Not (DateDiff(DateInterval.Day, maintenant, debutDroits) > 0 Or DateDiff(DateInterval.Day, maintenant, finDroits) < 0) Then
                indexAMO = i
            End If
        Next
        ' Stays empty when no period covers today, so the comparison then works with no previous
        ' mutual identifier.
        Dim identAncienneMut As String = ""
        If indexAMO >= 0 Then identAncienneMut = VITALE.cbenef(currentAdrBeneficiaire).mutuelle(indexAMO).Fields(VITALE_MUT_IDENT)
        parametres.identAncienneMut = identAncienneMut
        Dim ancienIndexAmo As Integer = -1
        Dim ancienAld As String = ""
        Dim ancienneSituation As String = ""
        ' The three locals start at -1, "" and ""; parametres receives those values unless
        ' lireLesAnciennesValeurs replaces them.
        lireLesAnciennesValeurs(ancienIndexAmo, ancienAld, ancienneSituation)
        parametres.ancienAld = ancienAld
        parametres.ancienneSituation = ancienneSituation
        parametres.ancienIndexAmo = ancienIndexAmo

        ' The result is whatever informationsMiseAJourAdr decides from the card values collected
        ' above set against the stored ones.
        Return informationsMiseAJourAdr(parametres)
    End Function

    ''' <summary>
    ''' Puts the invoice into coordinated third-party ACS mode for one contract letter (TC0),
    ''' contract type (TC1) and contract number (TC2), with routing "RO" and management mode 1, then
    ''' checks the number against the conventions table.
    ''' </summary>
    Private Sub ACSforceTOPM(ByVal TC0 As String, ByVal TC1 As String, TC2 As String)
        Dim topAld As Int16
        Dim midrm As String = ""
        Dim idrm As String = ""
        Dim dfmrm As String = ""

        facfse.ident.tpcoordonne = True
        facfse.ident.ACS = True
        facfse.ident.ACScontratTPI = TC0
        facfse.ident.cc.typecontrat = TC1
        facfse.ident.cc.contrat = TC2
        facfse.ident.cc.Routage = "RO"
        facfse.ident.cc.modegestion = 1

        wcontratcompm = TC2
        ' widentct is reset before the lookup so a value left by an earlier search cannot be used;
        ' recherche_OC gets it together with midrm, idrm, dfmrm and topAld.
        widentct = 0
        If Not recherche_OC(benec, saisiefse(0).datesaisie, TC2, VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "RO", midrm, idrm, dfmrm, widentct, topAld) Then
            ' A contract missing from the table only produces a warning. The ACS settings above
            ' stay in place, and topcmu is still cleared below.
            MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & vbCrLf & "Pas de tiers payant sur part AMC possible", MsgBoxStyle.OkCancel)
        End If
        facfse.ident.topcmu = False
    End Sub

    ''' <summary>
    ''' Returns True only when benec is a real beneficiary, the invoice is already flagged ACS with
    ''' the same contract letter, the entry date is a valid date, and that date falls inside a card
    ''' mutual period or a complementary-data validity period. Otherwise it returns False.
    ''' </summary>
    Private Function ACScontratvalideencarte(ByVal typcontrat As String) As Boolean
        ACScontratvalideencarte = False

        If benec < 1 Then
            Exit Function
        End If
        If Not facfse.ident.ACS Then
            Exit Function
        End If

        ' Only a letter already stored on the invoice can match. So in setCMU a first TOPM choice
        ' always goes to its Else branch, which stores the letter, and only a later identical
        ' choice can pass here.
        If facfse.ident.ACScontratTPI <> typcontrat Then
            Exit Function
        End If

        If Not IsDate(saisiefse(0).datesaisie) Then Exit Function

        Dim nbrx As Integer
        Dim idrx As Integer

        nbrx = VITALE.cbenef(benec).nbpermutuelle
        If nbrx > 0 Then
            For idrx = 1 To nbrx
                ' Both bounds are inclusive. For example, an entry date of 15/03 inside a period
                ' from 01/01 to 31/12 returns True at once, and the complementary data is not
                ' examined.
                If CDate(saisiefse(0).datesaisie) >= CDate(cvdatejjmmaaaa(VITALE.cbenef(benec).perdmut(idrx).Fields(VITALE_MUT_DEBUTDROITS))) And CDate(saisiefse(0).datesaisie) <= CDate(cvdatejjmmaaaa(VITALE.cbenef(benec).perdmut(idrx).Fields(VITALE_MUT_FINDROITS))) Then
                    ACScontratvalideencarte = True
                    Exit Function
                End If
            Next
        End If

        Dim ico As Integer

        If VITALE.cbenef(benec).nbdonneescomp > 0 Then
            nbrx = VITALE.cbenef(benec).nbdonneescomp
            For ico = 1 To nbrx
                If CDate(saisiefse(0).datesaisie) >= CDate(cvdatejjmmaaaa(VITALE.cbenef(benec).donneescomp(ico).Fields(VITALE_COMPL_DEBUTVALID))) And CDate(saisiefse(0).datesaisie) <= CDate(cvdatejjmmaaaa(VITALE.cbenef(benec).donneescomp(ico).Fields(VITALE_COMPL_FINVALID))) Then
                    ACScontratvalideencarte = True
                    Exit Function
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Returns True once CMU/ACS has been applied or cleared. It returns False on a missing
    ''' patient, an unknown CMU contract, a cancelled dialog, or a forced TOPM; in the TOPM case
    ''' acsTopM is set True, which tells it apart from the failures.
    ''' </summary>
    Public Function setCMU(ByVal enCMU As Boolean, ByRef acsTopM As Boolean) As Boolean
        Dim noctmutu As String = ""
        Dim norocar As String = ""

        acsTopM = False

        If enCMU Then
            enrmut.nocontrat = ""
            If benec = 0 Then
                MsgBox("CMU/ACS : Choisissez déjà un patient ou bien lisez la carte VITALE")
                Return False
            End If
            sqlstr = "select * from mutuelles4 where numcontrat='" & NO_CONTRAT_CMU & "'"
            Dim rscmu As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            ' EOF and BOF both true means the query returned no rows, so the contract number is
            ' absent from mutuelles4.
            If rscmu.EOF And rscmu.BOF Then
                MsgBox("CMU/ACS : Le numéro de contrat CMU n'est pas connu : " & NO_CONTRAT_CMU)
                rscmu.Close()
                rscmu = Nothing
                Return False
            End If
            rscmu.Close()
            rscmu = Nothing
            sqlstr = "select * from mutuelles4 where numcontrat='" & NO_CONTRAT_CMU_BIS & "'"
            rscmu = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rscmu.EOF And rscmu.BOF Then
                MsgBox("CMU : Le numéro de contrat CMU n'est pas connu : " & NO_CONTRAT_CMU_BIS)
                rscmu.Close()
                rscmu = Nothing
                Return False
            End If
            rscmu.Close()
            rscmu = Nothing

            noctmutu = NO_CONTRAT_CMU
            Dim typechoix As ACStypechoixenum = ACStypechoixenum.ACS_aucun_choix
            ' In XML mode no dialog is shown, so typechoix stays ACS_aucun_choix. If choixACS is
            ' set, no Case below matches and norocar stays "".
            If encoursxml Then
                nocmuautre = facfse.ident.contratCompXML
            Else
                If Not interface_librairie.choixCMU(typechoix) Then
                    contrat_cmu_forcee = ""
                    Return False
                End If
            End If
            If choixACS Then
                Select Case typechoix
                    Case ACStypechoixenum.ACS_A_TOPM
                        ' When the card validates the contract, ACSforceTOPM has already filled
                        ' the invoice. Returning here skips the rest, so enrmut.nocontrat keeps
                        ' the "" set at entry.
                        If ACScontratvalideencarte("A") Then
                            ACSforceTOPM("A", "91", NO_CONTRAT_ACS_A)
                            acsTopM = True
                            Return False
                        Else
                            norocar = NO_CONTRAT_ACS_A
                            facfse.ident.tpcoordonne = True
                            facfse.ident.ACS = True
                            facfse.ident.ACScontratTPI = "A"
                            ' typecontrat is assigned after initSTSfds returns, so whatever that
                            ' call leaves in it is replaced by the ACS type.
                            Call donfds.initSTSfds()
                            facfse.ident.cc.typecontrat = "91"
                        End If
                    Case ACStypechoixenum.ACS_A
                        ' The plain ACS variants carry no contract number and turn coordinated
                        ' third party off. In the TOPM fallbacks, the matching ACS contract number
                        ' is used and the flag is set.
                        norocar = ""
                        facfse.ident.tpcoordonne = False
                        facfse.ident.ACS = True
                        facfse.ident.ACScontratTPI = "A"
                        Call donfds.initSTSfds()
                        facfse.ident.cc.typecontrat = "91"
                    Case ACStypechoixenum.ACS_B_TOPM
                        If ACScontratvalideencarte("B") Then
                            ACSforceTOPM("B", "92", NO_CONTRAT_ACS_B)
                            acsTopM = True
                            Return False
                        Else
                            norocar = NO_CONTRAT_ACS_B
                            facfse.ident.tpcoordonne = True
                            facfse.ident.ACS = True
                            facfse.ident.ACScontratTPI = "B"
                            Call donfds.initSTSfds()
                            facfse.ident.cc.typecontrat = "92"
                        End If
                    Case ACStypechoixenum.ACS_B
                        norocar = ""
                        facfse.ident.tpcoordonne = False
                        facfse.ident.ACS = True
                        facfse.ident.ACScontratTPI = "B"
                        Call donfds.initSTSfds()
                        facfse.ident.cc.typecontrat = "92"
                    Case ACStypechoixenum.ACS_C_TOPM
                        If ACScontratvalideencarte("C") Then
                            ACSforceTOPM("C", "93", NO_CONTRAT_ACS_C)
                            acsTopM = True
                            Return False
                        Else
                            norocar = NO_CONTRAT_ACS_C
                            facfse.ident.tpcoordonne = True
                            facfse.ident.ACS = True
                            facfse.ident.ACScontratTPI = "C"
                            Call donfds.initSTSfds()
                            facfse.ident.cc.typecontrat = "93"
                        End If
                    Case ACStypechoixenum.ACS_C
                        norocar = ""
                        facfse.ident.tpcoordonne = False
                        facfse.ident.ACS = True
                        facfse.ident.ACScontratTPI = "C"
                        Call donfds.initSTSfds()
                        facfse.ident.cc.typecontrat = "93"
                End Select
                wcontratcompm = norocar
            Else
                ' Checked in this order: caisse, then referencee, then sortant, then the other
                ' contract. Only the first flag that is set takes effect.
                If choixcmucaisse Then
                    norocar = "99999997"
                    wcontratcompm = norocar
                    facfse.ident.tpcoordonne = True
                ElseIf choixcmureferencee Then
                    ' cmuenvoidirect picks between the two referenced codes. Only the direct one
                    ' also sets coordinated third party.
                    If cmuenvoidirect Then
                        norocar = "       R"
                        wcontratcompm = norocar
                        facfse.ident.tpcoordonne = True
                    Else
                        norocar = "88888888"
                        wcontratcompm = norocar
                    End If
                ElseIf choixcmusortant Then
                    norocar = "55555551"
                    wcontratcompm = norocar
                Else
                    'A-t-il le droit a la CMU COMPLEMENTAIRE ?
                    'choixcmuencarte, choixcmucaisse et choixcmureferencee sont exclusifs
                    norocar = nocmuautre
                    wcontratcompm = norocar
                End If
            End If
            ' RTrim strips trailing spaces only, so a code with leading spaces keeps them, while
            ' trailing padding on nocmuautre is removed.
            noctmutu = RTrim(norocar)
            If encoursxml Then
                Call setContratXML()
            Else
                ' For the sortant choice topcmu is left as it was and only the contract type
                ' becomes "01"; ACS clears the flag and every other case sets it.
                If choixACS Then
                    facfse.ident.topcmu = False
                ElseIf choixcmusortant Then
                    facfse.ident.cc.typecontrat = "01"
                Else
                    facfse.ident.topcmu = True
                End If
                Dim cmutypiers As String = ""
                ' The payer type passed on is "RO" for caisse, or for referencee when not sent
                ' directly, and "" otherwise.
                If choixcmucaisse Then cmutypiers = "RO"
                If choixcmureferencee And Not cmuenvoidirect Then cmutypiers = "RO"
                interface_librairie.affiche_parametres_complementaires(noctmutu, cmutypiers)
            End If

            enrmut.nocontrat = noctmutu
        Else
            ' Disabling clears the contract, management mode, CMU flag, forced contract and stored
            ' number. When a beneficiary is selected, it also blanks that beneficiary's
            ' complementary mutual field in the card data.
            facfse.ident.cc.contrat = ""
            facfse.ident.cc.modegestion = 0
            facfse.ident.topcmu = False
            contrat_cmu_forcee = ""
            enrmut.nocontrat = ""

            If benec > 0 Then VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = "" ''  supprimer contrat moyen de serialisation choisi

        End If
        Return True
    End Function

End Module
