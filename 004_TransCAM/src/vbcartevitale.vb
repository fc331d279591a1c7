' Holds process-wide state for reading a Vitale card: reader counter and status integers, a
' structure of the holder's text fields kept in the shared VITALE variable, contract and CMU
' flags, a long run of Short values named after card data items, and the declaration of the
' LireCompteurCarte export from lcc.DLL. No logic runs here. Every member is Public in a Module,
' so all code in the project reads and writes one single copy, and each value keeps its type
' default until something assigns it. Option Compare Text makes any string comparison written in
' this file ignore case.
Option Compare Text

Module vbcartevitale
    ''' <summary>
    ''' These three are Integer, the same type as the ByRef Integer outputs of LireCompteurCarte, so
    ''' they can be passed to it directly.
    ''' </summary>
    Public CVcompteur As Integer
    Public CVetatpresence As Integer
    Public CVetattension As Integer
    Public modifautocontrat As Boolean
    Public cbvcontratmodifie As Boolean
    Public cetaitunecmu As Boolean
    Public cetaitcmusortant As Boolean
    Public cbvforcagecmu As Boolean
    Public windcomp As Integer

    Public datefinmaterniteancienne As String
    Public lecturemanuellevitale As Boolean
    Public oldnum As String
    Public oldnompre As String

    Public assurecomp131 As InterfaceSSV.SSVBloc
    ''' <summary>
    ''' A value type with only String fields, each Nothing until set. Assigning VITALE to another
    ''' variable copies the structure, so later edits to that copy do not change VITALE.
    ''' </summary>
    Public Structure cartevitale
        Public numero As String
        Public nom As String
        Public prenom As String
        Public prenompat As String
        Public ouverture As String
        Public birthday As String
        Public rang As String
        Public region As String
        Public numcaisse As String
        Public numcentre As String
        Public mutcentre As String
        Public ald As String
        Public qualitebenef As String
        Public mutnom1 As String
        Public mutnumero1 As String
        Public mutnom2 As String
        Public mutnumero2 As String
        Public ucanom As String
        Public compdate As String
        Public complement As String
        Public groupidentification As String
        Public groupecategorie As String
        Public derleg As String
        Public deradhe As String
        Public facture As String
        Public situation As String
    End Structure
    ''' <summary>
    ''' The single shared instance of the structure. As a module field it can be updated in place
    ''' through members such as VITALE.nom.
    ''' </summary>
    Public VITALE As cartevitale
    Public eccbenvit As Boolean
    Public alsacemoselle As String
    Public benec As Short
    Public identvit As String
    Public tbv As String
    Public indbvit As Short
    Public enlecturevit As Boolean
    Public timerlongvit As Integer
    Public timercourtvit As Integer
    Public vitpresente As Boolean
    ''' <summary>
    ''' None of these Short fields gets a value here, so each reads as 0 until assigned. As Short,
    ''' each holds only -32768 to 32767.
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
    ''' This Boolean sits among the Short fields, so it starts as False rather than 0.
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

    Public repssvitale As Short
    ''' <summary>
    ''' Starts at the minimum Date value until assigned.
    ''' </summary>
    Public datelecturevitale As Date

    ''' <summary>
    ''' Declare Ansi marshals NomRessourceLecteur as an ANSI string passed by reference, so the DLL
    ''' may hand back a changed string. The three ByRef Integer parameters go as pointers, and the
    ''' DLL writes the counter, presence and voltage state straight into the caller's variables. The
    ''' Integer result is returned separately.
    ''' </summary>
    Public Declare Ansi Function LireCompteurCarte Lib "lcc.DLL" (ByRef NomRessourceLecteur As String, ByVal NumCoupleur As Short, ByRef pValueCompteur As Integer, ByRef pEtatPresence As Integer, ByRef pEtatTension As Integer) As Integer

    ''' <summary>
    ''' This is the only field here with an explicit initializer. Because 0 is also the Integer
    ''' default, it begins at 0 either way.
    ''' </summary>
    Public currentAdrBeneficiaire As Integer = 0

End Module
