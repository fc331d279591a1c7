' Requests a patient's rights from the ADR web service and leaves the answer as XML in the
' MELDEREN folder. Callers fill this module's public fields with insured and beneficiary
' identifiers, card data and a reference date, then call ADR_Service. ADR_Service runs
' ADR_Service_Private and raises adr_exit once that run returns or its exception has been logged.
' ADR_Service_Private first tries a per-patient cache file. Otherwise it builds the LPS context,
' the BAM context and the request from the same fields, then calls acquerirLesDroits. Answers are
' written to ADRResponse.xml and the cache file, while failures go to FisiADR.log and, when
' directCall is set, to an errors document in ADRResponse.xml.
Imports System
Imports System.Xml
Imports System.IO
Imports System.ServiceModel.Security
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Globalization
Imports MeldeRen_AssertionLibrary
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.structures_publiques_librairie
Imports System.Text
Imports System.Reflection
Imports System.IO.File
Imports System.Net
Imports TransCAM_Library.ServiceADR

Module AdrService

#Region "Variables"
    ''' <summary>
    ''' Passed straight to common_service_initialization with the card results, and has no other use
    ''' here.
    ''' </summary>
    Public useVitale As Boolean
    ''' <summary>
    ''' When True, fault and communication errors are also written as an errors document into
    ''' ADRResponse.xml, so the caller reads a result either way.
    ''' </summary>
    Public directCall As Boolean
    ''' <summary>
    ''' True skips the cache lookup, so every run calls the service and rewrites the cache file.
    ''' </summary>
    Public forcerAppelDuService As Boolean = False
    Public compteur As Integer
    Public nature As String
    Public numserie As String
    Public NIR_Assure As String
    Public cle_NIR_Assure As String
    Public code_Regime As String
    Public code_Caisse As String
    Public code_Centre As String
    Public nom_Usuel As String
    Public nom_Famille As String
    Public prenom_Beneficiaire As String
    Public NIR_Beneficiaire As String
    Public cle_NIR_Beneficiaire As String
    ''' <summary>
    ''' Expected as yyyyMMdd: it is split by getDateText_YYYY_MM_DD_FromXMLDate and also
    ''' concatenated as-is into the cache file name.
    ''' </summary>
    Public date_Naissance As String
    Public rang As String
    ''' <summary>
    ''' Either empty or yyyyMMdd; Create_Bam turns an empty value into an omitted certification
    ''' date.
    ''' </summary>
    Public date_Certification_NIR As String = ""
    Public nom_Patronymique As String
    Public prenom_Usuel As String
    Public identifiant_Type As String
    Public code_specialite As String
    Public cle_Identifiant_Type As String
    Public type_Carte As String
    Public type_Id_National As String
    Public id_National As String
    Public cle_Id_National As String
    Public versiontc As String = ""
    Private messagecompletude As String = ""
    Private commandlineargs As String()
    ''' <summary>
    ''' Only formatted as eight digits into the DEB log line.
    ''' </summary>
    Private noreq As Long = 0
    Private messageErreur As String = ""
    Private messagelog As String = ""
    ''' <summary>
    ''' Expected as dd/MM/yyyy, the only field read through getDateText_YYYY_MM_DD_From_DD_MM_YYYY.
    ''' </summary>
    Public dateReference As String
    ''' <summary>
    ''' Copied into the LPS Instance element and echoed in fault log lines.
    ''' </summary>
    Public numeroDInstanceLps As String = ""
