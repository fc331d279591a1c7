' Declares Short and String constants shared by the module's users: a professional type, scheme
' codes, channel role and payment nature codes, one- to three-letter service condition, invoice
' qualifier, travel and mileage codes, young-child codes, two service nature codes, and a set of
' negative error codes with a positive success value.
Option Compare Text

Module Sesvcon

    ' déclaration des types codes négociants
    Public Const DENTISTE As Short = 36

    ' declaration code regime
    Public Const REGIME_GENERAL As Short = 1
    ''' <summary>
    ''' The scheme codes are 1, 2, 4 and 9, so they are not contiguous and a range test between the
    ''' lowest and highest would also accept unlisted values such as 3.
    ''' </summary>
    Public Const REGIME_AGRICOLE As Short = 2
    Public Const REGIME_SNCF As Short = 4
    Public Const REGIME_BANQUE As Short = 9

    ' declaration code CodeRoleCanal
    Public Const CRPATIER As Short = 1
    Public Const CRTIEROBLIG As Short = 2
    Public Const CRTPOBLIGCOM As Short = 3
    Public Const CRTIERCOMPLE As Short = 4

    ' declaration code CodeNaturePaiement
    Public Const NPPAPIECE As Short = 0
    Public Const NPSALAIR As Short = 1
    Public Const NPCARTASSU As Short = 2

    ' declaration code ConditionprestationNature
    Public Const CPNUIT As String = "N"
    Public Const CPDIMJF As String = "F"
    Public Const CPACHAT As String = "A"
    Public Const CPREPAR As String = "E"
    Public Const CPLOCAT As String = "L"
    Public Const CPFRAIS As String = "P"
    Public Const CPLIVRAI As String = "V"

    ' declaration code QualificateurFactureType
    Public Const QFENTENTE As String = "D"
    Public Const QFEXIGMAL As String = "E"
    Public Const QFDEPASSE As String = "F"
    Public Const QFACTGRATIS As String = "G"
    Public Const QFPAREMBOUR As String = "N"

    ' declaration code idfinvocdeplac
    Public Const IFINDEM As String = "ID"
    ''' <summary>
    ''' "IFA" starts with "IF", so a prefix or StartsWith test for IFFORFAIT would also match
    ''' IFDEPLACAM; compare the whole code or test the longer code first.
    ''' </summary>
    Public Const IFFORFAIT As String = "IF"
    Public Const IFDEPLACAM As String = "IFA"

    ' declaration code indik
    Public Const IKKILOMET As String = "IK"
    ''' <summary>
    ''' The same applies here: "IKM" and "IKS" both start with "IK", so only a full-string match
    ''' tells them apart from IKKILOMET.
    ''' </summary>
    Public Const IKMONTAGN As String = "IKM"
    Public Const IKSPECIAL As String = "IKS"

    Public Const CTPHUN As Short = 1
    Public Const CTPHQUAT As Short = 4
    Public Const CTPHSEPT As Short = 7

    ' declaration code jeune enfant
    Public Const JEPASEXO As Short = 0               '    vaccin pas 100% exonéré "ATT"
    ''' <summary>
    ''' The young-child codes are 0, 1, 3, 4, 5, 6, 7 and 9; 2 and 8 are not defined.
    ''' </summary>
    Public Const JEKKC50 As Short = 1                '    vaccin KK 50%
    Public Const JESPEXO As Short = 3                '    radiologie spé TRUE0
    Public Const JELISTHLMUL As Short = 4            '    fournitures médicales - liste tiers payant HL1 - HL2    (TIP)
    Public Const JEASSBENEXO As Short = 5            '    Assuré bénéficiant de la prise en charge partielle
    Public Const JESPECIAL As Short = 6              '    frais dentaire
    Public Const JEPREVENTION As Short = 7           '    examen de prévention
    Public Const JEFNS As Short = 9                  '    FNS

    Public Const SCANNER As Short = 35               ' ClamsaNaturePrestation
    Public Const IRM As Short = 753


    ' les codes d'erreur
    Public Const ERR_TYPE_PROF_INVALIDE As Short = -2
    ''' <summary>
    ''' The specific error codes run without gaps from -2 to -22, with -1 unused.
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
    ''' These general codes sit apart at -97 to -99, which leaves -23 to -96 free for new specific
    ''' errors.
    ''' </summary>
    Public Const ERR_INCONNUE As Short = -99
    Public Const ERR_CAS_NON_TRAITE As Short = -98
    Public Const ERR_CAS_NON_TRAITE_SNCF As Short = -97

    ''' <summary>
    ''' Success is 1 and every error code above is negative, so the sign of a result tells success
    ''' from failure; 0 has no meaning here.
    ''' </summary>
    Public Const RESULTAT_OK As Short = 1

End Module
