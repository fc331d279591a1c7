''' <summary>
''' Declares the members that any implementing class must supply with matching signatures:
''' subroutines, and functions returning Integer, Short, Boolean, String, Bitmap or structures.
''' Several parameters are ByRef, so the implementation can write values back into the caller's
''' variables. Some members use the shown structures_publiques_xml types patientcartexml, facturexml
''' and retourExportXMLStr, and others pass DAO.Recordset objects, so implementers must reference
''' DAO. The interface itself fixes no order of calls.
''' </summary>
Public Interface Formsoin_interface
    Sub voirenregpartiel()
    Sub chdonfds()
    Sub loadrecto()
    Sub majongpat()
    Function reinitparcours() As Integer
    Sub maj_donnees_patient()
    Sub rechargelistemt()
    Function geretopparcours() As Integer
    ''' <summary>
    ''' reinit is ByRef, so the implementation may change the caller's variable.
    ''' reInitValeurParcours is False whenever the caller omits it.
    ''' </summary>
    Function gereaffichageparcours(ByRef reinit As Integer, Optional ByVal reInitValeurParcours As Boolean = False) As Integer
    ''' <summary>
    ''' message, titre and erreur are ByRef Object, so callers can pass any value and the
    ''' implementation may replace it. mi_fichierini is a String passed by value.
    ''' </summary>
    Sub affichemessage(ByRef message As Object, ByRef titre As Object, ByRef erreur As Object, ByVal mi_fichierini As String)
    Sub charger_sup_assure()
    Sub recharge_complementaire_de_facture_controlechampsfse()
    Sub demanderCodePinDemarrage()
    Sub demanderCodePinSimple()
    Sub montrerLogTransmission(ByVal message As String, ByVal logfenoption As Boolean)
    Sub montrerApercu()
    Sub fermerApercu()
    Sub montrerControleCompletCCAM()
    Sub reinitialiserMontant()
    Sub initNouFds_formsoin()
    Sub mise_a_jour_ligne_prestation_charger_fse_brouillon(ByVal ligne As Integer)
    Sub miseAJourTotal_Fse()
    ''' <summary>
    ''' rscor is ByRef, so the implementation can reassign the caller's recordset reference. numOc
    ''' is ByRef, so a string can come back through it as well as through the Integer result.
    ''' </summary>
    Function afficheChoixConventionOC_Separe(ByRef rscor As DAO.Recordset, ByRef numOc As String) As Integer
    Function afficheChoixConventionOC_Unique(ByRef rscor As DAO.Recordset, ByRef regime_caisse_centre As String, ByRef numOc As String) As Integer
    Sub visualiser_ARL()
    Sub visualiser_alertes()
    Sub affiche_options_nouveau_praticien()
    Sub fenetre_importation_fichier_complementaire(ByVal fichier As String, ByVal fichier_convention As Boolean)
    Function gerer_contrat_complementaire_convention_non_trouvee(ByRef contrat As String, ByVal fseEnrichie As Boolean) As Boolean
    Sub affiche_envoi_auto()
    Sub affiche_choix_situation_remplacement_praticien()
    Sub STS_OuvrirEcran()
    Sub AfficherErreursTransmission()
    Sub demandeCodePinTLA()
    ''' <summary>
    ''' Both parameters default to an empty string, so a call with no arguments passes "" for
    ''' contrat and for routage.
    ''' </summary>
    Sub affiche_parametres_complementaires(Optional ByVal contrat As String = "", Optional ByVal routage As String = "")
    Sub avant_reimpression_fse()
    Function choix_imprimante() As Short
    Sub imprimerFeuilleDeSoins(ByVal noFse As Integer)
    Function recupereInfosPatientImpression(ByVal identPatient As Integer, ByVal nomPatient As String, ByVal prenomPatient As String) As structures_publiques_librairie.tPatientInfos
    Sub TransImpressionFacture(ByVal nofact As Integer)
    Sub afficheRelectureVitale()
    Sub setValiditeFse(ByVal fse_valide As Boolean)
    Sub lire_carte_ps_interface()
    ''' <summary>
    ''' The two structures are value types passed ByVal, so assigning their fields inside the
    ''' implementation does not alter the caller's variables. facturexml wraps an identfsexml, and
    ''' the IPS Char array inside it is still shared by reference.
    ''' </summary>
    Function chargerfsexml(ByVal nblignesxml As Short, ByVal patientxml As structures_publiques_xml.patientcartexml, ByVal facxml As structures_publiques_xml.facturexml) As Integer
    Function reglementpartiel() As Integer

    Function signalerAvancementPurge(ByVal type As structures_publiques_librairie.PURGEAUTO_TYPE, ByVal duree As structures_publiques_librairie.PURGEAUTO_DUREE, ByVal enrDeleted As Integer, ByVal filesDeleted As Integer) As Boolean
    Sub compacterBaseDeDonneePurge()

    ''' <summary>
    ''' The enum is ByRef, so the implementation can change the caller's ACStypechoix value
    ''' alongside the Boolean result.
    ''' </summary>
    Function choixCMU(ByRef ACStypechoix As structures_publiques_sts.ACStypechoixenum) As Boolean

    Sub afficheChoixForcage()
    ''' <summary>
    ''' Both arguments are ByRef, so the implementation may rewrite the caller's string and index.
    ''' </summary>
    Sub verifierSaisie(ByRef SP_Value As String, ByRef indicesaisie As Short)

    Sub montrerMessageAttente(ByVal montrer As Boolean)
    Sub afficherMessageAttente(ByVal message As String)

    Sub creer_patient(ByVal indp As Integer)
    ''' <summary>
    ''' indp has no As clause, so its type is Object. creer_patient, by contrast, requires an
    ''' Integer.
    ''' </summary>
    Sub misajour_patient(ByVal indp)

    Function getContratMutuelleBasePatient() As String
    Sub charger_vitale_manuel(ByVal en_smg As Boolean)
    Sub ajout_patient_xml(ByVal patientnvxml As structures_publiques_cartevitale.patientcreationxml)
    ''' <summary>
    ''' Overloads allows other exportXmlPatient signatures. In the returned retourExportXMLStr, the
    ''' Boolean fields start False and the String fields start "". retourChargementCarteVitaleXML
    ''' stays Nothing unless the implementation assigns it.
    ''' </summary>
    Overloads Function exportXmlPatient(ByVal patientxml As structures_publiques_xml.patientcartexml, ByVal nomAssure As String, ByVal nomBeneficiaire As String) As structures_publiques_xml.retourExportXMLStr
    Function rechercher_patient_vitale(ByVal indvitale As Short) As Boolean
    Sub TLA_MAJ_DonneesComp(ByVal donneesCompTLA() As SSVBloc, ByVal nbdonneesCompTLA As Short)

    Function getInfoRtfDeBasePatient(ByVal typeInfoAChercher As String, ByRef infoRetournee As String) As Boolean

    Function okPatientBase() As Boolean
    Sub selectionnerPatientCourantBaseSiPresent(ByVal identPatient As Integer)
    Sub savprixixranix()
    Function getIdentifiantPatientCourantBase() As Integer

    Sub SetPeriodesMutuelleDeBasePatient(ByVal index_beneficiaire As Integer, ByVal contrat_vitale_sans_date_de_validite As Boolean)

    Function getInfosPatientBase() As structures_publiques_cartevitale.donnpatass
    Function getInfosPatientBaseSelection(ByVal numSecu As String, ByVal dateNaissance As String, ByVal rang As String) As structures_publiques_cartevitale.donnpatass

    Function getLibelleRegimePatient(ByVal identPatient As String) As String

    Sub receptionRSP(ByVal infosRspRecu As structures_publiques_librairie.RSPInfos)

    Function retourTransmission() As Boolean
    Sub afficherParametresTransmission()

    Sub choixAccidentDeTravail(ByVal annule As Boolean, ByVal choixAtV As structures_publiques_librairie.tChoixAt)
    Sub afficheChoixPrescripteur(ByVal affiche As Boolean)

    Sub init_interface_parfds()
    Sub miseAJourOct()

    Sub apresModificationConventionContratComplementaire()

    Sub fermerApplication()

    Sub gereAffichageMenuOct()
    Sub gererFSETLA(ByVal identFse As Integer)
    Sub retourIMT()
    Function getSerialNumber() As String
    Function jeSuisMedecinTraitant() As Boolean
    Function fseValidePourTransmission(ByVal numFse As Integer) As Boolean
    ''' <summary>
    ''' sto_fse is ByRef, so the implementation may update or replace the caller's descsto.
    ''' </summary>
    Sub miseAJourInformationsStockageFSE(ByRef sto_fse As Stockage.descsto)
    Function getOptionsPraticienAg2035() As structures_publiques_librairie.optionsAg2035
    ''' <summary>
    ''' tbPatientLoc is ByRef, so the implementation may reassign the recordset the caller holds.
    ''' </summary>
    Function getInfosPatientBaseTb(ByRef tbPatientLoc As DAO.Recordset) As structures_publiques_cartevitale.donnpatass
    Function getInfosPatientCourant() As structures_publiques_cartevitale.infosGeneralesPatient
    Sub lireVitale_callback()
    Function getRecordsetPatientCourant() As DAO.Recordset
    Function getMessageRecu(ByVal numMess As Integer) As structures_publiques_generales.messageRecuCommun
    Sub printDMTCerfa(ByVal declaration As Structures_publiques_services.DeclarationMT)
    Sub ajouteLogApplication(ByVal message As String)
    Function getInfosPatientBaseIdent(ByVal identPatient As Integer) As structures_publiques_cartevitale.donnpatass
    ''' <summary>
    ''' Omitting type passes PopupErreurType value 3, and omitting titre passes an empty string.
    ''' </summary>
    Sub afficherPopUp(ByVal message As String, Optional ByVal type As PopupErreurType = 3, Optional ByVal titre As String = "")
    Function getImageSignaturePatient() As Bitmap
    Sub setLibelleLigne(ByVal ligne As Integer, ByVal libelle As String)
End Interface
