' Declares the data shapes behind a care sheet and the routines that reset the entry screen and
' display a stored invoice. Screen entries live in the global saisiefse array of lignesaisie rows.
' The invoice being built lives in facfse, a facture that groups one identfse header with
' prestation_facturee lines. The fse-numbered structures are fixed-width character records whose
' numbers match the group types VisualiserActes reads back from stored SSV blocks. VisualiserActes
' reads four tables in turn, appends to one text buffer through visualiseractesaffichevirement and
' visualiseractesaffichedette, then passes the text to affichemessage for a modal window. Option
' Compare Text makes String comparisons in this module ignore case.
Option Compare Text

Imports System.Xml.Serialization
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module Strfse

    ''' <summary>
    ''' Work copy of a billed line. Only wep and wdatep carry fixed widths, 1 and 10 characters,
    ''' given both to VB file I/O and to marshalling; every other string here has no set length.
    ''' </summary>
    Structure wprestation_facturee
        Dim wnoprestfac As Integer
        Dim wcomplementp As String
        Dim wqualifdep As String
        Dim wmontantpaye As Double
        Dim wcodjustif As Short
        Dim wrmo As String
        ''' <summary>
        ''' VBFixedString fixes the width only when the structure is written or read with the VB
        ''' file functions; in memory these fields are ordinary strings that can hold any length.
        ''' </summary>
        <Microsoft.VisualBasic.VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim wep As String
        <Microsoft.VisualBasic.VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim wdatep As String
        Dim wdetaildent As String
        Dim wdenombrement As Short
    End Structure

    'Declaration de la variable contenant les details de la prestation facturee
    Structure prestation_facturee
        Dim presta_Renamed As String
        Dim complementp As String
        Dim quantite As Single
        Dim coefficient As Single
        Dim prixunitaire As Double
        Dim qualifdep As String
        Dim naturemajo As String
        Dim montantpaye As Double
        Dim tauxremb As Short
        Dim codjustif As Short
        <VBFixedString(1)> Dim codjustifCCAM As String
        Dim baseremb As Double
        Dim rembamo As Double
        Dim rembcomp As Double
        Dim rembcompforce As Boolean
        Dim denombrement As Short
        Dim rmo As String
        ''' <summary>
        ''' ep and datep use the same 1- and 10-character widths as wep and wdatep in
        ''' wprestation_facturee, so records written by either structure line up for these two
        ''' fields.
        ''' </summary>
        <VBFixedString(1)> Dim ep As String
        <VBFixedString(10)> Dim datep As String
        Dim diviseur As Single
        Dim actedetail As String 'code descriptif de l'acte pour les radios
        Dim detaildent As String 'dents traitees
        Dim prestaCCAM As Boolean

        ''' <summary>
        ''' Every CCAM code field below is one fixed character, except DonneesCCAM and
        ''' regroupementCCAM, which are four.
        ''' </summary>
        <VBFixedString(1)> Dim extensionCCAM As String
        <VBFixedString(1)> Dim activiteCCAM As String
        <VBFixedString(1)> Dim phasetraitementCCAM As String
        <VBFixedString(1)> Dim associationCCAM As String
        <VBFixedString(1)> Dim remboursementexceptionnelCCAM As String 'ancien tauxd'association
        <VBFixedString(1)> Dim supplementchargeCCAM As String 'ancien tauxd'association
        <VBFixedString(4)> Dim DonneesCCAM As String 'ancien tauxd'association
        <VBFixedString(4)> Dim regroupementCCAM As String 'ancien tauxd'association
        ''' <summary>
        ''' modCCAM is a structure of two unsized String arrays, so in a fresh prestation_facturee
        ''' both arrays are Nothing, and indexing them before they are assigned raises an error.
        ''' </summary>
        Dim modCCAM As tableaumodificateursCCAM
        Dim baserembthAMO As Double
        Dim baserembhorsforfait As Double
        Dim montantpersonnelpresta As Double
        <VBFixedString(1)> Dim topexofacture As String 'top exonere de la part sécu (signalement de l'acte exonere de la facture, et non sur les prestas !!!)

        ''' <summary>
        ''' Each forcage array sits beside a Short of matching name. Initialize sizes none of these
        ''' arrays, so each one is Nothing until some code assigns or ReDims it.
        ''' </summary>
        Dim nbforcageCCAM As Short
        Dim forcageCCAM() As String
        Dim nbforcageAMO As Short
        Dim forcageAMO() As String
        Dim nbforcageAMC As Short
        Dim forcageAMC() As String
        Dim nbforcageacteNGAP As Short
        Dim forcageacteNGAP() As String

        ''' <summary>
        ''' The same set of STS blocks appears at invoice level in identfse, with the suffix facture
        ''' instead of acte. The choice array has no bounds and stays Nothing until assigned.
        ''' </summary>
        Dim FormuleSTSacte As InterfaceSSV.SSVBloc
        Dim DescFormuleSTSacte As InterfaceSSV.SSVBloc
        Dim LibFormuleSTSacte As InterfaceSSV.SSVBloc
        Dim ChoixFormuleSTSacte() As InterfaceSSV.SSVBloc
        Dim nbChoixFormuleSTSacte As Short

        ''' <summary>
        ''' VBFixedArray(5) only gives the bounds to VB file I/O. The field itself is Nothing until
        ''' Initialize runs ReDim donneeforcee(5), which gives six entries, indexes 0 to 5.
        ''' </summary>
        <VBFixedArray(5)> Public donneeforcee() As Boolean

        Dim mtm As Double
        Dim SMGRMT As Double
        Dim rsmg As Boolean
        Dim soumisparcours As Boolean

        ''' <summary>
        ''' Must be called on each new prestation_facturee before donneeforcee is indexed, because a
        ''' VB structure cannot declare a parameterless constructor that would size the array
        ''' automatically.
        ''' </summary>
        Public Sub Initialize()
            ReDim donneeforcee(5)
        End Sub
    End Structure
    'Declaration de la variable contenant les prestas saisis sur l'ecran de formsoin
    Structure lignesaisie
        ''' <summary>
        ''' Every screen value in a line, including the amounts mthono, depass, fraisid and totaldu,
        ''' is held as text, so any arithmetic needs a conversion first. An empty prestasaisie is
        ''' what loadnewdoc reads as an unused line.
        ''' </summary>
        Dim datesaisie As String
        Dim prestasaisie As String
        Dim complementp As String
        Dim ordo As String
        Dim prescri As String
        Dim mthono As String
        Dim depass As String
        Dim fraisid As String
        Dim fraisikn As String
        Dim fraisikm As String
        Dim totaldu As String
        ''' <summary>
        ''' prestfac is sized 0..201 by Initialize, the same bound as maxlign. Until Initialize runs
        ''' the array is Nothing, and saisiefse does not run it for its elements.
        ''' </summary>
        <VBFixedArray(201)> Public prestfac() As Short
        Dim appasaisi As Integer
        Dim ald As String
        Dim wald As String
        Dim couvertureligne As Strfse.couverturefse
        Dim executantligne As executant
        Dim lieuexercice As String
        Dim identreseau As String
        Dim lieuexec As Short
        Dim wlieuexec As Short

        Dim preventioncommune As Boolean
        Dim cpreventionc As String

        ''' <summary>
        ''' Only prestfac needs sizing. couvertureligne and executantligne are value structures
        ''' whose strings simply start as Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim prestfac(201)
        End Sub
    End Structure

    Structure identfse
        Dim fsevalid As String 'stocke si la feuille est valide
        ''' <summary>
        ''' nofse and couvfse are sized 0..10 by Initialize, matching cmaxfse. Before that call both
        ''' are Nothing.
        ''' </summary>
        <VBFixedArray(10)> Public nofse() As Integer
        <VBFixedArray(10)> Public couvfse() As couverturefse
        Dim nofseann As Integer
        Dim datefseann As Date
        Dim natop As Short
        Dim datfse As Date
        Dim nbprest As Short
        Dim aldfse As String
        Dim prevention As String
        Dim matfse As String
        Dim accfse As String
        Dim acctfse As String
        Dim dateaccmat As String
        Dim noacc As String
        Dim cleacct As String
        Dim tpamo As String
        Dim tpcomp As String
        Dim lieuexecfse As Short
        Dim carnetm As String
        Dim atnbjours As String
        Dim atdatefin As String
        Dim datpres As String
        Dim idprescripteur As String
        Dim speciaprescripteur As Short
        Dim idprescription As String
        Dim nomprescrip As String
        Dim mttotal As Double
        Dim mtdu As Double
        Dim mutuelleforcee As Boolean
        Dim fsesansvitale As Boolean
        Dim pourletla As Boolean
        Dim patientmedecinreferent As Boolean
        Dim topcmu As Boolean
        Dim tpcoordonne As Boolean
        Dim abandonpatient As Boolean
        Dim actenouveaune As Boolean
        Dim actionprevention As Boolean
        Dim acteexoneranthorsfact As Boolean
        Dim cc As complementairemutuelle
        <VBFixedString(1)> Dim justifcomp As String
        ''' <summary>
        ''' The invoice-level STS blocks and the forcage arrays that follow are not sized by
        ''' Initialize, so each array is Nothing until assigned.
        ''' </summary>
        Dim FormuleSTSfacture As InterfaceSSV.SSVBloc
        Dim DescFormuleSTSfacture As InterfaceSSV.SSVBloc
        Dim LibFormuleSTSfacture As InterfaceSSV.SSVBloc
        Dim ChoixFormuleSTSfacture() As InterfaceSSV.SSVBloc
        Dim nbChoixFormuleSTSfacture As Short
        Dim STSidentModule As String
        Dim STSversionModule As String
        Dim nbforcageFACAMO As Short
        Dim forcageFACAMO() As String
        Dim nbforcageFACAMC As Short
        Dim forcageFACAMC() As String
        <VBFixedString(1)> Dim topMT As String
        <VBFixedString(1)> Dim IPS As String
        Dim majorationok As Boolean
        Dim signalementmaj As Boolean
        Dim depassementok As Boolean
        Dim signalementdep As Boolean
        Dim modulationtaux As Boolean
        Dim nomorienteur As String
        Dim prenomorienteur As String
        Dim ACS As Boolean
        Dim salarie As Boolean
        Dim benevole As Boolean
        Dim idstructure As String
        Dim noRPPS As String
        <VBFixedString(1)> Dim SMGfse As String
        Dim mttotsmg As Single
        Dim SMGSGSU As Boolean
        Dim SMGSDR As Boolean
        Dim SMGSDNR As Boolean
        Dim SMGFR As Boolean
        Dim SMGFNR As Boolean
        Dim SMGDATNR As Date
        Dim SMGDATR As Date
        Dim ACScontratTPI As String
        Dim avecAdr As Boolean
        Dim avecAdrMutuelle As Boolean
        Dim naturePieceJointeAdr As Short

        ''' <summary>
        ''' Sizes only nofse and couvfse. Calling it again replaces both arrays, because ReDim
        ''' without Preserve allocates new ones and drops the old contents.
        ''' </summary>
        Public Sub Initialize()
            ReDim nofse(10)
            ReDim couvfse(10)
        End Sub
    End Structure

    'Declaration de la variable correspondant a la facture
    Structure facture
        ''' <summary>
        ''' The header is a value field. facture.Initialize calls its Initialize first so that nofse
        ''' and couvfse exist together with prest.
        ''' </summary>
        Dim ident As identfse
        ''' <summary>
        ''' prest is declared 0..202 for VB file I/O. Initialize ReDims it to 0..maxlign+1, which is
        ''' also 0..202, giving 203 lines. Initialize does not call Initialize on these elements, so
        ''' each line's donneeforcee stays Nothing until that line's own Initialize runs.
        ''' </summary>
        <VBFixedArray(202)> Public prest() As prestation_facturee
        ''' <summary>
        ''' Initialize does not size wprest or wprestCCAM, so both remain Nothing until some code
        ''' assigns them.
        ''' </summary>
        Dim wprest() As wprestation_facturee
        Dim wprestCCAM() As wprestation_facturee_CCAM
        ''' <summary>
        ''' prestSMGR and prestSMGNR are two single lines held apart from prest. Initialize does set
        ''' up their donneeforcee arrays.
        ''' </summary>
        Dim prestSMGR As Strfse.prestation_facturee
        Dim prestSMGNR As Strfse.prestation_facturee

        ''' <summary>
        ''' Calling Initialize on a facture that already holds lines discards them. Each ReDim here
        ''' and in ident.Initialize allocates a fresh array without Preserve.
        ''' </summary>
        Public Sub Initialize()
            ident.Initialize()
            ReDim prest(maxlign + 1)
            prestSMGR.Initialize()
            prestSMGNR.Initialize()
        End Sub


    End Structure

    'Declaration de la variable correspondant a un appareil
    Structure appareil
        ''' <summary>
        ''' Device record whose text fields parallel fse1830 (identification, installation date,
        ''' Puissance, zone, order number). Here no field has a fixed width, and ident is the only
        ''' number.
        ''' </summary>
        Dim ident As Integer
        Dim libelle As String
        Dim discipline As String
        Dim modetraitement As String
        Dim identification As String
        Dim Dateinstallation As String
        Dim Puissance As String
        Dim zoneimplantation As String
        Dim numeroordre As String
    End Structure

    ''' <summary>
    ''' CCAM counterpart of wprestation_facturee. It also carries a row of control results,
    ''' forced-data flags and tariff amounts for the line.
    ''' </summary>
    Structure wprestation_facturee_CCAM
        Dim wacteCCAM As String
        Dim wnoprestfac As Integer
        Dim wcomplementp As String
        Dim wqualifdep As String
        Dim wmontantpaye As Double
        <VBFixedString(1)> Dim wcodjustifccam As String
        Dim wrmo As String
        <VBFixedString(1)> Dim wep As String
        <VBFixedString(10)> Dim wdatep As String
        Dim wdetaildent As String
        Dim wmodCCAM As tableaumodificateursCCAM
        <VBFixedString(1)> Dim wextensionCCAM As String
        <VBFixedString(1)> Dim wactiviteCCAM As String
        <VBFixedString(1)> Dim wphasetraitementCCAM As String
        <VBFixedString(1)> Dim wassociationCCAM As String
        <VBFixedString(1)> Dim wremboursementexceptionnelCCAM As String 'ancien tauxd'association
        <VBFixedString(1)> Dim wsupplementchargeCCAM As String 'ancien tauxd'association
        <VBFixedString(4)> Dim wDonneesCCAM As String 'ancien tauxd'association
        <VBFixedString(4)> Dim wregroupementCCAM As String 'ancien tauxd'association
        ''' <summary>
        ''' tControles_Renamed is sized 0..42 by Initialize. 42 equals cDERCTRL, so every control
        ''' constant below (1 to 42) is a valid index, and no constant uses entry 0.
        ''' </summary>
        <VBFixedArray(42)> Dim tControles_Renamed() As tControles
        Dim wprixunitaire As Double
        Dim wmontantpersonnelpresta As Double
        Dim wancienmontantpaye As Double
        ''' <summary>
        ''' Sized 0..5 by Initialize, like donneeforcee in prestation_facturee, so the two arrays
        ''' can be copied index for index.
        ''' </summary>
        <VBFixedArray(5)> Dim wdonneeforcee() As Boolean
        Dim wbaseremb As Double
        Dim wbaserembthAMO As Double 'tarif optam
        Dim wbaserembhorsforfait As Double
        Dim wtauxremb As Short
        Dim wrembamoforce As Double
        ''' <summary>
        ''' Sizes only the control row and the forced flags. The two arrays inside wmodCCAM stay
        ''' Nothing.
        ''' </summary>
        Sub Initialize()
            ReDim tControles_Renamed(42)
            ReDim wdonneeforcee(5)
        End Sub
    End Structure

    Structure complementairemutuelle
        ''' <summary>
        ''' The fixed widths on the fields below apply only to VB file I/O and marshalling. In
        ''' memory, a value longer or shorter than its width is kept as it is.
        ''' </summary>
        Dim modegestion As Short
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typecontrat As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim contrat As String
        'fse1319
        <VBFixedString(19), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=19)> Dim contratEDI As String 'en fse1319 'Id du contrat
        'fse1320
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim numeroAMC As String
        'fse1321
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim noadherent As String
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Dim identifiantassureAMC As String
        'fse1322
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim indictrt As String
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim Routage As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim hote As String
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Dim domaine As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim aiguillage As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim typeservice As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim service As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim piecejustif As String 'fse1323
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim nonaccordAMO As String
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typeconvention As String
        <VBFixedString(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Dim criteresecondaire As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim normeretour As String
        Dim desactivationSTS As Boolean
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Dim referencejustif As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim operateurreglement As String
    End Structure

    ''' <summary>
    ''' Cover data used both per screen line (lignesaisie.couvertureligne) and per invoice slot
    ''' (identfse.couvfse, 0..10).
    ''' </summary>
    Structure couverturefse
        Dim ald As String
        Dim situation As String
        Dim soumisparcours As Boolean
    End Structure

    Structure executant
        ''' <summary>
        ''' numident (8) plus cleident (1) has the same split as numident and cle in fse1120 and
        ''' fse1150. RPPS is 11 characters and structure_Renamed is 14.
        ''' </summary>
        <VBFixedString(8)> Dim numident As String
        <VBFixedString(1)> Dim cleident As String
        <VBFixedString(2)> Dim specia As String
        <VBFixedString(2)> Dim zonetarif As String
        <VBFixedString(1)> Dim condexer As String
        <VBFixedString(1)> Dim codeconv As String
        <VBFixedString(11)> Dim RPPS As String
        <VBFixedString(14)> Dim structure_Renamed As String
    End Structure

    ''' <summary>
    ''' Indexes into tControles_Renamed, from 1 up to cDERCTRL = 42. No constant has the values 10,
    ''' 11, 23 or 28, and numeric order does not follow the names (cRC16 is 24, cRC15 is 36), so a
    ''' new constant must be checked against the whole list.
    ''' </summary>
    Public Const cCC8 As Short = 1
    Public Const cRC1 As Short = 2
    Public Const cRC2 As Short = 3
    Public Const cCC9 As Short = 4
    Public Const cCC9B As Short = 5
    Public Const cCC1 As Short = 6
    Public Const cTC2 As Short = 7
    Public Const cTC3 As Short = 8
    Public Const cTC1 As Short = 9
    Public Const cRC3 As Short = 12
    Public Const cRC4 As Short = 13
    Public Const cRC5 As Short = 14
    Public Const cRC6 As Short = 15
    Public Const cRC7 As Short = 16
    Public Const cRC8 As Short = 17
    Public Const cRC9 As Short = 18
    Public Const cRC11 As Short = 19
    Public Const cRC12 As Short = 20
    Public Const cRC13 As Short = 21
    Public Const cRC14 As Short = 22
    Public Const cRC16 As Short = 24
    Public Const cRC18 As Short = 25
    Public Const cCC3 As Short = 26
    Public Const cCC5 As Short = 27
    Public Const cCC7 As Short = 29
    Public Const cCC11 As Short = 30
    Public Const cCC12 As Short = 31
    Public Const cCC13 As Short = 32
    Public Const cCC14 As Short = 33
    Public Const cCC15 As Short = 34
    Public Const cCC16 As Short = 35
    Public Const cRC15 As Short = 36
    Public Const cRC17 As Short = 37
    Public Const cX1 As Short = 38
    Public Const CX2 As Short = 39
    Public Const cX3 As Short = 40
    Public Const cX4 As Short = 41
    Public Const cDERCTRL As Short = 42

    ''' <summary>
    ''' maxlign bounds saisiefse (0..201), and facture.Initialize uses maxlign+1 for prest. cmaxfse
    ''' matches the 0..10 arrays in identfse. The VBFixedArray sizes are written as literals, so
    ''' changing a constant leaves them out of step.
    ''' </summary>
    Public Const maxlign As Short = 201
    Public Const cmaxfse As Short = 10
    Public Const maxligpres As Short = 201


    Public totalcompfac As Double
    Public plafondmtm As Double
    Public tpforceparparcours As Boolean
    'Declaration des variables publiques
    'saisiefse etant la variable contenant les prestas saisis a l'ecran

    Public saisiefse(maxlign) As lignesaisie

    Public apparmt As appareil
    ''' <summary>
    ''' VisualiserActes sets this to the invoice number, converted to text and trimmed.
    ''' </summary>
    Public messagenofse As String 'd'ASS_LEC
    ''' <summary>
    ''' VisualiserActes sets this from the first erreurs_rsp row: False when that row is marked
    ''' corrected, True otherwise. It is left unchanged when the invoice has no error rows.
    ''' </summary>
    Public messagetraitefse As Boolean
    ''' <summary>
    ''' Single global invoice. Because facture is a Structure, assigning facfse to another variable
    ''' copies the header values and the array references, not the arrays' contents.
    ''' </summary>
    Public facfse As facture
    Public indpfse As Short
    Public fsessv() As InterfaceSSV.SSVBloc

     ''' <summary>
     ''' Fixed-width character records for the numbered groups. Each field is a Char array that is
     ''' Nothing until assigned, and SizeConst gives its length when marshalled. fse1110 spans
     ''' 9+1+12+9+12 = 43 characters.
     ''' </summary>
     Structure fse1110
        <VBFixedString(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Dim nofse() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim natope() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datfse() As Char
        <VBFixedString(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Dim norect() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datrect() As Char
    End Structure

     ''' <summary>
     ''' Total width 1+8+1+27+27+1+2+2+2+1+1+1 = 74 characters. The first five fields have the same
     ''' widths as fse1150.
     ''' </summary>
     Structure fse1120
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typident() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim numident() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cle() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim nom() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim prenom() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codconven() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codspecia() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codzone() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codIK() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagrem1() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagrem2() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codagrem3() As Char
    End Structure

     ''' <summary>
     ''' Total width 1+13+2+12+1+2+1+4+1 = 37 characters.
     ''' </summary>
     Structure fse1130
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typident() As Char
        <VBFixedString(13), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=13)> Dim numnat() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim clematric() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim naissan() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim rangemel() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim qual() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codald() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim codsitu() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codpresent() As Char
    End Structure

     ''' <summary>
     ''' Total width 1+14+1+40 = 56 characters.
     ''' </summary>
     Structure fse1140
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typident() As Char
        <VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Dim numident() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cle() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim structu() As Char
    End Structure

     Structure fse1150
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim typident() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim numident() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cle() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim nom() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Dim prenom() As Char
    End Structure

     ''' <summary>
     ''' Total width 8+1+12+15 = 36 characters.
     ''' </summary>
     Structure fse1211
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim numident() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cle() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim prescrip() As Char
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Dim idprescri() As Char
    End Structure

     Structure fse1212
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datdeb() As Char
    End Structure

     Structure fse1220
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim nbrat() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim finat() As Char
    End Structure

     ''' <summary>
     ''' Total width 2+3+4+3+3 = 15. VisualiserActes prints the five fields of group 1310 as a/b/c
     ''' =&gt; d/e.
     ''' </summary>
     Structure fse1310
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim codregim() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim caissegest() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim centregest() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim organdest() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim centrinfo() As Char
    End Structure

     ''' <summary>
     ''' Total width 2+10+8+16+4 = 40. The 2-character typcontra and 10-character numcomplem fit the
     ''' two values VisualiserActes tests for group 1321, such as the contract type 89.
     ''' </summary>
     Structure fse1321
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typcontra() As Char
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim numcomplem() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim numad() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Dim zonlib1() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim zonlib2() As Char
    End Structure

     Structure fse1322
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim mutual() As Char
    End Structure

     Structure fse1410
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim rembours() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim avance() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim monnaie() As Char
    End Structure

     Structure fse1420
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim nature() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datvalid() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim orijustif() As Char
    End Structure

     Structure fse1430
        <VBFixedString(17), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=17)> Dim identappa() As Char
    End Structure

     Structure fse1511
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim dataccid() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim alsace() As Char
    End Structure

     Structure fse1512
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim datmater() As Char
    End Structure

     Structure fse1513
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim accitrava() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim numaccid() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim cle() As Char
    End Structure

     ''' <summary>
     ''' Total width 71 characters (4+12+1+4+1+7+1+6+2+2+7+7+3+7+7), the widest of the prestation
     ''' records.
     ''' </summary>
     Structure fse1610
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datexecut() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim lieuexecut() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim codpresta() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codcomplem() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim monthonor() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim qualif() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Dim coeff() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim qte() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim denombr() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim prixunit() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim baseremb() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim taux() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montremb() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montheoriq() As Char
    End Structure

     ''' <summary>
     ''' Total width 4+12+4+7+2+7+3+7+7 = 53 characters.
     ''' </summary>
     Structure fse1620
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datdeplac() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim codindem() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montindem() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim qte() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim baseremb() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim taux() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montremb() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montheoriq() As Char
    End Structure

     ''' <summary>
     ''' Total width 4+12+4+2+7+7+7+3+7+7 = 60 characters.
     ''' </summary>
     Structure fse1630
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datdeplac() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim typindem() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim nbrkilom() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montindem() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim prixunit() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim baseremb() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim taux() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montremb() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim montheoriq() As Char
    End Structure

     Structure fse1710
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim codacte() As Char
    End Structure

     ''' <summary>
     ''' Total width 4+7+1+1+5+7+1+1+5+2+7 = 41 characters.
     ''' </summary>
     Structure fse1720
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim codCIPpre() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codlabopre() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codtaupres() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Dim priunipres() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim codCIPdel() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codlabodel() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codtaudel() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Dim priunidel() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim qtedel() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Dim ecoreal() As Char
    End Structure

     Structure fse1810
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim refmed() As Char
    End Structure

     Structure fse1820
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codexotic() As Char
    End Structure

     Structure fse1830
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim discipres() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim modtrait() As Char
        <VBFixedString(17), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=17)> Dim identappar() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Dim datinstal() As Char
        ''' <summary>
        ''' These three fields are plain Strings with no fixed width, unlike the rest of fse1830, so
        ''' they take no set length when marshalled.
        ''' </summary>
        Dim Puissance As String
        Dim zonimplan As String
        Dim numordexa As String
    End Structure

     Structure fse1840
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim codaccor() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim datdem() As Char
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Dim identent() As Char
    End Structure

     Structure fse1850
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim renouvel() As Char
    End Structure

     Structure fse1860
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim numpresta() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim dentrait() As Char
    End Structure

     ''' <summary>
     ''' Total width 3+8*5 = 43 characters, one count followed by five 8-character totals.
     ''' </summary>
     Structure fse1910
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim nbrpresta() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim totfactu() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim totrembAMO() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim totpartici() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim totheoriq() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim totrembAMC() As Char
    End Structure

    ''' <summary>
    ''' One entry of the per-line control row in wprestation_facturee_CCAM, indexed by the control
    ''' constants declared above.
    ''' </summary>
    Public Structure tControles
        Dim Regle As String
        Dim NiveauActe As Boolean
        Dim Effectue As Boolean
        Dim ok As Boolean
        Dim Texte As String 'd'ASS_FSE
        Dim Forcable As Boolean
        Dim Force As Boolean
    End Structure

    ''' <summary>
    ''' Both arrays are declared without bounds, so a fresh value holds two Nothing arrays.
    ''' </summary>
    Structure tableaumodificateursCCAM
        Dim modAMO() As String
        Dim modAMC() As String
    End Structure

    Public imprime_1032 As Short 'variable de controle d'envoi des feuilles de grand appareillage en fin de jour
    Public medecin_sncf As Short 'var pour savoir si le patient est en couverture SNCF
    Public speciaprescri100 As Short
    Public speciaprescriRATP As Short
    Public RC5_force As Boolean


    ''' <summary>
    ''' Starts a new care sheet after asking whether to discard any sheet in progress. Returns 0
    ''' when the user cancels. Otherwise it returns True, which becomes -1 as a Short, after the
    ''' reset has run.
    ''' </summary>
    Function loadnewdoc() As Short
        Dim ret, i
        'vider la feuille de soin
        Dim avertir As Boolean
        avertir = saisiefse(0).prestasaisie <> "" Or saisiefse(1).prestasaisie <> ""
        If avertir Then
            ret = MsgBox("Attention la feuille précédente va être annulée !", MsgBoxStyle.OkCancel)
            ' avertir is reused here to mean the user chose Cancel. In that case the function
            ' leaves with 0 before anything on the form is reset.
            avertir = ret = MsgBoxResult.Cancel
            If avertir Then Return 0
        End If
        ' These three calls run before the field resets below, so the values assigned afterwards
        ' are the ones the form shows once loadnewdoc returns.
        btversoclick()
        initnoufds()
        loadrecto()
        ' Clears the CasParticuliers flags so that an attack-victim status or a prescription
        ' origin does not carry into the next sheet.
        CasParticuliers.victimeAttentat = False
        CasParticuliers.OriginePrescription = ""
        Formsoin.Montantregle.Text = ""
        Formsoin.mtpaye.Text = ""
        ' VB6.Format(0, "0.00") yields the text 0.00, shown in c(5) as a zero amount.
        Formsoin.c(5).Text = VB6.Format(0, "0.00")
        ' Focus goes to datact(0) and then to tableaucp(0), so tableaucp(0) is the control that
        ' keeps it.
        Formsoin.datact(0).Focus()
        Formsoin.tableaucp(0).Focus()
        ' Runs Application.DoEvents 100 times so that queued window messages, such as those raised
        ' by the focus changes above, are processed before the flags below are set.
        For i = 1 To 100
            System.Windows.Forms.Application.DoEvents()
        Next i
        oklirevitale = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Clears the prescriber-combo change flag declared in Declarat.
        modifcomboprescripteur = False
        Return True
    End Function

    ''' <summary>
    ''' Date shortcut keys for a text box. For a valid date, y and a move it one year forward or
    ''' back, m and n one month, + and - one day. The result is returned as dd/MM/yyyy and the key
    ''' is marked handled so it is not typed. In every other case the text comes back unchanged. The
    ''' text box itself is never written here, so the caller must assign the returned value.
    ''' </summary>
    Function trtpmdate(ByRef entree As TextBox, ByRef e As KeyPressEventArgs) As String
        'si on a une date
        If IsDate(entree.Text) Then
            Dim prochaineDate As Date
            Select Case e.KeyChar
                Case "y" 'j'ajoute un an
                    ' DateAdd by year or month keeps the day when it can and otherwise falls back
                    ' to the last valid day. A 31st plus one month lands on the last day of a
                    ' shorter month, and a 29 February plus one year lands on 28 February.
                    prochaineDate = DateAdd(DateInterval.Year, 1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    ' Marking the key handled stops the letter or sign from being inserted into
                    ' the box after the caller writes back the new date.
                    e.Handled = True
                    Exit Function
                Case "a" 'je soustrait un an
                    prochaineDate = DateAdd(DateInterval.Year, -1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    e.Handled = True
                    Exit Function
                Case "m" 'j'ajoute un mois
                    prochaineDate = DateAdd(DateInterval.Month, 1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    e.Handled = True
                    Exit Function
                Case "n" 'je soustrait un mois
                    prochaineDate = DateAdd(DateInterval.Month, -1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    e.Handled = True
                    Exit Function
                Case "+" 'j'ajoute un jour
                    prochaineDate = DateAdd(DateInterval.Day, 1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    e.Handled = True
                    Exit Function
                Case "-" 'je soustrait un jour
                    prochaineDate = DateAdd(DateInterval.Day, -1, CDate(entree.Text))
                    trtpmdate = Format(prochaineDate, "dd/MM/yyyy")
                    e.Handled = True
                    Exit Function
            End Select
        End If
        ' Reached when the text is not a date or the key is not a shortcut. The key is then left
        ' unhandled and is typed normally.
        trtpmdate = entree.Text
    End Function

    ''' <summary>
    ''' Maps a one-letter care-pathway indicator to its label. Any other value, including an empty
    ''' one, is returned as its own string, because the result is set to the code before the Select
    ''' runs.
    ''' </summary>
    Function libelleparcours(ByRef code) As String
        libelleparcours = CType(code, String)
        ' code is an Object and the module uses Option Compare Text, so a lower-case letter such
        ' as t maps to the same label as T.
        Select Case code
            Case "T"
                libelleparcours = "Médecin traitant"
            Case "R"
                libelleparcours = "Médecin traitant remplacé"
            Case "D"
                libelleparcours = "Accès direct spécifique"
            Case "H"
                libelleparcours = "Hors résidence"
            Case "O"
                libelleparcours = "Orienté par médecin traitant"
            Case "S"
                libelleparcours = "Hors parcours ou hors Accès direct spécifique"
            Case "U"
                libelleparcours = "Urgence"
        End Select
    End Function
    'procedure de visualisation de la facture en cours
    'variables passees a la procedure
    ' nofact : numero de la facture a simuler (provient de stockage_fse.sfse_code_stock)
    ' jeviensdeerreur : variable logique servant a savoir si la facture provient de la recherche booleenne ou d'un traitement normal
    Public Sub VisualiserActes(ByVal nofact As Integer, ByRef jeviensdeerreur As Boolean)
        ' Builds one text report for a stored invoice from four tables in turn: the patient header
        ' from stockage_DES, unsigned SSV blocks from stockage_FSE, errors from erreurs_rsp, and
        ' payment returns from retourpaiements. It then shows the report with affichemessage.
        ' Along the way it sets messagenofse and, when errors exist, messagetraitefse.
        Dim ff As DAO.Recordset
        ' Montantfac is reused for every stored block. Assigning Buffer reloads it, after which
        ' TypeDeGroupe gives the group number and the indexer gives the block's fields by
        ' position.
        Dim Montantfac As New GroupeSV
        Dim libelleacte() As String
        Dim grprim As Boolean
        Dim messageerror As Boolean
        Dim pourcentforfait As Double
        Dim typemontant As String = ""
        Dim indice As Integer
        Dim pourcentage As String = ""
        Dim typepresn As Short
        Dim MontantAMO As Double
        Dim noFactTLAFSE As Long

        Dim lesActesFacture As String = ""

        Dim moddenture As String = ""

        ' Any statement that fails is skipped and execution continues with the next one. The
        ' report is therefore still shown with whatever text was built up to that point.
        On Error Resume Next
        grprim = False
        messageerror = False 'message d'erreur non present

        messagenofse = Trim(Str(nofact))
        ' One label per prestation number, indexes 0..202, the same bounds as prest in facture.
        ' Entries stay empty unless a 2100 block fills them.
        ReDim libelleacte(202)
        lesActesFacture = ""
        noFactTLAFSE = 0
        MontantAMO = 0


        ' Only the first DES row is used. Its patient name and insurance number open the report,
        ' and its TLA invoice number replaces nofact for the payment lookup when that number is
        ' above 1000000.
        ff = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & nofact & "", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If ff.EOF And ff.BOF Then
        Else
            If ff.Fields("SDES_NO_FACT_TLA").Value > 1000000 Then
                noFactTLAFSE = ff.Fields("SDES_NO_FACT_TLA").Value
            End If
        End If
        If Not ff.EOF Then
            lesActesFacture = lesActesFacture & "Patient : " & Trim(videsinull(ff.Fields("sdes_nompatient"))) & " " & Trim(videsinull(ff.Fields("sdes_prenompatient"))) & " (" & Trim(videsinull(ff.Fields("sdes_nosecu"))) & ")" & vbCrLf
        End If
        ff.Close()
        ff = Nothing

        ' Only unsigned blocks are read, in sfse_code order. The order matters because later
        ' groups depend on state left by earlier ones: moddenture for the totals, typepresn for
        ' line breaks, and grprim and MontantAMO for the dental flat-rate amounts.
        ff = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & nofact & " and SFSE_SIGNEE = false order by sfse_code", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not ff.EOF Then
            ' The first pass collects the labels of 2100 blocks so that the second pass can print
            ' a 1610 line with its label, whichever of the two blocks is stored first.
            Do Until ff.EOF
                Montantfac.Buffer = ff.Fields("SFSE_SSVBLOC").Value
                If Montantfac.TypeDeGroupe = 2100 Then
                    libelleacte(Val(Montantfac(0))) = Montantfac(1)
                    ' Field 0 is the prestation number and field 1 its label. When field 5 is not
                    ' blank, fields 5 to 8 are joined and appended between dashes, so label X with
                    ' fields A, B, empty, empty becomes "X - AB - ". A non-empty field 9 is then
                    ' appended in brackets after ASS.
                    If Trim(Montantfac(5)) <> "" Then libelleacte(Val(Montantfac(0))) = libelleacte(Val(Montantfac(0))) & " - " & Trim(Montantfac(5) & Montantfac(6) & Montantfac(7) & Montantfac(8)) & " - "
                    If Montantfac(9) <> "" Then libelleacte(Val(Montantfac(0))) = libelleacte(Val(Montantfac(0))) & " ASS. [" & Montantfac(9) & "] "
                End If
                ff.MoveNext()
            Loop
            typepresn = 0
            ' Rewinds the snapshot so the same blocks can be read again for the report itself.
            ff.MoveFirst()
            Do Until ff.EOF
                Montantfac.Buffer = ff.Fields("SFSE_SSVBLOC").Value
                Select Case Montantfac.TypeDeGroupe
                    Case 1110 'Informations du decompte
                        lesActesFacture = lesActesFacture & "Facture " & Trim(Montantfac(0)) & " du " & affichedatesv(Trim(Montantfac(2))) & vbCrLf
                    Case 1120 'Informations du praticien
                        ' The practitioner is printed only when the block's identifier differs
                        ' from field 8 of the current CPS card situation held in vbcartecps.
                        If Trim(Montantfac(0)) <> vbcartecps.situcps(vbcartecps.situec).Fields(8) Then lesActesFacture = lesActesFacture & "Praticien " & Trim(Montantfac(0)) & " " & Trim(Montantfac(1)) & vbCrLf
                    Case 1130 'Informations de l'assure
                        lesActesFacture = lesActesFacture & "Assuré " & Trim(Montantfac(1)) & "/" & Trim(Montantfac(2)) & vbCrLf
                    Case 1150
                        lesActesFacture = lesActesFacture & "Praticien remplacé par : " & Trim(Montantfac(0)) & " " & Trim(Montantfac(1)) & vbCrLf

                    Case 1180 'parcours de soins
                        lesActesFacture = lesActesFacture & "Parcours de soins : " & vbCrLf
                        ' Field 1 equal to O means a declared Médecin Traitant. Any other value,
                        ' including empty, takes the "not declared" wording, and the raw value is
                        ' shown in quotes either way.
                        If Trim(Montantfac(1)) = "O" Then
                            lesActesFacture = lesActesFacture & "  Le patient a déclaré un Médecin Traitant ('" & Trim(Montantfac(1)) & "')" & vbCrLf
                        Else
                            lesActesFacture = lesActesFacture & "  Le patient n'a pas déclaré de Médecin Traitant ('" & Trim(Montantfac(1)) & "')" & vbCrLf
                        End If
                        ' Field 0 is turned into words by libelleparcours. An unknown code is
                        ' shown as it stands, both in the label and in the quotes.
                        lesActesFacture = lesActesFacture & "  Indicateur de Parcours de soins = " & libelleparcours(Trim(Montantfac(0))) & " ('" & Trim(Montantfac(0)) & "')" & vbCrLf
                        If Montantfac(4) <> "" Then lesActesFacture = lesActesFacture & "  Oriente par " & Trim(Montantfac(4)) & " " & Trim(Montantfac(5)) & vbCrLf
                        If Trim(Montantfac(6)) <> "" Then lesActesFacture = lesActesFacture & "  Contrat accès aux soins='" & Trim(Montantfac(6)) & "'" & vbCrLf

                    Case 1211
                        ' The date is read as YYYYMMDD: characters 7-8, 5-6 and 1-4 are rearranged
                        ' into DD/MM/YYYY. The prescription is left out when typps is R. Group
                        ' 1213 does the same with the date in field 3.
                        If typps <> "R" Then lesActesFacture = lesActesFacture & "Prescription du : " & Mid$(Montantfac(2), 7, 2) & "/" & Mid$(Montantfac(2), 5, 2) & "/" & Mid$(Montantfac(2), 1, 4) & " par " & Trim(Montantfac(0)) & "(" & Trim(Montantfac(1)) & ")" & vbCrLf
                    Case 1213
                        If typps <> "R" Then lesActesFacture = lesActesFacture & "Prescription du : " & Mid$(Montantfac(3), 7, 2) & "/" & Mid$(Montantfac(3), 5, 2) & "/" & Mid$(Montantfac(3), 1, 4) & " par " & Trim(Montantfac(0)) & "(" & Trim(Montantfac(1)) & ")" & vbCrLf

                    Case 1310
                        lesActesFacture = lesActesFacture & "Destinataire : " & Trim(Montantfac(0)) & "/" & Trim(Montantfac(1)) & "/" & Trim(Montantfac(2)) & " => " & Trim(Montantfac(3)) & "/" & Trim(Montantfac(4)) & vbCrLf
                    Case 1321
                        ' Contract type 89 is reported as CMU; one particular contract number
                        ' selects the Caisse wording. Every other type prints its contract number
                        ' as the complementary cover.
                        Select Case Montantfac(0)
                            Case "89"
                                If Montantfac(1) = "0099999997" Then
                                    lesActesFacture = lesActesFacture & "CMU Complémentaire Caisse" & vbCrLf
                                Else
                                    lesActesFacture = lesActesFacture & "CMU Complémentaire" & vbCrLf
                                End If
                            Case Else
                                lesActesFacture = lesActesFacture & "Complémentaire : " & Montantfac(1) & vbCrLf
                        End Select
                    ' Group 1330 has its own case so that it adds nothing to the report.
                    Case 1330 'parcours de soins_voir 1180

                    Case 1410  'moyen de paiement
                        ' Remembered for group 1910. Since 1910 is switched on moddenture, a 1410
                        ' block must come before it in sfse_code order, otherwise the empty value
                        ' takes the branch for a value other than 1.
                        moddenture = Montantfac(0)

                    Case 1440 'forçages
                        lesActesFacture = lesActesFacture & vbCrLf & "FORCAGE : AMO {" & Montantfac(0) & "}     AMC {" & Montantfac(1) & "}" & vbCrLf

                    Case 1511 'nature accident
                        ' An empty field 0 means sickness, a date means an accident. Both leave
                        ' typepresn at 0, so their prestation lines get their line break from a
                        ' later 1820, 1840 or 1870 block.
                        If Montantfac(0) = "" Then
                            lesActesFacture = lesActesFacture & "Nature d'assurance : Maladie" & vbCrLf & vbCrLf
                            typepresn = 0
                        Else
                            lesActesFacture = lesActesFacture & "Nature d'assurance : Accident du " & VB6.Format(DateSSVToDateDB(Montantfac(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
                            typepresn = 0
                        End If
                    Case 1512 'maternite
                        lesActesFacture = lesActesFacture & "Nature d'assurance : Maternité du " & VB6.Format(DateSSVToDateDB(Montantfac(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
                        ' Maternity (1), work accident (2), prevention (3) and SMG (4) set
                        ' typepresn to a non-zero value, so each 1610, 1620 and 1630 line then
                        ' ends with its own line break.
                        typepresn = 1
                    Case 1513 'AT
                        lesActesFacture = lesActesFacture & "Nature d'assurance : Accident du travail du " & VB6.Format(DateSSVToDateDB(Montantfac(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
                        typepresn = 2
                    Case 1514 'Prévention
                        lesActesFacture = lesActesFacture & "Nature d'assurance : Prévention" & vbCrLf & vbCrLf
                        typepresn = 3
                    Case 1515 'SMG
                        lesActesFacture = lesActesFacture & "Nature d'assurance : SMG" & vbCrLf
                        lesActesFacture = lesActesFacture & "Montant PEC SMG : " & VB6.Format(MontantSSV2Double(Montantfac(0)), "#0.00") & vbCrLf & vbCrLf
                        typepresn = 4
                    Case 1610 'prestation facturee

                        ' A prestation with a label from a 2100 block is printed with that label
                        ' and field 3. One without a label is printed by code, with a quantity
                        ' prefix and a percentage.
                        If libelleacte(Val(Montantfac(0))) <> "" Then
                            lesActesFacture = lesActesFacture & VB6.Format(DateSSVToDateDB(Montantfac(1)), "dd/mm/yyyy") & " : " & libelleacte(Val(Montantfac(0))) & " " & Montantfac(3)
                            lesActesFacture = lesActesFacture & "  (" & VB6.Format(MontantSSV2Double(Montantfac(5)), "#0.00") & "€ )"
                            Select Case Montantfac(6)
                                Case "A"
                                    lesActesFacture = lesActesFacture & " - DA"
                                Case "E"
                                    lesActesFacture = lesActesFacture & " - DE"
                                Case "M"
                                    lesActesFacture = lesActesFacture & " - DM"
                                Case "N"
                                    lesActesFacture = lesActesFacture & " - NON REMBOURSE"
                                Case "G"
                                    lesActesFacture = lesActesFacture & " - GRATUIT"
                                Case "L"
                                    lesActesFacture = lesActesFacture & " - SMG"
                                ' An empty or single-space code adds nothing. Any other unlisted
                                ' code is printed after a dash as it stands.
                                Case Is = ""
                                Case Is = " "
                                Case Else
                                    lesActesFacture = lesActesFacture & " - " & Montantfac(6)
                            End Select
                            lesActesFacture = lesActesFacture & vbCrLf
                            ' grprim marks that the previous prestation had a label. A dental flat
                            ' rate read right after it is then not added to MontantAMO.
                            grprim = True
                        Else
                            ' Field 7 is a percentage. 100 gives 1 and shows nothing, while 70
                            ' gives 0.7 and appends "0.70" right after the code, as in C0.70.
                            pourcentforfait = Val(Montantfac(7)) / 100
                            If pourcentforfait = 1 Then
                                pourcentage = ""
                            Else
                                pourcentage = VB6.Format(pourcentforfait, "#0.00")
                            End If
                            ' Val of field 8 is stored as text. A quantity of 1 is dropped and 2
                            ' is shown in front of the code, as in 2C. Val of an empty field gives
                            ' 0, which is shown as 0.
                            typemontant = Val(Montantfac(8))
                            If typemontant = "1" Then typemontant = ""

                            ' Both branches print the same text. The difference is that a CMU
                            ' dental flat rate not preceded by a labelled line adds its amount to
                            ' MontantAMO, which is later taken off the totals of group 1910.
                            If estforfaitdentaireCMU(Montantfac(3)) And grprim = False Then
                                MontantAMO = MontantAMO + MontantSSV2Double(Montantfac(5))
                                lesActesFacture = lesActesFacture & VB6.Format(DateSSVToDateDB(Montantfac(1)), "dd/mm/yyyy") & " : " & typemontant & Montantfac(3) & pourcentage & " (" & VB6.Format(MontantSSV2Double(Montantfac(5)), "#0.00") & "€ )"
                            Else
                                lesActesFacture = lesActesFacture & VB6.Format(DateSSVToDateDB(Montantfac(1)), "dd/mm/yyyy") & " : " & typemontant & Montantfac(3) & pourcentage & " (" & VB6.Format(MontantSSV2Double(Montantfac(5)), "#0.00") & "€ )"
                            End If

                            ' Field 4 adds a night or holiday marker. Other values add nothing.
                            Select Case Montantfac(4)
                                Case "N"
                                    lesActesFacture = lesActesFacture & " - NUIT"
                                Case "F"
                                    lesActesFacture = lesActesFacture & " - FERIE"
                            End Select

                            ' Unlike the labelled branch, this list also maps D to ED, and an
                            ' unlisted code adds nothing here.
                            Select Case Montantfac(6)
                                Case "A"
                                    lesActesFacture = lesActesFacture & " - DA"
                                Case "D"
                                    lesActesFacture = lesActesFacture & " - ED"
                                Case "E"
                                    lesActesFacture = lesActesFacture & " - DE"
                                Case "M"
                                    lesActesFacture = lesActesFacture & " - DM"
                                Case "N"
                                    lesActesFacture = lesActesFacture & " - NON REMBOURSE"
                                Case "G"
                                    lesActesFacture = lesActesFacture & " - GRATUIT"
                                Case "L"
                                    lesActesFacture = lesActesFacture & " - SMG"
                            End Select
                            ' Under sickness or accident (typepresn 0) the line stays open, so
                            ' that codes from 1730, 1820, 1840 or 1870 follow on the same line and
                            ' end it.
                            If typepresn <> 0 Then lesActesFacture = lesActesFacture & vbCrLf
                            grprim = False
                        End If

                        ' The MTM amount exists only in blocks with more than 15 fields. Reading
                        ' field 15 on a shorter block is avoided by checking NombreDeChamps first.
                        If Montantfac.NombreDeChamps > 15 Then
                            If Montantfac(15) <> "" Then
                                lesActesFacture = lesActesFacture & " MTM : " & VB6.Format(MontantSSV2Double(Montantfac(15)), "#0.00")
                            End If
                        End If

                    Case 1620 'complement prestation facturee
                        ' Same quantity rule as for 1610, taken from field 4. Field 2 is the code,
                        ' field 3 the amount and field 10 the reimbursement marker.
                        typemontant = Val(Montantfac(4))
                        If typemontant = "1" Then typemontant = ""
                        lesActesFacture = lesActesFacture & VB6.Format(DateSSVToDateDB(Montantfac(1)), "dd/mm/yyyy") & " : " & typemontant & Montantfac(2) & " (" & VB6.Format(MontantSSV2Double(Montantfac(3)), "#0.00") & "€ )"
                        Select Case Trim(Montantfac(10))
                            Case "N"
                                lesActesFacture = lesActesFacture & " - NON REMBOURSE"
                            Case "G"
                                lesActesFacture = lesActesFacture & " - GRATUIT"
                            Case ""

                            Case Else
                                lesActesFacture = lesActesFacture & " - " & Trim(Montantfac(10))
                        End Select
                        If typepresn <> 0 Then lesActesFacture = lesActesFacture & vbCrLf

                    Case 1630 'sous sous groupe 1630 option lpp
                        ' LPP option lines take the quantity from field 3 and the amount from
                        ' field 4, while the code and marker stay in fields 2 and 10.
                        typemontant = Val(Montantfac(3))
                        If typemontant = "1" Then typemontant = ""
                        lesActesFacture = lesActesFacture & VB6.Format(DateSSVToDateDB(Montantfac(1)), "dd/mm/yyyy") & " : " & typemontant & Montantfac(2) & " (" & VB6.Format(MontantSSV2Double(Montantfac(4)), "#0.00") & "€ )"
                        Select Case Trim(Montantfac(10))
                            Case "N"
                                lesActesFacture = lesActesFacture & " - NON REMBOURSE"
                            Case "G"
                                lesActesFacture = lesActesFacture & " - GRATUIT"
                            Case ""

                            Case Else
                                lesActesFacture = lesActesFacture & " - " & Trim(Montantfac(10))
                        End Select
                        If typepresn <> 0 Then lesActesFacture = lesActesFacture & vbCrLf

                    Case 1730 'Code acte LPP
                        ' Appended to the current line, which is still open when typepresn is 0.
                        lesActesFacture = lesActesFacture & " - CODE LPP : " & Trim(Montantfac(1))
                    Case 1820
                        ' The exemption is shown only when field 1 is not 0 and is either numeric
                        ' or C. A break is added in every case, which closes the prestation line.
                        If Montantfac(1) <> "0" And (IsNumeric(Montantfac(1)) Or Montantfac(1) = "C") Then lesActesFacture = lesActesFacture & " - EXO {" & Montantfac(1) & "}"
                        lesActesFacture = lesActesFacture & vbCrLf
                    Case 1840
                        ' The prior agreement is shown only when it has a code and field 2 is
                        ' numeric, which is read as an SSV date. The line is closed either way.
                        If Montantfac(1) <> "" And IsNumeric(Montantfac(2)) Then
                            lesActesFacture = lesActesFacture & " - EP {" & Montantfac(1) & "} du " & VB6.Format(DateSSVToDateDB(Montantfac(2)), "dd/mm/yyyy")
                        End If
                        lesActesFacture = lesActesFacture & vbCrLf
                    Case 1870
                        If Montantfac(1) <> "" Then
                            lesActesFacture = lesActesFacture & "Exécutant : " & Montantfac(1) & " " & Montantfac(2)
                        End If
                        lesActesFacture = lesActesFacture & vbCrLf
                    Case 1910 'total de la facture
                        ' TOTAL is the invoice total minus the accumulated dental flat rates. A
                        ' field 1 of 100.00 with MontantAMO 20.00 prints 80.00.
                        lesActesFacture = lesActesFacture & vbCrLf & "TOTAL : " & VB6.Format(MontantSSV2Double(Montantfac(1)) - MontantAMO, "#0.00") & "€ "
                        ' When moddenture is not 1, AMO, COMP and the insured share are shown.
                        ' With field 3 at 60.00, COMP at 30.00 and MontantAMO at 20.00, ASSURE
                        ' prints 60 - 30 - 20 = 10.00.
                        If moddenture <> "1" Then
                            lesActesFacture = lesActesFacture & "  AMO : " & VB6.Format(MontantSSV2Double(Montantfac(2)), "#0.00") & "€ "

                            If MontantSSV2Double(Montantfac(5)) > 0 Then
                                lesActesFacture = lesActesFacture & "  COMP : " & VB6.Format(MontantSSV2Double(Montantfac(5)), "#0.00") & "€ "
                                lesActesFacture = lesActesFacture & "  ASSURE : " & VB6.Format(MontantSSV2Double(Montantfac(3)) - MontantSSV2Double(Montantfac(5)) - MontantAMO, "#0.00") & "€ "
                            Else
                                lesActesFacture = lesActesFacture & "  ASSURE : " & VB6.Format(MontantSSV2Double(Montantfac(3)) - MontantAMO, "#0.00") & "€ "
                            End If
                        Else
                            ' When moddenture is 1, the insured share is the total minus COMP,
                            ' with no MontantAMO deduction. With no COMP amount, no third-party
                            ' payment is reported.
                            If MontantSSV2Double(Montantfac(5)) > 0 Then
                                lesActesFacture = lesActesFacture & " HTPAMO "
                                lesActesFacture = lesActesFacture & "  COMP : " & VB6.Format(MontantSSV2Double(Montantfac(5)), "#0.00") & "€ "
                                lesActesFacture = lesActesFacture & "  ASSURE : " & VB6.Format(MontantSSV2Double(Montantfac(1)) - MontantSSV2Double(Montantfac(5)), "#0.00") & "€ "
                            Else
                                lesActesFacture = lesActesFacture & " -  PAS DE TIERS PAYANT"
                            End If
                        End If

                        lesActesFacture = lesActesFacture & vbCrLf
                    Case 2000  'forçage - présence d'un médecin traitant
                        lesActesFacture = lesActesFacture & "FORCAGE 2000 {" & Montantfac(1) & "}" & vbCrLf
                    Case 2010  'forçage - régime particulier
                        lesActesFacture = lesActesFacture & "FORCAGE 2010 {" & Montantfac(1) & "}" & vbCrLf
                    Case 2030  'prévention commune AMO/AMC
                        lesActesFacture = lesActesFacture & "Prévention Commune AMO/AMC {" & Montantfac(2) & "}" & vbCrLf

                    Case 2200 ' groupe 2200 dents
                        lesActesFacture = lesActesFacture & "Numéros de dents : {"
                        ' Teeth are read from fields 1 to 16. A plus sign is added only when the
                        ' next field is non-empty, so 11, 12 and an empty third field give
                        ' {11+12}.
                        For indice = 1 To 16
                            If Montantfac(indice) <> "" Then
                                lesActesFacture = lesActesFacture & Montantfac(indice)
                                If indice < 16 And Montantfac(indice + 1) <> "" Then lesActesFacture = lesActesFacture & "+"
                            End If
                        Next indice
                        lesActesFacture = lesActesFacture & "}" & vbCrLf
                End Select
                ff.MoveNext()
            Loop
        Else
            lesActesFacture = lesActesFacture & vbCrLf & "Pas d'information disponible sur la facture"
        End If
        ff.Close()
        ff = Nothing

        ff = bdd.OpenRecordset("select * from erreurs_rsp where ersp_no_fse = " & nofact & " order by ersp_ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If ff.EOF And ff.BOF Then
        Else
            ' messageerror is what makes the error button visible in affichemessage. When the
            ' report is opened from the error search (jeviensdeerreur True), the button stays
            ' hidden.
            If jeviensdeerreur = False Then
                messageerror = True 'il y a un message d'erreur 
            End If
            lesActesFacture = lesActesFacture & vbCrLf & vbCrLf
            ' Only the first error row, in ersp_ident order, decides both the CORRIGE heading and
            ' messagetraitefse. Every row's text is then listed below it.
            If ff.Fields("ersp_corrigee").Value Then
                messagetraitefse = False
                lesActesFacture = lesActesFacture & "Description de l'erreur ou du signalement (CORRIGE) : " & vbCrLf
            Else
                messagetraitefse = True
                lesActesFacture = lesActesFacture & "Description de l'erreur ou du signalement : " & vbCrLf
            End If
            Do Until ff.EOF
                lesActesFacture = lesActesFacture & ff.Fields("ersp_libelle").Value & vbCrLf
                ff.MoveNext()
            Loop
        End If
        ff.Close()
        ff = Nothing
        ' Payment returns are looked up by the TLA number taken from stockage_DES when it is above
        ' 1000000, and otherwise by the invoice number itself.
        If noFactTLAFSE > 0 And noFactTLAFSE > 1000000 Then
            ff = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & noFactTLAFSE & " order by ident")
        Else
            ff = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
        End If
        Dim libellevir1 As String
        Dim libellevir2 As String
        ' All four running totals are Double and start at 0. They add up across every payment row.
        Dim anmtamo, anmtcomp, anmtsup, anmtalsace As Double
        ' The last virement labels printed are carried from row to row by reference, so
        ' visualiseractesaffichevirement writes a transfer only when it differs from the previous
        ' one.
        libellevir1 = ""
        libellevir2 = ""
        If ff.EOF And ff.BOF Then
        Else
            lesActesFacture = lesActesFacture & vbCrLf
            lesActesFacture = lesActesFacture & "Règlements :" & vbCrLf
            Do Until ff.EOF
                lesActesFacture = lesActesFacture & "le " & VB6.Format(ff.Fields("dernieredate").Value, "dd/mm/yyyy") & " Acte du : " & VB6.Format(ff.Fields("datedessoins").Value, "dd/mm/yyyy") & " "

                ' Each amount is shown only when it is non-zero. DEP is displayed but does not
                ' take part in the totals.
                If ff.Fields("depense").Value <> 0 Then
                    lesActesFacture = lesActesFacture & " DEP : " & VB6.Format(ff.Fields("depense").Value, "######0.00")
                End If
                If ff.Fields("montantact").Value <> 0 Then lesActesFacture = lesActesFacture & " AMO : " & VB6.Format(ff.Fields("montantact").Value, "######0.00")
                ' The AMO amount is added to anmtamo. A caisse request amount, when present,
                ' starts a new line before the virement check.
                If ff.Fields("montantact").Value <> 0 Then
                    anmtamo = anmtamo + ff.Fields("montantact").Value
                    If ff.Fields("mtamodemande").Value <> 0 Then lesActesFacture = lesActesFacture & vbCrLf & "Retour caisse Montant AMO demandé " & Format(ff.Fields("mtamodemande").Value, "######0.00")
                    visualiseractesaffichevirement(lesActesFacture, videsinull(ff.Fields("libellevir1")), videsinull(ff.Fields("libellevir2")), libellevir1, libellevir2, videsinull(ff.Fields("payeur")))
                End If

                If ff.Fields("montantsup").Value <> 0 Then lesActesFacture = lesActesFacture & " SUP : " & VB6.Format(ff.Fields("montantsup").Value, "######0.00")
                ' SUP adds to anmtsup, which the final line reports inside the AMO figure together
                ' with anmtamo.
                If ff.Fields("montantsup").Value <> 0 Then
                    anmtsup = anmtsup + ff.Fields("montantsup").Value
                    visualiseractesaffichevirement(lesActesFacture, videsinull(ff.Fields("libellevir1")), videsinull(ff.Fields("libellevir2")), libellevir1, libellevir2, videsinull(ff.Fields("payeur")))
                End If

                If ff.Fields("mtcomp").Value <> 0 Then lesActesFacture = lesActesFacture & " COMP : " & VB6.Format(ff.Fields("mtcomp").Value, "######0.00")
                If ff.Fields("mtcomp").Value <> 0 Then
                    anmtcomp = anmtcomp + ff.Fields("mtcomp").Value
                    visualiseractesaffichevirement(lesActesFacture, videsinull(ff.Fields("libellevir1")), videsinull(ff.Fields("libellevir2")), libellevir1, libellevir2, videsinull(ff.Fields("payeur")))
                End If

                If ff.Fields("mtalsace").Value <> 0 Then lesActesFacture = lesActesFacture & " ALS/MOS : " & VB6.Format(ff.Fields("mtalsace").Value, "######0.00")
                If ff.Fields("mtalsace").Value <> 0 Then
                    anmtalsace = anmtalsace + ff.Fields("mtalsace").Value
                    visualiseractesaffichevirement(lesActesFacture, videsinull(ff.Fields("libellevir1")), videsinull(ff.Fields("libellevir2")), libellevir1, libellevir2, videsinull(ff.Fields("payeur")))
                End If

                ' The debt part adds its own trailing break when it prints. The break that follows
                ' then closes the payment row.
                visualiseractesaffichedette(lesActesFacture, videsinull(ff.Fields("detlibelle")), videsinull(ff.Fields("detperiode")), videsinull(ff.Fields("detdeb")), videsinull(ff.Fields("detfin")))
                lesActesFacture = lesActesFacture & vbCrLf
                ff.MoveNext()
            Loop
            ' Total réglé adds all four sums, while AMO shows anmtamo + anmtsup. With 40.00, 5.00,
            ' 20.00 and 0.00 the line reads 65.00, AMO 45.00, COMP 20.00.
            lesActesFacture = lesActesFacture & vbCrLf & "Total réglé : " & VB6.Format(anmtamo + anmtsup + anmtcomp + anmtalsace, "######0.00") & "€ " & " ( AMO: " & VB6.Format(anmtamo + anmtsup, "######0.00") & "€ COMP : " & VB6.Format(anmtcomp, "######0.00") & "€ )"
        End If

        ' The title carries the invoice number, and messageerror decides whether the error button
        ' appears. affichemessage waits until the dialog is closed.
        If Trim(lesActesFacture) <> "" Then affichemessage(lesActesFacture, "   Actes de la facture  " & VB6.Format(nofact, "#######0"), messageerror)
        ' The last recordset is closed only after the modal dialog returns.
        ff.Close()
        ff = Nothing
    End Sub

    ''' <summary>
    ''' Appends a transfer line only when at least one label is present and the pair differs from
    ''' the last one written. It then records the new pair in the caller's variables. Two payment
    ''' rows with identical labels produce one VIREMENT line, and the payer is added only when
    ''' non-empty.
    ''' </summary>
    Public Sub visualiseractesaffichevirement(ByRef msg As String, ByVal lib1 As String, ByVal lib2 As String, ByRef anclib1 As String, ByRef anclib2 As String, ByVal payeur As String)
        If lib1 <> "" Or lib2 <> "" Then
            If lib1 <> anclib1 Or lib2 <> anclib2 Then
                msg = msg & vbCrLf & " VIREMENT : " & lib1 & " " & lib2 & IIf(payeur <> "", " PAYEUR : " & payeur, "")
                anclib1 = lib1
                anclib2 = lib2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a debt line when either of the first two labels is set. The period is added only
    ''' when a start or end is present. Both outcomes end with a line break, and nothing is appended
    ''' when lib1 and lib2 are both empty.
    ''' </summary>
    Public Sub visualiseractesaffichedette(ByRef msg As String, ByVal lib1 As String, ByVal lib2 As String, ByVal lib3 As String, ByVal lib4 As String)
        If lib1 <> "" Or lib2 <> "" Then
            msg = msg & vbCrLf & " DETTE : " & lib1 & " " & lib2 & IIf(lib3 <> "" Or lib4 <> "", " PERIODE : " & lib3 & " au " & lib4 & vbCrLf, vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Fills the message form's title and text, shows the error button only when erreur is true,
    ''' and opens the form modally. The form reference is cleared after the user closes it.
    ''' </summary>
    Sub affichemessage(ByRef message, ByRef titre, ByRef erreur)
        frmmessage.Text = titre
        frmmessage.Text1.Text = message
        If erreur Then frmmessage.Cmderreur.Visible = True Else frmmessage.Cmderreur.Visible = False
        frmmessage.ShowDialog()
        frmmessage = Nothing
    End Sub

End Module
