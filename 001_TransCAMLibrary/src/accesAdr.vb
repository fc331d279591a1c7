' Queries a patient-rights service and turns its XML answer into the card-shaped blocks and
' summary records that the rest of the library reads. appel_adr builds the call parameters from
' the card data of one beneficiary and passes them to AppelerAdr. AppelerAdr fills AdrService,
' deletes any earlier response file and runs AdrService.ADR_Service on a background thread. It
' either waits for that thread or lets the adr_exit event, a form Invoke or a timeout timer finish
' the call. handle_Adr_Response then reads TLSI\ADRResponse.xml, overlays the returned values on
' copies of the card blocks, keeps the periods that contain ADR_refDate and sets statutAdr,
' erreurAdr and texteErreurADR. The stored callback runs after that parse, so the module's public
' fields hold the new answer by the time it is called.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports System.Xml
Imports TransCAM_Library.structures_publiques_cartevitale
Imports TransCAM_Library.structures_publiques_fse
Imports TransCAM_Library.structures_publiques_librairie

''' <summary>
''' All results live at module level, so every caller shares one set of them, and each new parse
''' resets and overwrites most of what the previous call left.
''' </summary>
Public Module accesAdr
    ''' <summary>
    ''' Beneficiary and insured blocks rebuilt by handle_Adr_Response: they are filled first from
    ''' the card's own blocks, then overwritten field by field with the values the service returns.
    ''' </summary>
    Public ADR_beneficiaire As SSVBloc = New SSVBloc
    Public ADR_assure As SSVBloc = New SSVBloc
    ''' <summary>
    ''' Start and end of the coverage period that contains ADR_refDate, as yyyyMMdd0000 text;
    ''' handle_Adr_Response sets them only when a coverage period matches and does not clear them
    ''' when a parse starts.
    ''' </summary>
    Public ADR_debutCouverture As String = ""
    Public ADR_finCouverture As String = ""
    ''' <summary>
    ''' Number of coverage periods read; ADR_percc is resized to this count and filled from index 1,
    ''' so slot 0 stays empty.
    ''' </summary>
    Public ADR_nbPerCc As Integer = 0
    Public ADR_percc() As SSVBloc
    ''' <summary>
    ''' Family AMO service block: Fields(0) holds the code, Fields(1) the start and Fields(2) the
    ''' end; a FieldsCount of 0 means the answer had no such element.
    ''' </summary>
    Public ADR_amoFamille As SSVBloc
    ''' <summary>
    ''' Number of AMO rights periods; ADR_perdAmo follows the same from-index-1 layout as ADR_percc.
    ''' </summary>
    Public ADR_nbPerAmo As Integer = 0
    Public ADR_perdAmo() As SSVBloc
    ''' <summary>
    ''' Counts every complementary guarantee code seen, while ADR_rufcomp keeps only the last one.
    ''' </summary>
    Public ADR_nbrufcomp As Integer = 0
    Public ADR_rufcomp As SSVBloc
    ''' <summary>
    ''' Default work-accident organism, built by joining the regime, caisse and centre codes.
    ''' </summary>
    Public ADR_organismeAT As String = ""
    ''' <summary>
    ''' Work-accident block: Fields(0) holds the default organism, then each declared accident takes
    ''' three slots from index 3 (organism, management code, identifier), so the first one uses 3 to
    ''' 5 and the second 6 to 8.
    ''' </summary>
    Public ADR_accidentTravail As SSVBloc = New SSVBloc
    ''' <summary>
    ''' Presentation-support codes for work accidents: index 0 for the default organism, indexes 1
    ''' and 2 for the first two declared accidents.
    ''' </summary>
    Public ADR_codePresentationSupportAmoAT(3) As String
    ''' <summary>
    ''' Counts every declared-accident element, including those beyond the two that get slots in
    ''' ADR_accidentTravail.
    ''' </summary>
    Public ADR_nbAt As Integer = 0
    Public ADR_VITALE_assure As SSVBloc
    Public ADR_VITALE_beneficiaire As SSVBloc
    Public ADR_VITALE_amoFamille As SSVBloc
    Public ADR_VITALE_nbPerAmo As Integer = 0
    Public ADR_VITALE_perdAmo() As SSVBloc
    Public ADR_VITALE_accidentTravail As SSVBloc
    Public ADR_VITALE_nbPerCc As Integer = 0
    Public ADR_VITALE_percc() As SSVBloc
    Public ADR_VITALE_nbPerMutuelle As Integer = 0
    Public ADR_VITALE_mutuelles() As SSVBloc
    Public ADR_VITALE_permuts() As SSVBloc
    Public ADR_VITALE_nbrufcomp As Integer = 0
    Public ADR_VITALE_rufcomp As SSVBloc
    Public ADR_VITALE_pieceJustifAMC As String
    Public ADR_AME_CHECKING As Boolean = False
    ''' <summary>
    ''' Reference day set by AppelerAdr; a returned period counts as current when this day lies
    ''' between its start and its end, both inclusive.
    ''' </summary>
    Public ADR_refDate As Date
    ''' <summary>
    ''' Lifetime of the PS assertion file checked by isAssertionPsValide: it stays valid for 3600
    ''' seconds after its IssueInstant.
    ''' </summary>
    Private Const DELAI_VALIDITE_ASSERTION_PS As Integer = 3600
    Private Const DELAI_VALIDITE_ASSERTION_VITALE As Integer = 1200

    ''' <summary>
    ''' Time at which the last response parse began.
    ''' </summary>
    Public dateInterrogationADR As Date
    ''' <summary>
    ''' Timeout for asynchronous calls; it is armed only when the PS assertion is still valid, and
    ''' its Tick aborts the worker thread.
    ''' </summary>
    Private WithEvents adrTimeOutTimer As New System.Windows.Forms.Timer
    Private assertionPsValide As Boolean = False
    Private assertionVitaleValide As Boolean = False
    ''' <summary>
    ''' True only while killAdrProcess is aborting the worker, so that adr_thread_exited and
    ''' adr_Exited ignore the exit the abort causes.
    ''' </summary>
    Private killingProcess As Boolean = False
    Public WithEvents adrProcess As Process = Nothing
    ''' <summary>
    ''' Form on whose thread the parse and the callback run for asynchronous calls; it is set to
    ''' Nothing for synchronous calls.
    ''' </summary>
    Public synchronizingObject As Form = Nothing

    ''' <summary>
    ''' Worker thread running AdrService.ADR_Service; a non-Nothing value lets killAdrProcess abort
    ''' a call still in progress.
    ''' </summary>
    Private adr_thread As Threading.Thread = Nothing
    ''' <summary>
    ''' Caller's callback, stored by AppelerAdr and called after each parse that completes on the
    ''' normal paths.
    ''' </summary>
    Private methode As BasicCallbackMethode
    ''' <summary>
    ''' Delegate handed to synchronizingObject.Invoke so that adr_thread_exited_on_form_thread runs
    ''' on the form's thread.
    ''' </summary>
    Private adr_thread_exited_on_form_thread_callback As BasicCallbackMethode

    ''' <summary>
    ''' Computes the two-digit key of a NIR. Spaces are removed, and every occurrence of 2A and 2B
    ''' becomes 19 and 18. The key is then 97 minus the number modulo 97, zero-padded to two digits.
    ''' For the input "100", 100 Mod 97 is 3, so the key is "94"; a number divisible by 97 gives
    ''' "97". Text that is not numeric after these replacements returns an empty string.
    ''' </summary>
    Public Function getCleNir(ByVal nir As String) As String
        Dim sNir As String
        sNir = nir
        sNir = sNir.Replace(" ", "")
        sNir = sNir.Replace("2A", "19")
        sNir = sNir.Replace("2B", "18")
        If IsNumeric(sNir) Then
            Dim lNir As Long = Convert.ToInt64(sNir)
            getCleNir = (CInt(97 - (lNir Mod 97))).ToString("00")
        Else
            getCleNir = ""
        End If
    End Function

    ''' <summary>
    ''' Accepts the key only if it has exactly two characters, is numeric and equals the computed
    ''' key as an integer. For nir "100" and cle "94" the result is True; a NIR for which getCleNir
    ''' returns an empty string always gives False.
    ''' </summary>
    Public Function isNirEtCleValide(ByVal nir As String, ByVal cle As String) As Boolean
        If cle.Length <> 2 Then Return False
        If Not IsNumeric(cle) Then Return False

        Dim clenir As String = getCleNir(nir)

        If clenir.Length = 0 Then Return False

        If Convert.ToInt32(cle) = Convert.ToInt32(clenir) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True for any regime and caisse; neither argument is read.
    ''' </summary>
    Public Function accepteUnChangementDeRegimeOuCaisseAvecAdr(ByVal regime As String, ByVal caisse As String) As Boolean

        Return True

    End Function


    ''' <summary>
    ''' Finds the first run of digits in str: begin is the index of its first digit and endNb the
    ''' index just past its last digit, and both are -1 when there is no digit. For "12345 TOWN"
    ''' begin is 0 and endNb is 5; handle_Adr_Response uses the difference as the length of the run.
    ''' </summary>
    Public Sub GetIndexesOfNumber(ByVal str As String, ByRef begin As Integer, ByRef endNb As Integer)
        Dim i As Integer
        begin = -1
        endNb = -1
        For i = 0 To str.Length - 1
            If IsNumeric(str.Substring(i, 1)) Then
                begin = i
                Exit For
            End If
        Next
        If begin < 0 Then Return
        ' Exit For left i on the first digit, so this scan continues from there to the end of the
        ' run.
        While (i < str.Length AndAlso IsNumeric(str.Substring(i, 1)))
            i = i + 1
        End While
        endNb = i
    End Sub


    ''' <summary>
    ''' Rearranges a yyyyMMdd... string into dd/MM/yyyy by character position only; the input is not
    ''' checked as a date, and a shorter input gives shorter pieces.
    ''' </summary>
    Public Function getDateText_DD_MM_YYYY_FromXMLDate(ByVal xmlDate As String) As String
        getDateText_DD_MM_YYYY_FromXMLDate = Mid(xmlDate, 7, 2) & "/" & Mid(xmlDate, 5, 2) & "/" & Mid(xmlDate, 1, 4)
    End Function

    ''' <summary>
    ''' Sets the error status from a response that has no Reponse element. Only the first error
    ''' element is read, and its code is upper-cased before it is compared.
    ''' </summary>
    Private Sub gererLesRetoursEnErreur(ByRef doc As XmlDocument)
        Dim Erreurs As XmlNodeList
        Dim errorNode As XmlNode
        Dim child As XmlNode
        Erreurs = doc.DocumentElement.GetElementsByTagName("error")
        If Erreurs.Count <> 0 Then
            Dim code As String = ""
            Dim message As String = ""
            errorNode = Erreurs.Item(0)
            For Each child In errorNode.ChildNodes

                If child.LocalName = "code" Then
                    code = child.InnerText.ToUpper
                ElseIf child.LocalName = "message" Then
                    message = child.InnerText
                End If
            Next

            ' SIRAM_80 is the only code that gives EnOpposition instead of EnErreur, and erreurAdr
            ' keeps its previous value in that branch.
            If code = "SIRAM_80" Then
                texteErreurADR = message
                statutAdr = statutAdrType.EnOpposition
                Return
            Else
                statutAdr = statutAdrType.EnErreur
                erreurAdr = adrErreurType.ErreurDeCommunication
                texteErreurADR = message
            End If
        Else
            ' With no error element at all, the answer is reported as unreadable.
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "message de retour du service illisible"
        End If
    End Sub

    ''' <summary>
    ''' Maps a special-situation code to a French label after removing spaces. An empty code, "0"
    ''' and "00" mean none; the other codes must match exactly as two-character strings, so "1"
    ''' gives the unknown-situation label.
    ''' </summary>
    Public Function getSituationParticuliereText(ByVal situationParticuliere As String) As String

        ' In Visual Basic, comparing a string to Nothing with = is also true for an empty string,
        ' so both cases continue as an empty string.
        If situationParticuliere = Nothing Then
            situationParticuliere = ""
        End If

        situationParticuliere = situationParticuliere.Replace(" ", "")

        If situationParticuliere = "" Or situationParticuliere = "0" Or situationParticuliere = "00" Then
            getSituationParticuliereText = "aucune"
        ElseIf situationParticuliere = "01" Then
            getSituationParticuliereText = "CMU-C gérée par la caisse"
        ElseIf situationParticuliere = "02" Then
            getSituationParticuliereText = "CMU-C géree par un organisme complémentaire en gestion unique"
        ElseIf situationParticuliere = "03" Then
            getSituationParticuliereText = "CMU-C géree par un organisme complémentaire en gestion séparée"
        ElseIf situationParticuliere = "10" Then
            getSituationParticuliereText = "Sortant de CMU-C"
        ElseIf situationParticuliere = "11" Then
            getSituationParticuliereText = "Bénéficiaire ACS"
        ElseIf situationParticuliere = "12" Then
            getSituationParticuliereText = "ACS A"
        ElseIf situationParticuliere = "13" Then
            getSituationParticuliereText = "ACS B"
        ElseIf situationParticuliere = "14" Then
            getSituationParticuliereText = "ACS C"
        Else
            getSituationParticuliereText = "situation inconnue"
        End If
    End Function

    ''' <summary>
    ''' Validity test run at the end of handle_Adr_Response: the code passes if it is empty or one
    ''' of 01, 02, 03, 10, 11, 12, 13 or 14 once spaces are removed. Unlike
    ''' getSituationParticuliereText, this test returns False for "0" and "00".
    ''' </summary>
    Public Function situationParticuliereValide(ByVal situationParticuliere As String) As Boolean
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

    ''' <summary>
    ''' An ALD code is valid when it is numeric and between 0 and 3 inclusive. An empty text is not
    ''' numeric, so a coverage period without a code fails this test.
    ''' </summary>
    Public Function codeAldValide(ByVal codeAld As String) As Boolean
        Dim cid As Integer

        If IsNumeric(codeAld) Then
            cid = Convert.ToInt32(codeAld)

            If cid >= 0 And cid <= 3 Then
                codeAldValide = True
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Parses TLSI\ADRResponse.xml into the module blocks, ADR_infos and ADR_infosComplementaires,
    ''' then checks the result and sets statutAdr. Each error path sets the status and returns at
    ''' once, so any blocks filled before the error stay partly updated. statutAdr becomes Succès
    ''' only when the last check passes.
    ''' </summary>
    Public Sub handle_Adr_Response()
        Dim b As Short
        Dim Reponses As XmlNodeList
        Dim reponseNode As XmlNode
        Dim mainLineChildNode As XmlNode
        Dim ChildNode As XmlNode
        Dim child As XmlNode
        Dim searchedIndex As Integer
        Dim doc As XmlDocument
        Dim regimeAt As String
        Dim caisseAt As String
        Dim centreAt As String

        dateInterrogationADR = Now
        ' The counters restart at zero because each period array is resized to its counter and
        ' filled from index 1.
        ADR_nbAt = 0
        ADR_nbPerCc = 0
        ADR_nbPerAmo = 0

        If ADR_infosComplementaires Is Nothing Then
            ADR_infosComplementaires = New infosComplementairesBase()
        End If

        ' Complementary-organism data from any earlier call is dropped before the new answer is
        ' read.
        ADR_infosComplementaires.nbPerMutuelle = 0
        ADR_nbrufcomp = 0
        ADR_infosComplementaires.mutuelles = Nothing
        ADR_infosComplementaires.permuts = Nothing
        ADR_rufcomp = Nothing

        'chargerconst réinitialise les infos CV de structures_publiques_cartevitale et vbCartevitale
        chargerconstcommedroitsvitaleunquarante()


        ' New String(18) creates 19 slots (indexes 0 to 18), while FieldsCount is set to 18. The
        ' card block is copied only when it also reports 18 fields; otherwise these slots stay
        ' Nothing until the response fills them.
        ADR_beneficiaire.Fields = New String(18) {}
        ADR_beneficiaire.FieldsCount = 18
        ADR_beneficiaire.Type = 104

        'on commence par charger les champs venant de la CV

        If Not (VITALE.benef Is Nothing) Then
            ' currentAdrBeneficiaire, set by appel_adr, selects which beneficiary of the card is
            ' copied.
            If VITALE.benef(currentAdrBeneficiaire).FieldsCount = 18 Then
                For b = 0 To ADR_beneficiaire.FieldsCount - 1
                    ADR_beneficiaire.Fields(b) = VITALE.benef(currentAdrBeneficiaire).Fields(b)
                Next b
            End If
        End If

        'puis ADR_assure
        ADR_assure.Fields = New String(14) {}
        ' The insured block follows the same pattern: 15 slots with FieldsCount 14, copied from
        ' the card only when the card block reports 14 fields.
        ADR_assure.FieldsCount = 14
        ADR_assure.Type = 101

        If VITALE.assure.FieldsCount = 14 Then
            For b = 0 To ADR_assure.FieldsCount - 1
                ADR_assure.Fields(b) = VITALE.assure.Fields(b)
            Next b
        End If

        'la toute première fois qu'on demande à ADR son isStringValid, l'utilisateur de la carte vitale n'est pas forcément l'assuré.
        'Le pseudo type d'identification de l'utilisateur de la carte vitale (A, B, C, D) doit donc etre forcé à A et donc initialiser avec ce forçage à A.

        If ADR_assure.Fields(VITALE_TYPE_IDENTIFICATION) = "" Then ADR_assure.Fields(VITALE_TYPE_IDENTIFICATION) = "A"


        'conserver la date de référence
        'lors de l'appel au service, si ADR renvoie plusieurs périodes possibles, il faut pouvoir choisir la bonne
        'par defaut on selectionne la période contenant ADR_refDate

        'intialiser les valeurs de ADR_infos

        If ADR_infos Is Nothing Then
            ' ADR_infos is created on first use. The resets below stop fields that this answer
            ' lacks from keeping values from an earlier one; codeAld, codeSituation, rang,
            ' qualite, regime, caisse, centre and code_gestion are not reset here.
            ADR_infos = New infosGeneralesPatient
        End If
        ADR_infos.codeSituationParticuliere = ""
        ADR_infosComplementaires.Num_OrganismeComplementaire = ""
        ADR_infosComplementaires.ServiceSTS = ""
        ADR_infosComplementaires.Mode_AMC = ""
        ADR_infos.rue = ""
        ADR_infos.codePostal = ""
        ADR_infos.ville = ""
        ADR_infos.DroitsAMO = False
        ADR_infos.nomFamille = ""
        ADR_infos.nomUsuel = ""
        ADR_infos.prenom = ""
        ADR_infos.dateDeNaissance = ""
        ADR_infos.adresse_ligne1 = ""
        ADR_infos.adresse_ligne4 = ""
        ADR_infos.adresse_ligne5 = ""
        ADR_infos.intituleAdresse = ""
        ADR_infos.rue = ""

        ' ADR_organismeAT gets a new value only if the answer has a default work-accident element.
        ADR_organismeAT = ""

        ' The work-accident block starts empty with FieldsCount 0. The first accident element,
        ' declared or default, resizes it to ten slots; the accident cases test this count to
        ' decide whether to do so.
        ADR_accidentTravail.Fields = New String(0) {}
        ADR_accidentTravail.FieldsCount = 0
        ADR_accidentTravail.Type = 103

        'intialiser les valeurs de ADR_amoFamille
        ADR_amoFamille.FieldsCount = 0
        ' A FieldsCount of 0 marks the family block as empty until a ServiceAmoFamille element
        ' resizes it.
        ADR_amoFamille.Type = 102

        doc = New XmlDocument
        Try
            ' A missing or malformed file ends the parse as a communication error with the
            ' unreadable-answer message.
            doc.Load(My.Application.Info.DirectoryPath & "\TLSI\ADRResponse.xml")
        Catch ex As Exception
            TransCAM_Library.structures_publiques_librairie.statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnErreur
            TransCAM_Library.structures_publiques_librairie.erreurAdr = TransCAM_Library.structures_publiques_librairie.adrErreurType.ErreurDeCommunication
            TransCAM_Library.structures_publiques_librairie.texteErreurADR = "message de retour du service illisible"
            Return
        End Try

        'On essaye de trouver une réponse immédiatement Bnf sans namespace puis avec le namespace ir
        Reponses = doc.DocumentElement.GetElementsByTagName("Reponse")
        ' Reponse is looked up first without a namespace and then in urn:ir:se_info_adr; if
        ' neither is found, the document goes to gererLesRetoursEnErreur.
        If Reponses.Count = 0 Then
            Reponses = doc.DocumentElement.GetElementsByTagName("Reponse", "urn:ir:se_info_adr")
            If Reponses.Count = 0 Then
                gererLesRetoursEnErreur(doc)
                Exit Sub
            End If
        End If

        ' Only the first Reponse is used, and inside it only the BeneficiaireDeSoins children.
        ' Element names are matched on their upper-cased local name, so namespace prefixes and
        ' letter case make no difference.
        reponseNode = Reponses.Item(0)

        For Each mainLineChildNode In reponseNode.ChildNodes()
            If mainLineChildNode.LocalName = "BeneficiaireDeSoins" Then
                For Each ChildNode In mainLineChildNode.ChildNodes()
                    Select Case ChildNode.LocalName.ToUpper

                        Case "NOMDEFAMILLE"
                            ADR_infos.nomFamille = Trim(ChildNode.InnerText)
                            ADR_beneficiaire.Fields(VITALE_NOM_PATRO) = Trim(ChildNode.InnerText)

                        Case "NOMUSUEL"
                            ADR_infos.nomUsuel = Trim(ChildNode.InnerText)
                            ADR_beneficiaire.Fields(VITALE_NOM_USUEL) = Trim(ChildNode.InnerText)

                        Case "PRENOM"
                            ADR_infos.prenom = Trim(ChildNode.InnerText)
                            ADR_beneficiaire.Fields(VITALE_PRENOM) = Trim(ChildNode.InnerText)

                        ' Address lines are stored both in ADR_infos and in the beneficiary block.
                        ' Follow the case labels here, because the line numbers in the element
                        ' names do not match the ADR_infos member names.
                        Case "ADRESSELIGNE2"
                            ADR_infos.adresse_ligne1 = ChildNode.InnerText
                            ADR_beneficiaire.Fields(VITALE_ADRESSE) = ChildNode.InnerText

                        Case "ADRESSELIGNE3"
                            ADR_infos.intituleAdresse = ChildNode.InnerText
                            ADR_beneficiaire.Fields(VITALE_ADRESSE2) = ChildNode.InnerText

                        Case "ADRESSELIGNE4"
                            ADR_infos.rue = ChildNode.InnerText
                            ADR_beneficiaire.Fields(VITALE_ADRESSE3) = ChildNode.InnerText

                        Case "ADRESSELIGNE5"
                            ADR_infos.adresse_ligne4 = ChildNode.InnerText
                            ADR_beneficiaire.Fields(VITALE_ADRESSE4) = ChildNode.InnerText

                        Case "ADRESSELIGNE6"

                            ADR_infos.adresse_ligne5 = ChildNode.InnerText
                            ADR_beneficiaire.Fields(VITALE_ADRESSE5) = ChildNode.InnerText

                            'str<-code postal / must be 75001/@/000007
                            Dim posCodePostalBegin As Integer = -1
                            Dim posCodePostalEnd As Integer = -1
                            ADR_infos.ville = ChildNode.InnerText
                            GetIndexesOfNumber(ADR_infos.ville, posCodePostalBegin, posCodePostalEnd)

                            'memo : le numero postal est limité à 5 caracteres
                            If posCodePostalEnd - posCodePostalBegin <> 5 Then Continue For
                            ADR_infos.codePostal = Mid(ADR_infos.ville, posCodePostalBegin + 1, posCodePostalEnd - posCodePostalBegin)
                            ADR_infos.ville = Mid(ADR_infos.ville, posCodePostalEnd + 2, ADR_infos.ville.Length)

                        Case "DATEDENAISSANCE"

                            ' The text is converted to a Date through Option Strict Off, using the
                            ' current culture; a text that cannot be converted throws, and nothing
                            ' in this method catches it. The stored form is yyyyMMdd0000.
                            Dim dateNais As Date = ChildNode.InnerText
                            ADR_infos.dateDeNaissance = dateNais.ToString("yyyyMMdd0000")
                            ADR_beneficiaire.Fields(VITALE_DATE_NAISSANCE) = ADR_infos.dateDeNaissance

                        ' The number and key of the certified NIR each go into their own
                        ' beneficiary field.
                        Case "NIRCERTIFIE"
                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "NUM"
                                        ADR_beneficiaire.Fields(VITALE_NIR_CERTIFIE) = child.InnerText
                                    Case "CLE"
                                        ADR_beneficiaire.Fields(VITALE_CLE_NIR_CERTIFIE) = child.InnerText
                                End Select
                            Next
                        Case "DATEDECERTIFICATIONDUNIR"
                            ADR_beneficiaire.Fields(VITALE_DATE_NIR_CERTIFIE) = ChildNode.InnerText

                        Case "SITUATIONADMINISTRATIVEAMO"
                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "RANGDENAISSANCE"
                                        ADR_infos.rang = child.InnerText
                                        ADR_beneficiaire.Fields(VITALE_RANG_GEMELLAIRE) = child.InnerText
                                    Case "CODEQUALITE"
                                        ADR_infos.qualite = child.InnerText
                                        ADR_beneficiaire.Fields(VITALE_QUALITE) = child.InnerText
                                    ' A declaration flag of "1" sets
                                    ' ADR_existenceDeclarationMedecinTraitant to False, and any
                                    ' other value sets it to True; the raw text is also kept in
                                    ' the VITALE_RUF_AMO field.
                                    Case "CODEEXISTENCEDECLARATIONDEMTT"
                                        If child.InnerText = "1" Then
                                            ADR_existenceDeclarationMedecinTraitant = False
                                        Else
                                            ADR_existenceDeclarationMedecinTraitant = True
                                        End If
                                        ''''''''''''''' modif du 18 octobre 2011
                                        ADR_beneficiaire.Fields(VITALE_RUF_AMO) = child.InnerText
                                End Select
                            Next

                        ' Insured data: the NIR and its key, the management code, the family
                        ' service and the managing AMO organism. Regime, caisse and centre go both
                        ' to ADR_infos and to the insured block.
                        Case "ASSURE"
                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "NIRASSURE"
                                        For Each child2 As XmlNode In child.ChildNodes()
                                            Select Case child2.LocalName.ToUpper
                                                Case "NUM"
                                                    ADR_assure.Fields(VITALE_NUMERO_IMMAT) = child2.InnerText
                                                Case "CLE"
                                                    ADR_assure.Fields(VITALE_CLE_MATRICULE) = child2.InnerText
                                            End Select
                                        Next
                                    Case "CODEGESTIONAMASSURE"
                                        ADR_infos.code_gestion = child.InnerText
                                        ADR_assure.Fields(VITALE_CODE_GESTION) = child.InnerText
                                    Case "SERVICEAMOFAMILLE"
                                        ' The family block is sized only once, with four slots and
                                        ' FieldsCount 3, so a second ServiceAmoFamille element
                                        ' overwrites the same three slots.
                                        If ADR_amoFamille.FieldsCount = 0 Then
                                            ADR_amoFamille.Fields = New String(3) {}
                                            ADR_amoFamille.FieldsCount = 3
                                        End If

                                        For Each child2 As XmlNode In child.ChildNodes()
                                            Select Case child2.LocalName.ToUpper
                                                Case "CODESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(0) = child2.InnerText
                                                Case "DATEDEDEBUTDESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(1) = child2.InnerText
                                                Case "DATEDEFINDESERVICEAMOFAMILLE"
                                                    ADR_amoFamille.Fields(2) = child2.InnerText
                                            End Select
                                        Next
                                    Case "ORGANISMEAMO"
                                        For Each child2 As XmlNode In child.ChildNodes()
                                            Select Case child2.LocalName.ToUpper
                                                Case "CODEREGIME"
                                                    ADR_infos.regime = child2.InnerText
                                                    ADR_assure.Fields(VITALE_CODE_REGIME) = child2.InnerText
                                                Case "CODECAISSEGESTIONNAIRE"
                                                    ADR_infos.caisse = child2.InnerText
                                                    ADR_assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = child2.InnerText
                                                Case "CODECENTREGESTIONNAIRE"
                                                    ADR_infos.centre = child2.InnerText
                                                    ADR_assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = child2.InnerText
                                                Case "CODEPRESENTATIONSUPPORTAMO"
                                                    ' The support code of the insured's organism goes to
                                                    ' ADR_codePresentationSupportAmo; accident organisms
                                                    ' use ADR_codePresentationSupportAmoAT instead.
                                                    ADR_codePresentationSupportAmo = child2.InnerText
                                            End Select
                                        Next

                                End Select
                            Next

                        Case "SITUATIONPARTICULIERE"
                            ' A missing start or end date keeps these wide default bounds, so an
                            ' absent end date counts as open-ended.
                            Dim dateDebutSituationParticuliere As Date = "01/01/1800"
                            Dim dateFinSituationParticuliere As Date = "31/12/3999"

                            Dim codeSituationParticuliere As String = ""
                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "CODESITUATIONPARTICULIERE"
                                        codeSituationParticuliere = child.InnerText
                                    Case "CODESUPPORTSITUATIONPARTICULIERE"
                                        'rien
                                    Case "DATEDEDEBUTDELASITUATIONPARTICULIERE"
                                        dateDebutSituationParticuliere = child.InnerText
                                    Case "DATEDEFINDELASITUATIONPARTICULIERE"
                                        dateFinSituationParticuliere = child.InnerText
                                End Select
                            Next

                            ' The block fields take each situation element in turn, so they end up
                            ' holding the last one, whatever its dates.
                            ADR_beneficiaire.Fields(VITALE_SERVICE_AMO) = codeSituationParticuliere
                            ADR_beneficiaire.Fields(VITALE_DEBUT_SERVICE_AMO) = dateDebutSituationParticuliere.ToString("yyyyMMdd0000")
                            ADR_beneficiaire.Fields(VITALE_FIN_SERVICE_AMO) = dateFinSituationParticuliere.ToString("yyyyMMdd0000")

                            'datedefin parfait
                            If DateDiff(DateInterval.Day, ADR_refDate, dateDebutSituationParticuliere) > 0 Then
                                Continue For
                            End If

                            If DateDiff(DateInterval.Day, ADR_refDate, dateFinSituationParticuliere) < 0 Then
                                Continue For
                            End If

                            ' This line is reached only when ADR_refDate is on or after the start
                            ' and on or before the end. DateDiff(Day, ref, start) > 0 means the
                            ' period starts later, and DateDiff(Day, ref, end) < 0 means it has
                            ' already ended. With a start one day after the reference, the first
                            ' test gives 1 and the element is skipped. The code is padded to two
                            ' digits, so "1" becomes "01", and a later matching element overwrites
                            ' an earlier one.
                            ADR_infos.codeSituationParticuliere = codeSituationParticuliere.PadLeft(2, "0"c)

                        Case "PERIODESDROITSAMO"
                            Dim dateDebutDroitsAmo As Date = "01/01/1800"
                            Dim dateFinDroitsAmo As Date = "31/12/3999"

                            ' Each AMO period is stored whether or not it is current: the array
                            ' grows by one and slot 0 stays unused.
                            ADR_nbPerAmo = ADR_nbPerAmo + 1
                            ReDim Preserve ADR_perdAmo(ADR_nbPerAmo)
                            Dim ssv_periodeAmo_test As SSVBloc
                            ssv_periodeAmo_test = New SSVBloc()
                            ssv_periodeAmo_test.Fields = New String(2) {}
                            ssv_periodeAmo_test.FieldsCount = 2
                            ssv_periodeAmo_test.Type = 105

                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "DATEDEDEBUTDEDROITSAMO"
                                        dateDebutDroitsAmo = child.InnerText
                                    Case "DATEDEFINDEDROITSAMO"
                                        dateFinDroitsAmo = child.InnerText
                                End Select
                            Next

                            ssv_periodeAmo_test.Fields(0) = dateDebutDroitsAmo.ToString("yyyyMMdd0000")
                            ssv_periodeAmo_test.Fields(1) = dateFinDroitsAmo.ToString("yyyyMMdd0000")

                            ADR_perdAmo(ADR_nbPerAmo) = ssv_periodeAmo_test

                            'datedefin parfait
                            If DateDiff(DateInterval.Day, ADR_refDate, dateDebutDroitsAmo) > 0 Then
                                Continue For
                            End If

                            If DateDiff(DateInterval.Day, ADR_refDate, dateFinDroitsAmo) < 0 Then
                                Continue For
                            End If
                            ' DroitsAMO becomes True as soon as one period covers the reference
                            ' day, and nothing later in the loop sets it back to False.
                            ADR_infos.DroitsAMO = True

                        Case "PERIODESDECODECOUVERTURE"
                            Dim dateDebutCouverture As Date = "01/01/1800"
                            Dim dateFinCouverture As Date = "31/12/3999"
                            Dim codeAld As String = ""
                            Dim codeSituationCouverture As String = ""

                            ' The array slot is reserved before the ALD code is checked, so when
                            ' the code is invalid the method exits with that last slot still
                            ' empty.
                            ADR_nbPerCc = ADR_nbPerCc + 1
                            ReDim Preserve ADR_percc(ADR_nbPerCc)
                            Dim cc_test As SSVBloc
                            cc_test = New SSVBloc()
                            cc_test.Fields = New String(4) {}
                            cc_test.FieldsCount = 4
                            cc_test.Type = 106

                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "CODEALD"
                                        codeAld = child.InnerText
                                    Case "CODESITUATION"
                                        codeSituationCouverture = child.InnerText
                                    Case "DATEDEDEBUTDECOUVERTURE"
                                        dateDebutCouverture = child.InnerText
                                    Case "DATEDEFINDECOUVERTURE"
                                        dateFinCouverture = child.InnerText
                                End Select
                            Next

                            ' An ALD code outside 0 to 3 stops the whole parse with
                            ' ValeurInconnueRetournée and the text "code ALD inconnu".
                            If codeAldValide(codeAld) Then
                                cc_test.Fields(0) = dateDebutCouverture.ToString("yyyyMMdd0000")
                                cc_test.Fields(1) = dateFinCouverture.ToString("yyyyMMdd0000")
                                cc_test.Fields(2) = codeAld
                                cc_test.Fields(3) = codeSituationCouverture

                            Else
                                statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnErreur
                                erreurAdr = TransCAM_Library.structures_publiques_librairie.adrErreurType.ValeurInconnueRetournée
                                texteErreurADR = "code ALD inconnu"
                                Exit Sub
                            End If
                            ADR_percc(ADR_nbPerCc) = cc_test

                            'datedefin parfait
                            If DateDiff(DateInterval.Day, ADR_refDate, dateDebutCouverture) > 0 Then
                                Continue For
                            End If

                            If DateDiff(DateInterval.Day, ADR_refDate, dateFinCouverture) < 0 Then
                                Continue For
                            End If

                            ' The covering period supplies the coverage dates and the ALD and
                            ' situation codes that form the TAUREMB1 key below. These ADR_infos
                            ' codes are not reset at the start of this method, so when no period
                            ' covers the reference day they keep their earlier values.
                            ADR_debutCouverture = cc_test.Fields(0)
                            ADR_finCouverture = cc_test.Fields(1)
                            'pour au cas ou
                            ADR_infos.codeSituation = codeSituationCouverture
                            ADR_infos.codeAld = codeAld

                        Case "ACCIDENTDETRAVAILDECLARE"
                            If ADR_accidentTravail.FieldsCount = 0 Then
                                ADR_accidentTravail.Fields = New String(9) {}
                                ADR_accidentTravail.FieldsCount = 9
                            End If
                            ' Only the first two declared accidents get slots. With ADR_nbAt 0 the
                            ' base index is 3, and with ADR_nbAt 1 it is 6. The base slot holds
                            ' the organism, base+1 the management code (which defaults to "01")
                            ' and base+2 the identifier. Later accidents only increase ADR_nbAt.
                            If ADR_nbAt < 2 Then

                                '3 champs par siret
                                ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = "01"

                                regimeAt = ""
                                caisseAt = ""
                                ' For declared accidents the centre defaults to 0000, which the
                                ' regime 08 test below relies on.
                                centreAt = "0000"
                                For Each child In ChildNode.ChildNodes()
                                    Select Case child.LocalName.ToUpper
                                        Case "IDENTIFIANTAT"
                                            ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 2) = child.InnerText
                                        Case "CODEGESTIONASSURANCEATDECLARE"
                                            ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = child.InnerText
                                        Case "ORGANISMEAMO"
                                            For Each child2 As XmlNode In child.ChildNodes()
                                                Select Case child2.LocalName.ToUpper
                                                    Case "CODEREGIME"
                                                        regimeAt = child2.InnerText
                                                    Case "CODECAISSEGESTIONNAIRE"
                                                        caisseAt = child2.InnerText
                                                    Case "CODECENTREGESTIONNAIRE"
                                                        centreAt = child2.InnerText
                                                    Case "CODEPRESENTATIONSUPPORTAMO"
                                                        ADR_codePresentationSupportAmoAT(ADR_nbAt + 1) = child2.InnerText
                                                End Select
                                            Next
                                            ' The organism is written only when an OrganismeAmo
                                            ' child exists; it is the regime, caisse and centre
                                            ' joined together.
                                            ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3) = regimeAt & caisseAt & centreAt
                                    End Select
                                Next
                                ' An accident whose regime is 08 and whose centre is still 0000
                                ' has its three slots cleared, but ADR_nbAt still counts it.
                                If regimeAt = "08" And centreAt = "0000" Then
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = ""
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 2) = ""
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3) = ""
                                End If

                            End If
                            ADR_nbAt = ADR_nbAt + 1

                        ' The default organism goes to Fields(0) and to ADR_organismeAT; unlike
                        ' declared accidents, its centre defaults to an empty string.
                        Case "ACCIDENTDETRAVAILPARDEFAUT"
                            If ADR_accidentTravail.FieldsCount = 0 Then
                                ADR_accidentTravail.Fields = New String(9) {}
                                ADR_accidentTravail.FieldsCount = 9
                            End If
                            regimeAt = ""
                            caisseAt = ""
                            centreAt = ""
                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "CODEREGIME"
                                        regimeAt = child.InnerText
                                    Case "CODECAISSEGESTIONNAIRE"
                                        caisseAt = child.InnerText
                                    Case "CODECENTREGESTIONNAIRE"
                                        centreAt = child.InnerText
                                    Case "CODEPRESENTATIONSUPPORTAMO"
                                        ADR_codePresentationSupportAmoAT(0) = child.InnerText
                                End Select
                            Next
                            'Example : 08 311 0027
                            'ajout de ADR_organismeAT afin de faciliter l'acces a l'info par les dev fse
                            ADR_organismeAT = regimeAt & caisseAt & centreAt
                            ADR_accidentTravail.Fields(0) = ADR_organismeAT


                        Case "ORGANISMECOMPLEMENTAIRE"

                            Dim mutuelleCodeSTS As String = ""
                            Dim dateDebutGU As Date = "01/01/1800"
                            Dim dateFinGU As Date = "31/12/3999"
                            Dim garantiesOrganismeComplementaireEnGU As String = ""
                            Dim codeIndicateurDeTraitementEnGU As String = ""
                            Dim typeDeServiceAssocieAuContratEnGU As String = ""
                            Dim codeAiguillageSTS As String = ""
                            Dim codeServiceSTS As String = ""
                            Dim pieceJustificative As String = ""
                            ' The management mode defaults to GU when the element gives none. Any
                            ' other mode ends the parse with an error after both arrays have
                            ' already grown.
                            Dim modeDeGestionComplementaire As String = "GU"

                            ' Each complementary organism takes the next index, starting from 1,
                            ' in both mutuelles and permuts; the shared counter keeps the two
                            ' arrays in step.
                            ADR_infosComplementaires.nbPerMutuelle += 1
                            searchedIndex = ADR_infosComplementaires.nbPerMutuelle

                            ReDim Preserve ADR_infosComplementaires.mutuelles(searchedIndex)
                            ReDim Preserve ADR_infosComplementaires.permuts(searchedIndex)

                            Dim ssvPerMut As New structures_publiques_fse.SSVBloc
                            Dim ssvMut As New structures_publiques_fse.SSVBloc

                            ' The period block has three slots with FieldsCount 2, and the
                            ' organism block has seven slots with FieldsCount 6.
                            ssvPerMut.Fields = New String(2) {}
                            ssvPerMut.FieldsCount = 2
                            ssvPerMut.Type = 108

                            ssvMut.Fields = New String(6) {}
                            ssvMut.FieldsCount = 6
                            ssvMut.Type = 107

                            For Each child In ChildNode.ChildNodes()
                                Select Case child.LocalName.ToUpper
                                    Case "CODEMODEDEGESTIONCOMPLEMENTAIRE"
                                        modeDeGestionComplementaire = child.InnerText
                                    Case "CODESUPPORTCOMPLEMENTAIRE"
                                        pieceJustificative = child.InnerText
                                    Case "CONTRATCOMPLEMENTAIREENGU"
                                        'Cas des contrats complémentaires en GU

                                        For Each child2 As XmlNode In child.ChildNodes()
                                            Select Case child2.LocalName.ToUpper

                                                Case "IDENTIFIANTDEORGANISMECOMPLEMENTAIREGU"
                                                    mutuelleCodeSTS = child2.InnerText
                                                    ssvMut.Fields(VITALE_MUT_IDENT) = child2.InnerText

                                                Case "CODEGARANTIESEFFECTIVES"
                                                    ' Whatever the guarantees element contains, the
                                                    ' stored value is this fixed eight-character string.
                                                    garantiesOrganismeComplementaireEnGU = "OOOOOOOO"
                                                    ssvMut.Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"

                                                ' The treatment indicator is left-padded with zeros
                                                ' to two characters, so "1" becomes "01".
                                                Case "CODEINDICATEURDETRAITEMENTENGU"
                                                    'indicateur de traitement
                                                    codeIndicateurDeTraitementEnGU = child2.InnerText.PadLeft(2, "0")
                                                    ssvMut.Fields(VITALE_MUT_INDICTRT) = child2.InnerText.PadLeft(2, "0")

                                                Case "TYPEDESERVICEASSOCIECONTRATENGU"
                                                    typeDeServiceAssocieAuContratEnGU = child2.InnerText
                                                    ssvMut.Fields(VITALE_MUT_TYPSERVSTS) = child2.InnerText

                                                Case "IDENTIFIANTDEORGANISMECOMPLEMENTAIRE"
                                                    codeServiceSTS = child2.InnerText
                                                    ssvMut.Fields(VITALE_MUT_SERVICESSTS) = child2.InnerText

                                                Case "CODEAIGUILLAGESTSENGU"
                                                    codeAiguillageSTS = child2.InnerText
                                                    ssvMut.Fields(VITALE_MUT_AIGUILLAGESTS) = child2.InnerText

                                                Case "PERIODESDEDROITSENGU"
                                                    'Cas des periodes d'ouverture suivant contrat complémentaire sts

                                                    For Each child3 As XmlNode In child2.ChildNodes()
                                                        Select Case child3.LocalName.ToUpper

                                                            ' Period dates go into the period block as
                                                            ' yyyyMMdd0000. If the period element is absent,
                                                            ' those block fields stay Nothing and the wide
                                                            ' default bounds are used in the test below.
                                                            Case "DATEDEDEBUTDESDROITSGU"
                                                                dateDebutGU = child3.InnerText
                                                                ssvPerMut.Fields(VITALE_MUT_DEBUTDROITS) = dateDebutGU.ToString("yyyyMMdd0000")

                                                            Case "DATEDEFINDESDROITSGU"
                                                                dateFinGU = child3.InnerText
                                                                ssvPerMut.Fields(VITALE_MUT_FINDROITS) = dateFinGU.ToString("yyyyMMdd0000")

                                                        End Select

                                                    Next

                                                Case "GARANTIESCOMPLEMENTAIRESENGU"
                                                    For Each child3 As XmlNode In child2.ChildNodes()
                                                        Select Case child3.LocalName.ToUpper
                                                            Case "CODEGARANTIESCOMPLEMENTAIRESENGU"
                                                                ' Each guarantee code increases ADR_nbrufcomp but
                                                                ' replaces ADR_rufcomp, so only the last code is
                                                                ' kept; the block has two slots with FieldsCount 1.
                                                                ADR_nbrufcomp = ADR_nbrufcomp + 1
                                                                ADR_rufcomp = New SSVBloc()
                                                                ADR_rufcomp.FieldsCount = 1
                                                                ADR_rufcomp.Type = 111
                                                                ADR_rufcomp.Fields = New String(1) {}
                                                                ADR_rufcomp.Fields(0) = child3.InnerText
                                                        End Select
                                                    Next
                                            End Select

                                        Next

                                End Select
                            Next

                            'tests pour savoir si cette mutuelle est valide !
                            If modeDeGestionComplementaire = "GU" Then

                                ' In GU mode the organism and its period are stored whatever their
                                ' dates. The summary in ADR_infosComplementaires is filled only
                                ' when the reference day lies within both bounds, inclusive.
                                ' There, Debut and Fin are short date strings in the current
                                ' culture rather than yyyyMMdd0000.
                                ADR_infosComplementaires.mutuelles(searchedIndex) = ssvMut
                                ADR_infosComplementaires.permuts(searchedIndex) = ssvPerMut

                                'datedefin parfait
                                If DateDiff(DateInterval.Day, ADR_refDate, dateDebutGU) <= 0 Then
                                    If DateDiff(DateInterval.Day, ADR_refDate, dateFinGU) >= 0 Then
                                        ADR_infosComplementaires.Num_OrganismeComplementaire = mutuelleCodeSTS
                                        ADR_infosComplementaires.ServiceSTS = codeServiceSTS
                                        ADR_infosComplementaires.Debut = dateDebutGU.ToShortDateString()
                                        ADR_infosComplementaires.Fin = dateFinGU.ToShortDateString()
                                        ADR_infosComplementaires.Garanties = garantiesOrganismeComplementaireEnGU
                                        ADR_infosComplementaires.Type_AMC = typeDeServiceAssocieAuContratEnGU
                                        ADR_infosComplementaires.IndicateurDeTraitement = codeIndicateurDeTraitementEnGU
                                        ADR_infosComplementaires.AiguillageSTS = codeAiguillageSTS
                                        ADR_infosComplementaires.PieceJustificative = pieceJustificative
                                        ADR_infosComplementaires.Mode_AMC = modeDeGestionComplementaire
                                    End If
                                End If
                            Else
                                statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnErreur
                                erreurAdr = TransCAM_Library.structures_publiques_librairie.adrErreurType.ValeurInconnueRetournée
                                texteErreurADR = "Mode de gestion complementaire non géré"
                                Exit Sub
                            End If
                    End Select
                Next
            End If
        Next

        'tests de validités
        'situation particuliere
        If Not situationParticuliereValide(ADR_infos.codeSituationParticuliere) Then
            statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnErreur
            erreurAdr = TransCAM_Library.structures_publiques_librairie.adrErreurType.ValeurInconnueRetournée
            texteErreurADR = "situation particulière invalide"
            Exit Sub
        End If

        'code ald et situation de couverture

        'récupérer
        Dim cle As String
        ' The TAUREMB1 key joins the ALD code and the coverage situation code, so ALD "0" with
        ' situation "X" gives "0X". Single quotes are doubled before the key is placed in the SQL
        ' text.
        cle = ADR_infos.codeAld & ADR_infos.codeSituation
        Dim sqls As String
        Dim saut As DAO.Recordset
        sqls = "select * from TAUREMB1 where Codecouverture='" + Replace(cle, "'", "''") + "'"
        saut = accesbd32.bdd.OpenRecordset(sqls)

        ' EOF and BOF both True means the query returned no row, and the parse fails with an
        ' unknown-code message.
        If saut.EOF And saut.BOF Then
            statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnErreur
            erreurAdr = TransCAM_Library.structures_publiques_librairie.adrErreurType.ValeurInconnueRetournée
            texteErreurADR = "code ald ou situation inconnu"
            saut.Close()
            Exit Sub
        Else

            'cas particuliers
            If ADR_infos.codeSituationParticuliere = "12" Or ADR_infos.codeSituationParticuliere = "13" Or ADR_infos.codeSituationParticuliere = "14" Then
                ADR_infosComplementaires.PieceJustificative = "5"
            End If
            saut.Close()

        End If

        statutAdr = structures_publiques_librairie.statutAdrType.Succès

    End Sub

    ''' <summary>
    ''' Checks TLSI\assertionPS.xml. The root must carry an IssueInstant that parses as a date, and
    ''' the assertion must be younger than DELAI_VALIDITE_ASSERTION_PS seconds. The first child of
    ''' the first Subject element must also have a Value equal to cps_id. A missing file or piece,
    ''' or a load failure, returns False.
    ''' </summary>
    Public Function isAssertionPsValide(ByVal cps_id As String) As Boolean
        Dim assertion As New XmlDocument
        Dim chemin As String = My.Application.Info.DirectoryPath & "\TLSI\assertionPS.xml"
        Dim dateString As String
        Dim dateAssertion As Date

        If Not File.Exists(chemin) Then
            Return False
        End If

        Try
            assertion.Load(chemin)
        Catch e As Exception
            Return False
        End Try

        If assertion.DocumentElement Is Nothing Then
            Return False
        End If

        If Not assertion.DocumentElement.HasAttribute("IssueInstant") Then
            Return False
        End If

        dateString = assertion.DocumentElement.GetAttribute("IssueInstant")

        If Not IsDate(dateString) Then
            Return False
        End If

        dateAssertion = Convert.ToDateTime(dateString)
        ' A Local time is converted to UTC before it is compared with UtcNow; a time without an
        ' offset stays Unspecified and is compared as if it were already UTC. An assertion issued
        ' 3599 seconds ago passes, and one issued 3601 seconds ago does not.
        If dateAssertion.Kind = DateTimeKind.Local Then dateAssertion = dateAssertion.ToUniversalTime()

        If dateAssertion.AddSeconds(DELAI_VALIDITE_ASSERTION_PS).CompareTo(DateTime.UtcNow) < 0 Then
            Return False
        End If

        Dim subjectNodes As XmlNodeList = assertion.DocumentElement.GetElementsByTagName("Subject")
        If subjectNodes.Count = 0 Then Return False

        Dim childNodeList As XmlNodeList = subjectNodes.Item(0).ChildNodes
        If childNodeList.Count = 0 Then Return False

        ' XmlNode.Value is Nothing for element nodes, so this match can succeed only when the
        ' first child of Subject is a text node.
        If cps_id <> childNodeList.Item(0).Value Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Runs on the form's thread through Invoke. It stops the timeout timer so that the timer
    ''' cannot abort a finished call, then parses the response and calls the stored callback.
    ''' </summary>
    Public Sub adr_thread_exited_on_form_thread()
        adrTimeOutTimer.Stop()
        handle_Adr_Response()
        If Not Nothing Is methode Then methode()
    End Sub
    ''' <summary>
    ''' Handler for AdrService.adr_exit, attached by asynchronous calls. It does nothing while
    ''' killAdrProcess is aborting the thread or once adr_thread has been cleared. Otherwise it
    ''' moves the parse onto synchronizingObject's thread and waits for it through Invoke. Without a
    ''' form, it only clears the thread, and no parse or callback happens.
    ''' </summary>
    Private Sub adr_thread_exited()

        If Not Nothing Is adr_thread AndAlso Not killingProcess Then

            If Not synchronizingObject Is Nothing Then
                Try
                    adr_thread_exited_on_form_thread_callback = AddressOf adr_thread_exited_on_form_thread
                    synchronizingObject.Invoke(adr_thread_exited_on_form_thread_callback)
                Catch ex As Exception
                    ' A failed Invoke becomes a communication error whose text includes the
                    ' exception message.
                    statutAdr = structures_publiques_librairie.statutAdrType.EnErreur
                    erreurAdr = structures_publiques_librairie.adrErreurType.ErreurDeCommunication
                    texteErreurADR = "Erreur lors de la synchronisation du thread : " & ex.Message
                End Try
            End If

            adr_thread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Exited handler for adrProcess. It acts only when the sender has the same handle as the
    ''' current adrProcess and no kill is in progress. A non-zero exit code becomes a communication
    ''' error and leaves adrProcess set. Exit code 0 leads to the parse, the callback and clearing
    ''' adrProcess.
    ''' </summary>
    Private Sub adr_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles adrProcess.Exited
        Dim adrProcessInstance = CType(sender, Process)
        ' Waits up to one second for the process to finish before its exit data is read.
        adrProcessInstance.WaitForExit(1000)
        If Not Nothing Is adrProcess AndAlso adrProcessInstance.Handle = adrProcess.Handle Then
            If Not killingProcess Then

                Console.WriteLine("Exit time:    {0}" + vbCrLf + "Exit code:    {1}" + vbCrLf + "Elapsed time: {2}", adrProcess.ExitTime, adrProcess.ExitCode, 0)
                If Not adrProcess.ExitCode = 0 Then
                    statutAdr = structures_publiques_librairie.statutAdrType.EnErreur
                    erreurAdr = structures_publiques_librairie.adrErreurType.ErreurDeCommunication
                    texteErreurADR = "le processus ADR a retourné le code erreur : " & adrProcess.ExitCode
                    Exit Sub
                End If


                handle_Adr_Response()
                If Not Nothing Is methode Then methode()
                adrProcess = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Aborts the worker thread if there is one. killingProcess is raised around the abort so that
    ''' adr_thread_exited and adr_Exited skip the exit it triggers. The 200 ms pause lets the abort
    ''' unwind before the flag is lowered. adr_thread itself is not cleared here.
    ''' </summary>
    Public Sub killAdrProcess()
        If Not Nothing Is adr_thread Then
            killingProcess = True
            adr_thread.Abort()
            System.Threading.Thread.Sleep(200)
            killingProcess = False
        End If
    End Sub

    ''' <summary>
    ''' Tick of the timeout timer: it stops the timer, aborts the worker and records a timeout
    ''' error. The callback is not called on this path.
    ''' </summary>
    Public Sub adrTimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs) Handles adrTimeOutTimer.Tick
        adrTimeOutTimer.Stop()
        killAdrProcess()
        statutAdr = structures_publiques_librairie.statutAdrType.EnErreur
        erreurAdr = structures_publiques_librairie.adrErreurType.ErreurDeCommunication
        texteErreurADR = "le processus ADR n'a pas retourné d'information dans le temps imparti"
    End Sub

    ''' <summary>
    ''' Turns a date text into yyyyMMdd0000. A text that parses as a date is reformatted directly. A
    ''' ten-character text that does not parse is read by position as jj/mm/aaaa and accepted only
    ''' if isdatelunaire accepts it, with an optional OK/Cancel prompt. Any other text, or Cancel,
    ''' returns an empty string, and with avecConfirmation False no message box is shown.
    ''' </summary>
    Public Function getXMLDateFromText(ByVal dateText As String, ByVal avecConfirmation As Boolean) As String
        If IsDate(dateText) Then
            getXMLDateFromText = CDate(dateText).ToString("yyyyMMdd0000")
        ElseIf Len(dateText) = 10 Then 'jj/mm/aaaa

            Dim date_aaaammjj As String = ""

            ' Characters 7 to 10, 4 to 5 and 1 to 2 are joined in that order, so "jj/mm/aaaa"
            ' becomes "aaaammjj".
            date_aaaammjj = date_aaaammjj + Mid(dateText, 7, 4)
            date_aaaammjj = date_aaaammjj + Mid(dateText, 4, 2)
            date_aaaammjj = date_aaaammjj + Mid(dateText, 1, 2)

            If Not interface_entree_generale_librairie.isdatelunaire(date_aaaammjj) Then
                If avecConfirmation Then
                    MsgBox("Attention : format de date de naissance non valide!")
                End If
                getXMLDateFromText = ""
            Else
                If avecConfirmation Then
                    If MsgBox("Attention : date de naissance -> format de date lunaire!", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        getXMLDateFromText = ""
                        Exit Function
                    End If
                End If

                getXMLDateFromText = date_aaaammjj & "0000"
            End If
        Else
            If avecConfirmation Then
                MsgBox("Attention : format de date de naissance non valide!")
            End If
            getXMLDateFromText = ""
        End If

    End Function


    ''' <summary>
    ''' Starts one call to the service. It stores the callback, aborts any running call and
    ''' optionally initialises the card. It then records the instance identifier and reference date,
    ''' fills AdrService and runs AdrService.ADR_Service, either synchronously or on a background
    ''' thread. parametresAdr is ByRef because forcerAppelDuService can be switched off here.
    ''' </summary>
    Public Sub AppelerAdr(ByRef parametresAdr As TransCAM_Library.structures_publiques_librairie.appelAdrStructure)
        Dim CompterUID As Integer
        Dim vIDNational As String
        Dim versiontc As String
        Dim dateReference As String
        Dim administration_adr As Integer
        Dim vi As String
        Dim catchError As Exception


        methode = parametresAdr.callbackSpecifique
        ' A call still running is aborted before the new one starts, and its exit handlers ignore
        ' that abort.
        killAdrProcess()

        If parametresAdr.useVitale = True Then
            Try
                If Not (ServiceCommon.initialiser_carte_vitale(G_resVitale, CVcompteur)) Then
                    ' When the card cannot be initialised the call stops here, and statutAdr keeps
                    ' its previous value. An exception from the card reader is kept in
                    ' catchError and stops the call too.
                    Return
                End If
            Catch ex As Exception
                catchError = ex
                Return
            End Try
        End If

        ' From here, statutAdr stays EnCoursDExecution until a parse, an error path or the timeout
        ' changes it. The IOException path and the path where the service is disabled leave it
        ' unchanged.
        statutAdr = TransCAM_Library.structures_publiques_librairie.statutAdrType.EnCoursDExecution
        'On teste l'existence d'une entrée UID dan TCE.ini si il n'exisste pas, on cree une valeur par defaut
        vIDNational = Space$(255)
        ' GetPrivateProfileString returns the number of characters copied into the 255-space
        ' buffer. Zero means the key is absent, so a new GUID is written to the ini file for later
        ' calls to reuse; otherwise Left$ trims the buffer to that length.
        CompterUID = GetPrivateProfileString("general", "instanceTranscam", "", vIDNational, 255, TransCAM_Library.structures_publiques_librairie.tcecini)

        If CompterUID = 0 Then
            vIDNational = System.Guid.NewGuid.ToString
            WritePrivateProfileString("general", "instanceTranscam", vIDNational, TransCAM_Library.structures_publiques_librairie.tcecini)
        Else   'OK le conteur est déja cree, on prend la valeur existante
            vIDNational = Left$(vIDNational, CompterUID)
        End If

        ' The version is sent as two two-digit parts, so major 3 and minor 5 give "03.05".
        versiontc = CStr(My.Application.Info.Version.Major.ToString("00")) + "." + CStr(My.Application.Info.Version.Minor.ToString("00"))

        ' handle_Adr_Response uses ADR_refDate to choose the current periods.
        ADR_refDate = parametresAdr.dateReference
        dateReference = parametresAdr.dateReference.ToString("yyyyMMdd0000")

        ' When recuperationResponsesADR is 1 in the ini file, and either encoursagrement is 1 or
        ' the card is a test card, the service call is not forced.
        If GetPrivateProfileint("general", "recuperationResponsesADR", 0, structures_publiques_librairie.tcecini) = 1 AndAlso (structures_publiques_librairie.encoursagrement = 1 Or TransCAM_Library.structures_publiques_cps.carte_de_test) Then
            parametresAdr.forcerAppelDuService = False
        End If


        ' The TLSI folder holds the response and assertion files and is created if it is missing.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") Then
            System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        End If

        Try
            AdrService.useVitale = parametresAdr.useVitale
            AdrService.compteur = CInt(VB6.Format(CVcompteur, "####0"))
            AdrService.nature = ""
            AdrService.versiontc = versiontc
            AdrService.directCall = True
            AdrService.numeroDInstanceLps = vIDNational
            AdrService.forcerAppelDuService = parametresAdr.forcerAppelDuService
            AdrService.nature = ""
            AdrService.numserie = parametresAdr.numserie_vitale
            AdrService.NIR_Assure = parametresAdr.nirAssure
            AdrService.cle_NIR_Assure = parametresAdr.cle_nir_assure
            AdrService.code_Regime = parametresAdr.regime
            AdrService.code_Caisse = parametresAdr.code_caisse
            AdrService.code_Centre = parametresAdr.code_centre
            AdrService.nom_Usuel = ""
            AdrService.nom_Famille = ""
            AdrService.prenom_Beneficiaire = ""
            AdrService.NIR_Beneficiaire = parametresAdr.nir_beneficiaire
            AdrService.cle_NIR_Beneficiaire = parametresAdr.cle_nir_beneficiaire
            AdrService.date_Certification_NIR = parametresAdr.date_certification
            AdrService.date_Naissance = parametresAdr.dateNaissance
            AdrService.rang = parametresAdr.rang
            ' The reference date is sent to the service as dd/MM/yyyy, built from its yyyyMMdd0000
            ' form.
            AdrService.dateReference = getDateText_DD_MM_YYYY_FromXMLDate(dateReference)
            AdrService.type_Carte = structures_publiques_cps.bloc1cps.Fields(0)
            AdrService.type_Id_National = structures_publiques_cps.bloc1cps.Fields(1)
            AdrService.id_National = structures_publiques_cps.bloc1cps.Fields(2)
            ' An id_National starting with 99 marks the card as a test card. The ini check above
            ' has already run, so this flag affects later calls.
            If Left(AdrService.id_National, 2) = "99" Then
                TransCAM_Library.structures_publiques_cps.carte_de_test = True
            End If
            AdrService.cle_Id_National = structures_publiques_cps.bloc1cps.Fields(3)
            AdrService.nom_Patronymique = structures_publiques_cps.bloc1cps.Fields(5)
            AdrService.prenom_Usuel = structures_publiques_cps.bloc1cps.Fields(6)
            AdrService.identifiant_Type = structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(8)
            AdrService.cle_Identifiant_Type = structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(9)
            AdrService.code_specialite = structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13)
        Catch e As System.IO.IOException
            ' Only an IOException is caught here. It is logged, and the call stops with no parse
            ' and no callback.
            If e.InnerException Is Nothing Then
                Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans appeler ADR  : " & e.Message & " " & e.StackTrace)
            Else
                Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans la appeler ADR  : " & e.Message & " " & e.InnerException.Message & " " & e.StackTrace)
            End If
            Return
        End Try

        ' activer_Adr defaults to 1. The call goes ahead only when the DLL checked below exists in
        ' the application folder and this switch is 1; otherwise the method ends with nothing
        ' started.
        administration_adr = GetPrivateProfileint("general", "activer_Adr", 1, structures_publiques_librairie.tcecini)

        vi = My.Application.Info.DirectoryPath

        If (Dir(vi & "\LordeRia.dll") <> "" And administration_adr = 1) Then

            'Delete Adr XML response if it exists
            If Dir(vi & "\TLSI\ADRResponse.xml") <> "" Then
                ' The old response file is removed so that a call which writes nothing is reported
                ' as an unreadable answer rather than parsed from old data.
                System.IO.File.Delete(vi & "\TLSI\ADRResponse.xml")
            End If



            adr_thread = New Threading.Thread(AddressOf AdrService.ADR_Service)
            ' A background thread does not keep the application alive when it exits.
            adr_thread.IsBackground = True

            ' Synchronous mode: no form is used and the caller's thread waits up to 15000 ms. A
            ' thread still running after that is aborted and given 100 ms more. The response is
            ' then parsed and the callback run on the caller's thread, whatever the outcome.
            If parametresAdr.synchrone Then

                synchronizingObject = Nothing

                adr_thread.Start()

                Try
                    If Not adr_thread.Join(15000) Then

                        killAdrProcess()
                        adr_thread.Join(100)

                    End If
                Catch ex As Exception
                    If ex.InnerException Is Nothing Then
                        Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans appeler ADR : " & ex.Message & " " & ex.StackTrace)
                    Else
                        Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans appeler ADR  : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace)
                    End If
                End Try

                handle_Adr_Response()
                If Not Nothing Is methode Then methode()

                adr_thread = Nothing


                Return
            End If


            ' Asynchronous mode: the PS assertion is checked against the identifier type joined
            ' with the identifier. The exit handler is attached, and the form that will run the
            ' parse is recorded before the thread starts.
            assertionPsValide = isAssertionPsValide(TransCAM_Library.structures_publiques_cps.bloc1cps.Fields(1) & TransCAM_Library.structures_publiques_cps.bloc1cps.Fields(2))

            AddHandler AdrService.adr_exit, AddressOf adr_thread_exited

            synchronizingObject = parametresAdr.synchronizingObject

            adr_thread.Start()


            ' The 4000 ms timeout is armed only when the assertion is still valid; otherwise the
            ' call waits for adr_exit with no timer.
            If assertionPsValide Then
                adrTimeOutTimer.Interval = 4000
                adrTimeOutTimer.Start()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the PS card only when the holder code has four numeric characters, and returns without
    ''' reading otherwise. Exceptions from the reader are logged and not rethrown.
    ''' </summary>
    Public Sub lireCartePS(ByVal g_cps As String, ByVal g_resVitale As String, ByVal code_porteur As String)
        If code_porteur.Length <> 4 Or Not IsNumeric(code_porteur) Then Return

        Try
            ServiceCommon.lireCartePS_Internal(g_cps, g_resVitale, code_porteur)
        Catch e As Exception
            If e.InnerException Is Nothing Then
                Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans lireCartePS: " & e.Message & " " & e.StackTrace)
            Else
                Call TransCAM_Library.interface_entree_generale_librairie.Log("exception dans lireCartePS : " & e.Message & " " & e.InnerException.Message & " " & e.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asynchronous entry point for one beneficiary of the card held in VITALE. It returns False
    ''' and does nothing when benec is already currentAdrBeneficiaire, because that index is set
    ''' before every call. Otherwise it resets the previous results from the card, builds the
    ''' parameters and starts AppelerAdr. True means only that the call was started; results arrive
    ''' through retour_adr on parentForm's thread once the answer is parsed.
    ''' </summary>
    Public Function appel_adr(ByRef parentForm As Form, ByRef retour_adr As BasicCallbackMethode, ByVal benec As Integer, ByVal dateReference As Date, Optional ByVal useVitale As Boolean = True) As Boolean
        If currentAdrBeneficiaire = benec Then
            appel_adr = False
            Exit Function
        End If

        currentAdrBeneficiaire = benec

        'reset les dernieres reponses adr
        'BT142348

        'Enlever les infos du dernier appel adr
        initializeADRMutuelleFromVitale(False)
        initializeADRStructuresFromVitale(False)


        Dim parametresAdr As New TransCAM_Library.structures_publiques_librairie.appelAdrStructure

        parametresAdr.nirAssure = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        parametresAdr.cle_nir_assure = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        parametresAdr.dateNaissance = TransCAM_Library.structures_publiques_cartevitale.VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
        parametresAdr.dateReference = (dateReference)
        parametresAdr.regime = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_CODE_REGIME)
        parametresAdr.code_caisse = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        parametresAdr.code_centre = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        parametresAdr.rang = TransCAM_Library.structures_publiques_cartevitale.VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
        parametresAdr.useVitale = useVitale
        parametresAdr.numserie_vitale = TransCAM_Library.structures_publiques_cartevitale.VITALE.assure.Fields(VITALE_NUMERO_SERIE)
        'BT147016 : ce qui est retourné par la Vitale lecture physique
        parametresAdr.nir_beneficiaire = TransCAM_Library.structures_publiques_cartevitale.VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE)
        ' A missing certified NIR is sent as an empty string.
        If parametresAdr.nir_beneficiaire Is Nothing Then
            parametresAdr.nir_beneficiaire = ""
        End If
        parametresAdr.cle_nir_beneficiaire = TransCAM_Library.structures_publiques_cartevitale.VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE)


        If useVitale Then
            'BT-UR-00154808
            'En lecture physique, retourner nothing pour le champ "NirCertifie" "DateDeCertificationDuNir " exemple ci-dessous
            'Dans ce cas, on ne laisse pas ("00000000")
            parametresAdr.date_certification = ""

        Else
            ' Without the card, the stored certification date is sent as it is, unless it is
            ' numeric and equal to zero; an all-zero value such as "00000000" is sent empty. A
            ' numeric text too large for Int64 also becomes empty through the Catch.
            parametresAdr.date_certification = TransCAM_Library.structures_publiques_cartevitale.VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE)
            If IsNumeric(parametresAdr.date_certification) Then
                Try
                    If Convert.ToInt64(parametresAdr.date_certification) = 0 Then
                        parametresAdr.date_certification = ""
                    End If
                Catch ez As Exception
                    parametresAdr.date_certification = ""
                End Try
            End If
        End If

        parametresAdr.synchronizingObject = parentForm
        parametresAdr.callbackSpecifique = retour_adr
        ' Calls made from here are always asynchronous and always ask to force the service, unless
        ' the ini switch in AppelerAdr turns forcing off.
        parametresAdr.synchrone = False
        parametresAdr.forcerAppelDuService = True

        AppelerAdr(parametresAdr)

        appel_adr = True

    End Function

End Module
