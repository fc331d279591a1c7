''' <summary>
''' Holds named Short and String code constants for the library, in the headed groups: schemes,
''' generic call selectors, behaviour and operation letters, allowance and mileage codes, proof
''' behaviours, error codes and a control result. As module Const members they are inlined at each
''' use and reachable without qualification. Codes are distinct within a group but not across
''' groups, so a value has meaning only when compared with its own group's constants.
''' </summary>
Module Sesvcon
    '=================================================================================================================
    'Constantes indépendantes du serveur d'e-service
    '=================================================================================================================
    Public Const DENTISTE As Short = 36
    '-----------------------------------------------------------------------------------------------------------------
    'Valeurs des régimes sociaux
    '-----------------------------------------------------------------------------------------------------------------
    Public Const REGIME_GENERAL As Short = 1
    Public Const REGIME_AGRICOLE As Short = 2
    ''' <summary>
    ''' Scheme values are not contiguous (1, 2, 4, 9), so a range test from REGIME_GENERAL to
    ''' REGIME_BANQUE would also accept 3 and 5 to 8; compare with each constant instead.
    ''' </summary>
    Public Const REGIME_SNCF As Short = 4
    Public Const REGIME_BANQUE As Short = 9



    '-----------------------------------------------------------------------------------------------------------------
    'Constante pour appels générique
    '-----------------------------------------------------------------------------------------------------------------
    Public Const CRPATIER As Short = 1
    Public Const CRTIEROBLIG As Short = 2 'Organisme 1 ou 2
    Public Const CRTPOBLIGCOM As Short = 3
    Public Const CRTIERCOMPLE As Short = 4

    ''' <summary>
    ''' This group starts at 0, unlike the selectors above, so an unset Short already equals
    ''' NPPAPIECE.
    ''' </summary>
    Public Const NPPAPIECE As Short = 0
    Public Const NPSALAIR As Short = 1
    Public Const NPCARTASSU As Short = 2

    '-----------------------------------------------------------------------------------------------------------------
    'code action comportement
    '-----------------------------------------------------------------------------------------------------------------
    Public Const CPNUIT As String = "N"
    Public Const CPDIMJF As String = "F"
    Public Const CPACHAT As String = "A"
    ''' <summary>
    ''' CPREPAR's "E" is the same letter as QFEXIGMAL below, so a letter can only be read against
    ''' the group of the field it came from.
    ''' </summary>
    Public Const CPREPAR As String = "E"
    Public Const CPLOCAT As String = "L"
    Public Const CPFRAIS As String = "P"
    Public Const CPLIVRAI As String = "V"

    '-----------------------------------------------------------------------------------------------------------------
    'code operation ACR
    '-----------------------------------------------------------------------------------------------------------------
    Public Const QFENTENTE As String = "D"
    ''' <summary>
    ''' These uppercase letters compare case-sensitively unless Option Compare Text is in force, so
    ''' "d" would not equal QFENTENTE.
    ''' </summary>
    Public Const QFEXIGMAL As String = "E"
    Public Const QFDEPASSE As String = "F"
    Public Const QFACTGRATIS As String = "G"
    Public Const QFPAREMBOUR As String = "N"

    '----------------------------------------------------------------------------------------------------------------
    'Code indemnité d'inactivité et d'incapacité temporaire
    '----------------------------------------------------------------------------------------------------------------
    Public Const IFINDEM As String = "ID"
    '-----------------------------------------------------------------------------------------------------------------
    'Code frais de mission ACR
    '-----------------------------------------------------------------------------------------------------------------
    Public Const IFFORFAIT As String = "IF"
    ''' <summary>
    ''' "IF" is a prefix of "IFA", so a StartsWith("IF") test matches both; use full equality to
    ''' tell IFFORFAIT from IFDEPLACAM.
    ''' </summary>
    Public Const IFDEPLACAM As String = "IFA"
    '-----------------------------------------------------------------------------------------------------------------
    'Code frais kilometriques ACR
    '-----------------------------------------------------------------------------------------------------------------
    Public Const IKKILOMET As String = "IK"
    ''' <summary>
    ''' Same overlap here: "IK" begins both "IKM" and "IKS", so testing for IKKILOMET needs a
    ''' whole-string comparison.
    ''' </summary>
    Public Const IKMONTAGN As String = "IKM"
    Public Const IKSPECIAL As String = "IKS"

    '-----------------------------------------------------------------------------------------------------------------
    'Code PS independant du serveur d'e-service
    '-----------------------------------------------------------------------------------------------------------------
    Public Const CTPHUN As Short = 1
    Public Const CTPHQUAT As Short = 4
    Public Const CTPHSEPT As Short = 7

    '-----------------------------------------------------------------------------------------------------------------
    'Comportement justificatifs
    '-----------------------------------------------------------------------------------------------------------------
    Public Const JEPASEXO As Short = 0
    ''' <summary>
    ''' Behaviour values skip 2 and 8, so iterating 0 to 9 would reach codes that have no name here.
    ''' </summary>
    Public Const JEKKC50 As Short = 1
    Public Const JESPEXO As Short = 3
    Public Const JELISTHLMUL As Short = 4
    Public Const JEASSBENEXO As Short = 5
    Public Const JESPECIAL As Short = 6
    Public Const JEPREVENTION As Short = 7
    Public Const JEFNS As Short = 9
    ''' <summary>
    ''' SCANNER and IRM sit under the proof-behaviour heading but lie well outside its 0 to 9 span;
    ''' 753 still fits in a Short.
    ''' </summary>
    Public Const SCANNER As Short = 35
    Public Const IRM As Short = 753
    '------------------------------------------------------------------------------------------------------------------
    'code erreurs
    '------------------------------------------------------------------------------------------------------------------
    Public Const ERR_TYPE_PROF_INVALIDE As Short = -2
    ''' <summary>
    ''' Error codes are negative, from -2 down to -22 with no -1, so a result below zero marks
    ''' failure while RESULTAT_OK is 1.
    ''' </summary>
    Public Const ERR_DATE_INVALIDE As Short = -3
    Public Const ERR_REGIMEPATIENT_INVALIDE As Short = -4
    Public Const ERR_DATE_ACTE As Short = -5
    Public Const ERR_SPECIALITE_INVALIDE As Short = -6
    Public Const ERR_COUVERTURE_INVALIDE As Short = -7
    Public Const ERR_TAUX_IMPOSSIBLE As Short = -8
    Public Const ERR_PRESTATION_INVALIDE As Short = -9
    Public Const ERR_TABLE_TAUX_INVALIDE As Short = -10
    Public Const ERR_codeALD_INVALIDE As Short = -11
    Public Const ERR_REPONSE_ALD_INVALIDE As Short = -12
    Public Const ERR_ZONE_TARIFAIRE As Short = -13
    Public Const ERR_LETTRE_CLE As Short = -14
    Public Const ERR_COMPLEMENT_PRESTATION As Short = -15
    Public Const ERR_HONORAIRES As Short = -16
    Public Const ERR_CODE_CONVENTION_INVALIDE As Short = -17
    Public Const ERR_FRAIS_DEPLACEMENT As Short = -18
    Public Const ERR_QUANTITE As Short = -19
    Public Const ERR_COEFFICIENT As Short = -20
    Public Const ERR_CALCUL As Short = -21
    Public Const ERR_PRESTATION_PERIMEE As Short = -22
    ''' <summary>
    ''' The fallback codes sit apart at -97 to -99, so they never collide with the specific codes -2
    ''' to -22.
    ''' </summary>
    Public Const ERR_INCONNUE As Short = -99
    Public Const ERR_CAS_NON_TRAITE As Short = -98
    Public Const ERR_CAS_NON_TRAITE_SNCF As Short = -97
    '-----------------------------------------------------------------------------------------------------------------
    'Code resultat de controle
    '-----------------------------------------------------------------------------------------------------------------
    Public Const RESULTAT_OK As Short = 1
End Module
