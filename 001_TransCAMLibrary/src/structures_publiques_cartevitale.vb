Imports TransCAM_Library.structures_publiques_fse
Imports System

''' <summary>
''' Card data shared across the library: group codes and field counts, the card image in VITALE,
''' and the parameter and result classes passed between the beneficiary update, tiers payant and
''' complementary steps. Every variable here is module-level, so all callers share one value.
''' </summary>
Public Module structures_publiques_cartevitale
    ''' <summary>
    ''' Field counts for the group each constant names. Changing one does not resize any Fields
    ''' array already allocated.
    ''' </summary>
    Public Const BENEFICIAIRE_FIELDS_COUNT = 18
    Public Const ASSURE_FIELDS_COUNT = 14
    Public Const PERCC_FIELDS_COUNT = 4
    Public Const AT_FIELDS_COUNT = 9
    Public Const PERMUT_FIELDS_COUNT = 2
    Public Const MUTUELLE_FIELDS_COUNT = 6
    Public Const DONNEES_COMP_FIELDS_COUNT = 12

    ''' <summary>
    ''' Group codes run from 101 to 111, and 110 has no constant. They compare directly with the
    ''' Integer SSVBloc.Type.
    ''' </summary>
    Public Const ASSURE_TYPE = 101
    Public Const AMO_FAMILLE_TYPE = 102
    Public Const AT_TYPE = 103
    Public Const BENEFICIAIRE_TYPE = 104
    Public Const PER_AMO_TYPE = 105
    Public Const PER_CC_TYPE = 106
    Public Const MUTUELLE_TYPE = 107
    Public Const PERIODE_MUTUELLE_TYPE = 108
    Public Const DONNEES_COMP_TYPE = 109
    Public Const RUF_TYPE = 111

    ''' <summary>
    ''' VBFixedArray does not allocate anything, so benef and cbenef stay Nothing until
    ''' Initialize runs. Copying this structure copies the array references, and both copies
    ''' then share the same beneficiary slots.
    ''' </summary>
    Public Structure cartevitale
        Dim assure As SSVBloc
        Dim amofamille As SSVBloc
        Dim accidenttravail As SSVBloc
        <VBFixedArray(19)> Dim benef() As SSVBloc
        <VBFixedArray(19)> Dim cbenef() As complementbeneficiaire140
        Dim orgadest As String
        Dim centreinfo As String

        ''' <summary>
        ''' Sizes both arrays to 20 slots, indexes 0 to 19. A second call replaces both arrays,
        ''' so every beneficiary already loaded is lost.
        ''' </summary>
        Public Sub Initialize()
            ReDim benef(0 To 19)
            ReDim cbenef(0 To 19)
        End Sub
    End Structure


    ''' <summary>
    ''' These are variables, not constants. Until code assigns them they all read 0 and cannot
    ''' be told apart.
    ''' </summary>
    Public VITALE_DATE_FIN_VALIDITE As Short
    Public VITALE_DONNEES_RUF1 As Short
    Public VITALE_DONNEES_RUF2 As Short
    Public VITALE_DONNEES_RUF As Short
    Public VITALE_ADRESSE2 As Short
    Public VITALE_ADRESSE3 As Short
    Public VITALE_ADRESSE4 As Short
    Public VITALE_ADRESSE5 As Short
    Public VITALE_NIR_CERTIFIE As Short
    Public VITALE_CLE_NIR_CERTIFIE As Short
    Public VITALE_DATE_NIR_CERTIFIE As Short
    Public VITALE_RUF_FAMILLE As Short
    Public VITALE_SERVICE_AMO As Short
    Public VITALE_DEBUT_SERVICE_AMO As Short
    Public VITALE_FIN_SERVICE_AMO As Short
    Public VITALE_RUF_AMO As Short

    Public Structure organismeAt
        Dim numeroOrganisme As String
        Dim cleNumeroOrganisme As String
        Dim numeroAt As String
        Dim dateAt As String
    End Structure


    Public VITALE_MUT_IDENT As Short
    Public VITALE_MUT_GARANTIES As Short
    Public VITALE_MUT_INDICTRT As Short
    Public VITALE_MUT_TYPSERVSTS As Short
    Public VITALE_MUT_SERVICESSTS As Short
    Public VITALE_MUT_AIGUILLAGESTS As Short
    Public VITALE_MUT_DEBUTDROITS As Short
    Public VITALE_MUT_FINDROITS As Short
    Public VITALE_COMPL_COMPB2 As Short
    Public VITALE_COMPL_COMPEDI As Short
    Public VITALE_COMPL_ADHERENT As Short
    Public VITALE_COMPL_INDICTRT As Short
    Public VITALE_COMPL_DEBUTVALID As Short
    Public VITALE_COMPL_FINVALID As Short
    Public VITALE_COMPL_ROUTAGE As Short
    Public VITALE_COMPL_IDENTHOTE As Short
    Public VITALE_COMPL_DOMAINE As Short
    Public VITALE_COMPL_AIGUILLAGESTS As Short
    Public VITALE_COMPL_TYPSERVSTS As Short
    Public VITALE_COMPL_SERVICESSTS As Short
    Public VITALE_RUF_DONNEESBENEF As Short
    Public VITALE_TYPE_CARTE As Short
    Public VITALE_NUMERO_SERIE As Short
    Public VITALE_NO_BLOC_ASSURE As Short
    Public VITALE_NO_BLOC_BENEFICIAIRE As Short
    Public VITALE_TYPE_LECTURE As Short
    ''' <summary>
    ''' This one is a Boolean, unlike the Short values around it, and starts False.
    ''' </summary>
    Public VITALE_MODE_TLA As Boolean
    Public VITALE_TYPE_IDENTIFICATION As Short
    Public VITALE_NUMERO_IMMAT As Short
    Public VITALE_CLE_MATRICULE As Short
    Public VITALE_CODE_REGIME As Short
    Public VITALE_CAISSE_GESTIONNAIRE As Short
    Public VITALE_CENTRE_GESTIONNAIRE As Short
    Public VITALE_CODE_GESTION As Short
    Public VITALE_NOM_PATRO As Short
    Public VITALE_NOM_USUEL As Short
    Public VITALE_PRENOM As Short
    Public VITALE_ADRESSE As Short
    Public VITALE_DATE_NAISSANCE As Short
    Public VITALE_RANG_GEMELLAIRE As Short
    Public VITALE_QUALITE As Short
    Public VITALE_OUVERTURE_DROITS As Short
    Public VITALE_ALD As Short
    Public VITALE_SITUATION As Short
    Public VITALE_COMPL_MUTUELLE As Short
    Public VITALE_COMPL_OUVERTURE_DROITS As Short
    Public VITALE_COMPL_GARANTIES As Short
    Public VITALE_NOMBRE_PERIODES_DROITS_AMO As Short
    Public VITALE_NOMBRE_PERIODES_DROITS_AMC As Short
    Public VITALE_NOMBRE_PERIODES_COUVERTURE As Short

    ''' <summary>
    ''' Being module variables, these keep whatever the last caller set, across patients.
    ''' </summary>
    Public ADR_codePresentationSupportAmo As String = ""
    Public ADR_existenceDeclarationMedecinTraitant As Boolean = False

    Public Structure patientcreationxml
        Dim assurenom As String
        Dim assureprenom As String
        Dim assureadresse As String
        Dim assurecp As String
        Dim assureville As String
        Dim assuresecu As String
        Dim assureclesecu As String
        Dim assureregime As String
        Dim assurecaisse As String
        Dim assurecentre As String
        Dim assuregestion As String
        Dim assuremutuelle As String
        Dim assureadherent As String
        Dim assurefindroits As String
        Dim beneficiairenom As String
        Dim beneficiaireprenom As String
        Dim beneficiaireadresse As String
        Dim beneficiairecp As String
        Dim beneficiaireville As String
        Dim beneficiairedatenaissance As String
        Dim beneficiairequalite As String
        Dim beneficiairetypeimmat As String
        Dim beneficiaireranggem As String
        Dim beneficiairelibellevitale As String
    End Structure
    ''' <summary>
    ''' Holds 21 references, indexes 0 to 20, which is one more than VITALE.benef. Every slot is
    ''' Nothing until it is filled with New donnpatass.
    ''' </summary>
    Public patient(0 To 20) As donnpatass
    ''' <summary>
    ''' Nothing until assigned, and ADR_infosComplementaires below is the same. Once created,
    ''' their string fields mostly start as "".
    ''' </summary>
    Public ADR_infos As infosGeneralesPatient
    Public useDifferencesAt As Boolean
    Public ADR_infosComplementaires As infosComplementairesBase

    ''' <summary>
    ''' Non_defini is 0, so an unassigned field of this type reads as Non_defini rather than as
    ''' either answer. etatAld works the same way.
    ''' </summary>
    Public Enum etatAccident
        Non_defini
        Non_accident
        En_accident
    End Enum

    Public Enum etatAld
        Non_defini
        Non_ald
        En_ald
    End Enum

    ''' <summary>
    ''' typeCarteVitale_Normal is 0, so it is the default.
    ''' </summary>
    Public Enum typeCarteVitaleEnum
        typeCarteVitale_Normal
        typeCarteVitale_Demo
        typeCarteVitale_Test
    End Enum

    ''' <summary>
    ''' CarteVitale_Ok is 0, so an unassigned field of this type reads as Ok.
    ''' </summary>
    Public Enum etatCarteVitale
        CarteVitale_Ok
        CarteVitale_NonPresente
        CarteVitale_Relue
    End Enum


    ''' <summary>
    ''' Values are implicit, 0 to 11 in declaration order, and Aucune is the default. Inserting
    ''' or removing a member renumbers every member after it, AME included. This also applies to
    ''' the deprecated ACS_B and ACS_C.
    ''' </summary>
    Public Enum typeComplementaireEnum
        Aucune ' pas de complémentaire
        CMU_Non140 'Ouverture tiers payant CMU avec contrat complémentaire ANTI 140'
        CMU_Caisse  'réorientation vers la caisse'
        CMU_Complementaire   'création du contrat complémentaire'
        SortantDeCMU  'permet de saisir la contrevaleur des soins réalisés au tarif secu pendant la période de sortie du CMU'
        CMU_Complementaire_Autre ' identification à partir des infos CMU et choix d'une complémentaire'
        CMU_Complementaire_TiersPayantCoordonne ' pas de contrat - coordonnées tarifaires selon les données AMC - pas tiers payant part complementaire'
        BeneficiaireACS    ' bénéficiaire ACS depuis suppression CMU '
        ACS_A                                         'bénéficiaire ACS catégorie A  = bénéficiaire sous condition de ressources'
        ACS_B ' DEPRECIE     'bénéficiaire ACS catégorie B  = passage CMU
        ACS_C ' DEPRECIE    'bénéficiaire ACS catégorie C   = accident de travail ou ald pour cmu pas des tarifs au tarif secu'
        AME ' Aide medicale d'Etat
    End Enum


    ''' <summary>
    ''' Fields initialised to "" can be read without a null check. numAdherent through
    ''' num_complementaire_EDI start as Nothing, and so do the mutuelles and permuts arrays.
    ''' nbPerMutuelle is a separate count and is not tied to either array's length.
    ''' </summary>
    Public Class infosComplementairesBase
        Public Num_OrganismeComplementaire As String = ""
        Public ServiceSTS As String = ""
        Public Mode_AMC As String = ""
        Public PieceJustificative As String = ""
        Public Garanties As String = ""
        Public Type_AMC As String = ""
        Public IndicateurDeTraitement As String = ""
        Public AiguillageSTS As String = ""
        Public Debut As String = ""
        Public Fin As String = ""
        Public nbPerMutuelle As Integer = 0
        Public mutuelles() As SSVBloc
        Public permuts() As SSVBloc
        Public numAdherent As String
        Public noAssureAMC As String
        Public domaineAMC As String
        Public routageAMC As String
        Public hotegestionnaireAMC As String
        Public conventionreferent As String
        Public num_complementaire_EDI As String
    End Class

    ''' <summary>
    ''' nomUsuel is the only field here without an initializer, so it starts as Nothing while
    ''' the others start as "".
    ''' </summary>
    Public Class infosGeneralesPatient
        Public nomFamille As String = ""
        Public nomUsuel As String
        Public prenom As String = ""
        Public adresse_ligne1 As String = ""
        Public intituleAdresse As String = ""
        Public rue As String = ""
        Public adresse_ligne4 As String = ""
        Public adresse_ligne5 As String = ""
        Public codePostal As String = ""
        Public ville As String = ""
        Public dateDeNaissance As String = ""
        Public rang As String = ""
        Public qualite As String = ""
        Public regime As String = ""
        Public caisse As String = ""
        Public centre As String = ""
        Public code_gestion As String = ""
        Public type_identification As String = ""
        Public num_ss As String = ""
        Public codeAld As String = ""
        Public codeSituation As String = ""
        Public type_carte_vitale As String = ""
        Public numeroSerieVitale As String = ""
        Public codeSituationParticuliere As String = ""
        Public DroitsAMO As Boolean = False
        Public dateFinDroitsAMO As String = ""
    End Class

    ''' <summary>
    ''' Every field starts at its type default: strings are Nothing, identPatient is 0 and
    ''' patient_tla is False.
    ''' </summary>
    Public Class donnpatass
        Public identPatient As Integer
        Public nom As String
        Public prenom As String
        Public nomass As String
        Public prenomass As String
        Public adresse As String
        Public cp As String
        Public ville As String
        Public datenais As String
        Public numeroimm As String
        Public qualite As String
        Public typident As String
        Public datefindroits As String
        Public datefincentpcent As String
        Public libellecv As String
        Public regime As String
        Public patient_tla As Boolean
        Public medecinReferent As String

        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Each nb... count sits beside its array but does not size it. The arrays are Nothing
    ''' until allocated, so a count must never go past the allocated length. This is a
    ''' structure, so reading a VITALE.cbenef element into a local gives a copy. Changed counts
    ''' must be written back, while the arrays inside stay shared.
    ''' </summary>
    Public Structure complementbeneficiaire140
        Public presencegroupe105 As Boolean
        Public nbperdamo As Short
        Public perdamo() As SSVBloc
        Public nbpercc As Short
        Public percc() As SSVBloc
        Public nbmutuelle As Short
        Public mutuelle() As SSVBloc
        Public nbpermutuelle As Short
        Public perdmut() As SSVBloc
        Public nbdonneescomp As Short
        Public donneescomp() As SSVBloc
        Public nbrufcomp As Short
        Public rufcomp As SSVBloc
    End Structure

    Public windcomp As Integer
    ''' <summary>
    ''' Module-wide card image. Call VITALE.Initialize before indexing benef or cbenef.
    ''' </summary>
    Public VITALE As cartevitale

    ''' <summary>
    ''' Both are Short, so assigning a value above 32767 raises an overflow.
    ''' </summary>
    Public indpat, benec As Short
    Public cbvcontratmodifie As Boolean
    Public cbvforcagecmu As Boolean
    Public currentAdrBeneficiaire As Integer = 0

    Public cmuabandon As Boolean
    Public vitale_presente As Boolean
    Public enlecturevit As Boolean
    Public gestionbrouillon As Short

    ''' <summary>
    ''' acte_en_serie and forcageFinMut have no initializer and start False, like the other
    ''' flags.
    ''' </summary>
    Public Class parametresMiseAJourBeneficiaire
        ' saisie des nouvelles infos dans patient 
        Public index_beneficiaire As Short
        'si le bneficiaire est tp amc
        Public tpAmc As Boolean = False
        'si fse en DRE
        Public DRE As Boolean = False
        'si la fonction est appelée en série par un acte en série
        Public acte_en_serie As Boolean

        Public AME As Boolean = False

        Public forcageFinMut As Boolean
    End Class


    ''' <summary>
    ''' parametres is Nothing until assigned. Only the enum and the Boolean have defaults.
    ''' </summary>
    Public Class infosComplementaireStr
        Public typeComplementaire As typeComplementaireEnum = typeComplementaireEnum.Aucune
        Public possedeDesDroitsComplementairesADateRefAMCb As Boolean = False
        Public parametres As parametresComplementaireStructure
    End Class


    ''' <summary>
    ''' immatriculationNIR and referencehorsdroitsAMO default to True, so a result returned
    ''' before they are computed reports both as set. infosComplementaire stays Nothing, and
    ''' dateDeReferenceAMO stays Date.MinValue, until filled.
    ''' </summary>
    Public Class retourMiseAJourBeneficiaireStr
        'eleement lu sur la carte pour indiquer si c'est un enfant
        Public enfant As Boolean = False
        'indique si c'est une immatriculation NIR ou premier trimestre
        Public immatriculationNIR As Boolean = True
        'carte en opposition on ne modifie plus ma CV meme au premier trimestre
        Public carteEnOppositon As Boolean = False
        'type de carte vitale
        Public typeCarteVitale As typeCarteVitaleEnum = typeCarteVitaleEnum.typeCarteVitale_Normal
        'si le bnéficiaire a des droits d'après le SNAP à la date du DELD et si le qualifiant de la présentation du fichier AMO est E8 ou pas
        Public referencehorsdroitsAMO As Boolean = True
        'date de debut de droits sur l'assurance maladie
        Public dateDebutDroits As String = ""
        'date de fin de droits sur l'assurance maladie
        Public dateFinDroits As String = ""
        'infos complementares
        Public infosComplementaire As infosComplementaireStr
        'date de reference
        Public dateDeReferenceAMO As Date
        Public estContratCMU_140 As Boolean = False

    End Class


    ''' <summary>
    ''' wdref is Date.MinValue until set. wsnapmut is Nothing unless a caller assigns a
    ''' recordset, and this class neither opens nor closes it.
    ''' </summary>
    Public Class parametresPositionnementTiersPayant

        'si le bénéficiaire est triographe
        Public avecVitale As Boolean
        'index du bénéficiaire est compris entre 1 et le nombre de bénéficiares dans le lot
        Public index_beneficiaire As Short
        'date de référence 
        Public wdref As Date
        'snapshot des droits AMC sur la fse visualisée
        Public wsnapmut As DAO.Recordset
        Public complementaire_indiquee As Boolean
        Public pas_de_tiers_payant_complementaire As Boolean
        Public ald As Boolean
        'determine si le bénéficiaire est médecin référent
        Public medecin_referent As Boolean
        Public mutuelleAnnulee As Boolean
        'determine si on est en accident de travail'
        Public accidentDeTravail As Boolean
    End Class

    ''' <summary>
    ''' index_beneficiaire is an Integer defaulting to 1, while the other parameter classes use
    ''' Short, so passing a value above 32767 across raises an overflow. dateDeReference is
    ''' Date.MinValue and modifAutoContrat is False until set.
    ''' </summary>
    Public Class parametresComplementaireStructure
        Public dateDeReference As Date
        Public forcageTopM As Boolean = False
        Public index_beneficiaire As Integer = 1 ' Saisir index
        Public noAdherent As String = ""
        Public contrat As String = ""
        Public routage As String = ""
        Public domaine As String = ""
        Public indicateurDeTraitement As String = ""
        Public hote As String = ""
        Public codeSTS As String = ""
        Public noAssureAMC As String = "" ' Saisir contrat '
        Public numeroAMC As String = ""
        Public type As String = ""
        Public critSec As String = ""
        Public debutValidite As String = ""
        Public finValidite As String = ""
        Public tagDonneesFiches As Boolean = False
        Public attestationPresentee As Boolean = False
        Public priseEnCharge As Boolean = False
        Public referencePriseEnChargeAmc As String = ""
        Public reponseDevaforableAccordAMO As Boolean = False
        Public mutuelleAnnulee As Boolean = False
        Public modifAutoContrat As Boolean

    End Class

    ''' <summary>
    ''' Only the Booleans have defaults. The three strings stay Nothing unless the validation
    ''' fills them.
    ''' </summary>
    Public Class retour_valider_parametres_complementaires_manuels_str
        Public enErreur As Boolean = False
        Public indicateurDeTraitement As String
        Public routage As String
        Public codeSTS As String
        Public miseAJourContratComplementaire As Boolean = False
        Public forcageDRE As Boolean = False

    End Class

    ''' <summary>
    ''' etat_ald and etat_accident start at Non_defini, while accident_de_travail starts at
    ''' False. They are separate fields, and nothing here keeps them in agreement.
    ''' </summary>
    Public Class parametresVitaleStructure
        Public aldParActe As Boolean = False
        Public etat_ald As etatAld
        Public accident_de_travail As Boolean = False
        Public regimeAt08 As Boolean
        Public utiliseAdrPourMutuelle As Boolean
        Public creationPatient As Boolean
        'true => mise à jour du patient true => création patient
        Public miseAJourPatient As Boolean
        'true si conventionbné est médecin référent'
        Public conventionMedecinReferent As Boolean
        Public contratACS_TP_SOCIAL_AMO As Boolean
        'determine s'il y a accident de travail 
        Public etat_accident As etatAccident
        Public pas_de_tiers_payant_part_complementaire As Boolean
        Public complementaire_indiquee As Boolean
        Public contrat_ald As Boolean
        Public tpAmo As Boolean = False
        Public tpAmc As Boolean = False
        Public AME As Boolean = False
        Public DRE As Boolean = False
    End Class

    ''' <summary>
    ''' droits_mutuelle starts as Nothing, and the class never closes a recordset assigned to
    ''' it.
    ''' </summary>
    Public Class parametresDegradeStructure

        Public conventionMedecinReferent As Boolean
        Public etat_accident As etatAccident
        Public useDifferencesGenerales As Boolean ' UseDifferences
        Public useDifferencesMutuelle As Boolean
        Public droits_mutuelle As DAO.Recordset = Nothing
        Public tpAmo As Boolean = False
        Public tpAmc As Boolean = False
        Public AME As Boolean = False
        Public DRE As Boolean = False
        Public TLA As Boolean = False
        Public SMG As Boolean = False
        Public dechargement_TLA_fait As Boolean = False

    End Class

    ''' <summary>
    ''' Every field defaults to "", so a value absent from the ADR reads as empty rather than
    ''' Nothing.
    ''' </summary>
    Public Class parametresADRStructure
        'nom de famille du bénéficiaire
        Public nomDeFamille As String = ""
        'nom usuel du bénéficiaire
        Public nomUsuel As String = ""
        'prénom bénéficiaire
        Public prenom As String = ""
        'qualite du bénéficiaire est ASSURE ou BENEF
        Public qualite As String = ""
        'Régime du bénéficiaire
        Public regime As String = ""
        'Caisse du bénéficiaire
        Public caisse As String = ""
        'Centre du bénéficiaire
        Public centre As String = ""
        'Adresse ligne 1
        Public adresseLigne1 As String = ""
        'Adresse ligne 2
        Public adresseLigne2 As String = ""
        'contrat de la mutuelle
        Public contratMutuelle As String = ""
        'garanties de la mutuelle
        Public garantiesMutuelle As String = ""
        'indicateur de traitement de la mutuelle
        Public indicateur_de_traitement_mutuelle As String = ""
        'aiguillage STS
        Public aiguillageSTS As String = ""
        'debut Mutuelle 
        Public debutMutuelle As String = ""
        'fin Mutuelle 
        Public finMutuelle As String = ""
        'finDroits AMO
        Public finDroits As String = ""
        Public libelleVitale As String = ""
    End Class

    ''' <summary>
    ''' ancienMedecinTraitant defaults to True. ancienIndexAmo defaults to -1, which no array
    ''' index can equal, so 0 still means the first slot.
    ''' </summary>
    Public Class parametresDifferencesADRStructure
        ' on ne recupere pas les donnnes de carte vitale
        Public recupereDonnnesDeCarteVitale As Boolean = False
        'on force la comparaison ok
        Public forcerComparaisonOk As Boolean = False

        'parametres de l'ADR à reinitialiser à zero
        'nom de famille dans l'ADR
        Public nomDeFamille As String = ""
        'nom usuel dans l'ADR
        Public nomUsuel As String = ""
        'prenom dans l'ADR
        Public prenom As String = ""
        'qualite de l'assuré est ASSURE ou BENEF
        Public qualite As String = ""
        'identifie un changement de médecin traitant, utilisé pour suppression des ald'
        Public ancienMedecinTraitant As Boolean = True
        'Regime dans l'ADR
        Public regime As String = ""
        'Caisse dans l'ADR
        Public caisse As String = ""
        'Centre dans l'ADR
        Public centre As String = ""
        'code de gestion AMC dans l'ADR
        Public codeGestion As String = ""
        ' situation particuliere du bénéfiicaire "" dans l'ADR
        Public situationParticuliere As String = ""
        ' ident de l'assuré de la mutuelle dans l'ADR
        Public identAncienneMut As String = ""
        ' index de la vitale de l'ancien Amo dans l'ADR
        Public ancienIndexAmo As Integer = -1
        'ald dans l'ADR
        Public ancienAld As String = ""
        'ancienneSituation Frontaliers , ...
        Public ancienneSituation As String = ""
    End Class

End Module
