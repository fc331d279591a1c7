' Drives a rights query by file exchange: AppelerAdr writes a request XML file under the TLSI
' folder and starts a background worker thread, and handle_Adr_Response later reads the response
' XML file from that folder into the module-level ADR_ fields and SSVBloc blocks, ending with
' statutAdr set. Completion reaches the parser by one of three routes: a blocking join in
' synchronous mode, the worker's exit event marshalled onto a form's thread, or the Exited event
' of adrProcess. Each route that parses then runs the caller's callback held in methode. A Windows
' Forms timer and killAdrProcess bound the wait, and killingProcess tells the exit handlers to
' ignore an exit caused by an abort. ADR_refDate, set before the request, is the day against which
' every period in the response is judged current. Option Compare Text makes the = and Select Case
' string comparisons in this module case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Module accesAdr

    ''' <summary>
    ''' Identity and address fields from here to ADR_dateDeNaissance are cleared at the start of
    ''' each parse and then filled from the BeneficiaireDeSoins section of the first Reponse
    ''' element.
    ''' </summary>
    Public ADR_nomFamille As String = ""
    Public ADR_nomUsuel As String
    Public ADR_prenom As String = ""
    Public ADR_adresse_ligne1 As String = ""
    Public ADR_intituleAdresse As String = ""
    Public ADR_rue As String = ""
    Public ADR_adresse_ligne4 As String = ""
    Public ADR_adresse_ligne5 As String = ""
    ''' <summary>
    ''' Filled only when the sixth address line holds a first digit run of exactly five characters;
    ''' ADR_ville then loses those digits and the one separator after them.
    ''' </summary>
    Public ADR_codePostal As String = ""
    Public ADR_ville As String = ""
    Public ADR_dateDeNaissance As String = ""

    ''' <summary>
    ''' Rebuilt on each parse: the beneficiary block gets 19 slots with FieldsCount 18 and the
    ''' insured block 15 slots with FieldsCount 14, so each array is one slot larger than its
    ''' declared count.
    ''' </summary>
    Public ADR_beneficiaire As InterfaceSSV.SSVBloc = Nothing
    Public ADR_assure As InterfaceSSV.SSVBloc = Nothing

    ''' <summary>
    ''' These administrative values are overwritten only when the matching element is present in the
    ''' response.
    ''' </summary>
    Public ADR_rang As String = ""
    Public ADR_qualite As String = ""
    ''' <summary>
    ''' Set from CODEEXISTENCEDECLARATIONDEMTT with inverted sense: the text "1" gives False and any
    ''' other text gives True.
    ''' </summary>
    Public ADR_existenceDeclarationMedecinTraitant As Boolean = False
    Public ADR_regime As String = ""
    Public ADR_caisse As String = ""
    Public ADR_centre As String = ""
    Public ADR_code_gestion As String = ""
    Public ADR_codePresentationSupportAmo As String = ""
    ''' <summary>
    ''' ADR_codeAld, ADR_codeSituation and the two coverage dates come from the last coverage period
    ''' whose range contains ADR_refDate; ADR_codeAld followed by ADR_codeSituation is the key
    ''' looked up in TAUREMB1 at the end of the parse.
    ''' </summary>
    Public ADR_codeAld As String = ""
    Public ADR_codeSituation As String = ""
    Public ADR_debutCouverture As String = ""
    Public ADR_finCouverture As String = ""
    ''' <summary>
    ''' Period arrays here and below are used from index 1: the counter is incremented before ReDim
    ''' Preserve sizes the array to it, so slot 0 stays empty and the array length is count + 1.
    ''' Loops over them should be bounded by the counters.
    ''' </summary>
    Public ADR_nbPerCc As Integer = 0
    Public ADR_percc As InterfaceSSV.SSVBloc()
    ''' <summary>
    ''' Two-character code of the special situation current at ADR_refDate, or empty when none is
    ''' current; situationParticuliereValide checks it after the parse.
    ''' </summary>
    Public ADR_codeSituationParticuliere As String = ""
    ''' <summary>
    ''' True when at least one PERIODESDROITSAMO period contains ADR_refDate.
    ''' </summary>
    Public ADR_DroitsAMO As Boolean = False
    ''' <summary>
    ''' Holds the AMO family service code, start and end in Fields 0 to 2. FieldsCount is reset to 0
    ''' on each parse, so the first SERVICEAMOFAMILLE element allocates the four-slot array.
    ''' </summary>
    Public ADR_amoFamille As InterfaceSSV.SSVBloc
    Public ADR_nbPerAmo As Integer = 0
    Public ADR_perdAmo As InterfaceSSV.SSVBloc()
    ''' <summary>
    ''' Counts every complementary guarantee code seen, while ADR_rufcomp is replaced by each new
    ''' code, so the block holds only the last one.
    ''' </summary>
    Public ADR_nbrufcomp As Integer = 0
    Public ADR_rufcomp As InterfaceSSV.SSVBloc
    ''' <summary>
    ''' AMC values describe the last GU complementary contract whose rights period contains
    ''' ADR_refDate. ADR_AMC_Debut and ADR_AMC_Fin use the current culture's short date format,
    ''' unlike the yyyyMMdd0000 strings used in the blocks.
    ''' </summary>
    Public ADR_AMC_OrganismeComplementaire As String = ""
    Public ADR_AMC_ServiceSTS As String = ""
    Public ADR_AMC_Mode As String = ""
    ''' <summary>
    ''' Forced to "2" after a successful parse when the special situation is 12, 13 or 14.
    ''' </summary>
    Public ADR_AMC_PieceJustif As String = ""
    Public ADR_AMC_Garanties As String = ""
    Public ADR_AMC_Type As String = ""
    Public ADR_AMC_IndicateurDeTraitement As String = ""
    Public ADR_AMC_AiguillageSTS As String = ""
    Public ADR_AMC_Debut As String = ""
    Public ADR_AMC_Fin As String = ""

    ''' <summary>
    ''' Contract blocks and their rights periods grow together under the same 1-based index; a slot
    ''' is left unfilled when the parse stops on an unsupported management mode.
    ''' </summary>
    Public ADR_nbPerMutuelle As Integer = 0
    Public ADR_mutuelles() As InterfaceSSV.SSVBloc
    Public ADR_permuts() As InterfaceSSV.SSVBloc

    ''' <summary>
    ''' Concatenation of regime, caisse and centre from ACCIDENTDETRAVAILPARDEFAUT, also stored in
    ''' slot 0 of ADR_accidentTravail.
    ''' </summary>
    Public ADR_organismeAT As String = ""
    ''' <summary>
    ''' Nine-field block: slot 0 holds the default organism, and declared accident n (counting from
    ''' 0) uses slots 3(n+1) to 3(n+1)+2 for organism, management code and identifier. Only the
    ''' first two declared accidents are stored.
    ''' </summary>
    Public ADR_accidentTravail As InterfaceSSV.SSVBloc = Nothing
    ''' <summary>
    ''' Index 0 receives the presentation code of the default AT organism; indexes 1 and 2 receive
    ''' those of the first two declared accidents.
    ''' </summary>
    Public ADR_codePresentationSupportAmoAT(3) As String
    ''' <summary>
    ''' Counts every ACCIDENTDETRAVAILDECLARE element, including those past the second, which are
    ''' not stored.
    ''' </summary>
    Public ADR_nbAt As Integer = 0

    Public ADR_VITALE_assure As InterfaceSSV.SSVBloc
    Public ADR_VITALE_beneficiaire As InterfaceSSV.SSVBloc
    Public ADR_VITALE_amoFamille As InterfaceSSV.SSVBloc
    Public ADR_VITALE_nbPerAmo As Integer = 0
    Public ADR_VITALE_perdAmo As InterfaceSSV.SSVBloc()
    Public ADR_VITALE_accidentTravail As InterfaceSSV.SSVBloc
    Public ADR_VITALE_nbPerCc As Integer = 0
    Public ADR_VITALE_percc As InterfaceSSV.SSVBloc()
    Public ADR_VITALE_nbPerMutuelle As Integer = 0
    Public ADR_VITALE_mutuelles() As InterfaceSSV.SSVBloc
    Public ADR_VITALE_permuts() As InterfaceSSV.SSVBloc
    Public ADR_VITALE_nbrufcomp As Integer = 0
    Public ADR_VITALE_rufcomp As InterfaceSSV.SSVBloc
    Public ADR_AME_CHECKING As Boolean = False


    ''' <summary>
    ''' Reference day copied by AppelerAdr from appelAdrStructure.dateReference. Each period test in
    ''' handle_Adr_Response treats a period as current when its start is on or before this day and
    ''' its end is on or after it, comparing whole days.
    ''' </summary>
    Public ADR_refDate As Date
    ''' <summary>
    ''' Seconds after IssueInstant during which isAssertionPsValide accepts the stored PS assertion:
    ''' with 3600, an assertion issued at 10:00 UTC is refused after 11:00 UTC.
    ''' </summary>
    Private Const DELAI_VALIDITE_ASSERTION_PS As Integer = 3600
    Private Const DELAI_VALIDITE_ASSERTION_VITALE As Integer = 1200

    ''' <summary>
    ''' Values stored in SSVBloc.Type for the blocks built by the parser.
    ''' </summary>
    Const ASSURE_TYPE = 101
    Const AMO_FAMILLE_TYPE = 102
    Const AT_TYPE = 103
    Const BENEFICIAIRE_TYPE = 104
    Const PER_AMO_TYPE = 105
    Const PER_CC_TYPE = 106
    Const MUTUELLE_TYPE = 107
    Const PERIODE_MUTUELLE_TYPE = 108
    Const RUF_TYPE = 111
    ''' <summary>
    ''' Values assigned to FieldsCount; a card block is copied into a rebuilt block only when it
    ''' reports the same count.
    ''' </summary>
    Public Const BENEFICIAIRE_FIELDS_COUNT = 18
    Public Const ASSURE_FIELDS_COUNT = 14
    Public Const PERCC_FIELDS_COUNT = 4
    Public Const AT_FIELDS_COUNT = 9
    Public Const PERMUT_FIELDS_COUNT = 2
    Public Const MUTUELLE_FIELDS_COUNT = 6

    ''' <summary>
    ''' Time stamp taken at the start of each parse, whether or not the response file can be read
    ''' afterwards.
    ''' </summary>
    Public dateInterrogationADR As Date


    ''' <summary>
    ''' Signature of the caller's completion callback, run after the response has been parsed.
    ''' </summary>
    Public Delegate Sub CallbackMethode()
    ''' <summary>
    ''' When set, adr_thread_exited uses this form's Invoke to run the parser and callback on the
    ''' form's thread; the synchronous path clears it.
    ''' </summary>
    Public synchronizingObject As Windows.Forms.Form = Nothing
    ''' <summary>
    ''' ErreurDeCommunication covers file, service reply, thread and process failures;
    ''' ValeurInconnueRetournée covers values that the parser rejects.
    ''' </summary>
    Public Enum adrErreurType
        ErreurDeCommunication
        ValeurInconnueRetournée
    End Enum

    ''' <summary>
    ''' AppelerAdr sets EnCoursDExecution before launching; the parser, the exit handlers and the
    ''' timeout replace it with EnErreur, EnOpposition or Succès.
    ''' </summary>
    Public Enum statutAdrType
        NonLancé
        EnCoursDExecution
        EnErreur
        EnOpposition
        EnChoixUtilisateur
        RefuséParUtilisateur
        Succès
    End Enum

    Public statutAdr As statutAdrType
    ''' <summary>
    ''' erreurAdr and texteErreurADR are meaningful only when statutAdr is EnErreur, and nothing
    ''' here clears them between requests.
    ''' </summary>
    Public erreurAdr As adrErreurType
    Public texteErreurADR As String
    ''' <summary>
    ''' Worker started by AppelerAdr, or Nothing when no request is running; killAdrProcess and
    ''' adr_thread_exited test it first.
    ''' </summary>
    Private adr_thread As System.Threading.Thread = Nothing
    ''' <summary>
    ''' Holds the delegate while Invoke runs it on the form's thread.
    ''' </summary>
    Private adr_thread_exited_on_form_thread_callback As CallbackMethode

    ''' <summary>
    ''' Computes the two-digit key of a NIR: spaces are dropped, "2A" and "2B" become "19" and "18"
    ''' so that the text is all digits, and the key is 97 minus the number modulo 97, padded to two
    ''' digits. For example "98" gives 97 − 1 = 96, returned as "96", and "97" gives 97 − 0 = "97".
    ''' Text that is still not numeric after the replacements gives an empty string.
    ''' </summary>
    Public Function getCleNir(ByVal nir As String) As String

        Dim result As String = nir
        result = result.Replace(" ", "")
        result = result.Replace("2A", "19")
        result = result.Replace("2B", "18")
        If IsNumeric(result) Then
            Dim nirNumerique As Long = Convert.ToInt64(result)
            Dim cle As Integer = CInt(97 - (nirNumerique Mod 97))
            Return cle.ToString("00")
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Accepts only a numeric two-character key whose integer value equals the key computed from
    ''' nir, and an empty computed key counts as invalid. Because the comparison is on integers, a
    ''' two-character key such as " 5", which IsNumeric accepts, matches a computed "05".
    ''' </summary>
    Public Function isNirEtCleValide(ByVal nir As String, ByVal cle As String) As Boolean

        If cle.Length <> 2 Then
            Return False
        End If

        If Not IsNumeric(cle) Then
            Return False
        End If

        Dim cleCalculee As String = getCleNir(nir)
        If cleCalculee.Length = 0 Then
            Return False
        End If

        If (Convert.ToInt32(cle) = Convert.ToInt32(cleCalculee)) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets the global alsacemoselle from ADR_regime and the given situation code. An empty code
    ''' returns at once and leaves the flag as it was. Otherwise the flag is first set to "N", and
    ''' it becomes "O" only for regime "99" with code "0110" or regime "02" with code "0227". The
    ''' other listed regimes and codes have empty branches, so they keep "N".
    ''' </summary>
    Public Sub getAlsaceMoselleDeCodeSituation(ByVal codeSituationCourant As String)
        If codeSituationCourant = "" Then
            Exit Sub
        End If
        alsacemoselle = "N"

        Select Case ADR_regime
            Case "01"
            Case "14", "15", "91", "92", "93", "94", "95", "96", "97", "98"
            Case "99"
                Select Case codeSituationCourant
                    Case "0105", "0106", "0107", "0108", "0109"
                    Case "0110"
                        alsacemoselle = "O"
                End Select

            Case "02"

                Select Case codeSituationCourant
                    Case "0205", "0206", "0207"
                    Case "0225", "0226"
                    Case "0227"
                        alsacemoselle = "O"
                End Select

        End Select

    End Sub


    '//fonction determinant si on réalise une intégration de droits issus
    '//d'un changement de regime ou de caisse sans transmettre de requetes
    '//auprès du service sir@m
    Public Function accepteUnChangementDeRegimeOuCaisseAvecAdr _
    (ByVal regime As String, ByVal caisse As String) As Boolean

        ' Regime "01" returns False whatever the caisse. Fourteen exact regime and caisse pairs
        ' below also return False, and every other combination falls through to True. Both halves
        ' of a pair must match, so regime "08" with a caisse other than 756, 758 or 835 returns
        ' True.
        If regime = "01" Then
            Return False
        End If

        If regime = "06" And caisse = "200" Then
            Return False
        End If

        If regime = "07" And caisse = "225" Then
            Return False
        End If

        If regime = "08" And caisse = "756" Then
            Return False
        End If

        If regime = "08" And caisse = "758" Then
            Return False
        End If

        If regime = "08" And caisse = "835" Then
            Return False
        End If

        If regime = "10" And caisse = "980" Then
            Return False
        End If

        If regime = "90" And caisse = "100" Then
            Return False
        End If

        If regime = "92" And caisse = "512" Then
            Return False
        End If

        If regime = "93" And caisse = "789" Then
            Return False
        End If

        If regime = "94" And caisse = "194" Then
            Return False
        End If

        If regime = "95" And caisse = "459" Then
            Return False
        End If

        If regime = "96" And caisse = "196" Then
            Return False
        End If

        If regime = "99" And caisse = "609" Then
            Return False
        End If

        If regime = "99" And caisse = "939" Then
            Return False
        End If

        Return True

        'renvoyer False pour accepter un changement de regime ou caisse sans
        'recours a sir@m
        'renvoyer True pour forcer l'appel au service sir@m
    End Function

    '// recherche le premier groupe de chiffre consécutifs et retourne
    '// les index de debut et de fin.
    '// retourn -1, -1 si aucun nombre n'est trouvé.
    Public Sub GetIndexesOfNumber(ByVal str As String, ByRef begin As Integer, ByRef endNb As Integer)
        ' begin is the index of the first digit, and endNb is the index just past the last digit
        ' of that first run, so endNb − begin is the run length. For "F-12345 X" the first loop
        ' stops at begin = 2, the While loop carries i from 2 to 7, and endNb = 7, a length of 5.
        ' Each character is tested on its own with IsNumeric.
        begin = -1
        endNb = -1
        Dim i As Integer
        For i = 0 To str.Length - 1
            If IsNumeric(str.Substring(i, 1)) Then
                begin = i
                Exit For
            End If
        Next

        ' When no digit is found, both indexes stay −1.
        If begin < 0 Then
            Exit Sub
        End If

        ' After Exit For, i still equals begin, so the scan resumes at the first digit and stops
        ' at the first non-digit or at the end of the string.
        While i < str.Length AndAlso IsNumeric(str.Substring(i, 1))
            i = i + 1
        End While

        endNb = i

    End Sub

    Public Function getDateText_DD_MM_YYYY_FromXMLDate(ByVal xmlDate As String) As String
        ' Reorders a yyyyMMdd… string into DD/MM/YYYY from 1-based Mid positions 7–8, 5–6 and 1–4;
        ' characters after the eighth, such as the trailing 0000, are ignored.
        Return Mid(xmlDate, 7, 2) & "/" & Mid(xmlDate, 5, 2) & "/" & Mid(xmlDate, 1, 4)
    End Function

    '// cherche dans les elements xpath "/DocumentElement/Reponse/error"
    '// l'erreur retournée par le web service.
    Private Sub gererLesRetoursEnErreur(ByRef doc As Xml.XmlDocument)

        ' Reads the first error element anywhere under the root, taking its code child in upper
        ' case and its message child. Code SIRAM_80 sets EnOpposition and leaves erreurAdr and
        ' texteErreurADR untouched. Any other code, including an absent one, becomes a
        ' communication error carrying the service's message. A document with no error element at
        ' all is reported as unreadable.
        Dim error_list As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("error")
        If error_list.Count <> 0 Then
            Dim code As String = ""
            Dim message As String = ""
            Dim xml_error As Xml.XmlNode = error_list.Item(0)
            For Each xml_child As Xml.XmlNode In xml_error.ChildNodes
                If xml_child.LocalName = "code" Then
                    code = xml_child.InnerText.ToUpper
                ElseIf xml_child.LocalName = "message" Then
                    message = xml_child.InnerText
                End If
            Next

            Select Case code
                Case "SIRAM_80"
                    statutAdr = statutAdrType.EnOpposition
                Case Else
                    statutAdr = statutAdrType.EnErreur
                    erreurAdr = adrErreurType.ErreurDeCommunication
                    texteErreurADR = message
            End Select
        Else
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "message de retour du service illisible"
        End If

    End Sub

    Public Function getSituationParticuliereText(ByVal situationParticuliere As String) As String

        ' Spaces are removed first; "", "0" and "00" all give "aucune", and any code not listed
        ' gives "situation inconnue".
        situationParticuliere = situationParticuliere.Replace(" ", "")
        If situationParticuliere = "" _
        Or situationParticuliere = "0" _
        Or situationParticuliere = "00" Then
            Return "aucune"
        ElseIf situationParticuliere = "01" Then
            Return "CMU-C gérée par la caisse"
        ElseIf situationParticuliere = "02" Then
            Return "CMU-C géree par un organisme complémentaire en gestion unique"
        ElseIf situationParticuliere = "03" Then
            Return "CMU-C géree par un organisme complémentaire en gestion séparée"
        ElseIf situationParticuliere = "10" Then
            Return "Sortant de CMU-C"
        ElseIf situationParticuliere = "11" Then
            Return "Bénéficiaire ACS"
        ElseIf situationParticuliere = "12" Then
            Return "ACS A"
        ElseIf situationParticuliere = "13" Then
            Return "ACS B"
        ElseIf situationParticuliere = "14" Then
            Return "ACS C"
        Else
            Return "situation inconnue"
        End If

    End Function


    '//23/04/2010 evolution TL-003501
    '//   23/04/2010 : ajout code ACS "11", "12", "13", "14"
    '// 14/08/2009 Evo TL-003327-ACC - prise en charge des codes CMU
    Public Function situationParticuliereValide(ByVal situationParticuliere As String) As Boolean

        ' After spaces are removed, the empty string and the codes 01, 02, 03, 10, 11, 12, 13 and
        ' 14 are accepted, and every other value is rejected.
        situationParticuliere = situationParticuliere.Replace(" ", "")

        If situationParticuliere = "" Then
            Return True
        ElseIf situationParticuliere = "01" Or situationParticuliere = "02" Or situationParticuliere = "03" Then
            Return True
        ElseIf situationParticuliere = "10" Then
            Return True
        ElseIf situationParticuliere = "11" Then
            Return True
        ElseIf situationParticuliere = "12" Or situationParticuliere = "13" Or situationParticuliere = "14" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function codeAldValide(ByVal codeAld As String) As Boolean

        ' Accepts a numeric code whose integer value is 0 to 3: "2" and "02" pass, "4" fails, and
        ' non-numeric text fails before any conversion.
        If Not IsNumeric(codeAld) Then
            Return False
        End If

        Dim intCodeAld As Integer = Convert.ToInt32(codeAld)
        If intCodeAld >= 0 And intCodeAld <= 3 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Parses TLSI\ADRResponse.xml into the ADR_ fields and sets statutAdr. It first resets
    ''' counters and text fields and rebuilds the beneficiary and insured blocks from the current
    ''' card blocks, so any slot the response does not mention keeps the card's value. It then walks
    ''' only the BeneficiaireDeSoins sections of the first Reponse element, dispatching on
    ''' upper-cased element names. An unknown ALD code or an unsupported complementary mode stops
    ''' the walk with EnErreur; otherwise the special-situation check and the TAUREMB1 lookup decide
    ''' between EnErreur and Succès.
    ''' </summary>
    Public Sub handle_Adr_Response()

        ' Set before any failure exit, so it records the attempt and not a successful read.
        dateInterrogationADR = DateTime.Now

        ' Counters restart at 0. ADR_perdAmo and ADR_percc are not set to Nothing; ReDim Preserve
        ' resizes them from the restarted counts, so only their slots 1..n are rewritten.
        ADR_nbAt = 0
        ADR_nbPerCc = 0
        ADR_nbPerAmo = 0
        ADR_nbPerMutuelle = 0
        ADR_nbrufcomp = 0
        ADR_mutuelles = Nothing
        ADR_permuts = Nothing
        ADR_rufcomp = Nothing

        '//    23/02/2010 evolution tl-003459-acc
        vbcartevitale.chargerconstcommedroitsvitaleunquarante()

        ' 19 slots for an 18-field block. The card's beneficiary block is copied in only when it
        ' has exactly 18 fields; otherwise the slots start as Nothing and are filled only from the
        ' response.
        ADR_beneficiaire.Fields = New String(18) {}
        ADR_beneficiaire.FieldsCount = BENEFICIAIRE_FIELDS_COUNT
        ADR_beneficiaire.Type = BENEFICIAIRE_TYPE

        If VITALE.benef IsNot Nothing Then
            ' currentAdrBeneficiaire selects which entry of VITALE.benef is copied.
            If VITALE.benef(vbcartevitale.currentAdrBeneficiaire).FieldsCount = BENEFICIAIRE_FIELDS_COUNT Then
                For i As Int16 = 0 To ADR_beneficiaire.FieldsCount - 1
                    ADR_beneficiaire.Fields(i) = VITALE.benef(vbcartevitale.currentAdrBeneficiaire).Fields(i)
                Next
            End If
        End If

        ADR_assure.Fields = New String(14) {}
        ADR_assure.FieldsCount = ASSURE_FIELDS_COUNT
        ADR_assure.Type = ASSURE_TYPE
        ' Written before the copy below, which overwrites it when the card's insured block has 14
        ' fields and this index is below 14.
        ADR_assure.Fields(vbcartevitale.VITALE_TYPE_IDENTIFICATION) = "A"

        If VITALE.assure.FieldsCount = ASSURE_FIELDS_COUNT Then
            For i As Int16 = 0 To ADR_assure.FieldsCount - 1
                ADR_assure.Fields(i) = VITALE.assure.Fields(i)
            Next
        End If

        ADR_codeSituationParticuliere = ""
        ADR_AMC_OrganismeComplementaire = ""
        ADR_AMC_ServiceSTS = ""
        ADR_AMC_Mode = ""
        ADR_rue = ""
        ADR_codePostal = ""
        ADR_ville = ""
        ADR_DroitsAMO = False

        ADR_nomFamille = ""
        ADR_nomUsuel = ""
        ADR_prenom = ""
        ADR_dateDeNaissance = ""

        ADR_adresse_ligne1 = ""
        ADR_adresse_ligne4 = ""
        ADR_adresse_ligne5 = ""
        ADR_intituleAdresse = ""
        ADR_rue = ""

        ADR_organismeAT = ""

        ' The AT and AMO family blocks are reset to FieldsCount 0 as a marker, so the first
        ' matching element in the response allocates their real arrays.
        ADR_accidentTravail.Fields = New String(0) {}
        ADR_accidentTravail.FieldsCount = 0
        ADR_accidentTravail.Type = AT_TYPE

        ADR_amoFamille.FieldsCount = 0
        ADR_amoFamille.Type = AMO_FAMILLE_TYPE

        Dim doc As New Xml.XmlDocument
        ' A missing or malformed response file ends the parse here with an unreadable-response
        ' error; AppelerAdr deletes the old file before each request, so a worker that wrote
        ' nothing leads here.
        Try
            doc.Load(My.Application.Info.DirectoryPath & "\TLSI\ADRResponse.xml")
        Catch e As Exception
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "message de retour du service illisible"
            Exit Sub
        End Try

        ' Reponse is looked up first without a namespace and then in the urn:ir:se_info_adr
        ' namespace; when neither is found, the document is handled as an error reply.
        Dim reponse_list As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("Reponse")
        If reponse_list.Count = 0 Then
            reponse_list = doc.DocumentElement.GetElementsByTagName("Reponse", "urn:ir:se_info_adr")
            If reponse_list.Count = 0 Then
                gererLesRetoursEnErreur(doc)
                Exit Sub
            End If
        End If

        ' Only the first Reponse is read, and its children other than BeneficiaireDeSoins are
        ' skipped.
        Dim Reponse As Xml.XmlNode = reponse_list(0)
        For Each section As Xml.XmlNode In Reponse.ChildNodes

            If section.LocalName = "BeneficiaireDeSoins" Then

                For Each xml_node As Xml.XmlNode In section.ChildNodes

                    ' Upper-casing lets the Select Case below match element names whatever their
                    ' case.
                    Dim nom As String = xml_node.LocalName.ToUpper

                    Select Case nom

                        Case "NOMDEFAMILLE"
                            ' Each identity value goes both to its ADR_ field and to the matching
                            ' beneficiary slot; names are trimmed, address lines are not.
                            ADR_nomFamille = Trim(xml_node.InnerText)
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_NOM_PATRO) = Trim(xml_node.InnerText)

                        Case "NOMUSUEL"
                            ADR_nomUsuel = Trim(xml_node.InnerText)
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_NOM_USUEL) = Trim(xml_node.InnerText)

                        Case "PRENOM"
                            ADR_prenom = Trim(xml_node.InnerText)
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_PRENOM) = Trim(xml_node.InnerText)

                        Case "ADRESSELIGNE2"
                            ADR_adresse_ligne1 = xml_node.InnerText
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_ADRESSE) = xml_node.InnerText

                        Case "ADRESSELIGNE3"
                            ADR_intituleAdresse = xml_node.InnerText
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_ADRESSE2) = xml_node.InnerText

                        Case "ADRESSELIGNE4"
                            ADR_rue = xml_node.InnerText
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_ADRESSE3) = xml_node.InnerText

                        Case "ADRESSELIGNE5"
                            ADR_adresse_ligne4 = xml_node.InnerText
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_ADRESSE4) = xml_node.InnerText

                        Case "ADRESSELIGNE6"
                            ADR_adresse_ligne5 = xml_node.InnerText
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_ADRESSE5) = xml_node.InnerText
                            ' The last address line also supplies the postal code and the town.
                            ADR_ville = xml_node.InnerText
                            Dim firstNb As Integer = -1
                            Dim endNb As Integer = -1
                            GetIndexesOfNumber(ADR_ville, firstNb, endNb)
                            ' Only a first digit run of exactly five characters is split off. For
                            ' "12345 TOWN", firstNb = 0 and endNb = 5, so Mid from position 1 for
                            ' 5 characters gives "12345", and Mid from position endNb + 2 = 7
                            ' gives "TOWN", skipping one separator. Any other run length keeps the
                            ' whole line as the town and leaves the postal code empty.
                            If endNb - firstNb = 5 Then
                                ADR_codePostal = Mid(ADR_ville, firstNb + 1, endNb - firstNb)
                                ADR_ville = Mid(ADR_ville, endNb + 2, ADR_ville.Length)
                            End If

                        Case "DATEDENAISSANCE"
                            ' CDate parses with the current culture; the result is stored as
                            ' yyyyMMdd followed by a literal 0000, the 12-character form used for
                            ' every date in the blocks.
                            Dim dateNaiss As Date = CDate(xml_node.InnerText)
                            ADR_dateDeNaissance = dateNaiss.ToString("yyyyMMdd0000")
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_DATE_NAISSANCE) = ADR_dateDeNaissance

                        Case "NIRCERTIFIE"
                            ' The NUM and CLE children give the certified NIR and its key; other
                            ' children are ignored.
                            For Each nirNode As Xml.XmlNode In xml_node.ChildNodes
                                Dim nirNodeName As String = nirNode.LocalName.ToUpper
                                Select Case nirNodeName
                                    Case "NUM"
                                        ADR_beneficiaire.Fields(vbcartevitale.VITALE_NIR_CERTIFIE) = nirNode.InnerText
                                    Case "CLE"
                                        ADR_beneficiaire.Fields(vbcartevitale.VITALE_CLE_NIR_CERTIFIE) = nirNode.InnerText
                                End Select
                            Next

                        Case "DATEDECERTIFICATIONDUNIR"
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_DATE_NIR_CERTIFIE) = xml_node.InnerText

                        Case "SITUATIONADMINISTRATIVEAMO"
                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                Select Case subNodeName
                                    Case "RANGDENAISSANCE"
                                        ADR_rang = xml_subnode.InnerText
                                        ADR_beneficiaire.Fields(vbcartevitale.VITALE_RANG_GEMELLAIRE) = xml_subnode.InnerText

                                    Case "CODEQUALITE"
                                        ADR_qualite = xml_subnode.InnerText
                                        ADR_beneficiaire.Fields(vbcartevitale.VITALE_QUALITE) = xml_subnode.InnerText

                                    Case "CODEEXISTENCEDECLARATIONDEMTT"
                                        If xml_subnode.InnerText = "1" Then
                                            ADR_existenceDeclarationMedecinTraitant = False
                                        Else
                                            ADR_existenceDeclarationMedecinTraitant = True
                                        End If
                                        ' The raw text, not the inverted Boolean, goes into the
                                        ' block.
                                        ADR_beneficiaire.Fields(vbcartevitale.VITALE_RUF_AMO) = xml_subnode.InnerText
                                End Select
                            Next

                        Case "ASSURE"
                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                Select Case subNodeName
                                    Case "NIRASSURE"
                                        For Each xml_subsubnode As Xml.XmlNode In xml_subnode.ChildNodes
                                            Dim subsubNodeName As String = xml_subsubnode.LocalName.ToUpper
                                            Select Case subsubNodeName
                                                Case "NUM"
                                                    ADR_assure.Fields(vbcartevitale.VITALE_NUMERO_IMMAT) = xml_subsubnode.InnerText

                                                Case "CLE"
                                                    ADR_assure.Fields(vbcartevitale.VITALE_CLE_MATRICULE) = xml_subsubnode.InnerText
                                            End Select
                                        Next

                                    Case "CODEGESTIONAMASSURE"
                                        ADR_code_gestion = xml_subnode.InnerText
                                        ADR_assure.Fields(vbcartevitale.VITALE_CODE_GESTION) = xml_subnode.InnerText

                                    Case "SERVICEAMOFAMILLE"

                                        ' Allocated on the first SERVICEAMOFAMILLE only; a later
                                        ' one overwrites the same three slots, so the last element
                                        ' wins.
                                        If ADR_amoFamille.FieldsCount = 0 Then

                                            ADR_amoFamille.Fields = New String(3) {}
                                            ADR_amoFamille.FieldsCount = 3

                                        End If

                                        For Each xml_subsubnode As Xml.XmlNode In xml_subnode.ChildNodes
                                            Dim subsubNodeName As String = xml_subsubnode.LocalName.ToUpper
                                            Select Case subsubNodeName

                                                Case "CODESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(0) = xml_subsubnode.InnerText

                                                Case "DATEDEDEBUTDESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(1) = xml_subsubnode.InnerText

                                                Case "DATEDEFINDESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(2) = xml_subsubnode.InnerText

                                            End Select
                                        Next

                                    Case "ORGANISMEAMO"
                                        For Each xml_subsubnode As Xml.XmlNode In xml_subnode.ChildNodes
                                            Dim subsubNodeName As String = xml_subsubnode.LocalName.ToUpper
                                            Select Case subsubNodeName
                                                Case "CODEREGIME"
                                                    ADR_regime = xml_subsubnode.InnerText
                                                    ADR_assure.Fields(vbcartevitale.VITALE_CODE_REGIME) = xml_subsubnode.InnerText

                                                Case "CODECAISSEGESTIONNAIRE"
                                                    ADR_caisse = xml_subsubnode.InnerText
                                                    ADR_assure.Fields(vbcartevitale.VITALE_CAISSE_GESTIONNAIRE) = xml_subsubnode.InnerText

                                                Case "CODECENTREGESTIONNAIRE"
                                                    ADR_centre = xml_subsubnode.InnerText
                                                    ADR_assure.Fields(vbcartevitale.VITALE_CENTRE_GESTIONNAIRE) = xml_subsubnode.InnerText

                                                ' Kept only in ADR_codePresentationSupportAmo; no
                                                ' insured-block slot receives it.
                                                Case "CODEPRESENTATIONSUPPORTAMO"
                                                    ADR_codePresentationSupportAmo = xml_subsubnode.InnerText
                                            End Select
                                        Next

                                End Select
                            Next

                        Case "SITUATIONPARTICULIERE"
                            ' Far-past and far-future defaults make a situation with no start or
                            ' end element open-ended on that side.
                            Dim debut As Date = CDate("01/01/1800")
                            Dim fin As Date = CDate("31/12/3999")
                            Dim codeSituationParticuliere As String = ""
                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                Select Case subNodeName

                                    Case "CODESITUATIONPARTICULIERE"
                                        codeSituationParticuliere = xml_subnode.InnerText

                                    Case "CODESUPPORTSITUATIONPARTICULIERE"

                                    Case "DATEDEDEBUTDELASITUATIONPARTICULIERE"
                                        debut = CDate(xml_subnode.InnerText)

                                    Case "DATEDEFINDELASITUATIONPARTICULIERE"
                                        fin = CDate(xml_subnode.InnerText)

                                End Select
                            Next

                            ' The block slots take the last SITUATIONPARTICULIERE element whether
                            ' current or not, while ADR_codeSituationParticuliere below takes only
                            ' a current one.
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_SERVICE_AMO) = codeSituationParticuliere
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_DEBUT_SERVICE_AMO) = debut.ToString("yyyyMMdd0000")
                            ADR_beneficiaire.Fields(vbcartevitale.VITALE_FIN_SERVICE_AMO) = fin.ToString("yyyyMMdd0000")

                            ' Current when the start is on or before ADR_refDate and the end is on
                            ' or after it, in whole days; a later current element overwrites an
                            ' earlier one. Padding stores "1" as "01".
                            If DateDiff(DateInterval.Day, ADR_refDate, debut) <= 0 Then
                                If DateDiff(DateInterval.Day, ADR_refDate, fin) >= 0 Then
                                    ADR_codeSituationParticuliere = codeSituationParticuliere.PadLeft(2, "0"c) '2 caractéres'
                                End If
                            End If

                        Case "PERIODESDROITSAMO"
                            Dim debut As Date = CDate("01/01/1800")
                            Dim fin As Date = CDate("31/12/3999")
                            ' The counter is incremented first and the array is then resized to
                            ' it: the first period lands in slot 1 and the second in slot 2, with
                            ' slot 0 left empty.
                            ADR_nbPerAmo += 1
                            ReDim Preserve ADR_perdAmo(ADR_nbPerAmo)
                            Dim per_amo As New InterfaceSSV.SSVBloc
                            ReDim per_amo.Fields(2)
                            per_amo.FieldsCount = 2
                            per_amo.Type = PER_AMO_TYPE
                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper()
                                Select Case subNodeName
                                    Case "DATEDEDEBUTDEDROITSAMO"
                                        debut = CDate(xml_subnode.InnerText)
                                    Case "DATEDEFINDEDROITSAMO"
                                        fin = CDate(xml_subnode.InnerText)
                                End Select
                            Next
                            per_amo.Fields(0) = debut.ToString("yyyyMMdd0000")
                            per_amo.Fields(1) = fin.ToString("yyyyMMdd0000")
                            ADR_perdAmo(ADR_nbPerAmo) = per_amo

                            ' One current period is enough, and nothing in the parse sets
                            ' ADR_DroitsAMO back to False.
                            If DateDiff(DateInterval.Day, ADR_refDate, debut) <= 0 Then
                                If DateDiff(DateInterval.Day, ADR_refDate, fin) >= 0 Then
                                    ADR_DroitsAMO = True
                                End If
                            End If

                        Case "PERIODESDECODECOUVERTURE"

                            Dim debut As Date = CDate("01/01/1800")
                            Dim fin As Date = CDate("31/12/3999")
                            Dim cc As String = ""
                            Dim situation As String = ""

                            ' Same 1-based growth as ADR_perdAmo; the block has five slots with
                            ' FieldsCount 4, holding start, end, ALD code and situation code.
                            ADR_nbPerCc += 1
                            ReDim Preserve ADR_percc(ADR_nbPerCc)
                            Dim per_cc As New InterfaceSSV.SSVBloc
                            ReDim per_cc.Fields(4)
                            per_cc.FieldsCount = PERCC_FIELDS_COUNT
                            per_cc.Type = PER_CC_TYPE

                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                Select Case subNodeName
                                    Case "CODEALD"
                                        cc = xml_subnode.InnerText

                                    Case "CODESITUATION"
                                        situation = xml_subnode.InnerText

                                    Case "DATEDEDEBUTDECOUVERTURE"
                                        debut = CDate(xml_subnode.InnerText)

                                    Case "DATEDEFINDECOUVERTURE"
                                        fin = CDate(xml_subnode.InnerText)

                                End Select

                            Next
                            ' An ALD code outside 0..3 aborts the whole parse with
                            ' ValeurInconnueRetournée; this index of ADR_percc stays unfilled, and
                            ' later sections are not read.
                            If codeAldValide(cc) Then

                                per_cc.Fields(0) = debut.ToString("yyyyMMdd0000")
                                per_cc.Fields(1) = fin.ToString("yyyyMMdd0000")
                                per_cc.Fields(2) = cc
                                per_cc.Fields(3) = situation
                                ADR_percc(ADR_nbPerCc) = per_cc


                                ' The last current period provides ADR_codeAld and
                                ' ADR_codeSituation, which form the TAUREMB1 key after the loop.
                                If DateDiff(DateInterval.Day, ADR_refDate, debut) <= 0 Then
                                    If DateDiff(DateInterval.Day, ADR_refDate, fin) >= 0 Then
                                        ADR_debutCouverture = per_cc.Fields(0)
                                        ADR_finCouverture = per_cc.Fields(1)
                                        ADR_codeSituation = situation
                                        ADR_codeAld = cc
                                    End If
                                End If
                            Else
                                statutAdr = statutAdrType.EnErreur
                                erreurAdr = adrErreurType.ValeurInconnueRetournée
                                texteErreurADR = "code ALD inconnu"
                                Exit Sub
                            End If

                        Case "ACCIDENTDETRAVAILDECLARE"

                            ' The first AT element of either kind allocates the ten-slot,
                            ' nine-field block that declared and default elements share.
                            If ADR_accidentTravail.FieldsCount = 0 Then
                                ADR_accidentTravail.Fields = New String(9) {}
                                ADR_accidentTravail.FieldsCount = AT_FIELDS_COUNT
                            End If

                            ' Only the first two declared accidents are stored; a third or later
                            ' one skips to the counter increment below without writing anything.
                            If ADR_nbAt >= 2 Then
                            Else

                                Dim regime As String = ""
                                Dim caisse As String = ""
                                ' centre defaults to "0000", so a declared accident without a
                                ' centre code still yields a full organism string and matches the
                                ' regime 08 test below.
                                Dim centre As String = "0000"

                                ' For ADR_nbAt = 0 the base slot is (0 + 1) × 3 = 3, so this
                                ' writes the default management code "01" into slot 4; the
                                ' identifier goes to slot 5 and the organism to slot 3. For
                                ' ADR_nbAt = 1 the slots are 6, 7 and 8. A
                                ' CODEGESTIONASSURANCEATDECLARE child overwrites the default.
                                ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3) + 1) = "01"

                                For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                    Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                    Select Case subNodeName

                                        Case "IDENTIFIANTAT"
                                            ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3) + 2) = xml_subnode.InnerText

                                        Case "CODEGESTIONASSURANCEATDECLARE"
                                            ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3) + 1) = xml_subnode.InnerText

                                        Case "ORGANISMEAMO"

                                            For Each xml_subsubnode As Xml.XmlNode In xml_subnode.ChildNodes
                                                Dim subsubNodeName As String = xml_subsubnode.LocalName.ToUpper
                                                Select Case subsubNodeName
                                                    Case "CODEREGIME"
                                                        regime = xml_subsubnode.InnerText

                                                    Case "CODECAISSEGESTIONNAIRE"
                                                        caisse = xml_subsubnode.InnerText

                                                    Case "CODECENTREGESTIONNAIRE"
                                                        centre = xml_subsubnode.InnerText

                                                    Case "CODEPRESENTATIONSUPPORTAMO"
                                                        ' ADR_nbAt + 1 is 1 or 2 here, leaving index 0 for
                                                        ' the default AT organism.
                                                        ADR_codePresentationSupportAmoAT(ADR_nbAt + 1) = xml_subsubnode.InnerText

                                                End Select

                                            Next

                                            ' Written after the ORGANISMEAMO children are read, so
                                            ' the organism slot exists only when that child is
                                            ' present.
                                            ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3)) = regime & caisse & centre

                                    End Select
                                Next

                                ' A regime 08 accident whose centre is missing or "0000" has all
                                ' three of its slots cleared, yet it still counts in ADR_nbAt.
                                If regime = "08" And centre = "0000" Then
                                    ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3) + 1) = ""
                                    ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3) + 2) = ""
                                    ADR_accidentTravail.Fields(((ADR_nbAt + 1) * 3)) = ""
                                End If

                            End If

                            ADR_nbAt = ADR_nbAt + 1


                        Case "ACCIDENTDETRAVAILPARDEFAUT"

                            If ADR_accidentTravail.FieldsCount = 0 Then
                                ADR_accidentTravail.Fields = New String(9) {}
                                ADR_accidentTravail.FieldsCount = AT_FIELDS_COUNT
                            End If

                            Dim regime As String = ""
                            Dim caisse As String = ""
                            ' Unlike the declared case, a missing centre adds nothing to the
                            ' default organism string.
                            Dim centre As String = ""

                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes

                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper

                                Select Case subNodeName
                                    Case "CODEREGIME"
                                        regime = xml_subnode.InnerText
                                    Case "CODECAISSEGESTIONNAIRE"
                                        caisse = xml_subnode.InnerText
                                    Case "CODECENTREGESTIONNAIRE"
                                        centre = xml_subnode.InnerText
                                    Case "CODEPRESENTATIONSUPPORTAMO"
                                        ADR_codePresentationSupportAmoAT(0) = xml_subnode.InnerText
                                End Select
                            Next

                            ' A later default element replaces both the field and slot 0.
                            ADR_organismeAT = regime & caisse & centre
                            ADR_accidentTravail.Fields(0) = ADR_organismeAT

                        Case "ORGANISMECOMPLEMENTAIRE"

                            Dim facultatif As String = ""
                            Dim garantie As String = ""
                            Dim ident_amc As String = ""
                            Dim debut_droit As Date = CDate("01/01/1800")
                            Dim fin_droit As Date = CDate("31/12/3999")
                            Dim type_traitement As String = ""
                            Dim type_service As String = ""
                            Dim indic_tiers_payant As String = ""
                            Dim service_payant As String = ""
                            Dim piece_justif As String = ""
                            ' The management mode defaults to GU, the only mode accepted below, so
                            ' an element without CODEMODEDEGESTIONCOMPLEMENTAIRE is handled as GU.
                            Dim mode_gest As String = "GU"

                            ADR_nbPerMutuelle = ADR_nbPerMutuelle + 1
                            ' k is the 1-based index shared by ADR_mutuelles and ADR_permuts; both
                            ' arrays are resized before the contract is read.
                            Dim k As Integer = ADR_nbPerMutuelle
                            ReDim Preserve ADR_mutuelles(k)
                            ReDim Preserve ADR_permuts(k)
                            Dim per_mut As New InterfaceSSV.SSVBloc
                            Dim mut As New InterfaceSSV.SSVBloc
                            ' Period block: three slots with FieldsCount 2. Contract block: seven
                            ' slots with FieldsCount 6.
                            ReDim per_mut.Fields(2)
                            per_mut.FieldsCount = 2
                            per_mut.Type = PERIODE_MUTUELLE_TYPE

                            ReDim mut.Fields(6)
                            mut.FieldsCount = 6
                            mut.Type = MUTUELLE_TYPE

                            For Each xml_subnode As Xml.XmlNode In xml_node.ChildNodes
                                Dim subNodeName As String = xml_subnode.LocalName.ToUpper
                                Select Case subNodeName
                                    Case "CODEMODEDEGESTIONCOMPLEMENTAIRE"
                                        mode_gest = xml_subnode.InnerText
                                    Case "CODESUPPORTCOMPLEMENTAIRE"
                                        piece_justif = xml_subnode.InnerText

                                    Case "CONTRATCOMPLEMENTAIREENGU"
                                        For Each xml_subsubnode As Xml.XmlNode In xml_subnode.ChildNodes

                                            Dim subsubNodeName As String = xml_subsubnode.LocalName.ToUpper
                                            Select Case subsubNodeName
                                                Case "IDENTIFIANTDEORGANISMECOMPLEMENTAIREGU"
                                                    ident_amc = xml_subsubnode.InnerText
                                                    mut.Fields(vbcartevitale.VITALE_MUT_IDENT) = xml_subsubnode.InnerText

                                                Case "CODEGARANTIESEFFECTIVES"
                                                    ' The element's content is not read: any
                                                    ' CODEGARANTIESEFFECTIVES sets all eight guarantee
                                                    ' flags to "O".
                                                    garantie = "OOOOOOOO"
                                                    mut.Fields(vbcartevitale.VITALE_MUT_GARANTIES) = "OOOOOOOO"

                                                Case "CODEINDICATEURDETRAITEMENTENGU"
                                                    ' Padding to two characters turns "1" into "01".
                                                    indic_tiers_payant = xml_subsubnode.InnerText.PadLeft(2, "0"c) '2 caractéres'
                                                    mut.Fields(vbcartevitale.VITALE_MUT_INDICTRT) = xml_subsubnode.InnerText.PadLeft(2, "0"c) '2 caractéres'

                                                Case "TYPEDESERVICEASSOCIECONTRATENGU"
                                                    type_service = xml_subsubnode.InnerText
                                                    mut.Fields(vbcartevitale.VITALE_MUT_TYPSERVSTS) = xml_subsubnode.InnerText

                                                Case "IDENTIFIANTDEORGANISMECOMPLEMENTAIRE"
                                                    service_payant = xml_subsubnode.InnerText
                                                    mut.Fields(vbcartevitale.VITALE_MUT_SERVICESSTS) = xml_subsubnode.InnerText

                                                Case "CODEAIGUILLAGESTSENGU"
                                                    type_traitement = xml_subsubnode.InnerText
                                                    mut.Fields(vbcartevitale.VITALE_MUT_AIGUILLAGESTS) = xml_subsubnode.InnerText

                                                Case "PERIODESDEDROITSENGU"
                                                    ' The period slots are filled only when the date
                                                    ' elements are present; otherwise debut_droit and
                                                    ' fin_droit keep their open-ended defaults, so a
                                                    ' contract without dates counts as current below.
                                                    For Each xml_subsubsubnode As Xml.XmlNode In xml_subsubnode.ChildNodes
                                                        Dim subsubsubNodeName As String = xml_subsubsubnode.LocalName.ToUpper
                                                        Select Case subsubsubNodeName
                                                            Case "DATEDEDEBUTDESDROITSGU"
                                                                debut_droit = CDate(xml_subsubsubnode.InnerText)
                                                                per_mut.Fields(vbcartevitale.VITALE_MUT_DEBUTDROITS) = debut_droit.ToString("yyyyMMdd0000")
                                                            Case "DATEDEFINDESDROITSGU"
                                                                fin_droit = CDate(xml_subsubsubnode.InnerText)
                                                                per_mut.Fields(vbcartevitale.VITALE_MUT_FINDROITS) = fin_droit.ToString("yyyyMMdd0000")
                                                        End Select
                                                    Next

                                                Case "GARANTIESCOMPLEMENTAIRESENGU"
                                                    For Each xml_subsubsubnode As Xml.XmlNode In xml_subsubnode.ChildNodes
                                                        Dim subsubsubNodeName As String = xml_subsubsubnode.LocalName.ToUpper
                                                        Select Case subsubsubNodeName

                                                            Case "CODEGARANTIESCOMPLEMENTAIRESENGU"
                                                                ' Each code creates a new single-field RUF block
                                                                ' that replaces the previous one; only the counter
                                                                ' records how many were seen.
                                                                ADR_nbrufcomp = ADR_nbrufcomp + 1
                                                                ADR_rufcomp = New InterfaceSSV.SSVBloc
                                                                ADR_rufcomp.FieldsCount = 1
                                                                ADR_rufcomp.Type = RUF_TYPE
                                                                ADR_rufcomp.Fields = New String(1) {}
                                                                ADR_rufcomp.Fields(0) = xml_subsubsubnode.InnerText

                                                        End Select
                                                    Next
                                            End Select
                                        Next
                                End Select
                            Next

                            ' Only GU contracts are stored; any other mode ends the parse with an
                            ' error and leaves slot k of both arrays unfilled.
                            If mode_gest = "GU" Then

                                ADR_mutuelles(k) = mut
                                ADR_permuts(k) = per_mut

                                ' The last GU contract current at ADR_refDate sets the AMC summary
                                ' fields.
                                If DateDiff(DateInterval.Day, ADR_refDate, debut_droit) <= 0 Then
                                    If DateDiff(DateInterval.Day, ADR_refDate, fin_droit) >= 0 Then
                                        ADR_AMC_OrganismeComplementaire = ident_amc
                                        ADR_AMC_ServiceSTS = service_payant
                                        ADR_AMC_Debut = debut_droit.ToShortDateString
                                        ADR_AMC_Fin = fin_droit.ToShortDateString
                                        ADR_AMC_Garanties = garantie
                                        ADR_AMC_Type = type_service
                                        ADR_AMC_IndicateurDeTraitement = indic_tiers_payant
                                        ADR_AMC_AiguillageSTS = type_traitement
                                        ADR_AMC_PieceJustif = piece_justif
                                        ADR_AMC_Mode = mode_gest
                                    End If
                                End If

                            Else
                                statutAdr = statutAdrType.EnErreur
                                erreurAdr = adrErreurType.ValeurInconnueRetournée
                                texteErreurADR = "Mode de gestion complementaire non géré"
                                Exit Sub
                            End If


                    End Select
                Next
            End If
        Next

        ' Reached only when no section stopped the parse early.
        If Not situationParticuliereValide(ADR_codeSituationParticuliere) Then
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ValeurInconnueRetournée
            texteErreurADR = "situation particulière invalide"
        Else
            ' The key is the ALD code followed by the situation code: ALD "2" with situation "AB"
            ' gives "2AB".
            Dim codeCouverture = ADR_codeAld & ADR_codeSituation

            ' Single quotes in the key are doubled before the key is placed in the SQL literal.
            Dim sql As String = "select * from TAUREMB1 where Codecouverture='" & Replace(codeCouverture, "'", "''") & "'"
            Dim rs As DAO.Recordset
            rs = bdd.OpenRecordset(sql)
            ' EOF and BOF together mean the recordset is empty: the coverage code is unknown and
            ' the parse fails.
            If rs.EOF And rs.BOF Then
                statutAdr = statutAdrType.EnErreur
                erreurAdr = adrErreurType.ValeurInconnueRetournée
                texteErreurADR = "code ald ou situation inconnu"
            Else
                ' Codes 12, 13 and 14 force the AMC supporting-document code to "2", replacing any
                ' value taken from the contract.
                If ADR_codeSituationParticuliere = "12" Or ADR_codeSituationParticuliere = "13" Or ADR_codeSituationParticuliere = "14" Then
                    ADR_AMC_PieceJustif = "2"
                End If
                statutAdr = statutAdrType.Succès
            End If
            rs.Close()
            rs = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns whether rights acquisition may run. In demonstration mode the practitioner
    ''' identifier, number followed by key, must start with "99" or "00", and an empty identifier
    ''' fails this test. Otherwise Flic32c_VerifLicence decides: 0 ends the application through End,
    ''' a negative value shows a message and returns False, and a positive value returns True.
    ''' </summary>
    Public Function VerifierLicenceAdr() As Boolean
        Dim b As Integer
        Dim numIdPS As String = ""
        ' Snapshot of the practitioner row selected by identtableprat; no row gives an empty
        ' identifier.
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select noidentfac, cleidentfac" & _
                                                    " from praticien" & _
                                                    " where idps = " & identtableprat & _
                                                    " and noidentfac <> null and cleidentfac <> null", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF Then
            numIdPS = ""
        Else
            numIdPS = rs("noidentfac").Value & rs("cleidentfac").Value
        End If
        rs.Close()
        rs = Nothing

        If G_modedemonstration Then
            If Not Left(numIdPS, 2) = "99" And Not Left(numIdPS, 2) = "00" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à la déclaration médecin traitant.", MsgBoxStyle.Exclamation, "TransCAM - Version de démonstration")
                Return False
            End If
        Else
            '//lit date mofication cle et compare
            b = Flic32c_VerifLicence(2, 6, 1, 0)
            If b = 0 Then
                End
            End If
            If b < 0 Then
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à l'acquisition des droits.", MsgBoxStyle.Exclamation, "TransCAM - Version de démonstration")
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Accepts the stored PS assertion only if TLSI\assertionPS.xml loads, its root has a parseable
    ''' IssueInstant, that instant plus DELAI_VALIDITE_ASSERTION_PS seconds is not yet past, and the
    ''' first child node of the first Subject element has a Value equal to cps_id. Each failed test
    ''' returns False instead of throwing.
    ''' </summary>
    Public Function isAssertionPsValide(ByVal cps_id As String) As Boolean

        Dim doc As New Xml.XmlDocument
        Try
            doc.Load(My.Application.Info.DirectoryPath & "\TLSI\assertionPS.xml")
        Catch e As Exception
            Return False
        End Try

        If doc.DocumentElement Is Nothing Then
            Return False
        End If

        If Not doc.DocumentElement.HasAttribute("IssueInstant") Then
            Return False
        End If

        Dim date_text As String = doc.DocumentElement.GetAttribute("IssueInstant")
        If Not IsDate(date_text) Then
            Return False
        End If

        ' Both sides of the expiry test are in UTC, so the window does not depend on the machine's
        ' time zone.
        Dim dateAssertion As Date = Convert.ToDateTime(date_text).ToUniversalTime()
        Dim dateAssertionOut As Date = dateAssertion.AddSeconds(DELAI_VALIDITE_ASSERTION_PS)
        If dateAssertionOut.CompareTo(Date.UtcNow) < 0 Then
            Return False
        End If

        Dim subjectNodes As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("Subject")
        If subjectNodes.Count = 0 Then
            Return False
        End If

        Dim subNode As Xml.XmlNode = subjectNodes.Item(0)
        Dim idNodes As Xml.XmlNodeList = subNode.ChildNodes
        If idNodes.Count = 0 Then
            Return False
        End If

        ' XmlNode.Value is the text of a text node and Nothing for an element, so the match
        ' succeeds only when the Subject's first child is a text node holding the identifier.
        If cps_id <> idNodes.Item(0).Value Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs on the form's thread through Invoke: it stops the timeout timer so that a finished
    ''' request is not aborted, parses the response, then runs the caller's callback.
    ''' </summary>
    Public Sub adr_thread_exited_on_form_thread()
        adrTimeOutTimer.Stop()
        handle_Adr_Response()
        If methode IsNot Nothing Then
            methode()
        End If
    End Sub

    ''' <summary>
    ''' Handler for AdrService.adr_exit on the asynchronous path. It does nothing when no worker is
    ''' recorded or an abort is in progress. Otherwise, when a form was supplied, Invoke runs
    ''' adr_thread_exited_on_form_thread on that form's thread and waits for it, and an Invoke
    ''' failure becomes a communication error. The worker reference is cleared whenever the method
    ''' reaches its end.
    ''' </summary>
    Private Sub adr_thread_exited()

        If adr_thread Is Nothing Then
            Exit Sub
        End If

        If killingProcess Then
            Exit Sub
        End If

        If synchronizingObject IsNot Nothing Then
            Try
                adr_thread_exited_on_form_thread_callback = AddressOf adr_thread_exited_on_form_thread
                synchronizingObject.Invoke(adr_thread_exited_on_form_thread_callback)
            Catch e As Exception
                statutAdr = statutAdrType.EnErreur
                erreurAdr = adrErreurType.ErreurDeCommunication
                texteErreurADR = "Erreur lors de la synchronisation du thread : " & e.Message
            End Try
        End If

        adr_thread = Nothing

    End Sub

    Public WithEvents adrProcess As System.Diagnostics.Process = Nothing
    Dim killingProcess As Boolean = False
    Dim methode As CallbackMethode = Nothing

    ''' <summary>
    ''' Handles the Exited event of adrProcess. It waits up to one second for the exit to complete,
    ''' then ignores the event when adrProcess is cleared, belongs to another process handle, or an
    ''' abort is in progress. A nonzero exit code becomes a communication error carrying that code;
    ''' exit code 0 runs the parser and the callback and then clears adrProcess.
    ''' </summary>
    Private Sub adr_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles adrProcess.Exited

        Dim p As System.Diagnostics.Process = DirectCast(sender, System.Diagnostics.Process)

        p.WaitForExit(1000)

        If adrProcess Is Nothing Then
            Exit Sub
        End If

        If p.Handle <> adrProcess.Handle Then
            Exit Sub
        End If

        If killingProcess Then
            Exit Sub
        End If

        ' Logs exit time and exit code to the console; the elapsed time is printed as 0.
        Console.WriteLine("Exit time:    {0}" & vbCrLf & _
        "Exit code:    {1}" & vbCrLf & "Elapsed time: {2}", _
        adrProcess.ExitTime, adrProcess.ExitCode, 0)

        If adrProcess.ExitCode <> 0 Then
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "le processus ADR a retourné le code erreur : " & adrProcess.ExitCode
            Exit Sub
        Else
            handle_Adr_Response()
            If methode IsNot Nothing Then
                methode()
            End If
        End If

        adrProcess = Nothing

    End Sub

    Public Sub lireCartePS(ByVal g_cps As String, ByVal g_resVitale As String, ByVal code_porteur As String)

        ' Only a holder code of exactly four numeric characters proceeds; any other code returns
        ' silently, and exceptions from lireCartePS_Internal are swallowed, so the caller gets no
        ' sign of a failure.
        If code_porteur.Length <> 4 Or Not IsNumeric(code_porteur) Then
            Exit Sub
        End If

        Try
            lireCartePS_Internal(g_cps, g_resVitale, code_porteur)
        Catch e As Exception

        End Try

    End Sub


    '**********************************************************************
    '*
    '* Synopsis        - appel de l'ADR service
    '* Note parameters : aucun
    '**********************************************************************

    Class appelAdrStructure
        ''' <summary>
        ''' Parameters for AppelerAdr; the NIR, birth date, rank and organism values are written as
        ''' given into the request file.
        ''' </summary>
        Public nirAssure As String = ""
        Public cle_nir_assure As String = ""
        Public dateNaissance As String = ""
        ''' <summary>
        ''' Defaults to today and becomes both ADR_refDate and the date_Reference of the request.
        ''' </summary>
        Public dateReference As Date = Date.Today
        Public regime As String = ""
        Public code_caisse As String = ""
        Public code_centre As String = ""
        Public rang As String = ""
        ''' <summary>
        ''' True makes AppelerAdr initialise the Vitale card before the request and stop when that
        ''' fails.
        ''' </summary>
        Public useVitale As Boolean = False
        Public numserie_vitale As String = ""
        Public nir_beneficiaire As String = ""
        Public cle_nir_beneficiaire As String = ""
        Public date_certification As String = ""
        ''' <summary>
        ''' Form whose thread receives completion on the asynchronous path; with Nothing,
        ''' adr_thread_exited does not parse the response.
        ''' </summary>
        Public synchronizingObject As Windows.Forms.Form = Nothing
        ''' <summary>
        ''' Stored in methode and run once the response has been parsed, whatever statutAdr became.
        ''' </summary>
        Public callbackSpecifique As CallbackMethode = Nothing
        ''' <summary>
        ''' True blocks the caller for up to 15 seconds while the worker runs; False returns at once
        ''' and relies on the exit event.
        ''' </summary>
        Public synchrone As Boolean = False
        ''' <summary>
        ''' AppelerAdr sets this to False before writing the request, so the request file carries
        ''' False.
        ''' </summary>
        Public forcerAppelDuService As Boolean = False
    End Class


    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread; it is started, with a 4000 ms
    ''' interval, only on the asynchronous path and only when the PS assertion is valid.
    ''' </summary>
    Private WithEvents adrTimeOutTimer As New System.Windows.Forms.Timer
    ' Boolean pour désigner la validité de l'assertion au moment de l'exécution 

    Private assertionPsValide As Boolean = False
    Private assertionVitaleValide As Boolean = False

    ''' <summary>
    ''' Aborts the running worker, if any. killingProcess stays raised during the abort and a 200 ms
    ''' pause, so adr_thread_exited and adr_Exited, which check it, ignore the exit that the abort
    ''' causes; it is lowered afterwards. adr_thread itself is not cleared here.
    ''' </summary>
    Public Sub killAdrProcess()
        If adr_thread Is Nothing Then
            Exit Sub
        End If
        killingProcess = True
        adr_thread.Abort()
        'On observe comme une attente de fin d'absorption du kill ?
        System.Threading.Thread.Sleep(200)
        killingProcess = False

    End Sub

    ' Evénement lorsque la durée du timer du démarrage de l'ADR est arrêtée 
    Public Sub adrTimerEventProcessor(ByVal myObject As [Object], _
       ByVal myEventArgs As EventArgs) Handles adrTimeOutTimer.Tick
        ' Stopping first prevents another tick while the worker is aborted; the timeout text then
        ' replaces whatever status the aborted request left.
        adrTimeOutTimer.Stop()
        killAdrProcess()
        statutAdr = statutAdrType.EnErreur
        erreurAdr = adrErreurType.ErreurDeCommunication
        texteErreurADR = "le processus ADR n'a pas retourné d'information dans le temps imparti"
    End Sub

    ''' <summary>
    ''' Converts date text to the 12-character yyyyMMdd0000 form. Text that IsDate accepts is
    ''' reformatted directly. Other ten-character text is read by position as DD?MM?YYYY, so
    ''' characters 7–10, 4–5 and 1–2 become YYYYMMDD, and donnpatient.isdatelunaire decides whether
    ''' that string is kept. With avecConfirmation the user is warned and may cancel; every
    ''' rejection or cancel returns an empty string.
    ''' </summary>
    Public Function getXMLDateFromText(ByVal dateText As String, ByVal avecConfirmation As Boolean) As String

        If IsDate(dateText) Then
            Dim dateValeur As Date = CDate(dateText)
            Return dateValeur.ToString("yyyyMMdd0000")
        ElseIf Len(dateText) = 10 Then
            Dim xmlDate As String = ""
            xmlDate &= Mid(dateText, 7, 4)
            xmlDate &= Mid(dateText, 4, 2)
            xmlDate &= Mid(dateText, 1, 2)
            If Not donnpatient.isdatelunaire(xmlDate) Then
                If avecConfirmation Then
                    MsgBox("Attention : format de date de naissance non valide!", MsgBoxStyle.OkOnly)
                End If
                Return ""
            Else
                If avecConfirmation Then
                    If Not MsgBox("Attention : date de naissance -> format de date lunaire!", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        Return ""
                    End If
                End If
                Return xmlDate & "0000"
            End If
        Else
            If avecConfirmation Then
                MsgBox("Attention : format de date de naissance non valide!", MsgBoxStyle.OkOnly)
            End If
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Starts a rights request. It records the callback, aborts any running worker, initialises the
    ''' Vitale card when asked, sets statutAdr to EnCoursDExecution and writes TLSI\fisiADR.xml.
    ''' When the DLL named by dllAssertion exists and activer_Adr is 1, it deletes any old response
    ''' and starts ADR_Service on a worker thread; otherwise nothing is launched and statutAdr stays
    ''' EnCoursDExecution. In synchronous mode parsing and the callback happen before it returns;
    ''' otherwise they follow the worker's exit event.
    ''' </summary>
    Public Sub AppelerAdr(ByRef parametresAdr As appelAdrStructure)

        Dim retour As Integer

        ' Stored before any early exit, so the next completion uses this callback.
        methode = parametresAdr.callbackSpecifique

        vbcartevitale.vitpresente = parametresAdr.useVitale

        ' Any previous worker is aborted before the request file it may be using is rewritten.
        killAdrProcess()

        If parametresAdr.useVitale Then
            Try
                ' A failed card initialisation stops the call. An exception raised by it also
                ' stops the call.
                If Not initialiser_carte_vitale(Mmain.G_resVitale, CVcompteur) Then
                    Exit Sub
                End If
            Catch e As Exception
                Exit Sub
            End Try
        End If

        ' Set only after card initialisation succeeds; an early exit above leaves the previous
        ' status in place.
        statutAdr = statutAdrType.EnCoursDExecution

        Dim instance As String = Space(255)
        ' GetPrivateProfileString returns the number of characters copied into the 255-character
        ' buffer. A return of 0 means no stored instance, so a new GUID is generated and saved;
        ' otherwise the buffer is cut to that length. The instance identifier therefore persists
        ' from one run to the next.
        retour = GetPrivateProfileString("general", "instanceTranscam", "", instance, 255, tcecini)
        If retour = 0 Then
            Dim nouv_instance As Guid = Guid.NewGuid()
            instance = nouv_instance.ToString()
            WritePrivateProfileString("general", "instanceTranscam", instance, tcecini)
        Else
            instance = Left$(instance, retour)
        End If

        ' Major and minor take two digits each: a major of 4 and a minor of 7 give "04.07".
        Dim versionTC As String = My.Application.Info.Version.Major.ToString("00") & "." & _
                                  My.Application.Info.Version.Minor.ToString("00")

        Dim dateRef As String

        ' ADR_refDate must be set before any parse, since every current-period test compares
        ' against it.
        ADR_refDate = parametresAdr.dateReference
        dateRef = parametresAdr.dateReference.ToString("yyyyMMdd0000")
        parametresAdr.forcerAppelDuService = False


        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") Then
            System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        End If

        '//creation du fichier d'appel de l'adr
        Try

            ' The request uses file number 98; values are concatenated into the XML as they are,
            ' and Booleans appear as True or False.
            FileOpen(98, My.Application.Info.DirectoryPath & "\TLSI\fisiADR.xml", OpenMode.Output)
            PrintLine(98, "<?xml version=""1.0"" encoding=""UTF-8"" ?>")
            PrintLine(98, "<requests>")
            PrintLine(98, "    <request>")
            PrintLine(98, "        <donnes_Session>")
            PrintLine(98, "            <useVitale>" & vitpresente & "</useVitale>")
            PrintLine(98, "            <compteur>" & VB6.Format(CVcompteur, "####0") & "</compteur>")
            PrintLine(98, "            <resCPS>" & G_resCPS & "</resCPS>")
            PrintLine(98, "            <resvitale>" & G_resVitale & "</resvitale>")
            PrintLine(98, "            <versionTC>" & versionTC & "</versionTC>")
            PrintLine(98, "            <pointini>" & tcecini & "</pointini>")
            PrintLine(98, "            <directCall>" & True & "</directCall>")
            PrintLine(98, "            <numeroDInstanceLps>" & instance & "</numeroDInstanceLps>")
            PrintLine(98, "            <forcerAppelDuService>" & parametresAdr.forcerAppelDuService & "</forcerAppelDuService>")
            PrintLine(98, "        </donnes_Session>")
            PrintLine(98, "        <donnes_Vitale>")
            PrintLine(98, "            <nature></nature>")
            PrintLine(98, "            <numserie>" & parametresAdr.numserie_vitale & "</numserie>")
            PrintLine(98, "            <NIR_Assure>" & parametresAdr.nirAssure & "</NIR_Assure>")
            PrintLine(98, "            <cle_NIR_Assure>" & parametresAdr.cle_nir_assure & "</cle_NIR_Assure>")
            PrintLine(98, "            <code_Regime>" & parametresAdr.regime & "</code_Regime>")
            PrintLine(98, "            <code_Caisse>" & parametresAdr.code_caisse & "</code_Caisse>")
            PrintLine(98, "            <code_Centre>" & parametresAdr.code_centre & "</code_Centre>")
            PrintLine(98, "            <nom_Usuel></nom_Usuel>")
            PrintLine(98, "            <nom_Famille></nom_Famille>")
            PrintLine(98, "            <prenom></prenom>")
            PrintLine(98, "            <nom_assure></nom_assure>")
            PrintLine(98, "            <prenom_assure></prenom_assure>")
            PrintLine(98, "            <NIR_Beneficiaire>" & parametresAdr.nir_beneficiaire & "</NIR_Beneficiaire>")
            PrintLine(98, "            <cle_NIR_Beneficiaire>" & parametresAdr.cle_nir_beneficiaire & "</cle_NIR_Beneficiaire>")
            PrintLine(98, "            <date_Certification_NIR>" & parametresAdr.date_certification & "</date_Certification_NIR>")
            PrintLine(98, "            <date_Naissance>" & parametresAdr.dateNaissance & "</date_Naissance>")
            PrintLine(98, "            <rang>" & parametresAdr.rang & "</rang>")
            PrintLine(98, "            <date_Reference>" & dateRef & "</date_Reference>")
            PrintLine(98, "        </donnes_Vitale>")
            PrintLine(98, "        <donnes_CPS>")
            PrintLine(98, "            <type_Carte>" & bloc1cps.Fields(0) & "</type_Carte>")
            PrintLine(98, "            <type_Id_National>" & bloc1cps.Fields(1) & "</type_Id_National>")
            PrintLine(98, "            <id_National>" & bloc1cps.Fields(2) & "</id_National>")
            PrintLine(98, "            <cle_Id_National>" & bloc1cps.Fields(3) & "</cle_Id_National>")
            PrintLine(98, "            <nom_Patronymique>" & bloc1cps.Fields(5) & "</nom_Patronymique>")
            PrintLine(98, "            <prenom_Usuel>" & bloc1cps.Fields(6) & "</prenom_Usuel>")
            PrintLine(98, "            <identifiant_Type>" & situcps(situec).Fields(8) & "</identifiant_Type>")
            PrintLine(98, "            <cle_Identifiant_Type>" & situcps(situec).Fields(9) & "</cle_Identifiant_Type>")
            PrintLine(98, "            <code_specialite>" & situcps(situec).Fields(13) & "</code_specialite>")
            PrintLine(98, "        </donnes_CPS>")
            PrintLine(98, "    </request>")
            PrintLine(98, "</requests>")
            FileClose(98)
        Catch e As System.IO.IOException
            Exit Sub
        End Try

        ' Defaults to 1 when the activer_Adr key is missing.
        Dim adrOn As Integer = GetPrivateProfileint("general", "activer_Adr", 1, tcecini)

        Dim codePosi As String = My.Application.Info.DirectoryPath
        Dim dllAssertion As String = codePosi & "\" & "LordeRia.dll"

        If Dir(dllAssertion) <> "" And adrOn = 1 Then

            ' The old response is removed so that the parser cannot read data left by an earlier
            ' request.
            If Dir(codePosi & "\TLSI\" & "ADRResponse.xml") <> "" Then
                System.IO.File.Delete(codePosi & "\TLSI\" & "ADRResponse.xml")
            End If

            adr_thread = New Threading.Thread(AddressOf ADR_Service)
            ' A background thread does not keep the process alive when the application exits.
            adr_thread.IsBackground = True

            If parametresAdr.synchrone Then

                ' Cleared so that an exit event from this worker does not also marshal a second
                ' parse onto a form.
                synchronizingObject = Nothing
                adr_thread.Start()

                Try
                    ' Waits up to 15 seconds; on timeout the worker is aborted and given 100 ms
                    ' more. The parse below runs either way, and a missing response file then
                    ' gives the unreadable-response error.
                    If Not adr_thread.Join(15000) Then
                        killAdrProcess()
                        adr_thread.Join(100)
                    End If
                Catch e As Exception

                End Try

                handle_Adr_Response()
                If methode IsNot Nothing Then
                    methode()
                End If

                ' Cleared so that a later killAdrProcess finds no worker to abort.
                adr_thread = Nothing

            Else

                ' Conserver pour optimisation : 
                ' assertionValide pour stocker l'état de validité de l'assertion
                ' initialisée avec "Is assertion Valide", 
                ' utilisée dans la boucle de traitement pour  "isAssertionValide"

                assertionPsValide = isAssertionPsValide(bloc1cps.Fields(1) & bloc1cps.Fields(2))

                ' Removing before adding keeps exactly one subscription, however many requests
                ' have been started.
                RemoveHandler AdrService.adr_exit, AddressOf adr_thread_exited
                AddHandler AdrService.adr_exit, AddressOf adr_thread_exited
                ' Set before Start, so the exit handler sees the caller's form.
                synchronizingObject = parametresAdr.synchronizingObject
                adr_thread.Start()

                ' The 4-second timeout is armed only when the PS assertion is still valid;
                ' otherwise this module sets no time limit on the worker.
                If assertionPsValide Then
                    adrTimeOutTimer.Interval = 4000
                    adrTimeOutTimer.Start()
                End If

            End If

        End If

    End Sub

End Module
