' Holds the library's shared state: globals, record structures, enums and two callback delegates,
' with no procedures beyond three properties. The ADR status, error and error-text properties keep
' no value here. They read and write the matching members of Structures_publiques_services, so
' both modules always see one value. The act-entry arrays (SP_TdecSais, SP_TposErr, DecSP1,
' SP_PrixPresta) start as Nothing. Their Short counters are held in separate fields, so code that
' fills an array must keep its counter in step. Option Strict Off lets the String amounts and
' mixed numeric types below convert implicitly.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Dalneria.TCSocketLibrary
''' <summary>
''' Members of a Module are shared and reachable without qualification, so each field here is one
''' process-wide value that any caller can read or overwrite.
''' </summary>
Public Module structures_publiques_librairie

    '---------------------------------------------------------------------------------------------------------------------------------'
    '  -------------------------------------   CONSTANTES ET TYPES DECLARES DANS FISITCVITALE   ----------------------------------'
    '---------------------------------------------------------------------------------------------------------------------------------'

    Public Structure CCAM_ActeSelect
        Dim id As Integer
        Dim code As String
        Dim activite As String
        Dim phase As String
        Dim libelle As String
        Dim libellelong As String
        Dim montant As Decimal
        Dim actePerso As Boolean
        Dim frequence As Integer
    End Structure
    Public aldParPrestation As Boolean = False

    ''' <summary>
    ''' Only TelsQuels has an explicit value, so CodeRegroupement is 1 and TableDeCorrespondance is
    ''' 2; a fresh optionsAg2035 holds 0, which is TelsQuels.
    ''' </summary>
    Public Enum eOptionExportActesCCAM
        TelsQuels = 0
        CodeRegroupement
        TableDeCorrespondance
    End Enum
    ''' <summary>
    ''' These are mutable fields rather than Const, set once when the module initialises; any code
    ''' can still replace them.
    ''' </summary>
    Public nomEditeur As String = "DALNERIA"
    Public nomApplication As String = "TRANSCAM"

    Public lostFocus As Boolean = False 'pour les champs sensibles à la touche entrée
    Public res As Short
    Public attenteconnexion As Integer
    Public iprotocole As Short
    Public varag2035n As String
    Public PAI_INDP As Short 'Correspond à la valeur pour le Payeur = INDP / S.A.P.

    '----------------------------------------------------------------------------------------------------------------------------------'
    '  ---------------------------------------------    VARIABLES GLOBALES PUBLIQUES  --------------------------------------------- '
    '----------------------------------------------------------------------------------------------------------------------------------'
    Public sigleeuro As String
    Public widentct As Integer 'Largeur en points de la 1 ère colonne du frmcontrole.dgrder(),
    '                               correspond à l'identifiant de facture
    Public wmaxlign As Integer 'Nb de lignes de prestations d'une FSE (BM...). Dans la librairie, est inscrit en dur dans
    '                               frmfacture.ouvrirfichesoin
    Public wmaxLignCCAM As Integer
    Public resultat_frmimptab As Short
    Public indc As Short

    ''' <summary>
    ''' A dynamic array stays Nothing until some code ReDims it; SP_NdecSais counts the used entries
    ''' and SP_NmaxDecSais the capacity, both Short, so at most 32767 entries.
    ''' </summary>
    Public SP_TdecSais() As SP_decSais
    Public SP_NdecSais As Short

    Public SP_NmaxDecSais As Short
    ''' <summary>
    ''' Same array-plus-counters pattern as SP_TdecSais: SP_NposErr counts the used error spans and
    ''' SP_NmaxPosErr holds the capacity.
    ''' </summary>
    Public SP_TposErr() As SP_posErr
    Public SP_NposErr As Short
    Public SP_NmaxPosErr As Short

    Public SP_NbrErr As Short

    Public NDecSP1 As Short
    ''' <summary>
    ''' NDecSP1 is this array's entry count and must stay within the bounds of the last ReDim.
    ''' </summary>
    Public DecSP1() As SP_decSais

    ''' <summary>
    ''' Price table of tSP_PrixPresta entries, Nothing until allocated.
    ''' </summary>
    Public SP_PrixPresta() As tSP_PrixPresta
    Public mi_abandon As Boolean
    Public mi_pagesuivante As Boolean
    Public differencesMutuelle As Boolean

    ''' <summary>
    ''' The comma form gives both names the type String, and both are Nothing until assigned.
    ''' </summary>
    Public fisisoinini, tcecini As String 'mis à jour dans la DLL TransCAM lors d'une mise à jour d'une table de paramètres
    ''' <summary>
    ''' An unset Date holds Date.MinValue (1 January of year 1), so a check against that value tells
    ''' whether a reference date has been set.
    ''' </summary>
    Public date_de_reference_AMO As Date
    Public date_de_reference_AMC As Date

    Public inload As Boolean

    ' The state of the last rights query (ADRi) stands once, in 003's Structures_publiques_services,
    ' which the teleservices' query (Teleservices.accesAdr) sets.
    Public Property statutAdr As statutAdrType
        Get
            ' CType between two enums converts by underlying number, so each statutAdrType member
            ' must keep the same number as its counterpart in the services enum; for example,
            ' Succès = 6 is read back as whatever member holds 6 there.
            Return CType(Global.Structures_publiques_services.statutAdr, statutAdrType)
        End Get
        Set(value As statutAdrType)
            ' Nothing is stored locally, so a value written here is at once visible to code that
            ' reads the services module directly.
            Global.Structures_publiques_services.statutAdr = CType(value, Global.Structures_publiques_services.statutAdrType)
        End Set
    End Property
    Public Property erreurAdr As adrErreurType
        Get
            ' Same numeric mapping as statutAdr: 0 and 1 must mean the same two errors in both
            ' enums.
            Return CType(Global.Structures_publiques_services.erreurAdr, adrErreurType)
        End Get
        Set(value As adrErreurType)
            Global.Structures_publiques_services.erreurAdr = CType(value, Global.Structures_publiques_services.adrErreurType)
        End Set
    End Property
    Public Property texteErreurADR As String
        Get
            ' The text passes through unchanged in both directions.
            Return Global.Structures_publiques_services.texteErreurADR
        End Get
        Set(value As String)
            Global.Structures_publiques_services.texteErreurADR = value
        End Set
    End Property
    Public reimpression_en_cours As Boolean
    ''' <summary>
    ''' Both bounds are Date.MinValue until set.
    ''' </summary>
    Public datemintarif As Date
    Public datemaxtarif As Date

    Public messagedadm As Boolean

    Public loginec As Short
    Public ecccps As Short

    '----------------------------------------------------------------------------------------------------------------------------------'
    '  ---------------------------------------------    VARIABLES GLOBALES PRIVEES   ------------------------------------------------'
    '----------------------------------------------------------------------------------------------------------------------------------'
    Public tempsattentelongapreslecteur As Short ' durée en secondes de l'attente après le lancement du lecteur de carte

    '----------------------------------------------------------------------------------------------------------------------------------'
    '   -------------------------------------   STRUCTURES DE DONNEES PUBLIQUES   --------------------------------------------------'
    '----------------------------------------------------------------------------------------------------------------------------------'

    Public Structure SP_decSais
        Dim pos As Short
        Dim qte As Integer
        Dim acte As String
        Dim coef As String
        Dim acte_equiv As String
        Dim prix_acte As Double
        ''' <summary>
        ''' VBFixedString only shapes VB file I/O such as FilePut; in memory the string is not
        ''' truncated, so longer text survives until it is written.
        ''' </summary>
        <VBFixedString(1)> Dim complement_prest As String
        <VBFixedString(1)> Dim qualif_depense As String
        '----------------------- Ajout ---------------------------------------
        Dim ancien_prix_acte As Double
        Dim ancien_prix_date_acte As Date
        '---------------------------------------------------------------------------	
    End Structure


    Public Structure SP_posErr
        ''' <summary>
        ''' Start and end positions of one error span, stored as Short.
        ''' </summary>
        Dim posDeb As Short
        Dim posFin As Short
    End Structure

    ''' <summary>
    ''' As a class, a copy shares the instance; with no initialisers, every field is Nothing until
    ''' set.
    ''' </summary>
    Public Class tAppareil
        Public libelle As String
        Public discipline As String
        Public modeTraitement As String
        Public identification As String
        Public dateInstallation As String
        Public puissance As String
        Public zoneImplantation As String
        Public numeroOrdre As String
    End Class

    Public Class tPatientInfos
        ''' <summary>
        ''' Unlike tAppareil, every field starts at False or "", so a new instance can be read
        ''' without Nothing checks.
        ''' </summary>
        Public patientOk As Boolean = False
        Public prenom_assure As String = ""
        Public nom_assure As String = ""
        Public regime As String = ""
        Public caisse As String = ""
        Public centre As String = ""

        ''' <summary>
        ''' Field initialisers run as part of construction, so New yields the defaults above.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Nothing until some code assigns it; any use before then throws NullReferenceException.
    ''' </summary>
    Public interface_librairie As Formsoin_interface
    ''' <summary>
    ''' Every field is a String and starts as Nothing in a new value.
    ''' </summary>
    Public Structure tChoixAt
        Dim premiersSoins As String
        Dim noacc As String
        Dim cleacc As String
        Dim dateacc As String
        Dim regacc As String
        Dim caisseacc As String
        Dim centacc As String

    End Structure

    ''' <summary>
    ''' The amounts are held as text, so arithmetic on them depends on converting the strings first.
    ''' </summary>
    Public Structure infosReglement
        Public identPaiement As Integer
        Public dateActes As String
        Public devise As String
        Public montantDu As String
        Public montantPaye As String
        Public montantTotal As String
        Public noFse As String
        Public typeTiersPayant As String
        Public patient As String
    End Structure

    ''' <summary>
    ''' In a new value the paths are Nothing, exportAutoRSP is False and optionExportActesCCAM is
    ''' TelsQuels.
    ''' </summary>
    Public Structure optionsAg2035
        Public cheminLienBanques As String
        Public cheminAg2035_Exe As String
        Public cheminRecettes As String
        Public cheminRetoursNoemie As String
        Public compteRecettes As String
        Public compteTpAmo As String
        Public compteTpAmc As String
        Public suffixeActes As String
        Public exportAutoRSP As Boolean
        Public optionExportActesCCAM As eOptionExportActesCCAM
    End Structure


    Public Structure parametresSauvegardeReglement
        Public tpAmo As Boolean
        Public tpComp As Boolean
        Public reference As String
        Public nomCompletPatient As String
        Public libelleBanque As String
        Public typeReglement As String
        Public regime As String
        Public caisse As String
        Public centre As String
        Public dateFeuilleDeSoins As String
    End Structure

    ''' <summary>
    ''' Margins are text while the font size is Double.
    ''' </summary>
    Public Structure optionsImpression
        Public orientation As Boolean
        Public margeh As String
        Public margeg As String
        Public police As String
        Public taille As Double
    End Structure

    ''' <summary>
    ''' Fields declared with Dim in a Structure are Public, like those declared with Public. Copying
    ''' the structure copies the RSPtabdre reference, so two copies share one array.
    ''' </summary>
    Public Structure RSPInfos
        Dim RSPnumFacture As String
        Dim RSPassure As String
        Dim RSPnompatient As String
        Dim RSPprenompatient As String
        Dim RSPdateprescription As String
        Dim RSPdatedessoins As String
        Dim RSPdatefinsoins As String
        Dim RSPregime As String
        Dim RSPcaisse As String
        Dim RSPcentre As String
        Dim RSPemetteur As String
        Dim RSParchivage As String
        Dim RSPdevise As String 'REM 501
        Dim RSPmandataire As String 'REM 510
        Dim RSPdatecomptable As Date 'REM 511
        Dim RSPlibellevir1 As String 'REM 512
        Dim RSPlibellevir2 As String 'REM 513
        Dim RSPpayeur As String 'REM 514
        Dim RSPtyperetour As String
        Dim RSPlieuexecution As String
        Dim RSPcomplementfacture As String
        Dim RSPlot As String
        Dim RSPdatecreationlot As String
        Dim RSPtypefacturePS As String
        Dim RSPdatefacturation As String
        Dim RSPtraitementAMC As String
        Dim RSPNatureass As String
        Dim RSPimmatass As String
        Dim RSPcleimmatass As String
        Dim RSPnomass As String
        Dim RSPnomusageass As String
        Dim RSPprenomass As String
        Dim RSPNIRindiv As String
        Dim RSPcleNIRindiv As String
        Dim RSPbendnaiss As String
        Dim RSPbenrnaiss As String
        Dim RSPbennom As String
        Dim RSPbenprenom As String
        Dim RSPbenunitegest As String
        Dim RSPmontantforfait As Double
        Dim RSPtotalMontantAmo As Double
        Dim RSPtotalMontantComp As Double
        Dim RSPtotalMontantPaye As Double
        ''' <summary>
        ''' Long is 64-bit in VB.NET, so these identifiers hold values beyond the Integer range.
        ''' </summary>
        Public RSPident261 As Long 'identifiant de la FSE
        Public RSPident294 As Long 'identifiant du paiement
        Public RSPtabdre() As Integer
        Dim RSPnorme As String 'REM 196
    End Structure

    ''' <summary>
    ''' Numbering starts at 1, so a default 0 matches neither mode.
    ''' </summary>
    Public Enum eTypePresta
        ModeNGAP = 1
        modeccam = 2
    End Enum

    ''' <summary>
    ''' These numbers are what the ADR properties above map onto the services enum.
    ''' </summary>
    Public Enum statutAdrType
        NonLancé = 0
        EnCoursDExecution = 1
        EnErreur = 2
        EnOpposition = 3
        EnChoixUtilisateur = 4
        RefuséParUtilisateur = 5
        Succès = 6
    End Enum

    Public Enum adrErreurType
        ErreurDeCommunication = 0
        ValeurInconnueRetournée = 1
    End Enum

    Public Structure ligneSelectionnesCSV
        Dim estSelectionnee As Boolean
        Dim numLigne As Integer
    End Structure

    '  CONTROLELIMITE D'AGE
    Public Structure tControles
        Dim Regle As String
        Dim NiveauActe As Boolean
        Dim Effectue As Boolean
        Dim ok As Boolean
        Dim Texte As String 'texte du message à renvoyer
        Dim Forcable As Boolean    'valeurs A METTRE A JOUR pour rendre forçable une règle déclarée comme non forçable dans la BDD ("propriétés.ini")
        Dim Force As Boolean ' la règle etait forcée par une tentative ANTERIEURE
    End Structure
    '  CONTROLELIMITE D'AGE
    Public Structure tForcages
        ''' <summary>
        ''' CC_nbPrestas counts the used entries of CC_Prestas, which stays Nothing until ReDim.
        ''' </summary>
        Dim Wligne As Integer
        Dim controle As Integer
        Dim libelle As String
        Dim Regle As String
        Dim Forcable As Boolean 'Forçable apparait uniquement ici
        Dim CC_Force As Boolean
        Dim CC_nbPrestas As Short
        Dim CC_Prestas() As Short
    End Structure

    Public Structure tSP_PrixPresta
        Dim presta_Renamed As String
        Dim prix As Double
    End Structure

    ''' <summary>
    ''' MAX_PARAMETRE sits one above the last real member, so the range PMSS to MAX_PARAMETRE - 1
    ''' covers all twelve parameters.
    ''' </summary>
    Public Enum PARAMETRES_GENERAUX
        PMSS = 1
        TAUX_DA = 2
        TAUX_DM = 3
        VAL_CS = 4
        VAL_MPC = 5
        VAL_MCS = 6
        VAL_MCC = 7
        VAL_MPC_HM = 8
        VAL_MCS_HM = 9
        VAL_MCC_HM = 10
        ACTE_HP = 11
        TAUX_UNCAM = 12
        MAX_PARAMETRE = 13
    End Enum

    Public encoursagrement As Integer

    ''' <summary>
    ''' Without explicit values the durations number 0 through 7 in order, so inserting or
    ''' reordering members changes any number already stored.
    ''' </summary>
    Public Enum PURGEAUTO_DUREE
        PURGEAUTO_DUREE_90j
        PURGEAUTO_DUREE_6m
        PURGEAUTO_DUREE_1a
        PURGEAUTO_DUREE_18m
        PURGEAUTO_DUREE_2a
        PURGEAUTO_DUREE_3a
        PURGEAUTO_DUREE_4a
        PURGEAUTO_DUREE_5a
    End Enum

    ''' <summary>
    ''' Implicit numbering gives the fourteen purge types 0 to 13, so PURGEAUTO_MAX equals 14, the
    ''' count of real types.
    ''' </summary>
    Public Enum PURGEAUTO_TYPE
        PURGEAUTO_FSE_ACC
        PURGEAUTO_FS_IRIS
        PURGEAUTO_FS_SANSVITALE
        PURGEAUTO_LOT_ACC
        PURGEAUTO_FSE_ANN
        PURGEAUTO_FSE_NON_SIGNEES
        PURGEAUTO_ARL_NR
        PURGEAUTO_RSP
        PURGEAUTO_ERREURS_TRAIT
        PURGEAUTO_ANR_SERVICE
        PURGEAUTO_RETOURS_TRAIT
        PURGEAUTO_RETOURS
        PURGEAUTO_TIERS
        PURGEAUTO_ACTES
        PURGEAUTO_MAX
    End Enum

    Public coderetourne As Boolean
    Public codepinlecteur As Integer
    Public iModeCB As Short
    ' The practitioners of the base, as the lot screen and the TLA list them.
    Public rsPraticien As DAO.Recordset
    Public pMontantEnregistreCB As String

    ''' <summary>
    ''' All three names are String, through the same comma form.
    ''' </summary>
    Public regimePatient, caissePatient, centrePatient As String


    Public Structure PARAM_DBGRID_ligne
        Public nom As String
        Public NomDansTable As String
        Public valeur As String
        Public ValeurInitiale As String
        Public valeurDefaut As String
        ''' <summary>
        ''' Besides VBFixedString, MarshalAs makes interop marshal Type as a one-element array.
        ''' </summary>
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim Type As String
        Public modifiable As Boolean
        Public Obligatoire As Boolean
        ''' <summary>
        ''' Length bounds are Short, and the structure holds them without checking that LongueurMin
        ''' is no greater than longueurmax.
        ''' </summary>
        Public LongueurMin As Short
        Public longueurmax As Short
        Public ForcerMajuscule As Boolean
    End Structure

    Public Class appelAdrStructure
        ''' <summary>
        ''' All string inputs start as "" rather than Nothing.
        ''' </summary>
        Public nirAssure As String = "", cle_nir_assure As String = "", dateNaissance As String = ""

        ''' <summary>
        ''' Date.Today is evaluated when each instance is built, so the default is the creation day,
        ''' not the day of the call.
        ''' </summary>
        Public dateReference As Date = Date.Today
        Public regime As String = "", code_caisse As String = "", code_centre As String = "", rang As String = ""
        Public useVitale As Boolean = False
        Public numserie_vitale As String = "" 'facultative en 2016; inutile en 2017
        Public nir_beneficiaire As String = "", cle_nir_beneficiaire As String = "" '-- uniquement utile en 2017
        Public date_certification As String = "" '-- uniquement utile en 2017
        ''' <summary>
        ''' Defaults leave no form, no callback, synchrone False and forcerAppelDuService False.
        ''' </summary>
        Public synchronizingObject As Form = Nothing
        Public callbackSpecifique As BasicCallbackMethode = Nothing
        Public synchrone As Boolean = False
        Public forcerAppelDuService As Boolean = False
    End Class
    ''' <summary>
    ''' Parameterless callback; callbackSpecifique in appelAdrStructure holds one.
    ''' </summary>
    Public Delegate Sub BasicCallbackMethode()
    ''' <summary>
    ''' Callback variant that receives a single Boolean.
    ''' </summary>
    Public Delegate Sub BooleanParameterCallbackMethode(param As Boolean)

End Module
