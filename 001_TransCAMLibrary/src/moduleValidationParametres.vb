' Validates the data entered for a new care sheet and decides whether it is billed in third-party
' payment on the mandatory part (tpAMO), on the complementary part (tpAMC), and whether DRE is
' used. It covers four entry paths: a read Vitale card, a degraded patient without card, the
' mandatory accident/ALD answers, and a manually typed complementary contract. The routines share
' module-level globals and set them for the calculations that follow: Strfse.facfse (the care
' sheet being built), the VITALE card structures, benec, widentct, the reference dates and the
' settings read from the tcecini profile file. valider_parametres_vitale runs the card checks,
' loads the patient and draft data, recomputes totals, and then calls positionnement_tiers_payant
' to decide the final payment flags. Most routines stop at the first failed check, show a MsgBox
' and return False, or return a result flagged as an error.
Imports TransCAM_Library
Imports structures_publiques_cartevitale
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Public procedures that check the care-sheet parameters. They work on shared global state, not on
''' their own fields, so the order in which callers invoke them matters.
''' </summary>
Module moduleValidationParametres

    ''' <summary>
    ''' Raises tpAMO and tpAMC through a fixed sequence of rules, and each rule can only set them to
    ''' True, never back to False. So a flag that is True on entry stays True. DRE is the one output
    ''' that can also be lowered: a management mode of 1 clears it, and it is reset from the profile
    ''' file. Some rules also set Strfse.facfse.ident.topcmu and call majongpat so the patient tab
    ''' matches the new state.
    ''' </summary>
    Public Sub positionnement_tiers_payant(ByVal paramsTiersPayant As parametresPositionnementTiersPayant, ByRef tpAMO As Boolean, ByRef tpAMC As Boolean _
                                           , ByRef DRE As Boolean)

        'Déclaration des variables
        Dim wrep As Integer

        ' The complementary contract number for this beneficiary at the reference date. It is
        ' compared with the CMU constants below and with one specific contract number.
        Dim no_contrat_AMO As String
        no_contrat_AMO = vbcartevitale.nocontratcomp(paramsTiersPayant.index_beneficiaire, paramsTiersPayant.wdref, Strfse.facfse.ident.en_AME)

        ' Both parts go to third-party payment when complementary rights are open ("O") and the
        ' contract is a CMU contract, the "       R" contract, or a coordinated CMU complementary
        ' (only when the patient has not abandoned CMU). VB's And does not short-circuit, so
        ' voirdroitscomp is evaluated in every case.
        If ((vbcartevitale.voirdroitscomp(paramsTiersPayant.index_beneficiaire, paramsTiersPayant.wdref, Strfse.facfse.ident.en_AME, Date.MinValue) = "O") And (no_contrat_AMO = NO_CONTRAT_CMU Or no_contrat_AMO = NO_CONTRAT_CMU_BIS Or no_contrat_AMO = "       R" Or (cmuabandon = False And getTypeCMU() = typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne))) Then
            tpAMO = True
            ' The complementary flag is forced only when it was not already requested. In that
            ' case topcmu is set and the patient display is refreshed before tpAMC is raised.
            If tpAMC = False Then
                Strfse.facfse.ident.topcmu = True
                interface_librairie.majongpat()
                tpAMC = True
            End If
        End If
        ' This contract number always forces both flags, whatever the earlier tests gave.
        If no_contrat_AMO = "75500017" Then tpAMO = True : tpAMC = True

        ' The CMU contract check runs only when a complementary contract was entered and not
        ' cancelled. cbvforcagecmu enters the block even when contratCMU140 returns False, and
        ' wrep then keeps whatever contratCMU140 left in it.
        If paramsTiersPayant.complementaire_indiquee = True And paramsTiersPayant.mutuelleAnnulee = False Then
            Dim wnumlienumaro As String = ""
            Dim wprisechargemut As String = ""
            If vbcartevitale.contratCMU140(paramsTiersPayant.index_beneficiaire, wrep, Strfse.facfse.ident.cc.modegestion, wprisechargemut, wnumlienumaro, paramsTiersPayant.wdref, "") Or cbvforcagecmu Then
                ' How the wrep codes act: 10 and 11 set only tpAMO. 30 sets nothing. 31 sets all
                ' three flags only when the separate complementary answer is 6 or the management
                ' mode is 1. Any other code, for example 20, sets tpAMO, topcmu and tpAMC.
                If wrep = 10 Or wrep = 11 Then
                    tpAMO = True
                End If
                If wrep <> 10 And wrep <> 11 And wrep <> 30 Then
                    If wrep = 31 Then
                        If ssvfse.repcomplementaireseparee = 6 Or Strfse.facfse.ident.cc.modegestion = 1 Then
                            tpAMO = True
                            Strfse.facfse.ident.topcmu = True
                            tpAMC = True
                        End If
                    Else
                        tpAMO = True
                        Strfse.facfse.ident.topcmu = True
                        tpAMC = True
                    End If
                End If
                ' The patient display is refreshed on each path through this block, even when no
                ' flag changed.
                interface_librairie.majongpat()
            End If
        End If

        'Le cas particulier des mutuelles complémentaires indiquées dans l'ADR
        If Strfse.facfse.ident.cc.modegestion = 1 Then
            ' With management mode 1, DRE is cleared here, before the later rules have a chance to
            ' set it again.
            DRE = False
        End If

        ' The user is offered complementary third-party payment only when the contract was not
        ' changed by hand, the mode is 1, no processing indicator is set yet, tpAMC is still off
        ' and the contract is not an ACS one. Answering Yes raises both flags.
        If cbvcontratmodifie = False Then
            If Strfse.facfse.ident.cc.modegestion = 1 Then
                If Trim(Strfse.facfse.ident.cc.indictrt) = "" And paramsTiersPayant.complementaire_indiquee = True And tpAMC = False And estcontratcompACS(paramsTiersPayant.index_beneficiaire, Strfse.facfse.ident.en_AME) = "" Then
                    Dim msg = "Un tiers payant sur la part complémentaire est possible." & vbLf & vbCr & "Voulez-vous faire du tiers payant sur la part complémentaire ?"
                    If MsgBox(msg, MsgBoxStyle.YesNo, "Choix patient") = MsgBoxResult.Yes Then
                        tpAMO = True
                        tpAMC = True
                    End If
                End If
            End If
        End If

        ' widentct is the global agreement id, filled by the contract lookup. A positive id for a
        ' patient under the referring-doctor agreement gives full third-party payment.
        If paramsTiersPayant.medecin_referent = True And widentct > 0 Then
            tpAMO = True
            tpAMC = True
        End If

        ' A negative agreement id still gives full third-party payment when the sheet is an
        ' enriched FSE.
        If paramsTiersPayant.complementaire_indiquee = True And widentct < 0 And ssvfse.fseEnrichie = True Then
            tpAMO = True
            tpAMC = True
        End If

        ' The agreement recordset must be present, because its "typeaccord" field decides full
        ' third-party payment. videsinull turns a null field into an empty string, so a missing
        ' value just fails the "T" test.
        If paramsTiersPayant.complementaire_indiquee = True And widentct > 0 And paramsTiersPayant.wsnapmut IsNot Nothing Then
            'Pour les cartes dégradées, les données du SSV ont été copiées dans la table générée
            'donc plus de nullité dans la requête qui plante sans lecture de carte
            If videsinull(paramsTiersPayant.wsnapmut.Fields("typeaccord")) = "T" Then
                tpAMO = True
                tpAMC = True
                ' In mode 2 with DRE still off, DRE is taken from the "avecDRE" option (default 0,
                ' which gives False) unless the enriched FSE is in use. That case deliberately
                ' leaves DRE unchanged.
                If Strfse.facfse.ident.cc.modegestion = 2 And DRE = False Then
                    'Bug ACS FSE enrichie
                    If ssvfse.utiliserFseEnrichie() Then

                    Else
                        DRE = CBool(GetPrivateProfileint("options", "avecDRE", 0, tcecini))
                    End If
                End If
            End If
        End If

        ' The rules below apply only when a beneficiary is selected (benec > 0).
        If benec > 0 Then
            ' The "tiersPayantAMO" option, default 0, makes a read card enough for mandatory
            ' third-party payment. Migrant situations get it only when the reference is not
            ' outside AMO rights, which matches the FSE check.
            Dim avec_tpmut As Boolean = CBool(GetPrivateProfileint("options", "tiersPayantAMO", 0, tcecini))
            If paramsTiersPayant.avecVitale = True And avec_tpmut = True Then
                If Strfse.facfse.ident.autreSituationDeMigrant Then
                    'Cohérence avec le contrôle FSE
                    If vbcartevitale.referencehorsdroitsAMO(paramsTiersPayant.wdref, True, -1) = False Then tpAMO = True
                Else
                    tpAMO = True
                End If
            End If

            ' For practitioner type "R", ACS patients get mandatory third-party payment except in
            ' a work accident, unless field 13 of the current practitioner situation is "21".
            If typps = "R" And situcps(situec).Fields(13) <> "21" Then
                If Strfse.facfse.ident.ACS Then
                    If paramsTiersPayant.accidentDeTravail = False Then
                        tpAMO = True
                    End If
                End If
            End If

            'Nouvelle gestion ACS : une seule date AMO pour tout le dossier
            If Strfse.facfse.ident.ACScontratTPI <> "" Then
                If paramsTiersPayant.accidentDeTravail = False Then
                    tpAMO = True
                End If

                If paramsTiersPayant.pas_de_tiers_payant_complementaire = False Then
                    tpAMC = True
                End If
            End If

            'Limitation part AMO ACS pour les ALD
            If paramsTiersPayant.ald Then tpAMO = True
        End If

        ' In mode 2, when complementary third-party payment is on and no service line has been
        ' entered yet, DRE is switched on. The enriched FSE path is the exception and leaves DRE
        ' unchanged.
        If Strfse.facfse.ident.cc.modegestion = 2 Then
            If Strfse.saisiefse(0).prestasaisie = "" Then
                If tpAMC Then
                    If ssvfse.utiliserFseEnrichie() Then

                    Else
                        DRE = True
                    End If

                End If
            End If
        End If

        ' This is the last rule. For these sheets tpAMO ends up True whatever came before.
        If Strfse.facfse.ident.victimeAttentat Or Strfse.facfse.ident.fseAnonyme Then
            'Avis HSL ou FSE anonyme donc pas de DRE envisageable
            tpAMO = True
        End If

    End Sub
    ''' <summary>
    ''' Prepares a patient without a Vitale card (degraded mode). It refuses an unknown beneficiary
    ''' or regime 09, resets complementary requests, asks the accident question, fixes the
    ''' referring-doctor status, and then applies the ADR data to VITALE beneficiary 1 when the ADR
    ''' query succeeded. It returns False on any refusal or cancellation, otherwise True.
    ''' </summary>
    Public Function valider_parametres_degrade(ByVal parametresDegrade As parametresDegradeStructure)
        Dim wrep As MsgBoxStyle
        Const which As String = "Attention!"

        ' Card data is dropped first, so that everything that follows comes from the patient
        ' database.
        enleve_vitale()

        ' benec = 0 means no beneficiary is selected, and no care sheet can be built from that.
        If benec = 0 Then
            MsgBox("Données patient invalides pour une feuille de soins")
            Return False
        End If

        ' Care-sheet data is loaded before the base patient info is read, and that info is needed
        ' for the regime and referring-doctor checks.
        interface_librairie.chdonfds()

        Dim donnees_patient_base = interface_librairie.getInfosPatientBase()

        If donnees_patient_base.regime = "09" Then
            MsgBox("Les spécificités du régime 09 (Banque de France) ont disparu" & vbCrLf & "(bénéficiaires rattachés au régime des fonctionnaires)" & vbCrLf _
                   & "Vous ne pouvez pas facturer avec cette carte")
            Return False
        End If

        interface_librairie.majongpat()
        razdonnesspatient()
        ' A complementary third-party or DRE request left from before is cleared and the STS data
        ' is reinitialised. The user is told about the reset.
        If parametresDegrade.tpAmc Or parametresDegrade.DRE = True Then
            MsgBox("Les demandes de tiers payant complémentaire sont réinitialisées")
            donfds.initSTSfds()
            If parametresDegrade.tpAmc Then
                parametresDegrade.tpAmc = False
            End If
            If parametresDegrade.DRE Then
                parametresDegrade.DRE = False
            End If
        End If

        Dim libacc = ""
        ' The accident question is asked only when no answer is stored yet (0). The style OkCancel
        ' Or AbortRetryIgnore gives 1 Or 2 = 3, which is the Yes/No/Cancel button set.
        ' vbDefaultButton3 makes Cancel the default.
        If parametresDegrade.etat_accident = 0 Then
            libacc = "Choix d'un nouveau patient pour une feuille de soins" & Chr(13) & Chr(10) & Chr(13) & Chr(10) _
                & "S'agit-il d'un accident de droit commun causé par un tiers ?"
            wrep = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or vbQuestion Or vbDefaultButton3
            Select Case MsgBox(libacc, wrep, which)
                ' Cancel leaves the accident state undefined and stops validation.
                Case MsgBoxResult.Cancel
                    parametresDegrade.etat_accident = etatAccident.Non_defini
                    Return False
                Case MsgBoxResult.No
                    Strfse.facfse.ident.accfse = "N"
                    parametresDegrade.etat_accident = etatAccident.Non_accident
                Case MsgBoxResult.Yes
                    Strfse.facfse.ident.accfse = "O"
                    parametresDegrade.etat_accident = etatAccident.En_accident
            End Select
        End If

        'Choix du médecin référent
        If bloc1cps.Fields IsNot Nothing Then
            ' The patient counts as under the referring-doctor agreement only when the database
            ' referring doctor equals field 2 of the practitioner card block and the
            ' referring-doctor option is on. If that block has no fields, the status is always
            ' False.
            If donnees_patient_base.medecinReferent = bloc1cps.Fields(2) And medecinreferent = True Then
                Strfse.facfse.ident.patientmedecinreferent = True
                parametresDegrade.conventionMedecinReferent = True
            Else
                Strfse.facfse.ident.patientmedecinreferent = False
                parametresDegrade.conventionMedecinReferent = False
            End If
        Else
            Strfse.facfse.ident.patientmedecinreferent = False
            parametresDegrade.conventionMedecinReferent = False
        End If

        ' identpatient is the global current-patient id. It is set before the ADR data is merged.
        identpatient = interface_librairie.getIdentifiantPatientCourantBase()

        ' Field counts are set for the insured block and for beneficiary 1, so later code that
        ' reads VITALE sees blocks of the expected size.
        VITALE.assure.FieldsCount = 14
        VITALE.benef(1).FieldsCount = 18

        chargerconstcompunquarante()

        ' The ADR data is used only after a successful ADR query. useDifferencesGenerales chooses
        ' whether the work-accident, AMO service and AMO/CC period data are copied, and
        ' useDifferencesMutuelle does the same for the mutual blocks. Everything goes into
        ' beneficiary index 1.
        If statutAdr = structures_publiques_librairie.statutAdrType.Succès Then
            If parametresDegrade.useDifferencesGenerales = True Then
                VITALE.accidenttravail = ADR_accidentTravail
            End If
            Dim index_beneficiaire As Integer = 1
            If parametresDegrade.useDifferencesGenerales = True Then
                VITALE.benef(index_beneficiaire).Fields(VITALE_SERVICE_AMO) = ADR_beneficiaire.Fields(VITALE_SERVICE_AMO)
                VITALE.benef(index_beneficiaire).Fields(VITALE_DEBUT_SERVICE_AMO) = ADR_beneficiaire.Fields(VITALE_DEBUT_SERVICE_AMO)
                VITALE.benef(index_beneficiaire).Fields(VITALE_FIN_SERVICE_AMO) = ADR_beneficiaire.Fields(VITALE_FIN_SERVICE_AMO)
                VITALE.amofamille = ADR_amoFamille
                VITALE.cbenef(index_beneficiaire).nbperdamo = CShort(ADR_nbPerAmo)
                VITALE.cbenef(index_beneficiaire).perdamo = ADR_perdAmo
            End If
            If parametresDegrade.useDifferencesGenerales = True Then
                VITALE.cbenef(index_beneficiaire).nbpercc = CShort(ADR_nbPerCc)
                VITALE.cbenef(index_beneficiaire).percc = ADR_percc
            End If
            If parametresDegrade.useDifferencesMutuelle = True Then
                VITALE.cbenef(index_beneficiaire).nbmutuelle = CShort(ADR_infosComplementaires.nbPerMutuelle)
                VITALE.cbenef(index_beneficiaire).nbpermutuelle = CShort(ADR_infosComplementaires.nbPerMutuelle)
                VITALE.cbenef(index_beneficiaire).mutuelle = ADR_infosComplementaires.mutuelles
                VITALE.cbenef(index_beneficiaire).perdmut = ADR_infosComplementaires.permuts
                VITALE.cbenef(index_beneficiaire).nbrufcomp = CShort(ADR_nbrufcomp)
                VITALE.cbenef(index_beneficiaire).rufcomp = ADR_rufcomp
                'La complémentaire est préférée aux données ADR
                If ADR_infosComplementaires.nbPerMutuelle > 0 Or estcontratcompACS(CShort(index_beneficiaire), parametresDegrade.AME) <> "" Then
                    Strfse.facfse.ident.avecAdrMutuelle = True
                    Strfse.facfse.ident.cc.piecejustif = ADR_infosComplementaires.PieceJustificative
                End If

                ' This complementary organisation number only sets the AME flag and skips the
                ' contract handling below.
                If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500025" Then
                    parametresDegrade.AME = True
                Else
                    ' The payment flags are mirrored into Strfse as booleans and as "O"/"N"
                    ' strings, because gererContratsComplementaires works on Strfse and not on
                    ' parametresDegrade.
                    interface_librairie.majongpat()
                    Strfse.facfse.ident.tpAmo_b = parametresDegrade.tpAmo
                    Strfse.facfse.ident.tpamo = IIf(Strfse.facfse.ident.tpAmo_b = True, "O", "N")
                    Strfse.facfse.ident.tpAmc_b = parametresDegrade.tpAmc
                    Strfse.facfse.ident.tpcomp = IIf(Strfse.facfse.ident.tpAmc_b = True, "O", "N")
                    Strfse.facfse.ident.en_AME = parametresDegrade.AME
                    ' The ADR contract is described with routing "RO" and no adherent, host,
                    ' domain or secondary criterion. The reference date is the ADR date.
                    Dim parametresComplementaire As New parametresComplementaireStructure
                    parametresComplementaire.dateDeReference = ADR_refDate
                    parametresComplementaire.forcageTopM = False
                    parametresComplementaire.index_beneficiaire = 1
                    parametresComplementaire.noAdherent = ""
                    parametresComplementaire.contrat = ADR_infosComplementaires.Num_OrganismeComplementaire
                    parametresComplementaire.domaine = ""
                    parametresComplementaire.routage = "RO"
                    parametresComplementaire.indicateurDeTraitement = ADR_infosComplementaires.IndicateurDeTraitement
                    parametresComplementaire.hote = ""
                    parametresComplementaire.codeSTS = ADR_infosComplementaires.AiguillageSTS
                    parametresComplementaire.noAssureAMC = ""
                    parametresComplementaire.numeroAMC = ADR_infosComplementaires.ServiceSTS
                    parametresComplementaire.type = ADR_infosComplementaires.Type_AMC
                    parametresComplementaire.critSec = ""
                    parametresComplementaire.debutValidite = ADR_infosComplementaires.Debut
                    parametresComplementaire.finValidite = ADR_infosComplementaires.Fin
                    parametresComplementaire.tagDonneesFiches = False
                    parametresComplementaire.attestationPresentee = False 'le numéro ADR ne permet pas de préciser si une attestation papier a été présentée
                    parametresComplementaire.priseEnCharge = False
                    parametresComplementaire.reponseDevaforableAccordAMO = False
                    ' The flags are copied back from Strfse on both failure and success, so the
                    ' caller sees whatever state the contract handling left.
                    If gererContratsComplementaires(parametresDegrade.droits_mutuelle, parametresComplementaire) = False Then
                        parametresDegrade.tpAmo = Strfse.facfse.ident.tpAmo_b
                        parametresDegrade.tpAmc = Strfse.facfse.ident.tpAmc_b
                        Return False
                    End If
                    parametresDegrade.tpAmo = Strfse.facfse.ident.tpAmo_b
                    parametresDegrade.tpAmc = Strfse.facfse.ident.tpAmc_b
                End If
            End If
        End If

        Return True

    End Function


    ''' <summary>
    ''' Makes sure the accident question has an answer before billing. It asks only when the state
    ''' is undefined, using Yes/No/Cancel (1 Or 2 = 3) with Cancel as the default. Cancel returns
    ''' False. Otherwise accfse becomes "O" for an accident and "N" in every other case.
    ''' </summary>
    Public Function validerAccident(ByVal parametresVitale As parametresVitaleStructure) As Boolean

        Dim libacc As String

        If parametresVitale.etat_accident = etatAccident.Non_defini Then
            Dim msgbox_title = "Attention "
            libacc = "Réponse à la question ACCIDENT Obligatoire" & Chr(13) & Chr(10) & Chr(13) & Chr(10) _
                & "S'agit-il d'un accident de droit commun causé par un tiers ?"
            Dim wrep As MsgBoxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or vbQuestion Or vbDefaultButton3
            Select Case MsgBox(libacc, wrep, msgbox_title)
                Case MsgBoxResult.Cancel
                    Return False
                Case MsgBoxResult.No
                    parametresVitale.etat_accident = etatAccident.Non_accident
                Case MsgBoxResult.Yes
                    parametresVitale.etat_accident = etatAccident.En_accident
            End Select
        End If

        If parametresVitale.etat_accident = etatAccident.En_accident Then
            Strfse.facfse.ident.accfse = "O"
        Else
            Strfse.facfse.ident.accfse = "N"
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same pattern for the ALD question. It is asked only when the beneficiary has an ALD contract
    ''' and no answer is stored. aldfse becomes "O" only for En_ald, and "N" in any other case,
    ''' including when the patient has no ALD contract.
    ''' </summary>
    Public Function validerAld(ByVal parametresVitale As parametresVitaleStructure) As Boolean

        Dim libacc As String

        If parametresVitale.contrat_ald = True And parametresVitale.etat_ald = etatAld.Non_defini Then
            Dim msgbox_title = "Attention "
            libacc = "Réponse à la question soins en rapport avec le protocole ALD Obligatoire" & Chr(13) & Chr(10) & Chr(13) & Chr(10) _
               & "Les soins sont-ils en rapport avec le protocole ALD ?" & Chr(13) & Chr(10) _
               & "Si certains soins sont en rapport et d'autres sans rapport, Vous pourrez choisir dans le détail de la ligne" & Chr(13) & Chr(10)
            Dim wrep As MsgBoxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or vbQuestion Or vbDefaultButton3
            Select Case MsgBox(libacc, wrep, msgbox_title)
                Case MsgBoxResult.Cancel
                    Return False
                Case MsgBoxResult.No
                    parametresVitale.etat_ald = etatAld.Non_ald
                Case MsgBoxResult.Yes
                    parametresVitale.etat_ald = etatAld.En_ald
            End Select
        End If

        If parametresVitale.etat_ald = etatAld.En_ald Then
            Strfse.facfse.ident.aldfse = "O"
        Else
            Strfse.facfse.ident.aldfse = "N"
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the accident check and then the ALD check, and stops at the first refusal. ALD comes
    ''' second because the carry-over below needs aldfse to be set already.
    ''' </summary>
    Public Function valider_parametres_obligatoires(ByVal index_beneficiaire As Short, ByRef parametresVitale As parametresVitaleStructure) As Boolean

        If Not validerAccident(parametresVitale) Then Return False
        If Not validerAld(parametresVitale) Then Return False

        'validation des prestations deja saisies avec le choix Ald
        If IsDate(Strfse.saisiefse(0).datesaisie) AndAlso (Strfse.saisiefse(0).prestasaisie <> "" And interface_entree_vitale.voirald(index_beneficiaire, date_de_reference_AMO, CDate(Strfse.saisiefse(0).datesaisie)) <> "0") Then
            If MsgBox("Voulez-vous reporter le choix ald sur toutes les lignes d'actes déjà saisies ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Service lines are held in slots 0 to 201 and filled from the start. The first
                ' empty service marks the end, so an empty sheet changes nothing.
                For wcpsa0 As Short = 0 To 201
                    If Strfse.saisiefse(wcpsa0).prestasaisie = "" Then Exit For
                    Strfse.saisiefse(wcpsa0).ald = Strfse.facfse.ident.aldfse
                    If parametresVitale.aldParActe = True Then
                        Strfse.saisiefse(wcpsa0).wald = Strfse.facfse.ident.aldfse
                    End If
                Next wcpsa0
                If parametresVitale.aldParActe = True Then
                    Dim nbActes = getNbPrestationsLigne(0)
                    For l As Integer = 1 To nbActes
                        Strfse.facfse.prest(l).ald = Strfse.facfse.ident.aldfse
                    Next
                End If
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Main validation for a patient read from a Vitale card. The steps run in this order: set the
    ''' beneficiary, handle coordinated third-party payment, check the regime and the complementary
    ''' contract and its dates against the reference date, apply the contract via
    ''' gererContratsComplementaires, load the patient and draft data, recompute totals, and finally
    ''' decide the payment flags with positionnement_tiers_payant. The routine returns False at the
    ''' first refusal and True once everything is positioned.
    ''' </summary>
    Public Function valider_parametres_vitale(ByVal index_beneficiaire As Short, ByRef parametresVitale As parametresVitaleStructure _
                                               , ByRef parametresComplementaire As parametresComplementaireStructure _
                                               , ByRef medecin_sncf As Boolean, ByVal cmuAbandon As Boolean) As Boolean

        'CMuAbandon= true:l'utilisateur indique que le patient a abandonné son contrat pour revenir à la caisse
        'CMuAbandon= false:cas normal vitale=carte valide

        Dim tmp_date_de_reference_AMO As Date

        ' benec, the global current beneficiary, is set first because the helpers called later
        ' read it.
        benec = index_beneficiaire

        'Pas d'AMC pour tous les régimes U-1
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CODE_GESTION) = "70" Or VITALE.assure.Fields(VITALE_CODE_REGIME) = "17" Then
            Strfse.facfse.ident.autreSituationDeMigrant = True
        Else
            Strfse.facfse.ident.autreSituationDeMigrant = False
        End If

        Dim tpcoord As Boolean
        Dim afmtpcoord As Boolean = False

        ' Coordinated third-party payment may rewrite the contract and routing through the
        ' parameters, and afmtpcoord receives the top-M forcing. A False result clears the
        ' contract and routing and aborts.
        tpcoord = gererLeTiersPayantCoordonne(index_beneficiaire, afmtpcoord, parametresComplementaire.contrat, parametresComplementaire.modifAutoContrat, parametresComplementaire.routage, Strfse.facfse.ident.en_AME)

        Dim wsnapmut As DAO.Recordset

        If tpcoord = False Then
            parametresComplementaire.contrat = ""
            parametresComplementaire.routage = ""
            Return False
        End If
        wsnapmut = Nothing

        ' The care pathway state is reset before the new card is checked.
        interface_librairie.reinitparcours()

        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "09" Then
            MsgBox("Les spécificités du régime 09 (Banque de France) ont disparu" & vbCrLf & "(bénéficiaires rattachés au régime des fonctionnaires)" & vbCrLf _
                   & "Vous ne pouvez pas facturer avec cette carte")
            Return False
        End If

        ' A contract with no routing is treated as single management ("RO") only if the user
        ' confirms. Otherwise routing stays empty.
        If parametresVitale.complementaire_indiquee And parametresComplementaire.contrat <> "" And parametresComplementaire.routage = "" Then
            If MsgBox("Le code routage n'a pas été spécifié : le contrat indiqué est-il en gestion unique ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                parametresComplementaire.routage = "RO"
            End If
        End If

        ' When the user edited the contract and it is not empty, the STS service data of every
        ' card mutual for this beneficiary is blanked, because it no longer matches the edited
        ' contract.
        If cbvcontratmodifie = True And (parametresComplementaire.contrat = "" And parametresComplementaire.routage = "") = False Then
            If VITALE.cbenef(index_beneficiaire).nbmutuelle > 0 Then
                For wmut As Integer = 1 To VITALE.cbenef(index_beneficiaire).nbmutuelle
                    VITALE.cbenef(index_beneficiaire).mutuelle(wmut).Fields(VITALE_MUT_TYPSERVSTS) = ""
                    VITALE.cbenef(index_beneficiaire).mutuelle(wmut).Fields(VITALE_MUT_SERVICESSTS) = ""
                Next
            End If
            ' An edited contract with no form data and no attestation needs the user to confirm
            ' that a paper attestation was shown. Refusing aborts.
            If parametresComplementaire.tagDonneesFiches = False And parametresComplementaire.attestationPresentee = False Then
                Dim w_rep As Integer
                w_rep = MsgBox("Le contrat a été modifié, vous devez confirmer qu'une attestation de droits a été présentée" & Chr(13) & Chr(10) _
                               & "Confirmez-vous la présence de l'attestation ?", MsgBoxStyle.YesNo)
                If w_rep = MsgBoxResult.Yes Then
                    parametresComplementaire.attestationPresentee = True
                Else
                    Return False
                End If
            End If
        End If

        ' rech_date_AMO may compute a separate AMO reference date into tmp_date_de_reference_AMO.
        ' That value is kept only when the function returns 1, and any other result falls back to
        ' the global AMO reference date.
        Dim w_rechamo = rech_date_AMO(date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse _
                                        , typps, situcps(situec).Fields(13), Strfse.facfse.ident.actes_en_serie = False _
                                        , date_de_reference_AMO, tmp_date_de_reference_AMO _
                                        , VITALE.assure.Fields(VITALE_CODE_REGIME))

        If w_rechamo <> 1 Then
            tmp_date_de_reference_AMO = date_de_reference_AMO
        End If

        If parametresVitale.complementaire_indiquee Then
            If parametresComplementaire.contrat <> "" Then
                'ce controle est normalement inutile puisqu'il est fait lors de la recuperation des droits mutuelles
                If Not IsDate(parametresComplementaire.debutValidite) Then
                    MsgBox("Date de début de validité invalide")
                    Return False
                End If
                If Not IsDate(parametresComplementaire.finValidite) Then
                    MsgBox("Date de fin de validité invalide")
                    Return False
                End If
                ' Processing indicator "01" is accepted only with "RO" routing. The routing is
                ' compared trimmed and upper-cased.
                If UCase(Trim(parametresComplementaire.routage)) <> "RO" And parametresComplementaire.indicateurDeTraitement = "01" Then
                    MsgBox("Code traitement 01 et type de convention (routage) différent de RO")
                    Return False
                End If
            End If

            ' Having a contract marks the patient as abandoned on the sheet.
            If parametresComplementaire.contrat <> "" Then
                Strfse.facfse.ident.abandonpatient = True
            End If

            'Controle sur l'inclusion de la date de référence complémentaire dans les dates de validités

            Dim ddebut_decision As Date
            ' The date the contract must cover is the AMO reference date for "RO" routing and the
            ' AMC reference date for anything else.
            If parametresComplementaire.routage = "RO" Then
                ddebut_decision = tmp_date_de_reference_AMO
            Else
                ddebut_decision = date_de_reference_AMC
            End If

            ' DateDiff counts days from the reference date to the start. With reference on day 10
            ' and start on day 12, it returns 2, which is over 0, so the contract is rejected. A
            ' start on day 10 gives 0 and is accepted.
            If IsDate(parametresComplementaire.debutValidite) AndAlso DateDiff(DateInterval.Day, ddebut_decision, CDate(parametresComplementaire.debutValidite)) > 0 Then
                MsgBox("Contrat complémentaire et date de début postérieure à la date de référence")
                Return False
            End If

            'Avec une date de fin avant la date de référence...
            If IsDate(parametresComplementaire.finValidite) AndAlso DateDiff(DateInterval.Day, ddebut_decision, CDate(parametresComplementaire.finValidite)) < 0 Then
                MsgBox("Contrat complémentaire et date de fin antérieure à la date de référence")
                Return False
            End If

            'Forçage d'une attestation de droit papier sur une carte dégradée
            If cbvcontratmodifie = False Then
                If parametresComplementaire.contrat <> "" Then
                    If IsDate(parametresComplementaire.debutValidite) Then
                        If IsDate(parametresComplementaire.finValidite) Then
                            'etonnant que les structures ne soient pas initialisées.
                            'ca vient d'un contrat lu ET modifié
                            If VITALE.cbenef(index_beneficiaire).nbmutuelle > 0 Then
                                If VITALE.cbenef(index_beneficiaire).nbpermutuelle = 0 Then
                                    VITALE.cbenef(index_beneficiaire).nbpermutuelle = 1
                                    VITALE.cbenef(index_beneficiaire).perdmut = _
                                     New SSVBloc(VITALE.cbenef(index_beneficiaire).nbpermutuelle) {}
                                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields = _
                                     New String(0 To 1) {}
                                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).FieldsCount = 2
                                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Type = 108
                                    ' Dates are stored as year, month, day followed by four zeros,
                                    ' so each value is a 12-character string.
                                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) =
                                     VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
                                    VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) =
                                     VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' ACS contract detection can change AME and the ACS social-AMO flag, and both are used
        ' further on.
        determinecontratACS(index_beneficiaire, parametresVitale.AME, parametresVitale.contratACS_TP_SOCIAL_AMO)

        parametresComplementaire.noAdherent = UCase(parametresComplementaire.noAdherent)
        parametresComplementaire.routage = UCase(parametresComplementaire.routage)

        ' wsnapmut is passed to gererContratsComplementaires and then into the payment-flag
        ' parameters. There, a Nothing value skips the agreement-type rule.
        wsnapmut = Nothing

        ' The contract is applied at the AMO date chosen above, with the top-M forcing coming from
        ' coordinated third-party payment.
        parametresComplementaire.dateDeReference = tmp_date_de_reference_AMO
        parametresComplementaire.forcageTopM = afmtpcoord
        parametresComplementaire.index_beneficiaire = index_beneficiaire

        interface_librairie.majongpat()

        ' The flags are mirrored into Strfse before the contract handling and copied back after it
        ' on both paths, so parametresVitale follows what that handling left in Strfse.
        Strfse.facfse.ident.tpAmo_b = parametresVitale.tpAmo
        Strfse.facfse.ident.tpamo = IIf(Strfse.facfse.ident.tpAmo_b = True, "O", "N")
        Strfse.facfse.ident.tpAmc_b = parametresVitale.tpAmc
        Strfse.facfse.ident.tpcomp = IIf(Strfse.facfse.ident.tpAmc_b = True, "O", "N")
        Strfse.facfse.ident.en_AME = parametresVitale.AME
        If Not gererContratsComplementaires(wsnapmut, parametresComplementaire) Then
            parametresVitale.tpAmo = Strfse.facfse.ident.tpAmo_b
            parametresVitale.tpAmc = Strfse.facfse.ident.tpAmc_b
            Return False
        End If
        parametresVitale.tpAmo = Strfse.facfse.ident.tpAmo_b
        parametresVitale.tpAmc = Strfse.facfse.ident.tpAmc_b

        'La complémentaire est préférée aux données ADR
        If Strfse.facfse.ident.avecAdr = True And (parametresVitale.utiliseAdrPourMutuelle = True Or estcontratcompACS(index_beneficiaire, parametresVitale.AME) <> "") Then
            Strfse.facfse.ident.cc.piecejustif = ADR_infosComplementaires.PieceJustificative
            Strfse.facfse.ident.avecAdrMutuelle = True
        End If

        ' The card is marked present before the beneficiary index is checked.
        vitale_presente = True

        If index_beneficiaire < 1 Then
            Return False
        End If

        If typps = "A" Or typps = "B" Then
            ' voirsitu's result is left-padded with zeros to four characters, so "401" becomes
            ' "0401". For care types "A" and "B" that situation triggers the SNCF doctor question,
            ' and the answer goes to medecin_sncf.
            If voirsitu(index_beneficiaire, VITALE.benef(index_beneficiaire).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO).PadLeft(4, "0"c) = "0401" Then
                'On se pose des questions ce code a été traité avec le tiers payant intégral et si c'est le medecin ou e patient qui a apporté les ordonnances SNCF
                If MsgBox(" Attention Situation 401 hors ALD" & Chr(10) & Chr(13) & "La prescription a-t-elle été établie par un médecin SNCF ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    medecin_sncf = True
                Else
                    medecin_sncf = False
                End If
            End If
        End If

        If parametresVitale.conventionMedecinReferent Then
            Strfse.facfse.ident.patientmedecinreferent = True
        Else
            Strfse.facfse.ident.patientmedecinreferent = False
        End If

        ' Card data for the beneficiary is loaded before any patient record is created or updated
        ' from it.
        charger_donnees_vitale(index_beneficiaire)

        Dim wavecbrouillon As Boolean
        ' Drafts are used only when a base patient exists and draft management is not 0.
        If Not interface_librairie.okPatientBase() Or gestionbrouillon = 0 Then
            wavecbrouillon = False
        Else
            wavecbrouillon = True
        End If

        If parametresVitale.creationPatient Then
            interface_librairie.creer_patient(index_beneficiaire)
        ElseIf parametresVitale.miseAJourPatient Then
            interface_librairie.misajour_patient(index_beneficiaire)
        End If


        'AJOUT LECTURE DE LA BASE POUR LE PRATICIEN
        Dim wdossier As Integer
        Dim codegrp As Integer
        Dim wchampbrouillon As String
        Dim wsnapbrouillon As DAO.Recordset

        ' chdonfds runs exactly once on each branch here, whether or not there is a draft. A draft
        ' is loaded first only when draft management is 1 and the query finds a row for this
        ' practitioner and patient.
        If wavecbrouillon Then
            wdossier = interface_librairie.getIdentifiantPatientCourantBase()
            If wdossier < 0 Then
                interface_librairie.chdonfds()
            Else
                ' The practitioner id and the patient number are put into the query as numbers.
                wchampbrouillon = "select * from brouillon_des where sdes_code_praticien=" & Trim(Str(identtableprat)) & " and sdes_nopatient=" & wdossier
                wsnapbrouillon = base_brouillon.OpenRecordset(wchampbrouillon, Type:=DAO.RecordsetTypeEnum.dbOpenSnapshot)

                'Si la requete renvoie un recordset vide, on n'a pas été chercher les données du brouillon
                If wsnapbrouillon.EOF And wsnapbrouillon.BOF Then

                    interface_librairie.chdonfds()

                Else
                    If gestionbrouillon = 1 Then
                        codegrp = wsnapbrouillon.Fields("sdes_code").Value
                        interface_entree_librairie.charger_brouillon(codegrp)
                    End If
                    interface_librairie.chdonfds()
                End If
                wsnapbrouillon.Close()
            End If
        Else
            interface_librairie.chdonfds()
        End If

        ' topcmu is cleared before the tiers-payant rules run, since positionnement_tiers_payant
        ' may set it again.
        Strfse.facfse.ident.topcmu = False
        interface_librairie.majongpat()

        Dim wcontrat_present As Boolean

        ' Pending window messages are processed ten times, so the forms refreshed by majongpat get
        ' redrawn before the totals are computed.
        For ll As Short = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next

        interface_librairie.majongpat()
        ' Reimbursement bases are computed before the sheet totals that depend on them.
        ssvfse.calculbasetauxremb()
        calcultotfds(parametresVitale.tpAmo, parametresVitale.tpAmc, parametresVitale.regimeAt08)            'permet d'assurer la saisie complementaire sur la FSE complementaire

        ' The Dorderix export runs only when its "actif" option is 1.
        If GetPrivateProfileint("dorderix", "actif", 0, tcecini) = 1 Then
            exporterDossierDorderix()
        End If

        If Trim(parametresComplementaire.contrat) <> "" Then
            wcontrat_present = True
        Else
            wcontrat_present = False
        End If

        ' wald passes the ALD answer to the payment rules, which always raise tpAMO when it is
        ' set.
        Dim wald As Boolean = False
        If parametresVitale.etat_ald = etatAld.En_ald Then
            wald = True
        End If


        ' When complementary rights are open at the AMC date and tpAMO is on, tpAMC comes from the
        ' "tpmut" option (default 0, so off). The mutual bases are then recomputed, and tpAMC is
        ' read back from Strfse afterwards.
        If vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, parametresVitale.AME, Date.MinValue) = "O" And parametresVitale.tpAmo = True Then
            parametresVitale.tpAmc = CBool(GetPrivateProfileint("options", "tpmut", 0, tcecini))
            Strfse.facfse.ident.tpAmo_b = parametresVitale.tpAmo
            Strfse.facfse.ident.tpamo = IIf(Strfse.facfse.ident.tpAmo_b = True, "O", "N")
            Strfse.facfse.ident.tpAmc_b = parametresVitale.tpAmc
            Strfse.facfse.ident.tpcomp = IIf(Strfse.facfse.ident.tpAmc_b = True, "O", "N")
            Strfse.facfse.ident.avec_DRE = parametresVitale.DRE
            Strfse.facfse.ident.en_AME = parametresVitale.AME

            'En calculant les bases mutuelles sans passer par le principal, le passage en DRE s'effectue trop tot
            'Refonte des bases mutuelles en remontant à l'intégration de la Sesam-Vitale 2
            Mutuelles.voircompmutuelle140()
            parametresVitale.tpAmc = Strfse.facfse.ident.tpAmc_b
        End If
        Strfse.facfse.ident.en_AME = parametresVitale.AME

        ' The rule parameters use the AMO date chosen for the contract, and
        ' complementaire_indiquee means a non-blank contract.
        Dim parametres_positionnement_tiers_payant As New parametresPositionnementTiersPayant
        parametres_positionnement_tiers_payant.avecVitale = True
        parametres_positionnement_tiers_payant.index_beneficiaire = index_beneficiaire
        parametres_positionnement_tiers_payant.wdref = tmp_date_de_reference_AMO
        parametres_positionnement_tiers_payant.wsnapmut = wsnapmut
        parametres_positionnement_tiers_payant.complementaire_indiquee = wcontrat_present
        parametres_positionnement_tiers_payant.pas_de_tiers_payant_complementaire = parametresVitale.pas_de_tiers_payant_part_complementaire
        parametres_positionnement_tiers_payant.ald = wald
        parametres_positionnement_tiers_payant.medecin_referent = Strfse.facfse.ident.patientmedecinreferent
        parametres_positionnement_tiers_payant.mutuelleAnnulee = parametresComplementaire.mutuelleAnnulee
        parametres_positionnement_tiers_payant.accidentDeTravail = parametresVitale.accident_de_travail
        ' The flags are positioned last, after totals and contract handling, and the results are
        ' written straight into parametresVitale. AME is cleared once the rules have used it.
        positionnement_tiers_payant(parametres_positionnement_tiers_payant, parametresVitale.tpAmo, parametresVitale.tpAmc, parametresVitale.DRE)
        parametresVitale.AME = False

        If parametresVitale.contratACS_TP_SOCIAL_AMO = True Then ajouteforcageAMO("S")

        ' With teleservices on, the card counters and presence state are read into the CV globals.
        If GetPrivateProfileint("general", "teleservices", 0, tcecini) = 1 Then
            LireCompteurCarte(G_resVitale, 2, CVcompteur, CVetatpresence, CVetattension)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks a complementary contract typed in by hand and writes its agreement data into
    ''' Strfse.facfse.ident.cc. The result starts with enErreur = True, so every early return
    ''' reports an error, and only the final path clears it. miseAJourContratComplementaire asks the
    ''' caller to open the agreement table, and forcageDRE asks for DRE. The result also carries the
    ''' routing, indicator and STS code as defaulted or rewritten here.
    ''' </summary>
    Public Function valider_parametres_complementaires_manuels(ByVal gestionUnique As Boolean, ByVal en_CMU As Boolean, ByVal en_AME As Boolean, _
                                                                        ByVal acteEnSerie As Boolean, ByVal dreSsFse As Boolean, parametresComplementaire As parametresComplementaireStructure) As retour_valider_parametres_complementaires_manuels_str

        Dim retour = New retour_valider_parametres_complementaires_manuels_str
        retour.enErreur = True
        retour.indicateurDeTraitement = parametresComplementaire.indicateurDeTraitement
        retour.routage = parametresComplementaire.routage
        retour.codeSTS = parametresComplementaire.codeSTS
        ' Only these STS routing codes are accepted. "U" gets its own case but is accepted in the
        ' same way, and any other code is an error.
        Select Case parametresComplementaire.codeSTS
            Case "", " ", "4", "8", "M", "R"
            Case "U"
            Case Else
                MsgBox("Code aiguillage STS invalide")
                Return retour
        End Select
        ' ACS contracts can carry a complementary part only under coordinated third-party payment.
        If Strfse.facfse.ident.tpcoordonne = False AndAlso (parametresComplementaire.contrat = NO_CONTRAT_ACS_A Or parametresComplementaire.contrat = NO_CONTRAT_ACS_B _
            Or parametresComplementaire.contrat = NO_CONTRAT_ACS_C) Then
            MsgBox("Vous ne pouvez pas facturer de part complémentaire avec ce contrat mutuelle" & vbCrLf & "Forcez un contrat ACS/CMU ou entrez un contrat valide")
            Return retour
        End If

        If parametresComplementaire.contrat = "75500017" Then
            'Suppression de l'AME avec mutuelle
            MsgBox("Vous ne pouvez pas facturer de part complémentaire avec ce contrat mutuelle : le contrat AME complémentaire a été supprimé depuis le 01/01/2016. " &
                    vbCrLf & "Si vous souhaitez une AME de base, cochez la case AME")
            Return retour
        End If

        ' Each character of the contract must be numeric or "M". An empty contract has no
        ' characters, so it passes this loop.
        For wcar As Integer = 0 To parametresComplementaire.contrat.Length - 1
            If Not IsNumeric(parametresComplementaire.contrat(wcar)) And parametresComplementaire.contrat(wcar) <> "M" Then
                MsgBox("Contrat complémentaire invalide")
                Return retour
            End If
        Next

        Dim waiguillagests As Short

        If parametresComplementaire.contrat = "75500017" Then
            MsgBox("Vous ne pouvez pas facturer de part complémentaire avec ce contrat mutuelle : le contrat AME complémentaire a été supprimé depuis le 01/01/2016. " &
                    vbCrLf & "Si vous souhaitez une AME de base, cochez la case AME")
            Return retour
        End If

        ' Single management with no routing defaults to "RO", and the returned routing follows.
        If parametresComplementaire.routage = "" And gestionUnique Then
            parametresComplementaire.routage = "RO"
            retour.routage = "RO"
        End If
        ' An empty processing indicator defaults to "62" for CMU and to "01" otherwise.
        If parametresComplementaire.indicateurDeTraitement = "" Then
            If en_CMU Then
                parametresComplementaire.indicateurDeTraitement = "62"
            Else
                parametresComplementaire.indicateurDeTraitement = "01"
            End If
            retour.indicateurDeTraitement = parametresComplementaire.indicateurDeTraitement
        End If

        ' The start date is required and must be a date. The end date must also be a valid date,
        ' so an empty end fails here.
        If parametresComplementaire.debutValidite <> "" Then
            If Not IsDate(parametresComplementaire.debutValidite) Then
                MsgBox("Date de début de validité invalide")
                Return retour
            End If
        Else
            MsgBox("Saisissez une date de début de validité pour le contrat complémentaire")
            Return retour
        End If
        If Not IsDate(parametresComplementaire.finValidite) Then
            MsgBox("Date de fin de validité invalide")
            Return retour
        End If

        Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC

        Dim wdref_AMO As Date

        ' Same AMO date search as for a card. The computed date is kept only when the function
        ' returns 1.
        Dim w_rechamo = rech_date_AMO(date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse _
                                            , typps, situcps(situec).Fields(13), acteEnSerie = False _
                                            , date_de_reference_AMO, wdref_AMO _
                                            , VITALE.assure.Fields(VITALE_CODE_REGIME))

        If w_rechamo <> 1 Then
            wdref_AMO = date_de_reference_AMO
        End If

        If parametresComplementaire.contrat <> "" Then
            Strfse.facfse.ident.abandonpatient = True
        End If

        Dim ddebut_decision As Date
        ' Here single management checks the contract against the AMC reference date, and separate
        ' management checks it against the AMO date.
        If gestionUnique Then
            ddebut_decision = date_de_reference_AMC
        Else
            ddebut_decision = wdref_AMO
        End If

        ' The same day-count checks as for a card: a start after the reference date or an end
        ' before it rejects the contract, and equal dates pass.
        If IsDate(parametresComplementaire.debutValidite) AndAlso DateDiff(DateInterval.Day, ddebut_decision, CDate(parametresComplementaire.debutValidite)) > 0 Then
            MsgBox("Contrat complémentaire et date de début postérieure à la date de référence")
            Return retour
        End If
        If IsDate(parametresComplementaire.finValidite) AndAlso DateDiff(DateInterval.Day, ddebut_decision, CDate(parametresComplementaire.finValidite)) < 0 Then
            MsgBox("Contrat complémentaire et date de fin antérieure à la date de référence")
            Return retour
        End If

        ' A sheet already validated ("O") with no DRE on the FSE, no form data and no CMU-fund
        ' choice requires the attestation to be confirmed.
        If parametresComplementaire.attestationPresentee = False And Strfse.facfse.ident.fsevalid = "O" And dreSsFse = False _
            And parametresComplementaire.tagDonneesFiches = "0" And choixcmucaisse = False Then
            MsgBox("Vous devez valider qu'une attestation a été présentée pour faire un tiers payant sur la part complémentaire")
            Return retour
        End If

        Dim w_numero_AMC As String
        w_numero_AMC = parametresComplementaire.numeroAMC
        Dim wtpsts As Short
        Dim wprisechargemut, wnumlienumaro As String

        wprisechargemut = ""
        wnumlienumaro = ""

        ' The link number is always built here, because it was cleared just above: "1" followed by
        ' the contract type and the secondary criterion.
        If wnumlienumaro = "" Then wnumlienumaro = "1" & parametresComplementaire.type & parametresComplementaire.critSec

        Strfse.facfse.ident.cc.numeroAMC = parametresComplementaire.numeroAMC
        Dim wsnap_mutuelle140 As DAO.Recordset

        Dim trouvee_tuo As Boolean = False
        ' recherche_OC looks up the organisation at the AMO date for single management and at the
        ' AMC date otherwise. It fills the AMC number, widentct and wtpsts, and these are used
        ' below as the agreement id and the management mode.
        If gestionUnique = True Then

            trouvee_tuo = Mutuelles.recherche_OC(benec, CObj(wdref_AMO), parametresComplementaire.contrat, VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, wprisechargemut, wnumlienumaro, w_numero_AMC, widentct, wtpsts)

        Else
            trouvee_tuo = Mutuelles.recherche_OC(benec, CObj(date_de_reference_AMC), parametresComplementaire.contrat, VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, wprisechargemut, wnumlienumaro, w_numero_AMC, widentct, wtpsts)
        End If


        ' For an enriched FSE, an unknown contract only stops here if the user chooses to open the
        ' agreement table, and any other answer continues. Without an enriched FSE, every answer
        ' ends the call, and only Yes also requests the table.
        If trouvee_tuo = False Then
            If ssvfse.fseEnrichie Then
                If MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & Chr(13) & Chr(10) _
                        & "Voulez-vous accéder à la table des conventions pour créer ce contrat ?", MsgBoxStyle.YesNoCancel Or vbDefaultButton2) = MsgBoxResult.Yes Then
                    retour.miseAJourContratComplementaire = True
                    Return retour
                End If
            Else
                If MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & Chr(13) & Chr(10) _
                        & "Pas de tiers payant sur part AMC ni de DRE possible" & Chr(13) & Chr(10) _
                        & "Voulez-vous accéder à la table des conventions pour créer ce contrat ?", MsgBoxStyle.YesNoCancel Or vbDefaultButton2) = MsgBoxResult.Yes Then
                    retour.miseAJourContratComplementaire = True
                    Return retour
                End If
                Return retour
            End If
        End If
        Strfse.facfse.ident.cc.numeroAMC = w_numero_AMC
        ' The agreement row is read by widentct. An empty result lets the user continue with OK,
        ' and the contract data block is then skipped.
        Dim champ = "select * from mutuelles4 where numero=" & Trim(Str(widentct))
        sqlstr = champ
        wsnap_mutuelle140 = bdd.OpenRecordset(sqlstr, Type:=DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If wsnap_mutuelle140.EOF And wsnap_mutuelle140.BOF Then
            rep = MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." _
                   & Chr(13) & Chr(10) & "Pas de tiers payant sur part AMC possible", MsgBoxStyle.OkCancel)
            If rep = MsgBoxResult.Cancel Then wsnap_mutuelle140.Close() : Return retour
        Else
            Strfse.facfse.ident.cc.criteresecondaire = videsinull(wsnap_mutuelle140.Fields("criteresecondaire"))
            Strfse.facfse.ident.cc.typeconvention = videsinull(wsnap_mutuelle140.Fields("typeconvention"))
            ' The contract type is "01" when an approval is in progress for an outgoing CMU
            ' choice. Otherwise it comes from the agreement row.
            If encoursagrement = 1 And choixcmusortant = True Then
                Strfse.facfse.ident.cc.typecontrat = "01"
            Else
                Strfse.facfse.ident.cc.typecontrat = videsinull(wsnap_mutuelle140.Fields("typecontrat"))
            End If
            If videsinull(wsnap_mutuelle140.Fields("oper")) <> "" Then Strfse.facfse.ident.cc.operateurreglement = wsnap_mutuelle140.Fields("oper").Value
            'Les lignes où l'activation STS est à N permettent d'accepter que le patient n'ait pas de compte mutuelle
            If PSutilisationSTS = 0 Then
                utilisationSTS = False
            ElseIf videsinull(wsnap_mutuelle140.Fields("activationsts")) = "N" Then
                utilisationSTS = False
            ElseIf parametresComplementaire.contrat = NO_CONTRAT_AME Then
                utilisationSTS = False
            Else
                If vitale_presente = True And VITALE_TYPE_LECTURE > 0 Or vitale_presente = False Then
                    utilisationSTS = True
                Else
                    utilisationSTS = False
                End If
            End If
        End If
        wcontratcompm = parametresComplementaire.contrat
        ' Contract data is filled only for a positive agreement id with a row in the agreements table.
        If widentct > 0 AndAlso Not (wsnap_mutuelle140.EOF And wsnap_mutuelle140.BOF) Then
            Strfse.facfse.ident.cc.contrat = parametresComplementaire.contrat
            ' The STS routing is resolved into cc.aiguillage and copied back to the parameters and
            ' to the result.
            waiguillagests = traiteaiguillagests(4, False, True, widentct, "", parametresComplementaire.codeSTS,
                videsinull(wsnap_mutuelle140.Fields("aiguillageSTS")), zerosinull(wsnap_mutuelle140.Fields("attestationpapier")),
                Strfse.facfse.ident.cc.aiguillage, wsnap_mutuelle140)
            parametresComplementaire.codeSTS = Strfse.facfse.ident.cc.aiguillage
            retour.codeSTS = parametresComplementaire.codeSTS
            Strfse.facfse.ident.cc.contratEDI = ""
            ' The management mode comes from the organisation lookup. Domain, host, indicator and
            ' routing are then derived from the agreement row and the entered values.
            Strfse.facfse.ident.cc.modegestion = wtpsts
            Strfse.facfse.ident.cc.domaine = traitedomaine(wsnap_mutuelle140, UCase(parametresComplementaire.routage),
                                 parametresComplementaire.hote, UCase(parametresComplementaire.domaine),
                                 parametresComplementaire.attestationPresentee)
            Strfse.facfse.ident.cc.hote = traitehote(wsnap_mutuelle140, UCase(parametresComplementaire.routage),
                                 parametresComplementaire.hote, UCase(parametresComplementaire.domaine),
                                 parametresComplementaire.attestationPresentee)
            Strfse.facfse.ident.en_AME = en_AME
            Strfse.facfse.ident.cc.indictrt = traiteindictrt(Strfse.facfse.ident.cc.modegestion, False,
                                benec, parametresComplementaire.attestationPresentee, parametresComplementaire.tagDonneesFiches,
                                parametresComplementaire.indicateurDeTraitement, zerosinull(wsnap_mutuelle140.Fields("attestationpapier")),
                                videsinull(wsnap_mutuelle140.Fields("typeaccord")))
            ' The indicator is zero-padded to two characters, so "1" becomes "01".
            parametresComplementaire.indicateurDeTraitement = Strfse.facfse.ident.cc.indictrt.PadLeft(2, "0"c)
            retour.indicateurDeTraitement = parametresComplementaire.indicateurDeTraitement
            Strfse.facfse.ident.cc.noadherent = UCase(parametresComplementaire.noAdherent)
            Strfse.facfse.ident.cc.Routage = traiteroutage(wsnap_mutuelle140, UCase(parametresComplementaire.routage),
                             parametresComplementaire.hote, UCase(parametresComplementaire.domaine),
                             parametresComplementaire.attestationPresentee)
            ' The supporting-document code is "4" for a card with a CMU-fund choice and no
            ' attestation, and "2" in every other case. A later step may still override it.
            If vitale_presente = True And choixcmucaisse = True And parametresComplementaire.attestationPresentee = False Then
                Strfse.facfse.ident.cc.piecejustif = "4"
            Else
                Strfse.facfse.ident.cc.piecejustif = "2"
            End If
            Strfse.facfse.ident.cc.service = ""
            Strfse.facfse.ident.cc.typeservice = ""
            Strfse.facfse.ident.cc.identifiantassureAMC = UCase(parametresComplementaire.noAssureAMC)
        End If
        ' AMO forcing "N" is added in management mode 1, except for a sheet with no card and an
        ' ACS or CMU contract.
        If (vitale_presente = False And (Strfse.facfse.ident.cc.contrat = NO_CONTRAT_ACS_A _
                Or Strfse.facfse.ident.cc.contrat = NO_CONTRAT_ACS_B Or Strfse.facfse.ident.cc.contrat = NO_CONTRAT_ACS_C _
                Or Strfse.facfse.ident.cc.contrat = NO_CONTRAT_CMU Or Strfse.facfse.ident.cc.contrat = NO_CONTRAT_CMU_BIS Or Strfse.facfse.ident.cc.contrat = NO_CONTRAT_CMU_TER)) = False _
           And Strfse.facfse.ident.cc.modegestion = 1 Then ajouteforcageAMO("N")
        parametresComplementaire.index_beneficiaire = benec

        Dim w_dref_new_beneficiaire As Date
        w_dref_new_beneficiaire = date_de_reference_AMC
        Dim wdatevitale As String = ""
        ' The contract is forced at the AMC reference date. The date variable receives an empty
        ' card date.
        forcecontratcomp(parametresComplementaire, w_dref_new_beneficiaire, wdatevitale)

        ' With a base patient and no attestation, the supporting-document code becomes "0", except
        ' for a card with a CMU-fund choice, which keeps its earlier code.
        If interface_librairie.okPatientBase() Then
            If parametresComplementaire.attestationPresentee = False And vitale_presente = True And choixcmucaisse = True Then
            Else
                If parametresComplementaire.attestationPresentee = False Then Strfse.facfse.ident.cc.piecejustif = "0"
            End If
        End If
        ' The coverage reference is asked for with an input box only when none was supplied, and
        ' it is stored upper-cased.
        If parametresComplementaire.priseEnCharge = True Then
            If parametresComplementaire.referencePriseEnChargeAmc = "" Then
                Strfse.facfse.ident.cc.referencejustif = UCase(InputBox("Saisissez la référence de prise en charge par l'Assurance complémentaire", "TalroTia"))
            Else
                Strfse.facfse.ident.cc.referencejustif = parametresComplementaire.referencePriseEnChargeAmc
            End If
        End If
        If parametresComplementaire.reponseDevaforableAccordAMO = True Then
            Strfse.facfse.ident.cc.nonaccordAMO = "D"
        Else
            Strfse.facfse.ident.cc.nonaccordAMO = " "
        End If

        interface_librairie.majongpat()
        'FSE enrichie => pas de DRE
        If Strfse.facfse.ident.cc.modegestion = 2 And Strfse.saisiefse(0).prestasaisie = "" Then
            If ssvfse.utiliserFseEnrichie() Then

            Else
                retour.forcageDRE = True
            End If

        End If
        ' The agreement recordset is closed only on the successful path and on the Cancel branch
        ' above. enErreur is cleared only here.
        wsnap_mutuelle140.Close()
        retour.enErreur = False
        Return retour

    End Function

End Module
