Imports System
Imports TransCAM_Library.structures_publiques_fse

''' <summary>
''' Practitioner card situations, practitioner options and field positions in the card blocs, all
''' shared module-wide.
''' </summary>
Public Module structures_publiques_cps

    ''' <summary>
    ''' Metropole is 0, so an unset tarifsOutreMer reads as Metropole.
    ''' </summary>
    Public Enum eTarifsOutreMer
        Metropole
        Antilles
        Guyane_Reunion
        Mayotte
    End Enum

    'type C...E a chercher ds le rep CPX

    Public Enum typeCps
        ''' <summary>
        ''' NonDefini is fixed at 0, and the other members follow as 1 to 4.
        ''' </summary>
        NonDefini = 0
        Prescripteur
        Auxiliaire
        Biologiste
        Pharmacien
    End Enum

    ''' <summary>
    ''' Until filled, optionCoordination reads as NonDefini and tarifsOutreMer as Metropole.
    ''' </summary>
    Public Structure optionsPraticien
        Dim idPs As String
        Dim nomPs As String
        Dim prenomPs As String
        Dim codeCivilite As String
        Dim noIdentFact As String
        Dim cleIdentFact As String
        Dim codeConventionnel As String
        Dim specialite As String
        Dim zoneTarifaire As String
        Dim zoneIk As String
        Dim agrement1 As String
        Dim agrement2 As String
        Dim agrement3 As String
        Dim depassementCMU As Boolean
        Dim referent As Boolean
        Dim motDePasse As String
        Dim telephone As String
        Dim mail As String
        Dim optionCoordination As etypeOptionCoordination ' se défini par rapport à la profession du médécin et la date application du médecin généraliste de nouveau, 
        ' par rapport a la zone ou exerce le medecin zone sous médicalisées, et à son lieu d'exercice en outre mer
        Dim dateGeneralisteNouveau As String ' 30 04 19'
        Dim dateZoneSousMedicalisee As String
        Dim tarifsOutreMer As eTarifsOutreMer
        Dim desactive As Boolean
        ' correspond au type de coordination à utiliser si le pr'aticien est médecin traitant ou spécialiste
    End Structure


    ''' <summary>
    ''' These members are separate from the module-level gestionCCAM, gestionNGAP and
    ''' gestionExecutant of the same names. Setting one does not update the other.
    ''' </summary>
    Public Class optionsPraticienStr
        Public gestionCCAM As Boolean
        Public gestionNGAP As Boolean
        Public utilisationSTS As Boolean 'SESAM_vitale.sts'
        Public stsassistanceauto As Boolean
        Public stsaffichageinformation As Boolean
        Public gestionexecutant As Boolean
        Public caisseexecutant As String
        Public detailoptionRechCCAM As Integer
        Public detailcadrerechccam As Integer
        Public defautcodeactivite As Integer
        Public defautcodephase As Integer
    End Class
    Public Enum etypeOptionCoordination
        NonDefini
        Aucun
        Optam
        OptamCo
    End Enum

' structure dans un premier temps utilisé pour la signature
    Public situcps(0 To 10) As SSVBloc
    ''' <summary>
    ''' situcps and situcps2 each hold 11 blocs, indexes 0 to 10, and every bloc has Fields set to
    ''' Nothing until filled.
    ''' </summary>
    Public situcps2(0 To 10) As SSVBloc

    Public bloc1cps As SSVBloc
    Public bloc1cps2 As SSVBloc

    Public indbcps As Integer

    Public situec As Short  'test cpa a la transmission

    Public situec2 As Short  'secretaire
    ''' <summary>
    ''' A Short, not a Boolean.
    ''' </summary>
    Public cpspresente As Short
    Public enlecturecps As Short
    Public enlecturecps2 As Short
    Public identtableprat As Integer

    Public moderemplacement As Short
    ''' <summary>
    ''' Starts as Nothing rather than "" until a replacement is set.
    ''' </summary>
    Public identremplacant As String = Nothing
    Public modecentredesante As Boolean
    Public carte_de_test As Boolean = False

    '##################################################
    '          CCAM                                     #
    ' ################################################ #
    'au niveau de l'onglet outil information
    Public gestionCCAM As Boolean
    Public gestionNGAP As Boolean
    Public gestionExecutant As Boolean


    Public rsPraticien As DAO.Recordset

    ''' <summary>
    ''' Field positions in the information descriptor, from 0 to 6.
    ''' </summary>
    Public Const CPS_TYPE_CARTE As Short = 0 'descripteur d'informations
    Public Const CPS_TYPE_IDENT As Short = 1

    Public Const CPS_NUMERO_IDENT As Short = 2
    Public Const CPS_CLE_IDENT As Short = 3
    Public Const CPS_CIVILITE As Short = 4
    Public Const CPS_NOM As Short = 5
    Public Const CPS_PRENOM As Short = 6

    ''' <summary>
    ''' Positions in the situation descriptor restart at 0, so one number names different fields in
    ''' the two descriptors. Use each set only with its own bloc. This set covers 21 positions, 0 to
    ''' 20.
    ''' </summary>
    Public Const CPS_NUMERO_SITUATION As Short = 0 'descripteur de situation
    Public Const CPS_MODE_EXERCICE As Short = 1
    Public Const CPS_STATUT_EXERCICE As Short = 2
    Public Const CPS_SECTEUR_ACTIVITE As Short = 3
    Public Const CPS_TYPE_IDENT_STRUCTURE As Short = 4
    Public Const CPS_IDENT_STRUCTURE As Short = 5
    Public Const CPS_CLE_IDENT_STRUCTURE As Short = 6
    Public Const CPS_RAISON_SOCIALE_STRUCTURE As Short = 7
    Public Const CPS_IDENT_FACTURATION As Short = 8
    Public Const CPS_CLE_IDENT_FACTURATION As Short = 9
    Public Const CPS_IDENT_REMPLACE As Short = 10
    Public Const CPS_CLE_IDENT_REMPLACE As Short = 11
    Public Const CPS_CODE_CONVENTION As Short = 12
    Public Const CPS_CODE_SPECIALITE As Short = 13
    Public Const CPS_ZONE_TARIFAIRE As Short = 14
    Public Const CPS_ZONE_IK As Short = 15
    Public Const CPS_AGREMENT1 As Short = 16
    Public Const CPS_AGREMENT2 As Short = 17
    Public Const CPS_AGREMENT3 As Short = 18
    Public Const CPS_HABILITATION_FSE As Short = 19
    Public Const CPS_HABILITATION_LOT As Short = 20
 
End Module
