' Calls the ADR rights service for one beneficiary and turns its XML answer into the shared ADR_*
' blocks and the status fields of Structures_publiques_services. AppelerAdr, usually reached
' through appel_adr, aborts any call still running, fills the shared AdrService inputs, deletes
' the old TLSI\ADRResponse.xml and starts AdrService.ADR_Service on a background thread. In
' synchronous mode the caller waits up to 15 seconds and then parses the file itself. Otherwise
' the adr_exit event is marshalled onto the caller's form, where handle_Adr_Response parses the
' file and the stored callback methode runs, while a 4-second timer may abort the thread.
' handle_Adr_Response tests every period against ADR_refDate and sets statutAdr to Succès only
' when it reaches its last line. Option Compare Text makes every = comparison of strings below
' case-insensitive.
Option Compare Text
Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices


''' <summary>
''' All state is module-level and shared, so only one ADR call is handled at a time: each AppelerAdr
''' aborts the running thread, and every parse rewrites the same fields.
''' </summary>
Public Module accesAdr

    ''' <summary>
    ''' Blocks rebuilt by handle_Adr_Response for each answer; they start as copies of the card's
    ''' blocks in VITALE and are then overwritten field by field from the XML.
    ''' </summary>
    Public ADR_beneficiaire As SSVBloc = New SSVBloc
    Public ADR_assure As SSVBloc = New SSVBloc
    ''' <summary>
    ''' Start and end of the coverage period that contains ADR_refDate, each as eight date digits
    ''' followed by 0000; left empty when no PERIODESDECODECOUVERTURE period contains the reference
    ''' date.
    ''' </summary>
    Public ADR_debutCouverture As String = ""
    Public ADR_finCouverture As String = ""
    Public ADR_nbPerCc As Integer = 0
    ''' <summary>
    ''' ADR_percc, ADR_perdAmo and the mutual arrays are used from index 1: each new period grows
    ''' its array to the new count, so index 0 stays empty and the count equals the last filled
    ''' index.
    ''' </summary>
    Public ADR_percc() As SSVBloc
    Public ADR_amoFamille As SSVBloc
    Public ADR_nbPerAmo As Integer = 0
    Public ADR_perdAmo() As SSVBloc
    ''' <summary>
    ''' ADR_nbrufcomp counts every complementary guarantee code read from the answer, while
    ''' ADR_rufcomp holds only the last one.
    ''' </summary>
    Public ADR_nbrufcomp As Integer = 0
    Public ADR_rufcomp As SSVBloc
    ''' <summary>
    ''' Organisation code of the work-accident case, built by concatenating regime, caisse and
    ''' centre.
    ''' </summary>
    Public ADR_organismeAT As String = ""
    Public ADR_accidentTravail As SSVBloc = New SSVBloc
    ''' <summary>
    ''' Four slots: slot 0 receives the default work-accident support code and slots 1 and 2 the
    ''' codes of the first two declared accidents (index ADR_nbAt + 1).
    ''' </summary>
    Public ADR_codePresentationSupportAmoAT(3) As String
    Public ADR_nbAt As Integer = 0
    ''' <summary>
    ''' ADR_VITALE_* hold the card's own values, taken by appel_adr before the call.
    ''' handle_Adr_Response never writes them, so they remain available beside the ADR_* answer.
    ''' </summary>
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
    ''' Reference date against which every period in the answer is tested; set from dateReference
    ''' near the start of AppelerAdr.
    ''' </summary>
    Public ADR_refDate As Date
    Private Const DELAI_VALIDITE_ASSERTION_PS As Integer = 3600
    Private Const DELAI_VALIDITE_ASSERTION_VITALE As Integer = 1200
    ''' <summary>
    ''' Time of the last parse, set at the top of handle_Adr_Response even when the parse then
    ''' fails.
    ''' </summary>
    Public dateInterrogationADR As DateTime

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the thread that runs the message loop, so the timeout
    ''' handler runs on the UI thread.
    ''' </summary>
    Private WithEvents adrTimeOutTimer As New System.Windows.Forms.Timer()
    Private assertionPsValide As Boolean = False
    Private assertionVitaleValide As Boolean = False
    ''' <summary>
    ''' Raised by killAdrProcess around an abort so that adr_thread_exited and adr_Exited ignore the
    ''' exit that the abort causes.
    ''' </summary>
    Private killingProcess As Boolean = False
    Public WithEvents adrProcess As Diagnostics.Process = Nothing
    ''' <summary>
    ''' Form whose thread runs the exit handling; set to Nothing for synchronous calls.
    ''' </summary>
    Public synchronizingObject As System.Windows.Forms.Form = Nothing

    Private adr_thread As Thread = Nothing
    ''' <summary>
    ''' Caller's callback, stored by AppelerAdr and invoked after parsing or after an error reported
    ''' by signalerErreurAppel.
    ''' </summary>
    Dim methode As BasicCallbackMethode
    Dim adr_thread_exited_on_form_thread_callback As BasicCallbackMethode

    ''' <summary>
    ''' Opens the CPS card's signature session with its holder code once the library has read the
    ''' card. Only a four-digit numeric holder code is passed on; anything else returns silently.
    ''' </summary>
    Public Sub lireCartePS(ByVal g_cps As String, ByVal g_resVitale As String, ByVal code_porteur As String)
        ' Or evaluates both sides. A holder code that is not exactly four characters long, or that
        ' IsNumeric rejects, ends the call before the library is reached.
        If code_porteur.Length <> 4 Or Not IsNumeric(code_porteur) Then Return

        Try
            ServiceCommon.lireCartePS_Internal(g_cps, g_resVitale, code_porteur)
        Catch e As Exception
            ' Exceptions from the library are logged, with the inner message when there is one,
            ' and are not rethrown, so the caller gets no sign of failure.
            If e.InnerException Is Nothing Then
                Log("exception dans lireCartePS: " & e.Message & " " & e.StackTrace)
            Else
                Log("exception dans lireCartePS : " & e.Message & " " & e.InnerException.Message & " " & e.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Both arguments are ignored: every change of regime or caisse is accepted.
    ''' </summary>
    Public Function accepteUnChangementDeRegimeOuCaisseAvecAdr(regime As String, caisse As String) As Boolean
        Return True
    End Function

    '-----------------------------------------------------------------------
    ' la méthode permet de trouver la position de digits au sein d'une chaine
    '-----------------------------------------------------------------------
    Public sub GetIndexesOfNumber(byval str as string, byref begin as integer, byref endNb as integer)

        ' begin and endNb are 0-based, and endNb is the index just past the last digit of the
        ' first run of digits. Example: for a text made of 12345 followed by a space and a town,
        ' begin is 0 and endNb is 5.
        begin = -1
        endNb = -1
        Dim index As Integer
        For index = 0 To str.Length - 1
            If IsNumeric(str.Substring(index, 1)) Then
                begin = index
                Exit For
            End If
        Next
        ' With no digit found both stay -1, their difference is 0, and the caller extracts no
        ' postal code.
        If begin < 0 Then Exit Sub

        ' index still points at the first digit here, because Exit For leaves it unchanged; the
        ' loop then walks the run of digits. A run that reaches the end of the string gives endNb
        ' equal to its length.
        While index < str.Length AndAlso IsNumeric(str.Substring(index, 1))
            index += 1
        End While
        endNb = index

    End Sub

    ''' <summary>
    ''' Expects eight date digits followed by 0000, the form made by ToString("yyyyMMdd0000"). Mid
    ''' is 1-based: characters 7-8, 5-6 and 1-4 give day, month and year, which are joined with
    ''' slashes.
    ''' </summary>
    Public Function getDateText_DD_MM_YYYY_FromXMLDate(xmlDate As String) As String
        Return Mid(xmlDate, 7, 2) + "/" + Mid(xmlDate, 5, 2) + "/" + Mid(xmlDate, 1, 4)
    End Function

    ''' <summary>
    ''' Called when the answer has no Reponse element. Only the first error element is read, and its
    ''' code is upper-cased before it is compared.
    ''' </summary>
    Private Sub gererLesRetoursEnErreur(ByRef doc As XmlDocument)
        'gerer la cas ou le xml retourne est une erreur
        Dim listeErreurs As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("error")

        If listeErreurs.Count <> 0 Then

            Dim codeErreur As String = ""
            Dim messageErreur As String = ""
            Dim erreur As System.Xml.XmlNode = listeErreurs.Item(0)
            Dim detailErreur As System.Xml.XmlNode

            For Each detailErreur In erreur.ChildNodes

                If detailErreur.LocalName = "code" Then
                    codeErreur = detailErreur.InnerText.ToUpper()
                ElseIf detailErreur.LocalName = "message" Then
                    messageErreur = detailErreur.InnerText
                End If

            Next
            ' Any other code, including an empty one when the error element has no code child, is
            ' reported as a communication error carrying the service's message.
            If codeErreur = "SIRAM_80" Then
                '80 = Pas d'assuré social trouvé pour  le nir fourni en entrée .... ce n'est pas une veritable erreur
                Structures_publiques_services.texteErreurADR = messageErreur
                Structures_publiques_services.statutAdr = statutAdrType.PAS_D_ASSERTION_DISPONIBLE

            Else
                Structures_publiques_services.statutAdr = statutAdrType.EnErreur
                Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
                Structures_publiques_services.texteErreurADR = messageErreur
            End If
            Exit Sub
        End If

        ' Reached only when the document has neither a Reponse nor an error element.
        Structures_publiques_services.statutAdr = statutAdrType.EnErreur
        Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
        Structures_publiques_services.texteErreurADR = "message de retour du service illisible"

    End Sub

    ''' <summary>
    ''' A Nothing input is treated as empty, and spaces are removed before matching. Matching is
    ''' then exact, so "1" is not "01" and returns situation inconnue; handle_Adr_Response relies on
    ''' the aucune result to store an empty code.
    ''' </summary>
    Public Function getSituationParticuliereText(situationParticuliere As String) As String

        If situationParticuliere = Nothing Then
            situationParticuliere = ""
        End If

        situationParticuliere = situationParticuliere.Replace(" ", "")

        If situationParticuliere = "" Or situationParticuliere = "0" Or situationParticuliere = "00" Then
            Return "aucune"
        ElseIf (situationParticuliere = "01") Then
            Return "C2S gérée par la caisse"
        ElseIf (situationParticuliere = "02") Then
            Return "C2S géree par un organisme complémentaire en gestion unique"
        ElseIf (situationParticuliere = "03") Then
            Return "C2S géree par un organisme complémentaire en gestion séparée"
        ElseIf (situationParticuliere = "10") Then
            Return "Sortant de C2S"
        ElseIf (situationParticuliere = "11") Then
            Return "Bénéficiaire ACS"
        ElseIf (situationParticuliere = "12") Then
            Return "ACS A"
        ElseIf (situationParticuliere = "13") Then
            Return "ACS B"
        ElseIf (situationParticuliere = "14") Then
            Return "ACS C"
        End If

        Return "situation inconnue"

    End Function

    ''' <summary>
    ''' Accepts an empty code and the codes 01-03 and 10-14; "0" and "00" return False, but
    ''' handle_Adr_Response never passes them because it stores "" for those. The argument must not
    ''' be Nothing, since Replace is called on it directly.
    ''' </summary>
    Public Function situationParticuliereValide(situationParticuliere As String) As Boolean

        situationParticuliere = situationParticuliere.Replace(" ", "")
        If (situationParticuliere = "") Then
            Return True
        ElseIf (situationParticuliere = "01" Or situationParticuliere = "02" Or situationParticuliere = "03") Then
            Return True
        ElseIf (situationParticuliere = "10") Then
            Return True
        ElseIf (situationParticuliere = "11") Then
            Return True
        ElseIf (situationParticuliere = "12" Or situationParticuliere = "13" Or situationParticuliere = "14") Then
            Return True
        End If


        Return False

    End Function

    ''' <summary>
    ''' An empty or non-numeric code fails IsNumeric and gives False. A numeric code passes only
    ''' from 0 to 3, so "4" is rejected and "03" passes as 3.
    ''' </summary>
    Public Function codeAldValide(codeAld As String) As Boolean
        If Not (IsNumeric(codeAld)) Then
            Return False
        End If

        Dim id As Integer = Convert.ToInt32(codeAld)

        If (id >= 0) And (id <= 3) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Parses TLSI\ADRResponse.xml, the file written by the service thread. Each early Exit Sub
    ''' leaves statutAdr at EnErreur with erreurAdr and texteErreurADR set, and blocks filled so far
    ''' keep their values; Succès is set only at the end.
    ''' </summary>
    Public Sub handle_Adr_Response()

        dateInterrogationADR = DateTime.Now()

        'remise a zero des infos ADR
        ADR_nbAt = 0
        ' Counters and complementary arrays are reset so that no period from the previous answer
        ' survives; the arrays are regrown from index 1 below.
        ADR_nbPerCc = 0
        ADR_nbPerAmo = 0
        If (ADR_infosComplementaires Is Nothing) Then
            ADR_infosComplementaires = New infosComplementairesBase()
        End If
        ADR_infosComplementaires.nbPerMutuelle = 0
        ADR_nbrufcomp = 0
        ADR_infosComplementaires.mutuelles = Nothing
        ADR_infosComplementaires.permuts = Nothing
        ADR_rufcomp = Nothing

        chargerconstcommedroitsvitaleunquarante()

        ' The array has 19 slots but FieldsCount is 18, and only slots 0 to 17 are copied from the
        ' card.
        ADR_beneficiaire.Fields = New String(18) {}
        ADR_beneficiaire.FieldsCount = 18
        ADR_beneficiaire.Type = 104

        Dim index As Int16

        If VITALE.benef IsNot Nothing Then
            ' The card beneficiary at currentAdrBeneficiaire seeds the block only when it has
            ' exactly 18 fields. Otherwise every field starts as Nothing and only the elements
            ' present in the answer fill it.
            If VITALE.benef(currentAdrBeneficiaire).FieldsCount = 18 Then
                For index = 0 To ADR_beneficiaire.FieldsCount - 1
                    ADR_beneficiaire.Fields(index) = VITALE.benef(currentAdrBeneficiaire).Fields(index)
                Next
            End If
        End If

        ADR_assure.Fields = New String(14) {}
        ADR_assure.FieldsCount = 14
        ADR_assure.Type = 101

        ' The insured block is seeded the same way, and only when the card block has exactly 14
        ' fields.
        If VITALE.assure.FieldsCount = 14 Then
            For index = 0 To ADR_assure.FieldsCount - 1
                ADR_assure.Fields(index) = VITALE.assure.Fields(index)
            Next

        End If
        ' Visual Basic compares Nothing equal to "", so a field that was never set also gets the
        ' default A.
        If ADR_assure.Fields(VITALE_TYPE_IDENTIFICATION) = "" Then ADR_assure.Fields(VITALE_TYPE_IDENTIFICATION) = "A"

        If ADR_infos Is Nothing Then ADR_infos = New infosGeneralesPatient()
        'initialisation des infos utiles:

        ADR_infos.codeSituationParticuliere = ""
        ADR_infos.codeSituation = ""
        ADR_infos.codeAld = ""
        ADR_debutCouverture = ""
        ADR_finCouverture = ""
        ADR_infosComplementaires.PieceJustificative = ""
        ADR_infosComplementaires.Num_OrganismeComplementaire = ""
        ADR_infosComplementaires.ServiceSTS = ""
        ADR_infosComplementaires.Mode_AMC = ""
        ADR_infos.rue = ""
        ADR_infos.codePostal = ""
        ADR_infos.ville = ""
        ADR_infos.DroitsAMO = True
        ADR_infos.nomFamille = ""
        ADR_infos.nomUsuel = ""
        ADR_infos.prenom = ""
        ADR_infos.dateDeNaissance = ""
        ADR_infos.adresse_ligne1 = ""
        ADR_infos.adresse_ligne4 = ""
        ADR_infos.adresse_ligne5 = ""
        ADR_infos.intituleAdresse = ""
        ADR_infos.rue = ""
        ADR_organismeAT = ""

        ' The work-accident and AMO family blocks are emptied with FieldsCount 0; their arrays are
        ' allocated by the first matching element.
        ADR_accidentTravail.Fields = New String(0) {}
        ADR_accidentTravail.FieldsCount = 0
        ADR_accidentTravail.Type = 103
        ADR_amoFamille.FieldsCount = 0
        ADR_amoFamille.Type = 102 'portage de la ssv amo famille

        Dim doc As XmlDocument = New XmlDocument()
        ' With no XmlResolver, Load does not fetch DTDs or external entities referenced by the
        ' file.
        doc.XmlResolver = Nothing
        Try
            ' AppelerAdr deleted this file before starting the thread, so a missing file means
            ' this run wrote no answer, and the catch reports an error instead of reading an older
            ' file.
            doc.Load(cheminInstanceApplication + "\TLSI\ADRResponse.xml")
        Catch ex As Exception
            Structures_publiques_services.statutAdr = statutAdrType.EnErreur
            Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
            Structures_publiques_services.texteErreurADR = "message de retour du service illisible"
            Exit Sub
        End Try

        ' Reponse is looked up first without a namespace, then in the urn:ir:se_info_adr
        ' namespace; only the first match is parsed.
        Dim listereponse As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("Reponse")
        If listereponse.Count = 0 Then
            listereponse = doc.DocumentElement.GetElementsByTagName("Reponse", "urn:ir:se_info_adr")
            If listereponse.Count = 0 Then
                gererLesRetoursEnErreur(doc)
                Exit Sub
            End If
        End If
        ' Set once a PERIODESDROITSAMO element is read; otherwise a default open-ended AMO period
        ' is appended after the loop.
        Dim mettreApresLesSitParticulieres As Boolean
        Dim champsCumules As String
        Dim maReponse As Xml.XmlNode
        Dim monNoeud As Xml.XmlNode
        Dim detailNoeud As Xml.XmlNode
        Dim detailDetail As Xml.XmlNode
        mettreApresLesSitParticulieres = False
        maReponse = listereponse.Item(0)
        ' Only the BeneficiaireDeSoins children of the Reponse are read; every other top-level
        ' element is skipped.
        For Each monNoeud In maReponse.ChildNodes
            If monNoeud.LocalName = "BeneficiaireDeSoins" Then
                For Each detailNoeud In monNoeud.ChildNodes
                    ' Names are upper-cased and compared with upper-case constants, so the casing
                    ' of element names does not matter.
                    champsCumules = detailNoeud.LocalName.ToUpper()

                    If champsCumules = "NOMDEFAMILLE" Then
                        ' Names are trimmed and cut to 27 characters; the address lines below are
                        ' cut to 32 characters without trimming. Each value goes both to ADR_infos
                        ' and to the matching beneficiary field.
                        ADR_infos.nomFamille = Left(Trim(detailNoeud.InnerText), 27)
                        ADR_beneficiaire.Fields(VITALE_NOM_PATRO) = Left(Trim(detailNoeud.InnerText), 27)
                    ElseIf champsCumules = "NOMUSUEL" Then
                        ADR_infos.nomUsuel = Left(Trim(detailNoeud.InnerText), 27)
                        ADR_beneficiaire.Fields(VITALE_NOM_USUEL) = Left(Trim(detailNoeud.InnerText), 27)
                    ElseIf champsCumules = "PRENOM" Then
                        ADR_infos.prenom = Left(Trim(detailNoeud.InnerText), 27)
                        ADR_beneficiaire.Fields(VITALE_PRENOM) = Left(Trim(detailNoeud.InnerText), 27)
                    ElseIf champsCumules = "ADRESSELIGNE2" Then
                        ADR_infos.adresse_ligne1 = Left(detailNoeud.InnerText, 32)
                        ADR_beneficiaire.Fields(VITALE_ADRESSE) = Left(detailNoeud.InnerText, 32)
                    ElseIf champsCumules = "ADRESSELIGNE3" Then
                        ADR_infos.intituleAdresse = Left(detailNoeud.InnerText, 32)
                        ADR_beneficiaire.Fields(VITALE_ADRESSE2) = Left(detailNoeud.InnerText, 32)
                    ElseIf champsCumules = "ADRESSELIGNE4" Then
                        ADR_infos.rue = Left(detailNoeud.InnerText, 32)
                        ADR_beneficiaire.Fields(VITALE_ADRESSE3) = Left(detailNoeud.InnerText, 32)
                    ElseIf champsCumules = "ADRESSELIGNE5" Then
                        ADR_infos.adresse_ligne4 = Left(detailNoeud.InnerText, 32)
                        ADR_beneficiaire.Fields(VITALE_ADRESSE4) = Left(detailNoeud.InnerText, 32)
                    ElseIf champsCumules = "ADRESSELIGNE6" Then
                        ADR_infos.adresse_ligne5 = Left(detailNoeud.InnerText, 32)
                        ADR_beneficiaire.Fields(VITALE_ADRESSE5) = Left(detailNoeud.InnerText, 32)

                        '------------------------------------------------------------------------------------------------
                        '	9/07/2018 - SAP 48548 - récupération du code postal et de la ville a partir de la ligne 6
                        '------------------------------------------------------------------------------------------------
                        ADR_infos.ville = Left(detailNoeud.InnerText, 32)
                        ' The last address line is split only when its first run of digits is
                        ' exactly five long: that run becomes the postal code and the town starts
                        ' two characters after it. With any other run length, ville keeps the
                        ' whole line and codePostal stays empty.
                        Dim begin As Integer = -1, endNb As Integer = -1
                        GetIndexesOfNumber(ADR_infos.ville, begin, endNb)
                        ' Example: for ABC 12345 TOWN, begin is 4 and endNb is 9, so Mid from
                        ' position 5 for 5 characters gives 12345, and Mid from position 11 gives
                        ' TOWN.
                        If (endNb - begin) = 5 Then
                            ADR_infos.codePostal = Mid(ADR_infos.ville, begin + 1, endNb - begin)
                            ADR_infos.ville = Mid(ADR_infos.ville, endNb + 2, ADR_infos.ville.Length)
                        End If
                        '------------------------------------------------------------------------------------------------
                        '------------------------------------------------------------------------------------------------

                    ElseIf champsCumules = "DATEDENAISSANCE" Then

                        Try
                            ' The text goes through Visual Basic's implicit conversion to
                            ' DateTime. When that fails, the fallback takes characters 0-3, 5-6
                            ' and 8-9 as year, month and day, which assumes year first with single
                            ' separators.
                            Dim dd As DateTime = detailNoeud.InnerText
                            ADR_infos.dateDeNaissance = dd.ToString("yyyyMMdd0000")
                        Catch ex1 As Exception
                            'patch temporaire : adr retourne une date sans 0 devant le jour
                            ADR_infos.dateDeNaissance = detailNoeud.InnerText.Substring(0, 4) + detailNoeud.InnerText.Substring(5, 2) + detailNoeud.InnerText.Substring(8, 2) + "0000"

                        End Try
                        ' Stored in the beneficiary block in the same form: eight date digits
                        ' followed by 0000.
                        ADR_beneficiaire.Fields(VITALE_DATE_NAISSANCE) = ADR_infos.dateDeNaissance

                    ElseIf champsCumules = "NIRCERTIFIE" Then
                        For Each detailDetail In detailNoeud.ChildNodes
                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "NUM" Then
                                ADR_beneficiaire.Fields(VITALE_NIR_CERTIFIE) = detailDetail.InnerText

                            ElseIf detailDetailChampCumule = "CLE" Then
                                ADR_beneficiaire.Fields(VITALE_CLE_NIR_CERTIFIE) = detailDetail.InnerText

                            End If
                        Next ' Fin de boucle des nœuds situés à deux niveaux
                    ElseIf champsCumules = "DATEDECERTIFICATIONDUNIR" Then
                        ' Converted the same way as the birth date but with no fallback, so text
                        ' that does not convert throws out of handle_Adr_Response.
                        Dim dd As DateTime = detailNoeud.InnerText
                        ADR_beneficiaire.Fields(VITALE_DATE_NIR_CERTIFIE) = dd.ToString("yyyyMMdd0000")
                    ElseIf champsCumules = "SITUATIONADMINISTRATIVEAMO" Then
                        For Each detailDetail In detailNoeud.ChildNodes
                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "RANGDENAISSANCE" Then
                                ADR_infos.rang = detailDetail.InnerText
                                ADR_beneficiaire.Fields(VITALE_RANG_GEMELLAIRE) = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CODEQUALITE" Then
                                ADR_infos.qualite = detailDetail.InnerText
                                ADR_beneficiaire.Fields(VITALE_QUALITE) = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CODEEXISTENCEDECLARATIONDEMTT" Then
                                ' A value of 1 sets ADR_existenceDeclarationMedecinTraitant to
                                ' False, and any other value, including an empty one, sets it to
                                ' True; the raw value is kept in VITALE_RUF_AMO.
                                If detailDetail.InnerText = "1" Then
                                    ADR_existenceDeclarationMedecinTraitant = False
                                Else
                                    ADR_existenceDeclarationMedecinTraitant = True
                                End If
                                ADR_beneficiaire.Fields(VITALE_RUF_AMO) = detailDetail.InnerText
                            End If
                        Next ' Fin de boucle des nœuds situés à deux niveaux

                    ElseIf champsCumules = "ASSURE" Then
                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "NIRASSURE" Then

                                For Each detailDetailDetail As Xml.XmlNode In detailDetail.ChildNodes

                                    Dim detailDetailDetailChampCumule As String = detailDetailDetail.LocalName.ToUpper()

                                    If detailDetailDetailChampCumule = "NUM" Then
                                        ADR_assure.Fields(VITALE_NUMERO_IMMAT) = detailDetailDetail.InnerText

                                    ElseIf detailDetailDetailChampCumule = "CLE" Then
                                        ADR_assure.Fields(VITALE_CLE_MATRICULE) = detailDetailDetail.InnerText

                                    End If
                                Next ' Fin de boucle des nœuds situés à trois niveaux

                            ElseIf detailDetailChampCumule = "CODEGESTIONAMASSURE" Then
                                ' The text of CODEGESTIONAMASSURE is not read: both targets are
                                ' emptied whenever the element is present.
                                ADR_infos.code_gestion = ""
                                ADR_assure.Fields(VITALE_CODE_GESTION) = ""

                            ElseIf detailDetailChampCumule = "SERVICEAMOFAMILLE" Then
                                ' The AMO family block is allocated once per answer, with four
                                ' slots and FieldsCount 3. A later SERVICEAMOFAMILLE element
                                ' overwrites the same slots 0 to 2.
                                If ADR_amoFamille.FieldsCount = 0 Then
                                    ADR_amoFamille.Fields = New String(3) {}

                                    ADR_amoFamille.FieldsCount = 3
                                End If
                                For Each detailDetailDetail As Xml.XmlNode In detailDetail.ChildNodes

                                    Dim detailDetailDetailChampCumule As String = detailDetailDetail.LocalName.ToUpper()

                                    If detailDetailDetailChampCumule = "CODESERVICEAMOFAMILLE" Then
                                        ADR_amoFamille.Fields(0) = detailDetailDetail.InnerText
                                    ElseIf detailDetailDetailChampCumule = "DATEDEDEBUTDESERVICEAMOFAMILLE" Then
                                        ADR_amoFamille.Fields(1) = detailDetailDetail.InnerText
                                    ElseIf detailDetailDetailChampCumule = "DATEDEFINDESERVICEAMOFAMILLE" Then
                                        ADR_amoFamille.Fields(2) = detailDetailDetail.InnerText
                                    End If
                                Next

                            ElseIf detailDetailChampCumule = "ORGANISMEAMO" Then
                                For Each detailDetailDetail As Xml.XmlNode In detailDetail.ChildNodes

                                    Dim detailDetailDetailChampCumule As String = detailDetailDetail.LocalName.ToUpper()

                                    If detailDetailDetailChampCumule = "CODEREGIME" Then
                                        ADR_infos.regime = detailDetailDetail.InnerText
                                        ADR_assure.Fields(VITALE_CODE_REGIME) = detailDetailDetail.InnerText
                                    ElseIf detailDetailDetailChampCumule = "CODECAISSEGESTIONNAIRE" Then
                                        ADR_infos.caisse = detailDetailDetail.InnerText
                                        ADR_assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = detailDetailDetail.InnerText
                                    ElseIf detailDetailDetailChampCumule = "CODECENTREGESTIONNAIRE" Then
                                        ADR_infos.centre = detailDetailDetail.InnerText
                                        ADR_assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = detailDetailDetail.InnerText
                                    ElseIf detailDetailDetailChampCumule = "CODEPRESENTATIONSUPPORTAMO" Then
                                        ' The presentation code goes only to
                                        ' ADR_codePresentationSupportAmo, while regime, caisse and
                                        ' centre go to both ADR_infos and ADR_assure.
                                        ADR_codePresentationSupportAmo = detailDetailDetail.InnerText
                                    End If
                                Next
                            End If
                        Next

                    ElseIf champsCumules = "SITUATIONPARTICULIERE" Then

                        ' Defaults for a missing start or end make the period open-ended. The
                        ' strings are converted with the current culture, which must read day
                        ' first for 31/12/3999 to parse.
                        Dim DateDebut As Date = "01/01/1800"
                        Dim DateFin As Date = "31/12/3999"
                        Dim codeSitPart As String = ""

                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "CODESITUATIONPARTICULIERE" Then
                                codeSitPart = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CODESUPPORTSITUATIONPARTICULIERE" Then
                                'on ne fait rien
                            ElseIf detailDetailChampCumule = "DATEDEDEBUTDELASITUATIONPARTICULIERE" Then
                                DateDebut = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "DATEDEFINDELASITUATIONPARTICULIERE" Then
                                DateFin = detailDetail.InnerText
                            End If
                        Next ' Fin de boucle des nœuds situés à deux niveaux

                        ' The beneficiary fields keep the last SITUATIONPARTICULIERE element read,
                        ' whether or not it covers the reference date.
                        ADR_beneficiaire.Fields(VITALE_SERVICE_AMO) = codeSitPart
                        ADR_beneficiaire.Fields(VITALE_DEBUT_SERVICE_AMO) = DateDebut.ToString("yyyyMMdd0000")
                        ADR_beneficiaire.Fields(VITALE_FIN_SERVICE_AMO) = DateFin.ToString("yyyyMMdd0000")

                        ' A start DateDiff of 0 or less puts the start on or before ADR_refDate,
                        ' and an end DateDiff of 0 or more puts the end on or after it. A
                        ' situation starting one day after the reference gives 1 and does not
                        ' reach ADR_infos.
                        If DateDiff(DateInterval.Day, ADR_refDate, DateDebut) <= 0 AndAlso DateDiff(DateInterval.Day, ADR_refDate, DateFin) >= 0 Then
                            ' PadLeft turns "1" into "01". An empty or zero code, which means no
                            ' situation, is stored as "". Only the codes listed in
                            ' situationParticuliereValide pass the check at the end.
                            If getSituationParticuliereText(codeSitPart) = "aucune" Then
                                ADR_infos.codeSituationParticuliere = ""
                            Else
                                ADR_infos.codeSituationParticuliere = codeSitPart.PadLeft(2, "0")
                            End If
                        End If

                    ElseIf champsCumules = "PERIODESDROITSAMO" Then
                        ' DroitsAMO is cleared here and set back to True below when the period
                        ' being read contains ADR_refDate.
                        ADR_infos.DroitsAMO = False
                        'gestion de la periode de droits amo
                        mettreApresLesSitParticulieres = True
                        Dim DateDebut As Date = "01/01/1800"
                        Dim DateFin As Date = "31/12/3999"
                        ' Example: the first period makes ADR_nbPerAmo 1, ReDim Preserve gives
                        ' slots 0 and 1, and the block goes to slot 1; slot 0 is never filled
                        ' here.
                        ADR_nbPerAmo = ADR_nbPerAmo + 1

                        ReDim Preserve ADR_perdAmo(ADR_nbPerAmo)

                        Dim rr As SSVBloc = Nothing

                        ' Three slots with FieldsCount 2: slot 0 holds the start and slot 1 the
                        ' end, both as eight date digits followed by 0000.
                        rr.Fields = New String(2) {}

                        rr.FieldsCount = 2

                        rr.Type = 105

                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "DATEDEDEBUTDEDROITSAMO" Then
                                DateDebut = detailDetail.InnerText
                            ElseIf (detailDetailChampCumule = "DATEDEFINDEDROITSAMO") Then
                                DateFin = detailDetail.InnerText
                            End If

                        Next ' Fin de boucle des nœuds situés à deux niveaux

                        rr.Fields(0) = DateDebut.ToString("yyyyMMdd0000")
                        rr.Fields(1) = DateFin.ToString("yyyyMMdd0000")
                        ADR_perdAmo(ADR_nbPerAmo) = rr

                        If DateDiff(DateInterval.Day, ADR_refDate, DateDebut) <= 0 AndAlso DateDiff(DateInterval.Day, ADR_refDate, DateFin) >= 0 Then
                            ADR_infos.DroitsAMO = True
                        End If
                    ElseIf champsCumules = "PERIODESDECODECOUVERTURE" Then

                        Dim DateDebut As Date = "01/01/1800"

                        Dim DateFin As Date = "31/12/3999"

                        Dim codeAld As String = ""

                        Dim codeSit As String = ""

                        ' The coverage array grows the same way as the AMO periods: the n-th
                        ' coverage period lands at ADR_percc(n).
                        ADR_nbPerCc = ADR_nbPerCc + 1
                        ReDim Preserve ADR_percc(ADR_nbPerCc)
                        Dim pp As SSVBloc = Nothing

                        pp.Fields = New String(4) {}

                        pp.FieldsCount = 4

                        pp.Type = 106

                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "CODEALD" Then
                                codeAld = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CODESITUATION" Then
                                codeSit = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "DATEDEDEBUTDECOUVERTURE" Then
                                DateDebut = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "DATEDEFINDECOUVERTURE" Then
                                DateFin = detailDetail.InnerText
                            End If
                        Next ' Fin de boucle des nœuds situés à deux niveaux

                        ' A missing CODEALD leaves codeAld empty, which fails the check. One
                        ' period without a valid code therefore stops the whole parse with an
                        ' error, and the periods already read stay in ADR_percc.
                        If codeAldValide(codeAld) = False Then
                            Structures_publiques_services.statutAdr = statutAdrType.EnErreur
                            Structures_publiques_services.erreurAdr = adrErreurType.ValeurInconnueRetournée
                            Structures_publiques_services.texteErreurADR = "code ALD inconnu"
                            Exit Sub
                        End If

                        ' Slots 0 to 3 hold the start, the end, the ALD code and the situation
                        ' code.
                        pp.Fields(0) = DateDebut.ToString("yyyyMMdd0000")
                        pp.Fields(1) = DateFin.ToString("yyyyMMdd0000") ' dateFin
                        pp.Fields(2) = codeAld
                        pp.Fields(3) = codeSit
                        ADR_percc(ADR_nbPerCc) = pp
                        ' The empty Then skips periods that start after ADR_refDate or end before
                        ' it. A period that contains it sets the coverage dates and codes, and the
                        ' last such period read wins.
                        If DateDiff(DateInterval.Day, ADR_refDate, DateDebut) > 0 OrElse DateDiff(DateInterval.Day, ADR_refDate, DateFin) < 0 Then
                        Else
                            ADR_debutCouverture = pp.Fields(0)
                            ADR_finCouverture = pp.Fields(1)
                            ADR_infos.codeSituation = codeSit
                            ADR_infos.codeAld = codeAld
                        End If
                    ElseIf champsCumules = "ACCIDENTDETRAVAILDECLARE" Then


                        ' Ten slots with FieldsCount 9. Slot 0 holds the organisation; declared
                        ' accident n (ADR_nbAt 0 or 1) uses slot 3(n+1) for its organisation,
                        ' 3(n+1)+1 for its management code and 3(n+1)+2 for its identifier.
                        ' Example: the first accident uses slots 3, 4 and 5, the second 6, 7 and
                        ' 8.
                        If (ADR_accidentTravail.FieldsCount = 0) Then
                            ADR_accidentTravail.Fields = New String(9) {}
                            ADR_accidentTravail.FieldsCount = 9
                        End If

                        ' Only the first two declared accidents are stored; later ones are still
                        ' counted in ADR_nbAt.
                        If (ADR_nbAt < 2) Then

                            ' The management code defaults to 01 and is replaced by
                            ' CODEGESTIONASSURANCEATDECLARE when that element is present.
                            ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = "01"

                            Dim regime As String = ""
                            Dim caisse As String = ""
                            ' centre defaults to 0000 when the answer omits it, and that default
                            ' also matches the regime 08 test below.
                            Dim centre As String = "0000"

                            For Each detailDetail In detailNoeud.ChildNodes

                                Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                                If detailDetailChampCumule = "IDENTIFIANTAT" Then
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 2) = detailDetail.InnerText
                                ElseIf detailDetailChampCumule = "CODEGESTIONASSURANCEATDECLARE" Then
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = detailDetail.InnerText
                                ElseIf detailDetailChampCumule = "ORGANISMEAMO" Then
                                    For Each detailDetailDetail As Xml.XmlNode In detailDetail.ChildNodes

                                        Dim detailDetailDetailChampCumule As String = detailDetailDetail.LocalName.ToUpper()

                                        If detailDetailDetailChampCumule = "CODEREGIME" Then
                                            regime = detailDetailDetail.InnerText

                                        ElseIf detailDetailDetailChampCumule = "CODECAISSEGESTIONNAIRE" Then
                                            caisse = detailDetailDetail.InnerText

                                        ElseIf detailDetailDetailChampCumule = "CODECENTREGESTIONNAIRE" Then
                                            centre = detailDetailDetail.InnerText

                                        ElseIf detailDetailDetailChampCumule = "CODEPRESENTATIONSUPPORTAMO" Then
                                            ADR_codePresentationSupportAmoAT(ADR_nbAt + 1) = detailDetailDetail.InnerText
                                        End If
                                    Next
                                    ' A declared accident's ORGANISMEAMO sets ADR_organismeAT and
                                    ' slot 0 only while they are still empty.
                                    If (ADR_organismeAT.Length = 0) Then
                                        ADR_organismeAT = regime + caisse + centre
                                        ADR_accidentTravail.Fields(0) = ADR_organismeAT
                                    End If
                                    ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3) = regime + caisse + centre
                                End If
                            Next

                            ' For regime 08 with centre 0000, the three slots of this accident are
                            ' emptied again, but ADR_nbAt is still incremented, so the next
                            ' accident uses the following slots.
                            If regime = "08" And centre = "0000" Then
                                ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 1) = ""
                                ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3 + 2) = ""
                                ADR_accidentTravail.Fields((ADR_nbAt + 1) * 3) = ""
                            End If
                        End If
                        ADR_nbAt = ADR_nbAt + 1


                    ElseIf champsCumules = "ACCIDENTDETRAVAILPARDEFAUT" Then
                        If (ADR_accidentTravail.FieldsCount = 0) Then
                            ADR_accidentTravail.Fields = New String(9) {}
                            ADR_accidentTravail.FieldsCount = 9
                        End If

                        ' Unlike the declared case, centre defaults to an empty string here.
                        Dim regime As String = ""
                        Dim caisse As String = ""
                        Dim centre As String = ""

                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()
                            'on ne remonte pas l'identifant du cas ouvert
                            If detailDetailChampCumule = "CODEREGIME" Then
                                regime = detailDetail.InnerText

                            ElseIf detailDetailChampCumule = "CODECAISSEGESTIONNAIRE" Then
                                caisse = detailDetail.InnerText

                            ElseIf detailDetailChampCumule = "CODECENTREGESTIONNAIRE" Then
                                centre = detailDetail.InnerText

                            ElseIf detailDetailChampCumule = "CODEPRESENTATIONSUPPORTAMO" Then
                                ADR_codePresentationSupportAmoAT(0) = detailDetail.InnerText
                            End If
                        Next
                        ' Assigned without condition. Because the declared branch fills these only
                        ' while they are empty, the default accident's organisation ends up here
                        ' whichever order the elements come in.
                        ADR_organismeAT = regime + caisse + centre
                        ADR_accidentTravail.Fields(0) = ADR_organismeAT


                    ElseIf champsCumules = "ORGANISMECOMPLEMENTAIRE" Then

                        Dim DateDebut As Date = "01/01/1800"
                        Dim DateFin As Date = "31/12/3999"
                        Dim Num_Organisme As String = ""
                        Dim Garanties As String = ""
                        Dim Type_AMC As String = ""
                        Dim IndicateurDeTraitement As String = ""
                        Dim ServiceSTS As String = ""
                        Dim AiguillageSTS As String = ""
                        Dim PieceJustificative As String = ""
                        Dim ModeAmc As String = "GU"
                        Dim indexByte As Integer

                        '3.33 - --------------------------------------------------------------------------------------------------------------------------------
                        '3.33 - stockage des donnees (permuts + mutuelles) dans le mode GU + increment de la dim des tableaux stockant les informations GU -
                        '3.33 - --------------------------------------------------------------------------------------------------------------------------------
                        ADR_infosComplementaires.nbPerMutuelle += 1
                        ' The arrays grow before the element is parsed, so this organisation takes
                        ' index nbPerMutuelle (the first one takes 1); its slots are filled only
                        ' in GU mode below.
                        indexByte = ADR_infosComplementaires.nbPerMutuelle
                        ReDim Preserve ADR_infosComplementaires.mutuelles(indexByte)
                        ReDim Preserve ADR_infosComplementaires.permuts(indexByte)
                        Dim perMutuelle As SSVBloc = Nothing
                        Dim mutuelle As SSVBloc = Nothing

                        ' perMutuelle carries the rights period and mutuelle the organisation
                        ' data; positions inside each come from the VITALE_MUT_* constants.
                        perMutuelle.Fields = New String(2) {}
                        perMutuelle.FieldsCount = 2
                        perMutuelle.Type = 108

                        mutuelle.Fields = New String(6) {}
                        mutuelle.FieldsCount = 6
                        mutuelle.Type = 107

                        For Each detailDetail In detailNoeud.ChildNodes

                            Dim detailDetailChampCumule As String = detailDetail.LocalName.ToUpper()

                            If detailDetailChampCumule = "CODEMODEDEGESTIONCOMPLEMENTAIRE" Then
                                ModeAmc = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CODESUPPORTCOMPLEMENTAIRE" Then
                                PieceJustificative = detailDetail.InnerText
                            ElseIf detailDetailChampCumule = "CONTRATCOMPLEMENTAIREENGU" Then

                                For Each detailDetailDetail As Xml.XmlNode In detailDetail.ChildNodes

                                    Dim detailDetailDetailChampCumule As String = detailDetailDetail.LocalName.ToUpper()

                                    If detailDetailDetailChampCumule = "IDENTIFIANTDEORGANISMECOMPLEMENTAIREGU" Then
                                        Num_Organisme = videsinothing(detailDetailDetail.InnerText)
                                        mutuelle.Fields(VITALE_MUT_IDENT) = detailDetailDetail.InnerText

                                    ElseIf detailDetailDetailChampCumule = "CODEGARANTIESEFFECTIVES" Then
                                        ' The text of CODEGARANTIESEFFECTIVES is not read:
                                        ' whenever the element exists, a fixed string of eight O
                                        ' letters is stored.
                                        Garanties = "OOOOOOOO"
                                        mutuelle.Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"

                                    ElseIf detailDetailDetailChampCumule = "CODEINDICATEURDETRAITEMENTENGU" Then
                                        ' PadLeft to two characters: "1" becomes "01", and a value
                                        ' of two characters or more is unchanged.
                                        IndicateurDeTraitement = detailDetailDetail.InnerText.PadLeft(2, "0")
                                        mutuelle.Fields(VITALE_MUT_INDICTRT) = detailDetailDetail.InnerText.PadLeft(2, "0")

                                    ElseIf detailDetailDetailChampCumule = "TYPEDESERVICEASSOCIECONTRATENGU" Then
                                        Type_AMC = detailDetailDetail.InnerText
                                        mutuelle.Fields(VITALE_MUT_TYPSERVSTS) = detailDetailDetail.InnerText

                                    ElseIf detailDetailDetailChampCumule = "IDENTIFIANTDEORGANISMECOMPLEMENTAIRE" Then
                                        ServiceSTS = detailDetailDetail.InnerText
                                        mutuelle.Fields(VITALE_MUT_SERVICESSTS) = detailDetailDetail.InnerText

                                    ElseIf detailDetailDetailChampCumule = "CODEAIGUILLAGESTSENGU" Then
                                        AiguillageSTS = detailDetailDetail.InnerText
                                        mutuelle.Fields(VITALE_MUT_AIGUILLAGESTS) = detailDetailDetail.InnerText

                                    ElseIf detailDetailDetailChampCumule = "PERIODESDEDROITSENGU" Then

                                        'gestion de la periode de droit (1 par 1 seulement)
                                        For Each detailDetailDetailDetail As Xml.XmlNode In detailDetailDetail.ChildNodes

                                            Dim detailDetailDetailDetailChampCumule As String = detailDetailDetailDetail.LocalName.ToUpper()

                                            If detailDetailDetailDetailChampCumule = "DATEDEDEBUTDESDROITSGU" Then
                                                'permuts
                                                DateDebut = detailDetailDetailDetail.InnerText
                                                ' Each date read overwrites DateDebut or DateFin and
                                                ' the matching perMutuelle slot, so with several
                                                ' PERIODESDEDROITSENGU elements the last one read is
                                                ' kept.
                                                perMutuelle.Fields(VITALE_MUT_DEBUTDROITS) = DateDebut.ToString("yyyyMMdd0000")

                                            ElseIf detailDetailDetailDetailChampCumule = "DATEDEFINDESDROITSGU" Then
                                                'permuts
                                                DateFin = detailDetailDetailDetail.InnerText
                                                perMutuelle.Fields(VITALE_MUT_FINDROITS) = DateFin.ToString("yyyyMMdd0000")
                                            End If
                                        Next

                                    ElseIf detailDetailDetailChampCumule = "GARANTIESCOMPLEMENTAIRESENGU" Then

                                        'gestion de la garantie complementaire
                                        For Each detailDetailDetailDetail As Xml.XmlNode In detailDetailDetail.ChildNodes
                                            If detailDetailDetailDetail.LocalName.ToUpper() = "CODEGARANTIESCOMPLEMENTAIRESENGU" Then
                                                'prise en compte de la garantie GU pour le moment 
                                                ADR_nbrufcomp = ADR_nbrufcomp + 1
                                                ADR_rufcomp = Nothing
                                                ADR_rufcomp.FieldsCount = 1
                                                ADR_rufcomp.Type = 111
                                                ADR_rufcomp.Fields = New String(1) {}
                                                ADR_rufcomp.Fields(0) = detailDetailDetailDetail.InnerText
                                            End If
                                        Next

                                    End If
                                Next ' Fin de boucle des nœuds situés à trois niveaux
                            End If
                        Next ' Fin de boucle des nœuds situés à deux niveaux

                        '--------------------------------------------------------------------------------------------------------------------
                        '16.061/3.33 - On ne stocke les données qu'en mode GU sauf si le champ est absent (on considère alors une absence à GU)
                        '--------------------------------------------------------------------------------------------------------------------
                        If ModeAmc = "GU" Then

                            ' Option Compare Text lets gu match as well. Any other mode ends the
                            ' parse with an error after nbPerMutuelle has already been
                            ' incremented, so that array slot stays empty.
                            ADR_infosComplementaires.mutuelles(indexByte) = mutuelle
                            ADR_infosComplementaires.permuts(indexByte) = perMutuelle
                            '16.061 - Condition pour stocker dans les structures laPremière permutuelle a jour (3.33)
                            If DateDiff(DateInterval.Day, ADR_refDate, DateDebut) <= 0 Then
                                ' Every GU organisation whose period contains ADR_refDate
                                ' overwrites these summary fields, so the last such one read is
                                ' kept. Debut and Fin use the current culture's short date format,
                                ' unlike the block slots.
                                If DateDiff(DateInterval.Day, ADR_refDate, DateFin) >= 0 Then
                                    ADR_infosComplementaires.Num_OrganismeComplementaire = Num_Organisme
                                    ADR_infosComplementaires.ServiceSTS = ServiceSTS
                                    ADR_infosComplementaires.Debut = DateDebut.ToShortDateString()
                                    ADR_infosComplementaires.Fin = DateFin.ToShortDateString()
                                    ADR_infosComplementaires.Garanties = Garanties
                                    ADR_infosComplementaires.Type_AMC = Type_AMC
                                    ADR_infosComplementaires.IndicateurDeTraitement = IndicateurDeTraitement
                                    ADR_infosComplementaires.AiguillageSTS = AiguillageSTS
                                    ADR_infosComplementaires.PieceJustificative = PieceJustificative
                                    ADR_infosComplementaires.Mode_AMC = ModeAmc
                                End If
                            End If

                        Else
                            Structures_publiques_services.statutAdr = statutAdrType.EnErreur
                            Structures_publiques_services.erreurAdr = adrErreurType.ValeurInconnueRetournée
                            Structures_publiques_services.texteErreurADR = "Mode de gestion complementaire non géré"
                            Exit Sub
                        End If

                    End If
                Next 'Fin de boucle des nœuds situés à un niveau
            End If
        Next ' Fin de boucle des nœuds situés à zéro niveau
        ' Without any PERIODESDROITSAMO element, a single open-ended AMO period is appended, so
        ' ADR_perdAmo holds at least one period whenever the parse gets this far; DroitsAMO keeps
        ' its initial True.
        If Not (mettreApresLesSitParticulieres) Then
            Dim DateDebut As Date = "01/01/1800"

            Dim DateFin As Date = "31/12/3999"

            ADR_nbPerAmo = ADR_nbPerAmo + 1

            ReDim Preserve ADR_perdAmo(ADR_nbPerAmo)

            Dim rr As SSVBloc = Nothing
            rr.Fields = New String(2) {}
            rr.FieldsCount = 2
            rr.Type = 105


            rr.Fields(0) = DateDebut.ToString("yyyyMMdd0000")
            rr.Fields(1) = DateFin.ToString("yyyyMMdd0000")
            ADR_perdAmo(ADR_nbPerAmo) = rr

        End If

        ' Checked once after the loop, on the last covering code stored; an unlisted code such as
        ' 15 turns the whole answer into an error.
        If Not (situationParticuliereValide(ADR_infos.codeSituationParticuliere)) Then
            Structures_publiques_services.statutAdr = statutAdrType.EnErreur
            Structures_publiques_services.erreurAdr = adrErreurType.ValeurInconnueRetournée
            Structures_publiques_services.texteErreurADR = "situation particulière invalide"
            Exit Sub
        End If


        ' Codes 12, 13 and 14 force PieceJustificative to 5, replacing any value taken from an
        ' organisation above.
        If ADR_infos.codeSituationParticuliere = "12" Or ADR_infos.codeSituationParticuliere = "13" Or ADR_infos.codeSituationParticuliere = "14" Then
            ADR_infosComplementaires.PieceJustificative = "5"
        End If

        Structures_publiques_services.statutAdr = statutAdrType.Succès
    End Sub
    ''' <summary>
    ''' Run on the form thread through Invoke from signalerErreurAppel; it only calls the callback,
    ''' because the error fields are already set.
    ''' </summary>
    Public Sub adr_thread_exited_on_form_thread_Erreur()

        If methode IsNot Nothing Then
            methode()
        End If



    End Sub

    ''' <summary>
    ''' A call that stops before the service is asked: the error is written to the status fields
    ''' and the caller is called back, on the form's own thread when one was given.
    ''' </summary>
    Private Sub signalerErreurAppel(ByVal message As String)
        statutAdr = statutAdrType.EnErreur
        Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
        Structures_publiques_services.texteErreurADR = message
        ' Without a form, the callback runs on the calling thread. With a form, Control.Invoke
        ' runs it on the form's thread and blocks until it returns.
        If synchronizingObject Is Nothing Then
            If methode IsNot Nothing Then
                methode()
            End If
        Else
            adr_thread_exited_on_form_thread_callback = New BasicCallbackMethode(AddressOf adr_thread_exited_on_form_thread_Erreur)
            synchronizingObject.Invoke(adr_thread_exited_on_form_thread_callback)
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so the timeout handler cannot abort or mark an error while the
    ''' answer is being parsed. An exception raised here returns through Invoke to the Catch in
    ''' adr_thread_exited.
    ''' </summary>
    Public Sub adr_thread_exited_on_form_thread()
        adrTimeOutTimer.Stop()

        handle_Adr_Response()

        If methode IsNot Nothing Then
            methode()
        End If

    End Sub
    ''' <summary>
    ''' Handler of AdrService.adr_exit, raised off the UI thread. It does nothing when no thread is
    ''' recorded or when killAdrProcess caused the exit. With no form set, nothing is parsed here,
    ''' because the synchronous path of AppelerAdr parses after its Join.
    ''' </summary>
    Private Sub adr_thread_exited()

        If adr_thread Is Nothing Then Exit Sub
        If killingProcess = True Then Exit Sub

        If synchronizingObject IsNot Nothing Then
            'on se n'est pas dans le thread principal de l'assemblage grafcet 
            Try
                adr_thread_exited_on_form_thread_callback = New BasicCallbackMethode(AddressOf adr_thread_exited_on_form_thread)
                ' Invoke blocks this thread until the parse and the callback have run on the form
                ' thread. An exception there, or a form whose handle is not yet created, ends in
                ' the error status below.
                synchronizingObject.Invoke(adr_thread_exited_on_form_thread_callback)
            Catch ex As Exception
                Structures_publiques_services.statutAdr = statutAdrType.EnErreur
                Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
                Structures_publiques_services.texteErreurADR = "Erreur lors de la synchronisation du thread : " + ex.Message
            End Try
        End If
        ' Cleared even after a failed Invoke, so killAdrProcess and waitAdr treat the call as
        ' finished.
        adr_thread = Nothing
    End Sub

    ''' <summary>
    ''' Handles exits of adrProcess. WaitForExit gives the process up to one second to finish before
    ''' its exit data is read.
    ''' </summary>
    Private Sub adr_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles adrProcess.Exited


        Dim myProcess As Process = CType(sender, Process)
        myProcess.WaitForExit(1000)

        If adrProcess Is Nothing Then Exit Sub


        ' Exits of a process other than the current adrProcess are ignored by comparing handles,
        ' as are exits caused by killAdrProcess.
        If myProcess.Handle <> adrProcess.Handle Then Exit Sub

        If killingProcess = True Then Exit Sub
        Console.WriteLine("Exit time:    {0}" & vbCrLf & "Exit code:    {1}" & vbCrLf & "Elapsed time: {2}", adrProcess.ExitTime, adrProcess.ExitCode, 0)
        ' A non-zero exit code sets the error status and returns before the response file is
        ' parsed.
        If adrProcess.ExitCode <> 0 Then
            Structures_publiques_services.statutAdr = statutAdrType.EnErreur
            Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
            Structures_publiques_services.texteErreurADR = "le processus ADR a retourné le code erreur : " & adrProcess.ExitCode
            Exit Sub
        End If

        handle_Adr_Response()
        If methode IsNot Nothing Then
            methode()
        End If
        ' Cleared after the callback, so a later exit is not matched against this process.
        adrProcess = Nothing

    End Sub
    ''' <summary>
    ''' killingProcess is raised before Abort so that the exit handlers, which test it, ignore the
    ''' exit the abort triggers; the 200 ms sleep gives them time to see it. adr_thread itself is
    ''' not cleared here.
    ''' </summary>
    Public Sub killAdrProcess()

        If adr_thread IsNot Nothing Then
            killingProcess = True
            adr_thread.Abort()
            release_tlsi_mutex()
            Thread.Sleep(200)
            killingProcess = False
        End If

    End Sub

    ''' <summary>
    ''' Blocks with no time limit until the current service thread ends; returns at once when no
    ''' thread is recorded.
    ''' </summary>
    Public Sub waitAdr()

        If adr_thread IsNot Nothing Then
            adr_thread.Join()
        End If

    End Sub
    ''' <summary>
    ''' Fires after the interval set by AppelerAdr (4000 ms), and stopping it first makes it fire
    ''' only once. Because the abort raises killingProcess, the exit handlers do not also parse the
    ''' answer.
    ''' </summary>
    Public Sub adrTimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs) Handles adrTimeOutTimer.Tick
        adrTimeOutTimer.Stop()
        killAdrProcess()
        Structures_publiques_services.statutAdr = statutAdrType.EnErreur
        Structures_publiques_services.erreurAdr = adrErreurType.ErreurDeCommunication
        Structures_publiques_services.texteErreurADR = "le processus ADR n'a pas retourné d'information dans le temps imparti"
    End Sub

    ''' <summary>
    ''' Returns eight date digits followed by 0000, or an empty string on failure. Text that IsDate
    ''' accepts is converted directly. Other 10-character text is read as day, month and year at
    ''' positions 1-2, 4-5 and 7-10, rebuilt year first, and returned only if isdatelunaire accepts
    ''' it.
    ''' </summary>
    Public Function getXMLDateFromText(dateText As String, avecConfirmation As Boolean) As String

        If (IsDate(dateText)) Then
            Return CDate(dateText).ToString("yyyyMMdd0000")
        ElseIf Len(dateText) = 10 Then
            Dim ned As String = ""
            ned = ned & Mid(dateText, 7, 4)
            ned = ned & Mid(dateText, 4, 2)
            ned = ned & Mid(dateText, 1, 2)
            If Not isdatelunaire(ned) Then
                ' avecConfirmation decides only whether the user is warned or asked; without it
                ' the function fails or succeeds silently.
                If avecConfirmation Then
                    teleservices_librairie.afficherPopUp("Attention : format de date de naissance non valide!", PopupErreurType.IMPORTANT, "")
                End If
                Return ""
            Else
                If avecConfirmation Then

                    If MsgBox("Attention : date de naissance -> format de date lunaire!", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then

                        Return ""
                    End If
                End If
                Return ned & "0000"
            End If

        Else
            If avecConfirmation Then
                teleservices_librairie.afficherPopUp("Attention : format de date de naissance non valide!", PopupErreurType.IMPORTANT, "")
            End If
            Return ""

        End If

    End Function

    ''' <summary>
    ''' The order matters: the callback is stored and any running call is aborted before the new one
    ''' starts, because both share the module fields and ADRResponse.xml.
    ''' </summary>
    Public Sub AppelerAdr(ByRef parametresAdr As AppelTeleserviceStructure)

        methode = parametresAdr.callbackSpecifique

        killAdrProcess()


        ' The card is initialised only for application names other than the two tested here, and
        ' only when useVitale is set. A False result ends the call with no status change and no
        ' callback; an exception is swallowed and the call goes on.
        If nomApplication <> "TELTAREX" And nomApplication <> "FISIWEB" Then
            If parametresAdr.useVitale = True Then
                Try
                    If Not initialiser_carte_vitale(G_resVitale, CVcompteur) Then Exit Sub
                Catch ex As Exception

                End Try
            End If
        End If
        ' The status stays EnCoursDExecution until the parse or an error path changes it.
        statutAdr = statutAdrType.EnCoursDExecution

        Dim versiontc As String
        ' Major version plus a two-digit minor; for example, 3 and 5 give 3.05.
        versiontc = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")


        ADR_refDate = parametresAdr.dateReference

        Dim xmlDateDeReference As String = parametresAdr.dateReference.ToString("yyyyMMdd0000")


        ' A value in CPS field 2 that begins with 99 sets carte_de_test, which feeds the INI test
        ' below.
        If Left(bloc1cps.Fields(2), 2) = "99" Then
            carte_de_test = True
        End If



        ' When recuperationResponsesADR is 1 in the INI file and either encoursagrement is 1 or
        ' carte_de_test is set, the call is not forced, even if the caller asked for it.
        If GetPrivateProfileInt("general", "recuperationResponsesADR", 0, tcecini) = 1 AndAlso (encoursagrement = 1 Or carte_de_test) Then
            parametresAdr.forcerAppelDuService = False
        End If

        If Directory.Exists(cheminInstanceApplication & "\TLSI\") = False Then
            Directory.CreateDirectory(cheminInstanceApplication + "\TLSI\")
        End If
        Try

            ' AdrService reads its inputs from shared fields, so they are all set here before
            ' ADR_Service starts: nature and the patient names are emptied, and the practitioner's
            ' name and card type come from the CPS block.
            AdrService.useVitale = parametresAdr.useVitale
            compteur = CVcompteur
            AdrService.nature = ""
            ServiceCommon.versiontc = versiontc
            AdrService.directCall = True

            Numerodinstancelps = getInstanceTransCAM(tcecini)
            AdrService.forcerAppelDuService = parametresAdr.forcerAppelDuService
            AdrService.nature = ""
            AdrService.nom_Usuel = ""
            AdrService.nom_Famille = ""
            AdrService.prenom_Beneficiaire = ""
            ' The reference date is sent as dd/MM/yyyy: it is formatted year first and then
            ' reordered by getDateText_DD_MM_YYYY_FromXMLDate.
            AdrService.dateReference = getDateText_DD_MM_YYYY_FromXMLDate(xmlDateDeReference)
            AdrService.type_Carte = bloc1cps.Fields(CPS_TYPE_CARTE)

            AdrService.nom_Patronymique = bloc1cps.Fields(CPS_NOM)
            AdrService.prenom_Usuel = bloc1cps.Fields(CPS_PRENOM)
            InitialiserServiceDeStructure(parametresAdr)

            ' When NIR_Assure is empty or blank, signalerErreurAppel reports the error and runs
            ' the callback, and no thread is started.
            If Trim(NIR_Assure) = "" Then
                Log("Impossible d'appeler le service ADR : Nir assure non renseigné")
                signalerErreurAppel("Impossible d'appeler le service ADR : Nir assure non renseigné")

                Exit Sub

            End If

        Catch ex As IOException


            ' Only IOException is caught here. The message, with the inner exception's message
            ' when there is one, goes to the log and through signalerErreurAppel to
            ' texteErreurADR; other exception types leave this method.
            Dim ex1 As IOException = ex
            Dim message As String

            If (ex1.InnerException Is Nothing) Then
                Log("exception dans appeler ADR  : " & ex1.Message & " " & ex1.StackTrace)
                message = "exception dans appeler ADR  : " & ex1.Message & " " & ex1.StackTrace
            Else
                Log("exception dans la appeler ADR  : " & ex1.Message & " " & ex1.InnerException.Message & " " & ex1.StackTrace)
                message = "exception dans la appeler ADR  : " & ex1.Message & " " & ex1.InnerException.Message & " " & ex1.StackTrace
            End If
            signalerErreurAppel(message)
            Exit Sub

        End Try
        Dim pathAssertionVitale As String
        pathAssertionVitale = cheminInstanceApplication & "\TLSI\assertionVitale.xml"
        ' activer_Adr defaults to 1; with 0 in the INI file, no service thread is started.
        Dim activerAdr As Integer = GetPrivateProfileInt("general", "activer_Adr", 1, tcecini)

        Dim premiereFoisAssertionVitale As Boolean

        premiereFoisAssertionVitale = (Dir(pathAssertionVitale, FileAttribute.Normal) = "")

        If (activerAdr = 1) Then

            ' The previous answer is deleted so that handle_Adr_Response cannot parse an old file
            ' when this run writes none.
            If (Dir(cheminInstanceApplication & "\TLSI\ADRResponse.xml", FileAttribute.Normal) <> "") Then
                System.IO.File.Delete(cheminInstanceApplication & "\TLSI\ADRResponse.xml")
            End If

            adr_thread = New Thread(AddressOf AdrService.ADR_Service)
            ' As a background thread, the service thread does not keep the process alive if the
            ' application closes during the call.
            adr_thread.IsBackground = True

            If (parametresAdr.synchrone) Then

                ' No form is used in synchronous mode, so adr_thread_exited skips parsing, and
                ' this method parses after Join instead.
                synchronizingObject = Nothing

                adr_thread.Start()
                Try
                    ' Waits at most 15000 ms; on timeout the thread is aborted and given 100 ms
                    ' more. The answer is parsed in every case, so a missing file yields the
                    ' unreadable-message error.
                    If Not adr_thread.Join(15000) Then ' 15 seconds
                        killAdrProcess()
                        adr_thread.Join(100)
                    End If

                Catch ex As Exception

                    ' Exceptions raised while waiting are logged, and the code after the Try still
                    ' parses the answer and runs the callback.
                    Dim ex1 As Exception = ex
                    Dim message As String

                    If (ex1.InnerException Is Nothing) Then
                        Log("exception dans appeler ADR : " & ex1.Message & " " & ex1.StackTrace)
                        message = "exception dans appeler ADR : " & ex1.Message & " " & ex1.StackTrace
                    Else
                        Log("exception dans appeler ADR  : " & ex1.Message & " " & ex1.InnerException.Message & " " & ex1.StackTrace)
                        message = "exception dans appeler ADR  : " & ex1.Message & " " & ex1.InnerException.Message & " " & ex1.StackTrace
                    End If

                End Try

                handle_Adr_Response()
                If methode IsNot Nothing Then
                    methode()
                End If
                adr_thread = Nothing
            Else

                ' The PS assertion check takes CPS fields 1 and 2 joined together, and its result
                ' decides whether the 4-second timeout is armed.
                assertionPsValide = IsAssertionPsValide(bloc1cps.Fields(1) & bloc1cps.Fields(2))

                ' Removing the handler before adding it keeps exactly one subscription across
                ' repeated calls, so each exit triggers one parse.
                RemoveHandler AdrService.adr_exit, AddressOf adr_thread_exited
                AddHandler AdrService.adr_exit, AddressOf adr_thread_exited
                ' Set before Start, so the exit handler sees the form even if the thread ends at
                ' once.
                synchronizingObject = parametresAdr.synchronizingObject

                adr_thread.Start()

                If assertionPsValide Then
                    ' Without a valid PS assertion no timer is started, and the call ends only
                    ' through the thread's exit event.
                    adrTimeOutTimer.Interval = 4000
                    adrTimeOutTimer.Start()
                End If

            End If



        End If

    End Sub

    ''' <summary>
    ''' With useADR True, the card's complementary data for currentAdrBeneficiaire goes to
    ''' ADR_infosComplementaires and the ADR_rufcomp fields. With False it goes to the ADR_VITALE_*
    ''' snapshot, where a card with no mutual block gives a count of 0.
    ''' </summary>
    Public Sub initializeADRMutuelleFromVitale(ByVal useADR As Boolean)
        If (True = useADR) Then
            ' ADR_infosComplementaires must already exist here; handle_Adr_Response creates it on
            ' its first run.
            ADR_infosComplementaires.nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            ADR_infosComplementaires.mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_infosComplementaires.permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut
            ADR_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp
        Else

            If (VITALE.cbenef(currentAdrBeneficiaire).mutuelle Is Nothing) Then
                ADR_VITALE_nbPerMutuelle = 0
            Else
                ADR_VITALE_nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            End If
            ADR_VITALE_mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_VITALE_permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut
            ADR_VITALE_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_VITALE_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp

            ADR_VITALE_pieceJustifAMC = teleservices_librairie.getPieceJustificativeAMC()


        End If

    End Sub

    ''' <summary>
    ''' The same split as initializeADRMutuelleFromVitale: True points the ADR_* blocks and period
    ''' arrays at the card's data for currentAdrBeneficiaire, and False fills the ADR_VITALE_* copy.
    ''' </summary>
    Public Sub initializeADRStructuresFromVitale(ByVal useADR As Boolean)
        If (True = useADR) Then
            ADR_beneficiaire = VITALE.benef(currentAdrBeneficiaire)

            ADR_assure = VITALE.assure
            ADR_amoFamille = VITALE.amofamille
            ADR_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo
            ADR_accidentTravail = VITALE.accidenttravail
            ADR_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_percc = VITALE.cbenef(currentAdrBeneficiaire).percc
        Else
            ADR_VITALE_beneficiaire = VITALE.benef(currentAdrBeneficiaire)

            ADR_VITALE_assure = VITALE.assure
            ADR_VITALE_amoFamille = VITALE.amofamille
            ADR_VITALE_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_VITALE_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo
            ADR_VITALE_accidentTravail = VITALE.accidenttravail
            ADR_VITALE_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_VITALE_percc = VITALE.cbenef(currentAdrBeneficiaire).percc

        End If

    End Sub
    ''' <summary>
    ''' Snapshots the card data for beneficiary benec into ADR_VITALE_*, builds the call parameters
    ''' and starts AppelerAdr. The return value is always True; the outcome arrives through
    ''' statutAdr and retour_adr.
    ''' </summary>
    Public Function appel_adr(parentForm As System.Windows.Forms.Form, retour_adr As BasicCallbackMethode, benec As Integer, dateReference As Date, Optional useVitale As Boolean = True) As Boolean


        ' Must be set before the two snapshots and before handle_Adr_Response, because all of them
        ' index the card blocks with it.
        currentAdrBeneficiaire = benec
        initializeADRMutuelleFromVitale(False)

        initializeADRStructuresFromVitale(False)

        Dim parametresAPs As AppelTeleserviceStructure
        parametresAPs = InitialiserStructureTeleservice(benec, useVitale)
        parametresAPs.dateReference = dateReference
        parametresAPs.synchronizingObject = parentForm
        parametresAPs.callbackSpecifique = retour_adr

        ' Only the application name tested here makes the call synchronous; every other name uses
        ' the form-marshalled path.
        If nomApplication = "FISIWEB" Then
            parametresAPs.synchrone = True
        Else
            parametresAPs.synchrone = False
        End If

        ' Every call made through here asks for a forced service call, which AppelerAdr may still
        ' switch off from the INI setting.
        parametresAPs.forcerAppelDuService = True
        parametresAPs.useVitale = useVitale
        AppelerAdr(parametresAPs)
        Return True

    End Function


End Module
