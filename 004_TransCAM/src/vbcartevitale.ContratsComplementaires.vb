' Works out which complementary (AMC) contract applies to one beneficiary of the invoice being
' built. It fills the complementary fields of Strfse.facfse.ident.cc from three sources: the
' per-beneficiary blocks in cbenef and VITALE, the entries in parametresComplementaire, and the
' matching row of the mutuelles4 table. The single function first checks that some complementary
' right, ACS contract or CMU code exists, then resolves the convention number Mutuelles.widentct
' through recherche_OC and reopens wsnapmut on that row, which the caller gets back through ByRef.
' When the typed contract differs from the stored one, forcecontratcomp overrides it and the
' lookup is repeated; routing, domain, host, STS switching and processing indicator are then
' derived from the row. Much state is module-level (windcomp, cbvcontratmodifie, utilisationSTS,
' the CMU choice flags), and Option Compare Text makes every string = and <> here
' case-insensitive.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale


#Region "MEMO : PAS ENCORE VU"
    ''' <summary>
    ''' Returns True when the invoice can go on, including the early exits where no complementary
    ''' right exists or a CMU contract with avecAdr is found. Returns False only after the
    ''' unknown-contract prompt, either when the convention editor was opened or when the answer was
    ''' not vbNo. Both wsnapmut and parametresComplementaire are written back to the caller: the
    ''' recordset is reopened, and contrat, codeSTS, routage, domaine, hote, indicateurDeTraitement
    ''' and mutuelleAnnulee may change.
    ''' </summary>
    Public Function gererContratsComplementaires(ByRef wsnapmut As DAO.Recordset, ByRef parametresComplementaire As parametresComplementaireStructure, ByRef parentForm As Form) As Boolean
        Dim cmuc As String, cmucTMP As String
        Dim cmucode As Integer, resultat As Boolean, nombre As Integer, reponse As MsgBoxResult
        Dim contratTMP, oc As String
        Dim modeGestionCalcule As Short
        Dim estdevenubousemutualiste As Boolean
        Dim STSCodeSTS As String
        ' The reset runs before numeroAMC is copied, so the AMC number typed by the user is in the
        ' invoice even when the function returns early at the rights check.
        razcontratcomp()
        Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC
        cmucTMP = ""
        contratTMP = ""

        ' resultat becomes True when voirdroitscomp answers "O" for the reference date or when
        ' estcontratcompACS returns any non-empty text for the beneficiary.
        resultat = voirdroitscomp(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), parametresComplementaire.dateDeReference) = "O" Or estcontratcompACS(parametresComplementaire.index_beneficiaire) <> ""
        ' A CMU contract found by contratCMU140 is the third way to pass the check. The counts it
        ' returns are not used here, since the same variable is passed twice.
        resultat = resultat Or contratCMU140(parametresComplementaire.index_beneficiaire, nombre, nombre, contratTMP, cmucTMP, parametresComplementaire.dateDeReference)
        ' With no right, no ACS contract and no CMU contract there is nothing to attach, so True
        ' lets the invoice continue without complementary data.
        If Not resultat Then Return (True)

        STSCodeSTS = ""
        cmuc = ""
        oc = ""
        ' Routage "RO" gives management mode 1, any other non-empty routing gives mode 2, and an
        ' empty routing leaves the Short at its default 0. Mode 0 matters below: it is neither 1
        ' nor 2, so it takes the "not 1" CMU prompt and skips the mode-2 STS handling.
        If UCase(parametresComplementaire.routage) = "RO" Then modeGestionCalcule = 1 Else If parametresComplementaire.routage <> "" Then modeGestionCalcule = 2
        ' An ACS contract positions its own tiers-payant data through determineTPACS and
        ' TPACS_positionnecontratCB before the CMU checks. The ACS positioning receives the same
        ' wsnapmut that is reopened later in this function.
        If estcontratcompACS(parametresComplementaire.index_beneficiaire) <> "" Then
            determineTPACS()
            TPACS_positionnecontratCB(parametresComplementaire.contrat, parametresComplementaire.routage, wsnapmut, parametresComplementaire.forcageTopM)
        End If
        ' The same CMU check is repeated, this time keeping the code in cmucode so the codes can
        ' be told apart.
        resultat = contratCMU140(parametresComplementaire.index_beneficiaire, cmucode, nombre, contratTMP, cmucTMP, parametresComplementaire.dateDeReference)
        ' The CMU rules apply only while the contract has not been modified by the user
        ' (cbvcontratmodifie False).
        If resultat And Not cbvcontratmodifie Then
            ' CMU codes 10, 11 and 30 mark the contract type "01"; every other code sets topcmu,
            ' either directly or after confirmation.
            If cmucode <> 10 And cmucode <> 11 And cmucode <> 30 Then
                ' Code 31 asks for the paper attestation only outside mode 1. For example, code 31
                ' with routage "RO" sets topcmu at once, while code 31 with an empty routing (mode
                ' 0) shows the prompt.
                If cmucode = 31 And modeGestionCalcule <> 1 Then
                    repcomplementaireseparee = MsgBox("Une attestation CMU du régime obligatoire doit être présentée" & vbCrLf & "Confirmez-vous la présentation de l'attestation CMU ?", vbYesNo, "CMU complémentaire en gestion séparée")
                    If repcomplementaireseparee = vbYes Then Strfse.facfse.ident.topcmu = True Else Strfse.facfse.ident.topcmu = False
                Else
                    Strfse.facfse.ident.topcmu = True
                End If
            Else
                Strfse.facfse.ident.cc.typecontrat = "01"
                ' With contract type "01" and avecAdr, the convention number is set to -1 and the
                ' function stops here with True, before any table lookup.
                If Strfse.facfse.ident.avecAdr Then Mutuelles.widentct = -1 : Return (True)
            End If
        End If
        ' For a modified contract outside RO routing, with both type and critSec given, the EDI
        ' code passed to recherche_OC is "1" followed by type and critSec. For example, type "X"
        ' and critSec "Y" give "1XY".
        If cbvcontratmodifie And parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then oc = "1" & parametresComplementaire.type & parametresComplementaire.critSec
        ' recherche des tables en fonction du numéro de contratcomp
        If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then Mutuelles.widentct = -1 Else Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC
        ' Str puts a leading space before positive numbers, so Trim is needed to build "numero=5"
        ' rather than "numero= 5". The value -1 gives "numero=-1".
        sqlstr = "select * from mutuelles4 where numero=" & Trim(Str(Mutuelles.widentct)) & ""
        wsnapmut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both True means the snapshot is empty. The prompt only appears when a
        ' contract number was typed. With an empty contract and no row, control falls to the Else
        ' branch below.
        If wsnapmut.EOF And wsnapmut.BOF And parametresComplementaire.contrat <> "" Then
            reponse = MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & vbCrLf & "Pas de tiers payant sur part AMC ni de DRE possible" & vbCrLf & "Voulez-vous accéder à la table des conventions pour créer ce contrat ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2)
            ' On vbYes the editor is shown modally with the contract prefilled, the parent form is
            ' hidden meanwhile, and False is returned, so nothing entered in the editor is used in
            ' this call.
            If reponse = vbYes Then
                parentForm.Hide()
                fmajcomp.Text1.Text = parametresComplementaire.contrat
                fmajcomp.Hide()
                fmajcomp.ShowDialog()
                fmajcomp = Nothing
                parentForm.Show()
                Return (False)
            Else
                ' Any answer other than vbYes or vbNo returns False. vbNo clears the contract,
                ' which sends the final part of the function into its "no contract" branch.
                If reponse <> vbNo Then Return (False) Else parametresComplementaire.contrat = ""
            End If
        Else
            ' windcomp is a module-level index into the beneficiary's complementary blocks, taken
            ' here at the AMO reference date. A value of 0 means no block applies, and later steps
            ' test it again.
            windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMO)
            If windcomp > 0 Then
                If cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                    ' The card's contract identity is compared with the typed contract; only when
                    ' they match is the block's field 5 used as the CMU code for the lookup.
                    If parametresComplementaire.contrat = Trim(cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_IDENT)) Then
                        cmuc = cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(5)
                    End If
                End If
                ' When the stored B2 contract matches, its EDI code is reused. Otherwise, as in
                ' the modified-contract case above, "1" & type & critSec is used when routing is
                ' not RO and both parts are present.
                If cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                    If parametresComplementaire.contrat = Trim(cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2)) Then
                        oc = cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI)
                    Else
                        If parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then oc = "1" & parametresComplementaire.type & parametresComplementaire.critSec
                    End If
                Else
                    If parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then oc = "1" & parametresComplementaire.type & parametresComplementaire.critSec
                End If
            End If
            ' recherche des tables en fonction du numéro de contratcomp
            If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then
                Mutuelles.widentct = 0
            Else
                ' The snapshot is reopened on the convention number found by this second lookup.
                sqlstr = "select * from mutuelles4 where numero=" & Trim(Str(Mutuelles.widentct)) & ""
                wsnapmut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' An unknown number only warns, and the answer is not read. Setting 0 makes the
                ' following block skip, because the recordset stays empty.
                If wsnapmut.EOF And wsnapmut.BOF Then
                    reponse = MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & vbCrLf & "Pas de tiers payant sur part AMC possible", MsgBoxStyle.OkCancel)
                    Mutuelles.widentct = 0
                End If
                If Not (wsnapmut.EOF And wsnapmut.BOF) Then
                    ' Every field read below comes from the convention row. Routing is passed
                    ' upper-cased to traiteroutage, together with the host, domain and attestation
                    ' flag.
                    Strfse.facfse.ident.cc.Routage = traiteroutage(wsnapmut, UCase(parametresComplementaire.routage), parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                    Strfse.facfse.ident.cc.modegestion = modeGestionCalcule
                    ' A "01" set by the CMU rules above is kept; otherwise the row's typecontrat
                    ' is formatted to two digits, so 3 becomes "03".
                    If Strfse.facfse.ident.cc.typecontrat <> "01" Then Strfse.facfse.ident.cc.typecontrat = VB6.Format(videsinull(wsnapmut.Fields("typecontrat")), "00")
                    ' Blank table values leave the invoice fields as they already were rather than
                    ' clearing them.
                    If videsinull(wsnapmut.Fields("typeconvention")) <> "" Then Strfse.facfse.ident.cc.typeconvention = videsinull(wsnapmut.Fields("typeconvention"))
                    If videsinull(wsnapmut.Fields("criteresecondaire")) <> "" Then Strfse.facfse.ident.cc.criteresecondaire = videsinull(wsnapmut.Fields("criteresecondaire"))
                    If videsinull(wsnapmut.Fields("oper")) <> "" Then Strfse.facfse.ident.cc.operateurreglement = videsinull(wsnapmut.Fields("oper"))
                    ' A two-space convention type combined with RO routing is replaced by "RO".
                    If Strfse.facfse.ident.cc.typeconvention = "  " Then
                        If Strfse.facfse.ident.cc.Routage = "RO" Then
                            Strfse.facfse.ident.cc.typeconvention = "RO"
                        End If
                    End If
                    ' A CMU contract handled in mode 1 marks the invoice as coordinated tiers
                    ' payant.
                    If Strfse.facfse.ident.topcmu Then
                        If Strfse.facfse.ident.cc.modegestion = 1 Then
                            Strfse.facfse.ident.tpcoordonne = True
                        End If
                    End If
                    ' Traitement de l'aiguillage STS
                    If Strfse.facfse.ident.cc.modegestion = 2 Then
                        ' Without stored complementary data, or with no applicable block, the card
                        ' value is passed as empty and the resulting STS code also becomes the
                        ' module STS identity.
                        If cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp = 0 Or windcomp = 0 Then
                            ' Seulement dans le cas ou les données complémentaires n'ont pas été saisies
                            vbcartecps.ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, Mutuelles.widentct, "", parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), STSCodeSTS, wsnapmut)
                            parametresComplementaire.codeSTS = STSCodeSTS
                            Strfse.facfse.ident.cc.aiguillage = STSCodeSTS
                            Strfse.facfse.ident.STSidentModule = STSCodeSTS
                        Else
                            ' With stored data, the card value is read from block 1 while the
                            ' result is written back to block windcomp; the two indexes are not
                            ' always the same block.
                            vbcartecps.ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, Mutuelles.widentct, cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_AIGUILLAGESTS), parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), STSCodeSTS, wsnapmut)
                            parametresComplementaire.codeSTS = STSCodeSTS
                            Strfse.facfse.ident.cc.aiguillage = STSCodeSTS
                            cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_AIGUILLAGESTS) = STSCodeSTS
                        End If
                        ' Domain and host are derived only in mode 2 here; the non-RO path below
                        ' derives them again.
                        Strfse.facfse.ident.cc.domaine = traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                        Strfse.facfse.ident.cc.hote = traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                    End If

                End If
            End If
        End If
        ' On regarde s'il existe une mutuelle
        If Trim(parametresComplementaire.contrat) = "" Then
            ' A start or end validity date counts as having become a member even without routing.
            estdevenubousemutualiste = Trim(parametresComplementaire.debutValidite) <> "" Or Trim(parametresComplementaire.finValidite) <> ""
            ' With no convention row, or with neither routing nor validity dates, and read type 2,
            ' the beneficiary's complementary blocks are emptied. New SSVBloc(0) {} makes
            ' one-element arrays (upper bound 0) while the counts are set to 0.
            If (wsnapmut.EOF And wsnapmut.BOF) Or (Trim(parametresComplementaire.routage) = "" And Not estdevenubousemutualiste) Then
                If VITALE_TYPE_LECTURE = 2 Then
                    cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle = 0 : cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp = 0 : cbenef(parametresComplementaire.index_beneficiaire).mutuelle = New InterfaceSSV.SSVBloc(0) {} : cbenef(parametresComplementaire.index_beneficiaire).donneescomp = New InterfaceSSV.SSVBloc(0) {}
                    cbenef(parametresComplementaire.index_beneficiaire).nbpermutuelle = 0 : cbenef(parametresComplementaire.index_beneficiaire).perdmut = New InterfaceSSV.SSVBloc(0) {}
                End If
            End If
        Else
            ' This branch runs when the typed contract differs from the contract stored for the
            ' reference date. The literal "         M" (nine spaces then M) is excluded from it
            ' and falls to the Else branch.
            If nocontratcomp(parametresComplementaire.index_beneficiaire, benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_MUTUELLE), parametresComplementaire.dateDeReference) <> RTrim(parametresComplementaire.contrat) And parametresComplementaire.contrat <> "         M" Then
                ' windcomp is recomputed at the parameter's reference date, not at the AMO date
                ' used earlier.
                windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), parametresComplementaire.dateDeReference)
                If windcomp > 0 Then
                    ' récupération des données à activer de la mutuelle
                    If cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                        ' In mode 2 the stored mutual is overridden with an empty EDI code, marked
                        ' as cancelled, and looked up again; -1 marks a failed lookup.
                        If Strfse.facfse.ident.cc.modegestion = 2 Then
                            forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                            parametresComplementaire.mutuelleAnnulee = True
                            If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then Mutuelles.widentct = -1
                        Else
                            ' Outside mode 2, an AMO forcing "N" is recorded unless a CMU choice
                            ' is made and the contract already was that CMU kind (cetaitunecmu or
                            ' cetaitcmusortant). With no CMU choice at all, the forcing is always
                            ' added.
                            If choixcmucaisse Or choixcmuautre Or choixcmureferencee Then
                                If cetaitunecmu Then
                                Else
                                    ajouteforcageAMO("N")
                                End If
                            ElseIf choixcmusortant Then
                                If cetaitcmusortant Then
                                Else
                                    ajouteforcageAMO("N")
                                End If
                            Else
                                ajouteforcageAMO("N")
                            End If
                            forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                            If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then Mutuelles.widentct = -1
                        End If
                    Else
                        ' When only complementary data blocks exist, both management modes run the
                        ' same steps: force, look up, and add the "N" forcing only when the lookup
                        ' succeeds.
                        If cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                            If Strfse.facfse.ident.cc.modegestion = 2 Then
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                                If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then
                                    Mutuelles.widentct = -1
                                Else
                                    ajouteforcageAMO("N")
                                End If
                            Else
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                                If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then
                                    Mutuelles.widentct = -1
                                Else
                                    ajouteforcageAMO("N")
                                End If
                            End If
                        End If
                    End If
                Else
                    ' When no block applies at the reference date, the contract is forced and
                    ' looked up without recording any AMO forcing.
                    forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                    If Not recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), assure.Fields(VITALE_CODE_REGIME), assure.Fields(VITALE_CAISSE_GESTIONNAIRE), assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, cmuc, oc, parametresComplementaire.numeroAMC, Mutuelles.widentct, modeGestionCalcule) Then Mutuelles.widentct = -1
                End If
                If Not (parametresComplementaire.contrat = "         M") Then
                    ' Unless the literal contract is used, a forced contract supported by neither
                    ' an attestation nor fiche data is flagged as mutuelleforcee.
                    If parametresComplementaire.attestationPresentee Or parametresComplementaire.tagDonneesFiches = True Then
                    Else
                        Strfse.facfse.ident.mutuelleforcee = True
                    End If
                    If Not parametresComplementaire.tagDonneesFiches Then
                        If parametresComplementaire.routage = "RO" Then
                        End If
                    End If
                End If
                ' The screen field shows the stored contract again, now read at the AMC reference
                ' date, after any forcing.
                Formsoin.idmut.Text = nocontratcomp(parametresComplementaire.index_beneficiaire, benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC)
            Else
                ' When the typed contract equals the stored one, a mode-2 contract with a known
                ' convention reuses the routing, domain and host already placed in the invoice and
                ' forces the contract with the EDI code oc.
                If nocontratcomp(parametresComplementaire.index_beneficiaire, benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_MUTUELLE), parametresComplementaire.dateDeReference) = RTrim(parametresComplementaire.contrat) Then
                    If cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                        If Strfse.facfse.ident.cc.modegestion = 2 Then
                            If Mutuelles.widentct > 0 Then
                                parametresComplementaire.routage = Strfse.facfse.ident.cc.Routage
                                parametresComplementaire.domaine = Strfse.facfse.ident.cc.domaine
                                parametresComplementaire.hote = Strfse.facfse.ident.cc.hote
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, oc)
                            End If
                        End If
                    End If
                End If
            End If
            ' Both 0 and -1 are possible here; only 0 skips this block, so a failed first lookup
            ' (-1) still recomputes utilisationSTS.
            If Mutuelles.widentct <> 0 Then
                ' Utilisation du STS dans le cadre module
                If Not PSutilisationSTS Or wsnapmut.EOF Then
                    utilisationSTS = False
                Else
                    If videsinull(wsnapmut.Fields("activationsts")) = "N" Or VITALE_TYPE_LECTURE < 2 Then
                        utilisationSTS = False
                    Else
                        utilisationSTS = True
                    End If
                End If
            End If
            If VITALE_TYPE_LECTURE = 2 Then
                ' Read type 2 sets the justification code. The default "4" becomes "0" when an "N"
                ' forcing exists or fiche data is used, and becomes "2" with an attestation. The
                ' last assignment wins, so attestation plus fiche data gives "2".
                If parametresComplementaire.reponseDevaforableAccordAMO Then Strfse.facfse.ident.cc.nonaccordAMO = "D" Else Strfse.facfse.ident.cc.nonaccordAMO = " "
                Strfse.facfse.ident.cc.piecejustif = "4"
                If siforcageAMO("N") Or parametresComplementaire.tagDonneesFiches Then Strfse.facfse.ident.cc.piecejustif = "0"
                If parametresComplementaire.attestationPresentee Then Strfse.facfse.ident.cc.piecejustif = "2"
                ' InputBox returns an empty string when cancelled, which is stored as an empty
                ' reference.
                If parametresComplementaire.priseEnCharge Then Strfse.facfse.ident.cc.referencejustif = UCase(InputBox("Saisissez la référence de prise en charge par l'Assurance complémentaire", "TransCAM"))
                If cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                    Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                    ' Traitement de l'aiguillage STS
                    ' Dans le cadre RO, le module de remontera sa valeur propre
                    vbcartecps.ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, Mutuelles.widentct, "", parametresComplementaire.codeSTS, If(wsnapmut.EOF, "", videsinull(wsnapmut.Fields("aiguillageSTS"))), If(wsnapmut.EOF, 0, zerosinull(wsnapmut.Fields("attestationpapier"))), STSCodeSTS, wsnapmut)
                    parametresComplementaire.codeSTS = STSCodeSTS
                    Strfse.facfse.ident.cc.aiguillage = STSCodeSTS
                    ' The module STS identity is overwritten only by a non-blank switching code.
                    If Trim(Strfse.facfse.ident.cc.aiguillage) <> "" Then Strfse.facfse.ident.STSidentModule = Strfse.facfse.ident.cc.aiguillage
                    Strfse.facfse.ident.cc.contratEDI = ""
                    ' On an empty snapshot, domain, host and routing fall back to the values typed
                    ' in parametresComplementaire.
                    Strfse.facfse.ident.cc.domaine = If(wsnapmut.EOF, parametresComplementaire.domaine, traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee))
                    Strfse.facfse.ident.cc.hote = If(wsnapmut.EOF, parametresComplementaire.hote, traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee))
                    ' Dans le cadre PS, aucune modification de l'indicateur de traitement n'est possible
                    If cbvcontratmodifie Then
                        ' For a modified contract with no indicator given, RO routing defaults the
                        ' processing indicator to "01".
                        If parametresComplementaire.indicateurDeTraitement = "" Then
                            If parametresComplementaire.routage = "RO" Then parametresComplementaire.indicateurDeTraitement = "01"
                        End If
                    End If
                    If Mutuelles.widentct > 0 Then
                        ' The indicator is recomputed only for a positive convention number, from
                        ' the row's attestationpapier and typeaccord values.
                        Strfse.facfse.ident.cc.indictrt = traiteindictrt(Strfse.facfse.ident.cc.modegestion, Not cbvcontratmodifie, parametresComplementaire.index_beneficiaire, parametresComplementaire.attestationPresentee Or zerosifaut(parametresComplementaire.tagDonneesFiches), parametresComplementaire.indicateurDeTraitement, videsinull(wsnapmut.Fields("attestationpapier")), videsinull(wsnapmut.Fields("typeaccord")))
                    End If
                    Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent
                    ' Utilisation du routage dans le cas du module O2M
                    Strfse.facfse.ident.cc.Routage = If(wsnapmut.EOF, parametresComplementaire.routage, traiteroutage(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee))
                    Strfse.facfse.ident.cc.service = ""
                    Strfse.facfse.ident.cc.typeservice = ""
                    ' Dans le cadre PS, il faut relire les données complémentaires
                    ' Dans le cadre PS, la dernière version de la S@ntéVitale ne fournit plus les droits
                    ' Un an avant je regarde si l'assuré bénéficie de droits complémentaires
                    windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), DateAdd(DateInterval.Year, -1, date_de_reference_AMO))
                    If windcomp > 0 Then
                        ' The typed contract and indicator are written into the mutual block
                        ' found, and the management mode is forced to 1 whatever was derived
                        ' earlier.
                        cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_IDENT) = RTrim(parametresComplementaire.contrat)
                        cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_INDICTRT) = parametresComplementaire.indicateurDeTraitement
                        Strfse.facfse.ident.cc.modegestion = 1
                    End If
                Else
                    If cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                        If Mutuelles.widentct > 0 Then
                            Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                            ' With only data blocks and a known convention, the STS code is
                            ' computed from block 1's stored switching value and the row.
                            vbcartecps.ret = traiteaiguillagests(3, (Not cbvcontratmodifie), parametresComplementaire.attestationPresentee, Mutuelles.widentct, cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_AIGUILLAGESTS), parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), STSCodeSTS, wsnapmut)
                            parametresComplementaire.codeSTS = STSCodeSTS
                            Strfse.facfse.ident.cc.domaine = traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                            Strfse.facfse.ident.cc.hote = traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                            Strfse.facfse.ident.cc.aiguillage = parametresComplementaire.codeSTS
                            ' The EDI contract, service and service type come from block 1, not
                            ' from windcomp.
                            Strfse.facfse.ident.cc.contratEDI = cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_COMPEDI)
                            Strfse.facfse.ident.cc.indictrt = traiteindictrt(Strfse.facfse.ident.cc.modegestion, Not cbvcontratmodifie, parametresComplementaire.index_beneficiaire, parametresComplementaire.attestationPresentee, parametresComplementaire.indicateurDeTraitement, videsinull(wsnapmut.Fields("attestationpapier")), videsinull(wsnapmut.Fields("typeaccord")))
                            Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent
                            ' Utilisation du routage dans le cas du module O2M
                            Strfse.facfse.ident.cc.Routage = traiteroutage(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                            Strfse.facfse.ident.cc.service = cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_SERVICESSTS)
                            Strfse.facfse.ident.cc.typeservice = cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_TYPSERVSTS)
                            Strfse.facfse.ident.cc.identifiantassureAMC = UCase(parametresComplementaire.noAssureAMC)
                            ' After traiteroutage, the management mode is recomputed from the
                            ' final routing: "RO" gives 1, anything else gives 2.
                            If Strfse.facfse.ident.cc.Routage = "RO" Then
                                Strfse.facfse.ident.cc.modegestion = 1
                            Else
                                Strfse.facfse.ident.cc.modegestion = 2
                            End If
                            ' The one-year-earlier search uses the AMC date in mode 2 and the AMO
                            ' date in mode 1.
                            If Strfse.facfse.ident.cc.modegestion = 2 Then
                                windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), DateAdd(DateInterval.Year, -1, date_de_reference_AMC))
                            Else
                                windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, VITALE.benef(parametresComplementaire.index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), DateAdd(DateInterval.Year, -1, date_de_reference_AMO))
                            End If
                            If windcomp > 0 Then
                                ' The entered contract, member number, routing, domain, indicator
                                ' and host are written back into the data block found, so later
                                ' reads of cbenef see the typed values.
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2) = parametresComplementaire.contrat
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ADHERENT) = parametresComplementaire.noAdherent
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ROUTAGE) = parametresComplementaire.routage
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_DOMAINE) = parametresComplementaire.domaine
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_INDICTRT) = parametresComplementaire.indicateurDeTraitement
                                cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_IDENTHOTE) = parametresComplementaire.hote
                                ' Same STS rule as above, with the extra condition that the
                                ' convention number is non-zero.
                                If Not PSutilisationSTS Or wsnapmut.EOF Or Mutuelles.widentct = 0 Then
                                    utilisationSTS = False
                                Else
                                    If videsinull(wsnapmut.Fields("activationsts")) = "N" Or VITALE_TYPE_LECTURE < 2 Then
                                        utilisationSTS = False
                                    Else
                                        utilisationSTS = True
                                    End If
                                End If
                            End If
                        End If
                    Else
                    End If
                End If
            Else
                ' For read types other than 2, the typed values go straight into the invoice in
                ' mode 1, with STS switching, EDI contract and service fields cleared.
                Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                Strfse.facfse.ident.cc.aiguillage = ""
                Strfse.facfse.ident.cc.contratEDI = ""
                ' Domain and host still go through traitedomaine and traitehote even when the
                ' snapshot may be empty, since no EOF test guards them on this path.
                Strfse.facfse.ident.cc.domaine = traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                Strfse.facfse.ident.cc.hote = traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                Strfse.facfse.ident.cc.modegestion = 1
                Strfse.facfse.ident.cc.Routage = parametresComplementaire.routage
                Strfse.facfse.ident.cc.indictrt = parametresComplementaire.indicateurDeTraitement
                Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent
                Strfse.facfse.ident.cc.identifiantassureAMC = UCase(parametresComplementaire.noAssureAMC)
                Strfse.facfse.ident.cc.service = ""
                Strfse.facfse.ident.cc.typeservice = ""
            End If
        End If
        ' Every path that reaches the end returns True, whether or not a convention was found.
        Return (True)
    End Function

#End Region
End Module
