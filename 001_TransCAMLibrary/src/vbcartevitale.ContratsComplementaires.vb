' Builds the complementary insurance (AMC) block Strfse.facfse.ident.cc from a
' parametresComplementaire structure and the beneficiary's VITALE card data. Work starts only if
' voirdroitscomp returns "O", or estcontratcompACS returns a non-empty value, or contratCMU140
' returns True; if none of these holds, only numeroAMC is copied and True is returned. Otherwise
' the convention row in mutuelles4 is found through recherche_OC and the widentct number. Routing,
' domain, host, STS switching and treatment indicator are then copied into cc, and the card's
' contract entries may be forced or cleared. The function reads and writes module state shared
' with the rest of vbcartevitale: widentct, windcomp, wsnapmut, fseEnrichie and utilisationSTS.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports structures_publiques_cartevitale
Imports TransCAM_Library.structures_publiques_fse
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.structures_publiques_sts
Imports TransCAM_Library.structures_privees_cartevitale

Partial Module vbcartevitale


    ''' <summary>
    ''' Returns False only when gerer_contrat_complementaire_convention_non_trouvee answers False;
    ''' every other path returns True. wsnapmut is ByRef, so the caller gets the last recordset
    ''' opened here. parametresComplementaire is also ByRef, and its contrat, codeSTS, routage,
    ''' domaine, hote, indicateurDeTraitement and mutuelleAnnulee may be rewritten here.
    ''' </summary>
    Public Function gererContratsComplementaires(ByRef wsnapmut As DAO.Recordset, ByRef parametresComplementaire As parametresComplementaireStructure) As Boolean
        ' Codecmu is filled by the second contratCMU140 call. The values 10, 11 and 30 take the
        ' branch where the beneficiary holds CMU himself.
        Dim CmuEnCours, Codecmu As Integer
        ' Set to 1 when routage is "RO" in any case, to 2 for any other non-empty routage, and
        ' left at 0 when routage is empty. It later becomes cc.modegestion.
        Dim modecmu As Short

        Dim scenario As String
        Dim ancienscenario As String
        ' True when the contract is blank but a validity start or end date is given. This stops
        ' the card's complementary lists from being cleared further down.
        Dim blockcmuvapourtacree As Boolean

        Dim contrat_b2 As String
        Dim aiguillagests As String
        Dim codecompedi As String
        razcontratcomp()

        ' Copied before any test, so cc carries the caller's AMC number even on the paths that end
        ' early.
        Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC

        scenario = ""
        ancienscenario = ""

        ' Example: no "O" from voirdroitscomp, no ACS contract and no CMU contract gives a
        ' straight jump to the final True, leaving cc as razcontratcomp and the line above left
        ' it.
        If voirdroitscomp(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, Strfse.facfse.ident.en_AME, Nothing) = "O" Or estcontratcompACS(parametresComplementaire.index_beneficiaire, Strfse.facfse.ident.en_AME) <> "" Or contratCMU140(parametresComplementaire.index_beneficiaire, CmuEnCours, CmuEnCours, ancienscenario, scenario, parametresComplementaire.dateDeReference, "") = True Then
            '  *******
            '   Positionnement du contrat complémentaire

            contrat_b2 = ""
            ' aiguillagests receives the STS switching from traiteaiguillagests. codecompedi is
            ' either read from the card or built as "1" & type & critSec.
            aiguillagests = ""
            codecompedi = ""

            ' The test is case-insensitive, so "ro" also gives modecmu 1.
            If UCase(parametresComplementaire.routage) = "RO" Then
                modecmu = 1
            Else
                If parametresComplementaire.routage <> "" Then
                    modecmu = 2
                End If
            End If

            ' Lecture de la CMU de base sera lue juste après
            If estcontratcompACS(parametresComplementaire.index_beneficiaire, Strfse.facfse.ident.en_AME) <> "" Then
                ' For an ACS contract the steps run in this order: the TPACS AMO/AMC flags, then
                ' TPACS_positionnecontratCB with wsnapmut and forcageTopM, then
                ' determinecontratACS with False.
                TPACS.determineTPACS(Strfse.facfse.ident.tpAmo_b, Strfse.facfse.ident.tpAmc_b)
                TPACS_positionnecontratCB(parametresComplementaire.contrat, parametresComplementaire.routage, wsnapmut, parametresComplementaire.forcageTopM)
                determinecontratACS(parametresComplementaire.index_beneficiaire, Strfse.facfse.ident.en_AME, False) 'on recherche le complémentaire de l'assuré qui a été forcé comme ACS
            End If

            ' Boucle de test du statut CMU du bénéficiaire de soins contre le statut CMU du porteur lu sur le support VITALE

            If contratCMU140(parametresComplementaire.index_beneficiaire, Codecmu, CmuEnCours, ancienscenario, scenario, parametresComplementaire.dateDeReference, "") = True And cbvcontratmodifie = False Then
                ' Example: Codecmu 31 with routage "AB" (modecmu 2) asks the user to confirm the
                ' CMU attestation, and the answer sets topcmu. Codecmu 31 with "RO", or any other
                ' code outside 10/11/30, sets topcmu directly.
                If Codecmu <> 10 And Codecmu <> 11 And Codecmu <> 30 Then
                    If Codecmu = 31 And modecmu <> 1 Then
                        ' repcomplementaireseparee is module-level, so the answer stays readable
                        ' after this call.
                        repcomplementaireseparee = MsgBox("Une attestation CMU du régime obligatoire doit être présentée" & vbCrLf & "Confirmez-vous la présentation de l'attestation CMU ?", vbYesNo, "CMU complémentaire en gestion séparée")
                        If repcomplementaireseparee = vbYes Then
                            Strfse.facfse.ident.topcmu = True
                        Else
                            Strfse.facfse.ident.topcmu = False
                        End If
                    Else
                        Strfse.facfse.ident.topcmu = True
                    End If
                Else
                    Strfse.facfse.ident.cc.typecontrat = "01"
                    ' With avecAdr set, the function stops here. widentct becomes -1 and True is
                    ' returned with typecontrat "01" and no convention lookup.
                    If Strfse.facfse.ident.avecAdr = True Then
                        ' Pas d'adresse complémentaire a priori si le bénéficiaire a lui même le statut CMU (sauf cas particulier traité ensuite,
                        ' ou en cas de mutuelle saisie dans le code en dur)
                        widentct = -1
                        gererContratsComplementaires = True
                        Exit Function
                    End If
                End If
            End If

            ' Example: a modified contract routed "AB" with type "XX" and critSec "Y" gives
            ' codecompedi "1XXY". Under "RO", or with either part empty, codecompedi stays "".
            If cbvcontratmodifie = True And parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then
                codecompedi = "1" & parametresComplementaire.type & parametresComplementaire.critSec
            End If

            ' First convention lookup. If it fails, widentct becomes -1 for the query below. If it
            ' succeeds, cc.numeroAMC is refreshed from parametresComplementaire.numeroAMC.
            If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then
                widentct = -1
            Else
                Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC

            End If

            ' Str puts a leading space before a non-negative number, hence the Trim. Example:
            ' widentct 12 gives "...where numero=12", and -1 gives "numero=-1".
            sqlstr = "select * from mutuelles4 where numero=" & Trim(Str(widentct))

            ' wsnapmut is replaced here, so the recordset the caller passed in is not read after
            ' this point.
            wsnapmut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            ' A convention counts as missing only when the snapshot is empty and a contract number
            ' was supplied. Example: empty snapshot and contrat "" gives Not(True And False) =
            ' True.
            convention_trouvee = Not ((wsnapmut.EOF And wsnapmut.BOF) And parametresComplementaire.contrat <> "")

            If convention_trouvee = False Then


                '  Avertissement de la non-présence du contrat dans la table des conventions
                Dim contratInout As String

                ' The handler works on a local copy, and the contract is written back only when it
                ' answers True.
                contratInout = parametresComplementaire.contrat
                ' fseEnrichie is module state and is assigned only on this path. Later tests read
                ' whatever value it already held when a convention was found.
                fseEnrichie = ssvfse.utiliserFseEnrichie()

                Dim bnc As Boolean

                bnc = interface_librairie.gerer_contrat_complementaire_convention_non_trouvee(contratInout, fseEnrichie)

                ' Refusal ends the whole function with False. At that point cc already holds
                ' numeroAMC and any CMU settings made above.
                If bnc = False Then
                    Return False
                End If

                parametresComplementaire.contrat = contratInout

            End If

            ' This block runs only for a non-empty contract. It gathers contrat_b2 and codecompedi
            ' from the card and then repeats recherche_OC with them.
            If parametresComplementaire.contrat <> "" Then
                '  *****
                '  A-t-il des données complémentaires ?

                windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, date_de_reference_AMO)
                ' windcomp comes from date_de_reference_AMO, not dateDeReference, and the same
                ' index is used in both the mutuelle and donneescomp arrays. A value of 0 skips
                ' the card reads.
                If windcomp > 0 Then
                    '  Cas particulier : il a une mutuelle et des données complémentaires la 2eme info est portée sur les données complémentaires
                    If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                        ' When the card's mutuelle entry holds this contract, its field 5 supplies
                        ' contrat_b2.
                        If parametresComplementaire.contrat = Trim(VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_IDENT)) Then
                            ' C'est le bon contrat
                            contrat_b2 = VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(5)

                            ' If field 5 is empty, the row's aiguillagests column fills it and is
                            ' stored back into the card entry, so the next read finds it there.
                            If contrat_b2 = "" Then
                                ' Récupération de purge ACS
                                contrat_b2 = videsinull(wsnapmut.Fields("aiguillagests"))
                                VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(5) = contrat_b2
                            End If

                        End If
                    End If

                    ' If COMPB2 matches the contract, codecompedi comes from the card's COMPEDI.
                    ' Otherwise, or when there are no donneescomp entries, it is built from type
                    ' and critSec under the same RO/non-empty conditions as before.
                    If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                        If parametresComplementaire.contrat = Trim(VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2)) Then
                            ' C'est le bon contrat
                            codecompedi = VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPEDI)

                        ElseIf parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then
                            codecompedi = "1" & parametresComplementaire.type & parametresComplementaire.critSec
                        End If
                    Else
                        If parametresComplementaire.routage <> "RO" And parametresComplementaire.type <> "" And parametresComplementaire.critSec <> "" Then
                            codecompedi = "1" & parametresComplementaire.type & parametresComplementaire.critSec
                        End If
                    End If
                End If


                ' Second lookup. A failure sets widentct to 0, not -1; a value of 0 later skips
                ' the STS decision.
                If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then
                    widentct = 0
                Else
                    sqlstr = "select * from mutuelles4 where numero=" & Trim(Str(widentct))
                    wsnapmut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                    ' When a contract is given but has no row, the user is warned and widentct is
                    ' zeroed. The OK/Cancel answer is not read.
                    If wsnapmut.EOF And wsnapmut.BOF Then
                        If parametresComplementaire.contrat <> "" Then
                            MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & vbCrLf & "Pas de tiers payant sur part AMC possible", vbOKCancel)
                            widentct = 0
                        End If
                    End If

                    ' Example: a typecontrat column of 3 becomes "03" through the "00" format. A
                    ' type already set to "01" by the CMU branch is kept.
                    If (wsnapmut.EOF And wsnapmut.BOF) = False Then

                        Strfse.facfse.ident.cc.Routage = Mutuelles.traiteroutage(wsnapmut, UCase(parametresComplementaire.routage), parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee))
                        Strfse.facfse.ident.cc.modegestion = modecmu

                        If Strfse.facfse.ident.cc.typecontrat <> "01" Then Strfse.facfse.ident.cc.typecontrat = VB6.Format(videsinull(wsnapmut.Fields("typecontrat")), "00")
                        ' Row values replace cc fields only when non-empty, so an empty column
                        ' keeps the earlier cc value.
                        If videsinull(wsnapmut.Fields("typeconvention")) <> "" Then Strfse.facfse.ident.cc.typeconvention = videsinull(wsnapmut.Fields("typeconvention"))
                        If videsinull(wsnapmut.Fields("criteresecondaire")) <> "" Then Strfse.facfse.ident.cc.criteresecondaire = videsinull(wsnapmut.Fields("criteresecondaire"))
                        If videsinull(wsnapmut.Fields("oper")) <> "" Then Strfse.facfse.ident.cc.operateurreglement = videsinull(wsnapmut.Fields("oper"))
                        ' A two-space convention type under RO routing is replaced with "RO".
                        If Strfse.facfse.ident.cc.typeconvention = "  " And Strfse.facfse.ident.cc.Routage = "RO" Then Strfse.facfse.ident.cc.typeconvention = "RO"

                        ' Coordinated third-party payment is set only for a CMU beneficiary
                        ' (topcmu) routed with modegestion 1.
                        If Strfse.facfse.ident.topcmu And Strfse.facfse.ident.cc.modegestion = 1 Then
                            Strfse.facfse.ident.tpcoordonne = True
                        End If

                        ' In mode 2 the STS switching comes from traiteaiguillagests. With no
                        ' donneescomp entries or windcomp 0, an empty card value is passed and the
                        ' result also becomes STSidentModule. Otherwise the first donneescomp
                        ' entry's value is passed and the result is written into entry windcomp.
                        If Strfse.facfse.ident.cc.modegestion = 2 Then
                            If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp = 0 Or windcomp = 0 Then
                                ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, widentct, "", parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), aiguillagests, wsnapmut)
                                parametresComplementaire.codeSTS = aiguillagests
                                Strfse.facfse.ident.cc.aiguillage = aiguillagests
                                Strfse.facfse.ident.STSidentModule = aiguillagests

                            Else
                                ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, widentct, VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_AIGUILLAGESTS), parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), aiguillagests, wsnapmut)
                                parametresComplementaire.codeSTS = aiguillagests
                                Strfse.facfse.ident.cc.aiguillage = aiguillagests
                                VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_AIGUILLAGESTS) = aiguillagests
                            End If
                            ' Domain and host are derived from the row together with the caller's
                            ' routage, hote, domaine and attestation flag.
                            Strfse.facfse.ident.cc.domaine = Mutuelles.traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                            Strfse.facfse.ident.cc.hote = Mutuelles.traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee))

                        End If
                    End If
                End If
            End If

            ' Blank contract: the card's complementary lists may be cleared, but only in reading
            ' mode 2.
            If Trim(parametresComplementaire.contrat) = "" Then
                If Trim(parametresComplementaire.debutValidite) <> "" Or Trim(parametresComplementaire.finValidite) <> "" Then
                    blockcmuvapourtacree = True
                Else
                    blockcmuvapourtacree = False
                End If

                ' The lists are cleared when no row exists, or when routing is blank and no
                ' validity date is given. Example: contrat "", routage "", both dates blank,
                ' VITALE_TYPE_LECTURE 2 resets every count and array.
                If ((wsnapmut.EOF And wsnapmut.BOF) Or (Trim(parametresComplementaire.routage) = "" And blockcmuvapourtacree = False)) And VITALE_TYPE_LECTURE = 2 Then
                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle = 0
                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp = 0
                    ' ReDim to (0) leaves only slot 0. Elsewhere entries are read from index 1,
                    ' for example donneescomp(1).
                    ReDim VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(0)
                    ReDim VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(0)
                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbpermutuelle = 0
                    ReDim VITALE.cbenef(parametresComplementaire.index_beneficiaire).perdmut(0)

                End If
            Else

                ' A contract that differs from the card's contract, other than nine spaces
                ' followed by "M", is forced onto the card. A matching contract is handled in the
                ' Else branch.
                If nocontratcomp(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, Strfse.facfse.ident.en_AME) <> RTrim(parametresComplementaire.contrat) And parametresComplementaire.contrat <> "         M" Then
                    ' Cas à traiter : il a une mutuelle et il y en a une autre dans le groupe 5 Position A
                    ' Gestion des contrats complémentaires forcés à ANNULER
                    windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference)

                    ' When there is a card entry at dateDeReference, the steps depend on which
                    ' card list holds data and on modegestion. Without an entry, the contract is
                    ' forced and looked up directly.
                    If windcomp > 0 Then
                        ' With mutuelle data in mode 2, the contract is forced and mutuelleAnnulee
                        ' is set. In other modes an AMO forcing "N" is added first, then the
                        ' contract is forced, and either way the contract is looked up again.
                        If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                            ' cas ou la lecture de la carte vitale est en CCAM ligne 1
                            If Strfse.facfse.ident.cc.modegestion = 2 Then

                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")
                                parametresComplementaire.mutuelleAnnulee = True
                                If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then
                                    widentct = -1

                                End If
                            Else
                                ' Example: choixcmucaisse True with cetaitunecmu True adds no
                                ' forcing. With cetaitunecmu False, "N" is added. With no CMU
                                ' choice flag, "N" is always added.
                                If choixcmucaisse = True Or choixcmuautre = True Or choixcmureferencee = True Then
                                    If cetaitunecmu = False Then
                                        ajouteforcageAMO("N")
                                    End If
                                ElseIf choixcmusortant = True Then
                                    If cetaitcmusortant = False Then
                                        ajouteforcageAMO("N")
                                    End If

                                Else
                                    ajouteforcageAMO("N")
                                End If
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")

                                If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then
                                    widentct = -1
                                End If
                            End If
                        ElseIf VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                            'cas où la lecture de la carte vitale est en tarification classique
                            If Strfse.facfse.ident.cc.modegestion = 2 Then

                                ' With donneescomp data, both modes force the contract and look it
                                ' up again. Here "N" is added only after a successful lookup; a
                                ' failed lookup sets widentct to -1.
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")

                                If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then

                                    widentct = -1
                                Else
                                    ajouteforcageAMO("N")
                                End If
                            Else
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")

                                If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then

                                    widentct = -1
                                Else
                                    ajouteforcageAMO("N")
                                End If

                            End If
                        End If

                    Else
                        ' No card entry at the reference date: the contract is forced and looked
                        ' up, and no AMO forcing is added.
                        forcecontratcomp(parametresComplementaire, date_de_reference_AMC, "")

                        If recherche_OC(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.fields(VITALE_CODE_REGIME), VITALE.assure.fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, contrat_b2, codecompedi, parametresComplementaire.numeroAMC, widentct, modecmu) = False Then
                            widentct = -1
                        End If
                    End If

                    ' mutuelleforcee is set unless an attestation was presented (1) or the data
                    ' come from fiches.
                    If parametresComplementaire.contrat <> "         M" Then
                        If Not (CInt(parametresComplementaire.attestationPresentee) = 1 Or parametresComplementaire.tagDonneesFiches = True) Then
                            Strfse.facfse.ident.mutuelleforcee = True
                        End If
                    End If

                    ' cc.contrat is read back from the card after forcing, using
                    ' date_de_reference_AMC.
                    Strfse.facfse.ident.cc.contrat = nocontratcomp(parametresComplementaire.index_beneficiaire, date_de_reference_AMC, Strfse.facfse.ident.en_AME)
                Else
                    ' Contract already on the card: routage, domaine and hote are copied from cc
                    ' into the parameters, and the contract is forced again with codecompedi. This
                    ' happens only with donneescomp data, mode 2 and widentct > 0.
                    If nocontratcomp(parametresComplementaire.index_beneficiaire, parametresComplementaire.dateDeReference, Strfse.facfse.ident.en_AME) = RTrim(parametresComplementaire.contrat) Then
                        ' Tarification CCAM et contrat complémentaire déjà présent en rubrique 5
                        If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 And Strfse.facfse.ident.cc.modegestion = 2 Then
                            If widentct > 0 Then
                                parametresComplementaire.routage = Strfse.facfse.ident.cc.Routage
                                parametresComplementaire.domaine = Strfse.facfse.ident.cc.domaine
                                parametresComplementaire.hote = Strfse.facfse.ident.cc.hote
                                forcecontratcomp(parametresComplementaire, date_de_reference_AMC, codecompedi)
                            End If
                        End If
                    End If
                End If


                '  *****
                '  Utilise-t-on le STS pour ce contrat ?

                If widentct <> 0 Then
                    ' utilisationSTS is left unchanged when widentct is 0. Otherwise it is True
                    ' only if PSutilisationSTS is set, a row is current, activationsts is not "N",
                    ' and the reading mode is at least 2. Because EOF is tested in the outer If,
                    ' activationsts is read only from a current row.
                    If PSutilisationSTS = False Or wsnapmut.EOF = True Then
                        utilisationSTS = False
                    Else
                        If videsinull(wsnapmut.Fields("activationsts")) = "N" Or VITALE_TYPE_LECTURE < 2 Then
                            utilisationSTS = False
                        Else
                            utilisationSTS = True
                        End If
                    End If
                End If

                ' Detailed filling happens only in reading mode 2, and only when the FSE is not
                ' enriched or a convention was found. Any other case takes the final Else, which
                ' copies the parameters as given.
                If VITALE_TYPE_LECTURE = 2 And (fseEnrichie = False Or convention_trouvee = True) Then
                    ' Routage, type et critère secondaire
                    If parametresComplementaire.reponseDevaforableAccordAMO Then
                        ' "D" is set when reponseDevaforableAccordAMO is True, and a single space
                        ' otherwise.
                        Strfse.facfse.ident.cc.nonaccordAMO = "D"
                    Else
                        Strfse.facfse.ident.cc.nonaccordAMO = " "
                    End If

                    ' Default "4". An AMO forcing "N" without CMU, or fiche data, gives "0". A
                    ' presented attestation (1) is tested last and gives "2". Example: forcing N,
                    ' topcmu False, attestation 1 gives "2".
                    Strfse.facfse.ident.cc.piecejustif = "4"

                    If (siforcageAMO("N") = True And Strfse.facfse.ident.topcmu = False) Or (parametresComplementaire.tagDonneesFiches = True) Then
                        Strfse.facfse.ident.cc.piecejustif = "0"
                    End If
                    If CInt(parametresComplementaire.attestationPresentee) = 1 Then
                        Strfse.facfse.ident.cc.piecejustif = "2"
                    End If

                    If parametresComplementaire.priseEnCharge = True Then
                        ' The typed reference is stored in upper case. A cancelled box gives an
                        ' empty string.
                        Strfse.facfse.ident.cc.referencejustif = UCase(InputBox("Saisissez la référence de prise en charge par l'Assurance complémentaire", "TransCAM"))
                    End If

                    ' Mutuelle data present: every row read is guarded by EOF. On an empty
                    ' snapshot the caller's domaine, hote and routage are used, and "" and 0 go to
                    ' traiteaiguillagests.
                    If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbmutuelle > 0 Then
                        Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                        ' réponse inversée car je pose la question : "le contrat a-t-il déjà été analysé"
                        ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, widentct, "", parametresComplementaire.codeSTS, If(wsnapmut.EOF, "", videsinull(wsnapmut.Fields("aiguillageSTS"))), If(wsnapmut.EOF, 0, zerosinull(wsnapmut.Fields("attestationpapier"))), aiguillagests, wsnapmut)
                        parametresComplementaire.codeSTS = aiguillagests
                        Strfse.facfse.ident.cc.aiguillage = aiguillagests
                        ' STSidentModule changes only when the switching result is not blank.
                        If Trim(Strfse.facfse.ident.cc.aiguillage) <> "" Then Strfse.facfse.ident.STSidentModule = Strfse.facfse.ident.cc.aiguillage
                        Strfse.facfse.ident.cc.contratEDI = ""
                        Strfse.facfse.ident.cc.domaine = If(wsnapmut.EOF, parametresComplementaire.domaine, Mutuelles.traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee))
                        Strfse.facfse.ident.cc.hote = If(wsnapmut.EOF, parametresComplementaire.hote, Mutuelles.traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee)))
                        ' A modified contract routed "RO" with no indicator gets "01" before
                        ' traiteindictrt reads it.
                        If cbvcontratmodifie And parametresComplementaire.indicateurDeTraitement = "" And parametresComplementaire.routage = "RO" Then
                            parametresComplementaire.indicateurDeTraitement = "01"
                        End If
                        ' traiteindictrt reads the row's attestationpapier and typeaccord, and is
                        ' called only when widentct > 0.
                        If widentct > 0 Then
                            Strfse.facfse.ident.cc.indictrt = Mutuelles.traiteindictrt(Strfse.facfse.ident.cc.modegestion, Not cbvcontratmodifie, parametresComplementaire.index_beneficiaire, parametresComplementaire.attestationPresentee, parametresComplementaire.tagDonneesFiches, parametresComplementaire.indicateurDeTraitement, videsinull(wsnapmut.Fields("attestationpapier")), videsinull(wsnapmut.Fields("typeaccord")))
                        End If

                        ' With avecAdrMutuelle and a current row, numeroAMC is replaced by the
                        ' row's Numcontrat.
                        If Strfse.facfse.ident.avecAdrMutuelle = True AndAlso Not wsnapmut.EOF Then
                            Strfse.facfse.ident.cc.numeroAMC = wsnapmut.Fields("Numcontrat").Value
                        End If
                        Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent
                        Strfse.facfse.ident.cc.Routage = If(wsnapmut.EOF, parametresComplementaire.routage, Mutuelles.traiteroutage(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee)))
                        Strfse.facfse.ident.cc.service = ""
                        Strfse.facfse.ident.cc.typeservice = ""

                        ' The card entry is looked up one year before date_de_reference_AMO. When
                        ' one is found, its contract and indicator are overwritten and modegestion
                        ' is forced to 1.
                        windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, DateAdd(Microsoft.VisualBasic.DateInterval.Year, -1, date_de_reference_AMO))

                        If windcomp > 0 Then

                            VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_IDENT) = RTrim(parametresComplementaire.contrat)
                            VITALE.cbenef(parametresComplementaire.index_beneficiaire).mutuelle(windcomp).Fields(VITALE_MUT_INDICTRT) = parametresComplementaire.indicateurDeTraitement
                            Strfse.facfse.ident.cc.modegestion = 1

                        End If

                    Else
                        ' Le contrat ne correspond pas à un droit du bénéficiaire sauf si la 3eme ligne est renseignée
                        If VITALE.cbenef(parametresComplementaire.index_beneficiaire).nbdonneescomp > 0 Then
                            ' This path requires widentct > 0. Switching input, EDI contract,
                            ' service and service type come from the first donneescomp entry.
                            ' Routing "RO" gives modegestion 1; anything else gives 2.
                            If widentct > 0 Then
                                Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                                ret = traiteaiguillagests(3, Not cbvcontratmodifie, parametresComplementaire.attestationPresentee, widentct, VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_AIGUILLAGESTS), parametresComplementaire.codeSTS, videsinull(wsnapmut.Fields("aiguillageSTS")), zerosinull(wsnapmut.Fields("attestationpapier")), aiguillagests, wsnapmut)
                                parametresComplementaire.codeSTS = aiguillagests
                                Strfse.facfse.ident.cc.domaine = Mutuelles.traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                                Strfse.facfse.ident.cc.hote = Mutuelles.traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee))
                                Strfse.facfse.ident.cc.aiguillage = parametresComplementaire.codeSTS
                                Strfse.facfse.ident.cc.contratEDI = VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_COMPEDI)
                                Strfse.facfse.ident.cc.indictrt = Mutuelles.traiteindictrt(Strfse.facfse.ident.cc.modegestion, Not cbvcontratmodifie, parametresComplementaire.index_beneficiaire, parametresComplementaire.attestationPresentee, parametresComplementaire.tagDonneesFiches, parametresComplementaire.indicateurDeTraitement, videsinull(wsnapmut.Fields("attestationpapier")), videsinull(wsnapmut.Fields("typeaccord")))
                                Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent
                                Strfse.facfse.ident.cc.Routage = Mutuelles.traiteroutage(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee))
                                Strfse.facfse.ident.cc.service = VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_SERVICESSTS)
                                Strfse.facfse.ident.cc.typeservice = VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_TYPSERVSTS)
                                Strfse.facfse.ident.cc.identifiantassureAMC = UCase(parametresComplementaire.noAssureAMC)

                                If Strfse.facfse.ident.cc.Routage = "RO" Then
                                    Strfse.facfse.ident.cc.modegestion = 1
                                Else
                                    Strfse.facfse.ident.cc.modegestion = 2
                                End If

                                ' The date one year back uses date_de_reference_AMC in mode 2 and
                                ' date_de_reference_AMO in mode 1. The entry found receives the
                                ' contract, adherent, routing, domain, indicator and host from the
                                ' parameters.
                                If Strfse.facfse.ident.cc.modegestion = 2 Then
                                    windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, DateAdd(Microsoft.VisualBasic.DateInterval.Year, -1, date_de_reference_AMC))
                                Else
                                    windcomp = inddroitscomp140(parametresComplementaire.index_beneficiaire, DateAdd(Microsoft.VisualBasic.DateInterval.Year, -1, date_de_reference_AMO))
                                End If

                                If windcomp > 0 Then
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2) = parametresComplementaire.contrat
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ADHERENT) = parametresComplementaire.noAdherent
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ROUTAGE) = parametresComplementaire.routage
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_DOMAINE) = parametresComplementaire.domaine
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_INDICTRT) = parametresComplementaire.indicateurDeTraitement
                                    VITALE.cbenef(parametresComplementaire.index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_IDENTHOTE) = parametresComplementaire.hote
                                    ' STS use is decided again with the same rule as above, adding
                                    ' widentct = 0 to the conditions that turn it off.
                                    If PSutilisationSTS = False Or wsnapmut.EOF = True Or widentct = 0 Then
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
                        End If
                    End If

                Else
                    ' Tarification cette STS et pas en CCAM
                    Strfse.facfse.ident.cc.contrat = RTrim(parametresComplementaire.contrat)
                    ' Reached outside reading mode 2, or with an enriched FSE and no convention
                    ' found. Routing and contract are taken as given.
                    Strfse.facfse.ident.cc.Routage = parametresComplementaire.routage
                    ' An enriched FSE copies domaine, hote and codeSTS, and derives modegestion
                    ' from routage. Otherwise modegestion is 1, switching is cleared, and domain
                    ' and host are derived from wsnapmut.
                    If fseEnrichie = True Then
                        Strfse.facfse.ident.cc.domaine = parametresComplementaire.domaine
                        Strfse.facfse.ident.cc.hote = parametresComplementaire.hote
                        Strfse.facfse.ident.cc.aiguillage = parametresComplementaire.codeSTS
                        Strfse.facfse.ident.cc.contratEDI = ""
                        If Strfse.facfse.ident.cc.Routage = "RO" Then
                            Strfse.facfse.ident.cc.modegestion = 1
                        Else
                            Strfse.facfse.ident.cc.modegestion = 2
                        End If
                    Else
                        Strfse.facfse.ident.cc.modegestion = 1
                        ' ou bien code sts
                        Strfse.facfse.ident.cc.aiguillage = ""
                        Strfse.facfse.ident.cc.contratEDI = ""
                        Strfse.facfse.ident.cc.domaine = Mutuelles.traitedomaine(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
                        Strfse.facfse.ident.cc.hote = Mutuelles.traitehote(wsnapmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, CInt(parametresComplementaire.attestationPresentee))

                    End If


                    ' The indicator, adherent number and upper-cased AMC insured id are taken from
                    ' the parameters, and both service fields are cleared.
                    Strfse.facfse.ident.cc.indictrt = parametresComplementaire.indicateurDeTraitement
                    Strfse.facfse.ident.cc.noadherent = parametresComplementaire.noAdherent

                    Strfse.facfse.ident.cc.identifiantassureAMC = UCase(parametresComplementaire.noAssureAMC)
                    Strfse.facfse.ident.cc.service = ""
                    Strfse.facfse.ident.cc.typeservice = ""


                End If
            End If

        End If
        ' Reached on every path except the avecAdr exit and a refused convention handler.
        gererContratsComplementaires = True
    End Function

End Module
