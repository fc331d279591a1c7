Option Strict Off
Option Explicit On
''' <summary>
''' Shared card record layouts and process-wide state. Every member is global, so a value set by one
''' screen stays visible to all others until it is overwritten.
''' </summary>
Public Module Declarat
    Public originetp As String 'pourcentage de ticket modérateur
    'Déclaration de la structure des lecteurs cps pour la récupération des données carte CPS
    Structure leccps
        ''' <summary>
        ''' Field order and SizeConst values fix the byte layout used when marshalling. Resizing or
        ''' reordering a field shifts every field after it.
        ''' </summary>
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim nomres As Char()
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim codport As Char()
    End Structure
    Public leccps1 As leccps
    ''' <summary>
    ''' Call Initialize before touching situcps. Until then the array is Nothing.
    ''' </summary>
    Structure cps
        Dim titucps As titu_cps
        ''' <summary>
        ''' VBFixedArray(5) is an upper bound, so this holds six situations, indexed 0 to 5.
        ''' </summary>
        <VBFixedArray(5)> Dim situcps() As situation_cps
        Public Sub Initialize()
            ' The bound must stay equal to the VBFixedArray bound above, or fixed-length reads and
            ' writes will not match.
            ReDim situcps(5)
        End Sub
    End Structure
    Public cps1 As cps
    Structure titu_cps
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typcarte As Char() 'valeur 'PS' 
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim tyidnat As Char() ' '0'CPS '
        ''' <summary>
        ''' Identifier slots are blank-padded fixed widths, so trim them before comparing or
        ''' displaying.
        ''' </summary>
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Dim noident As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cleident As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codciv As Char()
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim nom As Char()
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim prenom As Char()
    End Structure
    Structure situation_cps
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim modeex As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim secteur As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typidstruc As Char()
        <VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Dim noidstruc As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cleidstruc As Char()
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim raisonsoc As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typidps As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim noidps As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cleidps As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typidre As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim noidre As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cleidre As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codconv As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codspe As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codzt As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codzik As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagr1 As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagr2 As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagr3 As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim habfse As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim hablot As Char()
    End Structure

    'VARIABLES DU PROGRAMME

    Public Const numeroagrement As String = "XXXXXXXXXXXX"
    ''' <summary>
    ''' These version constants must change together so the displayed version and the message
    ''' subject stay consistent.
    ''' </summary>
    Public Const versionSTR As String = "1.40.12.2"
    Public Const VerCDC As String = " - CdC 1.40.12"
    ''' <summary>
    ''' The concatenation evaluates to "SV140700/". Any suffix is appended after the slash.
    ''' </summary>
    Public Const sujet_message As String = "SV140700" & "/"
    Public medecinavecdepassementpourCMU As Boolean ' utilisée dans la saisie de la date de nais pour les M2 si on doit demander la nature de depassement
    Public medecinreferent As Boolean
    Public emissionps As Short
    Public codepin As String ' la saisie du code PIN se fait desormais "globale", qd le bon PIN sera saisi, il sera memorise pour la durée de sejour de l'utilisateur sur le logiciel
    Public codepinOK As Boolean
    ''' <summary>
    ''' No type is given, so under Option Strict Off this is an Object holding whatever was last
    ''' assigned.
    ''' </summary>
    Public codepin2 ' le code PIN2 de l'A4:
    Public codepin2OK As Boolean '' la saisie du code PIN2 se fait desormais "globale", qd le bon PIN2 sera saisi, il sera memorise pour la durée signature des lots = durée d'affichage de la fenetre LOT
    '''' peut etre proposé de ne memoriser le code 2 que pour le nombre de FSE saisies avant envoi = nombre de FSE tenant dans un lot
    ' pour le code PIN FSE à saisir pour Vodafone
    ' dont dépend la version du protocole DRE qui va etre utilisée (DRE sur automate, ou DRE propre à TLA= nouveau protocole)
    Public codepinFSE As String
    Public modeTLA As Boolean ' dans le cas de la version de l'automate (version OF du DRE) = False
    '                                                                 dans le cas du nouveau DRE TLA pour VODAFONE = True
    Public pasdelecteur As Short
    Public gestionCMU As Short
    Public identpatient As Integer
    Public modifcombobanques As Short 'indique s'il y a eu modif dans la combo banque en mode correction de la facture
    Public lFSEvisuARL As Integer ' utilisé depuis la page de documents pour afficher une FSE à laquelle on veut ajouter un ARL
    Public nouveauapp As Short
    Public wbanque As String
    Public wspecia As String

    ' no d'identification des contrats CMU et ACS
    Public NO_CONTRAT_CMU As String
    Public NO_CONTRAT_CMU_BIS As String
    Public NO_CONTRAT_CMU_TER As String
    Public NO_CONTRAT_AME As String
    Public NO_CONTRAT_ACS_A As String
    Public NO_CONTRAT_ACS_B As String
    Public NO_CONTRAT_ACS_C As String

    ' variables pour le contrat CMU forcé depuis saisienom
    Public contrat_cmu_forcee As String

    ''' <summary>
    ''' Booleans start False, so demonstration mode stays off unless set explicitly.
    ''' </summary>
    Public G_modedemonstration As Boolean

    '' variables pour corriger bug lecteur perimé qui bloque la lecture après qques minutes
    Public lecteurperime As Boolean
    Public lecteurunquarante As Boolean
    ''' <summary>
    ''' These start at DateTime.MinValue until a read stores a time, so elapsed-time checks against
    ''' them need a prior assignment.
    ''' </summary>
    Public datelecturesiperime1 As DateTime
    Public datelecturesiperime2 As DateTime
    Public forcagelecture As Boolean
    Public okinitbarre As Boolean ' variable globale qui gere les puces a barrette : permet d'afficher 1 fois un message

    '   début maj 911
    ' on oblige la saisie de la date de la prestation saisie dans la saisieinfo des que la case prescription est cochée 
    ' => uniquement media ET code "medecin forfait low tech médical" ET assuré>=16ans  ET Codes Ngap
    ' pour tester la saisie de la date des prestas, on utilise la proc verif_presta_datecouverte_obligatoire dans la cameleon.dll
    Public pr(10) As saisieprestation
    ''' <summary>
    ''' Each element's presta1 array is Nothing until Initialize is called on that element.
    ''' </summary>
    Public prestations(10) As prestationu
    Structure saisieprestation
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim datpres As Char()
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Dim libprest As Char()
    End Structure
    Structure prestationu
        ''' <summary>
        ''' This gives eleven presta entries (0 to 10). The bound must match the ReDim in
        ''' Initialize.
        ''' </summary>
        <VBFixedArray(10)> Dim presta1() As presta
        Public Sub Initialize()
            ReDim presta1(10)
        End Sub
    End Structure
    Structure leccartevitale
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim nomres As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim date_Renamed As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim datpres As Char()
    End Structure
    Structure S_Delai
        Dim noordre As Short
        Dim libelle As String
        Dim nombre As Short
        Dim intervalle As String
    End Structure
    'Déclaration de l'identité du bénéficiaire pour la récupération des données carte VITALE
    Structure beneficiaire
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typid As Char()
        ''' <summary>
        ''' noimmat (13) and clemat (2) are separate fixed fields, so the number and its key are
        ''' read and compared apart.
        ''' </summary>
        <VBFixedString(13), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=13)> Dim noimmat As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim clemat As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codregime As Char()
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim caisse As Char()
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim centre As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codgest As Char()
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim nompat As Char()
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim nom As Char()
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim prenom As Char()
        ''' <summary>
        ''' The address is one 160-character block. Any line structure inside it is not split by
        ''' this layout.
        ''' </summary>
        <VBFixedString(160), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=160)> Dim adresse As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim datnais As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim rangg As Char()
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim qualite As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim ouvdroits As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim ald As Char()
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim situ_Renamed As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim complidmut As Char()
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim complod As Char()
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim complgar As Char()
    End Structure
    Structure presta
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim code As Char()
        ''' <summary>
        ''' Single keeps about seven significant digits, so round amounts before comparing totals or
        ''' formatting them.
        ''' </summary>
        Dim montantt As Single
        Dim quantite As Single
        Dim coef As Single
    End Structure


    Structure droitsprofsante
        Dim specialite As Short
        ''' <summary>
        ''' No size is declared here, so the array stays Nothing until the caller assigns or ReDims
        ''' it.
        ''' </summary>
        Dim prestations() As String
    End Structure
    ' création d'un enregistrement + souple pour les prestataions sous differents coefmin coefmax
    Structure prestadivqual
        Dim presta_Renamed As String    ' clé d'accès
        Dim actnatass As Boolean        ' pour tte la liste
        Dim actnatasm As Boolean        ' idem
        Dim prescription As Boolean     ' gestion par dossier
        Dim coefficient As Boolean      ' autorisation de facturation en AMK ? oui ou non
        Dim coefmin As Single           ' en valeur absolue
        Dim coefmax As Single
        Dim inddepl As Boolean
        Dim majnuit As Boolean      '   possibilité de la majo nuit oui ou non ?
        Dim assure As Boolean
        Dim collateral As Boolean
        Dim conjoint As Boolean
        Dim conjointdivorce As Boolean
        Dim concubin As Boolean
        Dim conjointsepare As Boolean
        Dim enfant As Boolean
        Dim conjointveuf As Boolean
        Dim autreayantdroit As Boolean
        Dim actegratuit As Boolean
        Dim deplanp As Boolean
        Dim exigence As Boolean
        Dim entente As Boolean
        Dim nonremb As Boolean
        Dim actnatasat As Boolean
        '   Facture assurance maladie à 100%
        Dim ageminm As Single        ' le plus jeune pour lequel l'acte ou autre est autorisé, à série dans un même matricule
        '   age déterminé uniquement grace à la data !!! définitivement champs non éditable à calculer en phase de création !!!
        Dim agemina As Single        ' le plus jeune pour lequel l'acte ou autre est autorisé, à série dans un même matricule
        ''' <summary>
        ''' The age limits are Single, so fractional ages can be stored and compared.
        ''' </summary>
        Dim agemaxm As Single        ' à série dans un autre matricule 
        Dim agemaxa As Single        ' à série dans un autre matricule 
        Dim da As Boolean
        Dim dm As Boolean
        Dim daed As Boolean
        Dim dmde As Boolean
        Dim actnatassmg As Boolean
        Dim SDSMG As Boolean
        Dim typenomenclature As String
        Dim groupefonctgeneral As String
        Dim groupefonctdetail As String
        Dim codageaffine As Boolean

        ' Pour le tarif CNDA à 2 bis
        Dim T2Bis_NC_BS_CMU_ACS As Integer
        Dim T2Bis_NC_BS_Autres As Integer
        Dim T2Bis_S1_Contrat_Optam As Integer
        Dim T2Bis_S1_Contrat_Aucun As Integer
        Dim T2Bis_S2_Contrat_Optam As Integer
        Dim T2Bis_S2_Contrat_Aucun_BS_CMU_ACS As Integer
        Dim T2Bis_S2_Contrat_Aucun_BS_Autres As Integer

    End Structure
    ''' <summary>
    ''' This is a single shared record, so loading one prestation's rules replaces the previous one
    ''' for every caller.
    ''' </summary>
    Public prescont As prestadivqual
    Public droitspresta As droitsprofsante
    Public forclost As Short
    Public indjust As Short
    Public frfeuro As Short
    Public devisetrans As Short
    Public enchargsoin As Short
    Public wsignerfse As Short
    ' Whether the card timer may read the Vitale card: the teleservices' flag, which the program's
    ' timer tests and its care sheet sets.
    Public Property oklirevitale As Short
        Get
            Return Teleservices.Vitale_declaration.oklirevitale
        End Get
        Set(value As Short)
            Teleservices.Vitale_declaration.oklirevitale = value
        End Set
    End Property
    Public oklirecps As Short
    Public loginpresente As Short
#If DEBUG Then
    ''' <summary>
    ''' Under Option Strict Off, 1 converts to True and 0 to False. Debug builds therefore start
    ''' with this flag on and release builds with it off.
    ''' </summary>
    Public fsesansvitale As Boolean = 1
#Else
    Public fsesansvitale As Boolean = 0
#End If
End Module