#End Region


    ''' <summary>
    ''' Creates the unique id message.
    ''' </summary>
    ''' <returns></returns>
    Public Function createMessageID() As ServiceADR.AttributedURIType
        Dim attributedURIType As New ServiceADR.AttributedURIType
        ' A fresh GUID per call, so each request carries a distinct message id with the uuid:
        ' prefix.
        attributedURIType.Value = "uuid:" & Guid.NewGuid().ToString
        Return attributedURIType
    End Function

    ''' <summary>
    ''' Creates the contexte LPS.
    ''' </summary>
    ''' <param name="Emetteur">The emetteur.</param>
    ''' <param name="Nom">The nom.</param>
    ''' <param name="IDAM">The idam.</param>
    ''' <param name="Version">The version.</param>
    ''' <returns></returns>
    Public Function createContexteLPS(ByVal Emetteur As String, ByVal Nom As String, ByVal IDAM As String, ByVal Version As String) As ServiceADR.ContexteLPS
        Dim contexteLPS As New ServiceADR.ContexteLPS
        contexteLPS.Emetteur = Emetteur
        Dim time = AssertionFactory.tempsGenerationAdrUTC
        ' Formatting and parsing back with the same pattern keeps the generation time only to
        ' millisecond precision.
        time = DateTime.ParseExact(time.ToString("{0:yyyy-MM-ddTHH:mm:ss.fffZ}"), "{0:yyyy-MM-ddTHH:mm:ss.fffZ}", CultureInfo.InvariantCulture)
        contexteLPS.Temps = time.ToUniversalTime()
        contexteLPS.Id = Guid.NewGuid().ToString
        contexteLPS.Version = "01_00"
        contexteLPS.Nature = "CTXLPS"
        contexteLPS.LPS = New ServiceADR.LOGICIEL
        contexteLPS.LPS.IDAM = New ServiceADR.IdentiteStringRef
        ' The IDAM reference attribute is fixed; only the identifier value varies between callers.
        contexteLPS.LPS.IDAM.R = "4"
        contexteLPS.LPS.IDAM.Value = IDAM
        contexteLPS.LPS.Version = Version
        contexteLPS.LPS.Nom = Nom
        contexteLPS.LPS.Instance = numeroDInstanceLps
        Return contexteLPS
    End Function

    ''' <summary>
    ''' Creates the bam.
    ''' </summary>
    ''' <returns></returns>
    Public Function Create_Bam(ByVal cps_id As String) As ServiceADR.ContexteBAM
        Dim bam As New ServiceADR.ContexteBAM
        bam.Version = "01_02"
        bam.Id = Guid.NewGuid.ToString
        bam.Temps = AssertionFactory.tempsGenerationAdr
        bam.Emetteur = cps_id
        bam.COUVERTURE = New ServiceADR.Couverture
        bam.COUVERTURE.GrandRegime = code_Regime
        Try
            ' Organisme is set only for a non-empty numeric code above zero; text such as a
            ' decimal or an out-of-range number makes Convert.ToInt32 throw, the empty Catch
            ' swallows it, and the element stays unset.
            If (code_Caisse IsNot Nothing) AndAlso ((code_Caisse.Length > 0) And IsNumeric(code_Caisse)) Then
                If Convert.ToInt32(code_Caisse) > 0 Then
                    bam.COUVERTURE.Organisme = code_Caisse
                End If
            End If
        Catch
        End Try
        Try
            ' Same rule as the caisse code: a missing, non-numeric, zero or unconvertible centre
            ' code leaves CodeCentre unset.
            If (code_Centre IsNot Nothing) AndAlso ((code_Centre.Length > 0) And IsNumeric(code_Centre)) Then
                If Convert.ToInt32(code_Centre) > 0 Then
                    bam.COUVERTURE.CodeCentre = code_Centre
                End If
            End If
        Catch
        End Try
        bam.COUVERTURE.ASSURE = New ServiceADR.Assure
        bam.COUVERTURE.ASSURE.Id = New ServiceADR.NIR
        bam.COUVERTURE.ASSURE.Id.Num = NIR_Assure
        bam.COUVERTURE.ASSURE.Id.Cle = cle_NIR_Assure
        bam.COUVERTURE.BENEFICIAIRE = New ServiceADR.Beneficiaire
        bam.COUVERTURE.BENEFICIAIRE.DateNai = getDateText_YYYY_MM_DD_FromXMLDate(date_Naissance)
        bam.COUVERTURE.BENEFICIAIRE.Rang = rang
        ' In VB a Nothing string equals "", so a missing beneficiary NIR also skips the whole
        ' certified NIR block.
        If NIR_Beneficiaire <> "" Then
            bam.COUVERTURE.BENEFICIAIRE.Nir = New ServiceADR.NIRCertifie
            bam.COUVERTURE.BENEFICIAIRE.Nir.Num = NIR_Beneficiaire
            bam.COUVERTURE.BENEFICIAIRE.Nir.Cle = cle_NIR_Beneficiaire
            ' Normalises Nothing to "" so the Length test below cannot fail.
            If date_Certification_NIR = Nothing Then
                date_Certification_NIR = ""
            End If
            If (date_Certification_NIR.Length = 0) Then
                ' With the Specified flag False the XML serializer leaves DateCertification out of
                ' the message.
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = False
            Else
                ' Turns yyyyMMdd into yyyy-MM-dd by slicing positions 1-4, 5-2 and 7-2.
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertification = Mid(date_Certification_NIR, 1, 4) & "-" & Mid(date_Certification_NIR, 5, 2) & "-" & Mid(date_Certification_NIR, 7, 2)
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = True
            End If
        End If
        Return bam
    End Function
    ''' <summary>
    ''' Creates the bam.
    ''' </summary>
    ''' <returns></returns>
    Public Function Create_Adr_Request() As ServiceADR.Requete_SE_REQ_ADR
		Dim demande As New ServiceADR.Requete_SE_REQ_ADR

		' The reference date arrives as dd/MM/yyyy while the birth date below arrives as yyyyMMdd,
		' hence the two different converters.
		demande.DatedeReference = getDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference)

		demande.BeneficiaireDeSoins = New ServiceADR.BeneficiaireDeSoins_SE_REQ_ADR
		demande.BeneficiaireDeSoins.DatedeNaissance = getDateText_YYYY_MM_DD_FromXMLDate(date_Naissance)
		demande.BeneficiaireDeSoins.SituationAdministrativeAMO = New ServiceADR.SituationAdministrativeAMO_SE_REQ_ADR
		demande.BeneficiaireDeSoins.SituationAdministrativeAMO.RangdeNaissance = rang
		' The certified NIR element is added only when a beneficiary NIR is present; the insured's
		' NIR is always sent.
		If NIR_Beneficiaire.Length > 0 Then
			demande.BeneficiaireDeSoins.NIRcertifie = New ServiceADR.Matricule_SE_REQ_ADR
			demande.BeneficiaireDeSoins.NIRcertifie.Num = NIR_Beneficiaire
			demande.BeneficiaireDeSoins.NIRcertifie.Cle = cle_NIR_Beneficiaire
		End If
		demande.BeneficiaireDeSoins.Assure = New ServiceADR.Assure_SE_REQ_ADR
		demande.BeneficiaireDeSoins.Assure.NIRassure = New ServiceADR.Matricule_SE_REQ_ADR
		demande.BeneficiaireDeSoins.Assure.NIRassure.Num = NIR_Assure
		demande.BeneficiaireDeSoins.Assure.NIRassure.Cle = cle_NIR_Assure
		Return demande
    End Function

    Public Function getDateText_YYYY_MM_DD_From_DD_MM_YYYY(xmlDate As String) As String
        ' Reads year at 7, month at 4 and day at 1, skipping the separators at positions 3 and 6:
        ' dd/MM/yyyy becomes yyyy-MM-dd.
        Return Mid(xmlDate, 7, 4) & "-" & Mid(xmlDate, 4, 2) & "-" & Mid(xmlDate, 1, 2)
    End Function


    Public Function getDateText_YYYY_MM_DD_FromXMLDate(xmlDate As String) As String
		' Despite its name it expects a compact yyyyMMdd value, not an XML date: yyyyMMdd becomes
		' yyyy-MM-dd.
		Return Mid(xmlDate, 1, 4) & "-" & Mid(xmlDate, 5, 2) & "-" & Mid(xmlDate, 7, 2)
	End Function

    ''' <summary>
    ''' Runs the service.
    ''' </summary>
    Public Sub ADR_Service(ByVal args As String)

        Try
            ' Every run is wrapped so that an exception escaping the private routine is logged
            ' with its inner message and stack trace instead of reaching the caller.
            ADR_Service_Private()
        Catch e3 As Exception

            Dim tmp As String
            If e3.InnerException Is Nothing Then
                tmp = "exception dans appeler ADR : " & e3.Message + " " + e3.StackTrace
            Else
                tmp = "exception dans appeler ADR  : " & e3.Message + " " + e3.InnerException.Message + " " + e3.StackTrace
            End If
            Log(tmp)
        End Try

        ' Listeners learn that the call ended and then read ADRResponse.xml.
        RaiseEvent adr_exit()
    End Sub

    Private loadingForm As Boolean = True
    ''' <summary>
    ''' Results go to the MELDEREN folder: the ADRResponse.xml file for the caller, a per-patient
    ''' cache file, and lines appended to FisiADR.log.
    ''' </summary>
    Private Sub ADR_Service_Private()
        Try
            ' We clean garbage
            Dim d As String = My.Application.Info.DirectoryPath & "\MELDEREN\Reponses_ADR\"

            ' Creating the folder first lets GetFiles and the later cache writes succeed on a
            ' first run.
            If Not Directory.Exists(d) Then
                Directory.CreateDirectory(d)
            End If
            Dim di As New System.IO.DirectoryInfo(d)
            For Each fi As FileInfo In di.GetFiles
                ' Any file last written before midnight today is deleted, so a cache entry lives
                ' at most until the first run on a later day.
                If fi.LastWriteTime.CompareTo(Date.Today) < 0 Then
                    fi.Delete()
                End If
            Next

            ' The dd/MM/yyyy text becomes yyyy-MM-dd, is converted implicitly to a Date, and is
            ' then printed back as yyyyMMdd for the cache key.
            Dim dateDeReference As Date = getDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference)
            Dim dateReferenceString As String = Format(Year(dateDeReference), "0000") & _
                                       Format(Month(dateDeReference), "00") & Format(dateDeReference.Day, "00")
            ' The cache key combines insured NIR and key, birth date, rank and reference date, so
            ' another beneficiary or another reference day gets its own file.
            Dim rep As String = NIR_Assure & cle_NIR_Assure & date_Naissance & rang & dateReferenceString

            ' let verify if the cache contains the informations of the carte rgs.
            Dim ReponseADR As XmlDocument = New XmlDocument
            Dim NomFichier As String = d & rep & ".xml"
            If forcerAppelDuService = False Then
                Try
                    If (File.Exists(NomFichier)) Then
                        ReponseADR.Load(NomFichier)
                        ' The response element may be serialized with or without the
                        ' urn:ir:se_info_adr namespace, so both lookups are tried.
                        Dim Ls As XmlNodeList = ReponseADR.GetElementsByTagName("DatedelaReponse")
                        If Ls.Count = 0 Then
                            Ls = ReponseADR.GetElementsByTagName("DatedelaReponse", "urn:ir:se_info_adr")
                        End If
                        ' If no element was found, reading InnerText fails, the Catch below logs
                        ' it and the live call proceeds; unreadable cache files behave the same
                        ' way.
                        Dim DateDeLaReponse As Date = CDate(Ls(0).InnerText)

                        ' DateDiff is the response date minus today in days: a response dated
                        ' today gives 0 and is reused, one dated yesterday gives -1 and falls
                        ' through to a new call.
                        If (DateDiff(DateInterval.Day, Date.Today, DateDeLaReponse) >= 0) Then
                            'On stocke le document dans ADRReponse.XML de toutes facon
                            ReponseADR.Save(System.Windows.Forms.Application.StartupPath & "/MELDEREN/ADRResponse.xml")
                            Return
                        End If
                    End If
                Catch e3 As Exception
                    Dim tmp As String
                    If e3.InnerException Is Nothing Then
                        tmp = "exception dans appeler ADR : " & e3.Message + " " + e3.StackTrace
                    Else
                        tmp = "exception dans appeler ADR  : " & e3.Message + " " + e3.InnerException.Message + " " + e3.StackTrace
                    End If
                    Log(tmp)
                End Try
            End If

            ' create webservice
            Dim service As ADRServicePortTypeClient = New ADRServicePortTypeClient()
            Dim securityHeaderType As ServiceADR.SecurityHeaderType = New ServiceADR.SecurityHeaderType
            Dim contexteLPS As ServiceADR.ContexteLPS

            ' Marks the start of a request in the log as date;time;REQUETE;DEB;request number.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;" & "DEB" & ";" & Format(noreq, "00000000") & vbCrLf
            My.Computer.FileSystem.WriteAllText(Windows.Forms.Application.StartupPath & "/MELDEREN/FisiADR.log", messagelog, True)

            Dim URL As String
            Dim traces As Integer
            Dim il_identifiant_asserte_cps As String
            URL = "FisiHRI"
            traces = GetPrivateProfileint(URL, "tracexmlrq", 0, structures_publiques_librairie.tcecini)
            il_identifiant_asserte_cps = numserie.ToString.TrimStart(CChar("0")).PadLeft(12, CChar("0"))

            ' The client endpoint and card data are prepared here and must be ready before the
            ' contexts below are built and the service is called.
            If common_service_initialization(service.Endpoint, useVitale, identifiant_Type & cle_Identifiant_Type, code_specialite, type_Id_National & id_National, numserie.PadLeft(12, "0"), compteur, Mmain.G_resCPS, Mmain.G_resVitale) = False Then
                Return ' interruption necessaire si la carte vitale n'est pas detectee
            End If

            ' Chooses between two fixed software identifiers for the LPS context depending on
            ' encoursagrement and the test card flag.
            If encoursagrement = 1 Or structures_publiques_cps.carte_de_test = True Then
                contexteLPS = createContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12AW0", versiontc)
            Else
                contexteLPS = createContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12CW1", versiontc)
            End If

            Try
                'We create BAM
                Dim bam As ServiceADR.ContexteBAM = Create_Bam(type_Id_National & id_National)
                Dim demande As ServiceADR.Requete_SE_REQ_ADR = Create_Adr_Request()
                'TEMP : affichage du contenu de la requete
                serializeToFile(Windows.Forms.Application.StartupPath & "/MELDEREN/testAdr.xml", demande, "http://www.InterRegimes.fr/HR5")

                ' appel du web service
                Dim requeteAdr As New ServiceADR.acquerirLesDroitsRequest(securityHeaderType, contexteLPS, createMessageID(), bam, demande)
                Dim reponseServiceAdr As ServiceADR.acquerirLesDroitsResponse = service.acquerirLesDroits(requeteAdr)

                ' The same response goes to ADRResponse.xml for the caller and to the keyed cache
                ' file that a later run today can reuse.
                serializeToFile(Windows.Forms.Application.StartupPath & "/MELDEREN/ADRResponse.xml", reponseServiceAdr, "http://www.InterRegimes.fr/HR5")
                serializeToFile(NomFichier, reponseServiceAdr, "http://www.InterRegimes.fr/HR5")

            Catch e4 As FaultException
                Dim code As String = ""
                ' The error file below carries both code and messageErreur, each escaped for XML.
                messageErreur = GetMessageFault(e4, code)
                messagelog = System.DateTime.Now.ToLongDateString() + ": message id = " + contexteLPS.Id + ": cps = " + id_National + ": lpsInst = " + contexteLPS.LPS.Instance + " : erreur = " + messageErreur
                My.Computer.FileSystem.WriteAllText(Windows.Forms.Application.StartupPath & "/MELDEREN/FisiADR.log", messagelog, True)
                If directCall Then
                    Dim myEncoder As New System.Text.UTF8Encoding(True)
                    'ADR 7.02
                    FileOpen(98, Windows.Forms.Application.StartupPath + "\MELDEREN\ADRResponse.xml", OpenMode.Output)
                    PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                    PrintLine(98, "<errors>")
                    PrintLine(98, "     <error>")
                    PrintLine(98, "         <code>" & System.Security.SecurityElement.Escape(code) & "</code>")
                    PrintLine(98, "         <message>" & System.Security.SecurityElement.Escape(messageErreur) & "</message>")
                    PrintLine(98, "     </error>")
                    PrintLine(98, "</errors>")
                    FileClose(98)
                End If
                Return
            Finally
                ' A faulted WCF channel cannot be closed cleanly, so it is aborted, and a failing
                ' Close also falls back to Abort.
                If service.State = CommunicationState.Faulted Then
                    service.Abort()
                Else
                    Try
                        service.Close()
                    Catch
                        service.Abort()
                    End Try
                End If
            End Try
        Catch ex3 As System.ServiceModel.CommunicationObjectAbortedException
            'In progress abord on error
            Return
        Catch e5 As System.ServiceModel.CommunicationException
            ' Aborted channels, a subclass of this exception, are caught just above and return
            ' without logging; other communication failures arrive here.
            Dim messagerr As String = e5.Message
            Dim p As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping
            Try
                ' A ping to a public host with a 500 ms timeout tells network trouble apart from
                ' service trouble: a failed or throwing ping replaces the message, a successful
                ' one keeps the original exception text.
                Dim r As System.Net.NetworkInformation.PingReply = p.Send("google.fr", 500)
                If r.Status <> System.Net.NetworkInformation.IPStatus.Success Then
                    messagerr = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch ex As Exception
                messagerr = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try

            messagelog = System.DateTime.Now.ToLongDateString() + ": cps = " + id_National + " : erreur = " + messagerr
            My.Computer.FileSystem.WriteAllText(Windows.Forms.Application.StartupPath & "/MELDEREN/FisiADR.log", messagelog, True)
            If directCall Then
                Dim myEncoder As New System.Text.UTF8Encoding(True)
                'ADR 7.02
                FileOpen(98, Windows.Forms.Application.StartupPath + "\MELDEREN\ADRResponse.xml", OpenMode.Output)
                PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" & messagerr & "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            End If
            Return
        Catch e10 As Threading.ThreadAbortException
            ' The runtime raises a ThreadAbortException again after this handler, so the handler
            ' in ADR_Service logs it too and adr_exit is not raised.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";ERR;Thread Aborted" & vbCrLf
            My.Computer.FileSystem.WriteAllText(Windows.Forms.Application.StartupPath & "/MELDEREN/FisiADR.log", messagelog, True)
            Return
        Catch e10 As Exception
            ' Any other failure, including one from building the request or the cache key, ends
            ' the run with a single ERR log line.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";ERR;" & e10.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(Windows.Forms.Application.StartupPath & "/MELDEREN/FisiADR.log", messagelog, True)
            Return
        End Try

        If (messagecompletude <> "") Then
            MsgBox(messagecompletude)
        End If
    End Sub


    Public Event adr_exit()

End Module
