' Gets rights information for one beneficiary from the ServiceADR web service by calling
' acquerirLesDroits, caching the answer on disk for the rest of the day. ADR_Service is the entry
' point: it sets today as the default reference date, then Load_XML fills the module-level fields
' from a request XML file, then ADR_Service_Private uses them. ADR_Service_Private checks the
' day's cache first, then builds the LPS context, the BAM context and the request body from those
' fields and sends them. It writes the answer to TLSI\ADRResponse.xml, or, when directCall is set,
' an <errors> document there on failure. The builders read shared fields, so Load_XML must run
' before them, and adr_exit is raised last. With Option Compare Text, every = and <> on strings
' here ignores case, so XML tag names such as "Nature" still match.
Option Compare Text

Imports System
Imports System.ServiceModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.IO.Ports
Imports System.Threading
Imports System.Globalization
Imports TransCAM.declare32
Imports System.ServiceModel.Description
Imports System.Threading.Thread
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports TransCAM.Mmain
Imports System.Net

Imports System.Security.Cryptography

Imports TransCAM.ServicevitaleS.Tc
Imports TransCAM.cayetanobdp

Imports TransCAM.saveStatregime
Imports TransCAM.voletRetour

Imports System.Runtime.Serialization.Formatters.Binary
Module AdrService


    ''' <summary>
    ''' Passed unchanged to ServiceCommon.common_service_initialization.
    ''' </summary>
    Private useVitale As Boolean
    ''' <summary>
    ''' When True, service and connection failures are also written into ADRResponse.xml as an
    ''' &lt;errors&gt; document; otherwise they only go to FisiADR.log.
    ''' </summary>
    Private directCall As Boolean
    Private compteur As Integer
    Private nature As String
    ''' <summary>
    ''' Padded on the left with zeros to 12 characters before it is handed to the endpoint
    ''' initialization.
    ''' </summary>
    Private numserie As String
    Private NIR_Assure, cle_NIR_Assure As String
    Private code_Regime, code_Caisse, code_Centre As String
    ''' <summary>
    ''' Starts as "" rather than Nothing, so the Length test in Create_Bam still works when the
    ''' input XML has no such element.
    ''' </summary>
    Private date_Certification_NIR As String = ""
    Private nom_Usuel, nom_Famille, prenom_Beneficiaire As String
    Private NIR_Beneficiaire, cle_NIR_Beneficiaire As String
    Private date_Naissance As String
    Private rang As String
    Private nom_Patronymique, prenom_Usuel As String
    Private identifiant_Type, code_specialite, cle_Identifiant_Type As String
    Private type_Carte As String
    Private type_Id_National As String
    Private id_National, cle_Id_National As String
    Private versiontc As String = ""
    Private messagecompletude As String = ""
    ''' <summary>
    ''' Written as eight digits in the request log line, for example 0 becomes 00000000.
    ''' </summary>
    Private noreq As Int64 = 0
    Private messageErreur As String = ""
    Private messagelog As String = ""
    Private commandlineargs() As String
    ''' <summary>
    ''' Copied into the LPS context's Instance; stays "" if the input has no numeroDInstanceLps
    ''' element.
    ''' </summary>
    Private numeroDInstanceLps As String = ""

    ''' <summary>
    ''' Text in dd/MM/yyyy form. The slicing helper reads the day at characters 1-2, the month at
    ''' 4-5 and the year at 7-10, so any other layout gives a wrong date.
    ''' </summary>
    Dim dateReference As String

    Private loadingForm As Boolean = True


    ''' <summary>
    ''' Raised once by ADR_Service after the work ends, whether it succeeded or failed.
    ''' </summary>
    Public Event adr_exit()

    ''' <summary>
    ''' When True, the cached response file is not read and the service is always called.
    ''' </summary>
    Private forcerAppelDuService As Boolean = False

    ''' <summary>
    ''' A fresh "uuid:"-prefixed GUID per call, used as the message identifier of the request.
    ''' </summary>
    Public Function createMessageID() As ServiceADR.AttributedURIType
        Dim z As New ServiceADR.AttributedURIType
        z.Value = "uuid:" & Guid.NewGuid.ToString
        Return z
    End Function


    ''' <summary>
    ''' Emetteur is the card holder identity built by the caller. The Version argument goes into
    ''' LPS.Version, while the context's own Version is fixed.
    ''' </summary>
    Public Function createContexteLPS(ByVal Emetteur As String, ByVal Nom As String, ByVal IDAM As String, ByVal Version As String) As ServiceADR.ContexteLPS
        Dim z As New ServiceADR.ContexteLPS
        z.Emetteur = Emetteur

        Dim temps As Date = Date.UtcNow

        temps = Date.ParseExact(temps.ToString("{0:yyyy-MM-ddTHH:mm:ss.fffZ}"), "{0:yyyy-MM-ddTHH:mm:ss.fffZ}", CultureInfo.InvariantCulture)

        z.Temps = temps.ToUniversalTime
        ' New GUID per call; the fault handler logs this Id so a failed message can be matched in
        ' FisiADR.log.
        z.Id = Guid.NewGuid.ToString
        z.Version = "01_00"
        z.Nature = "CTXLPS"    'serviceADR.NatureType.CTXLPS
        z.LPS = New ServiceADR.LOGICIEL
        z.LPS.IDAM = New ServiceADR.IdentiteStringRef
        z.LPS.IDAM.R = "4"
        z.LPS.IDAM.Value = IDAM
        z.LPS.Version = Version
        z.LPS.Nom = Nom
        z.LPS.Instance = numeroDInstanceLps

        Return z
    End Function

    ''' <summary>
    ''' Builds the coverage context from the Vitale fields loaded by Load_XML.
    ''' </summary>
    Public Function Create_Bam(ByVal cps_id As String) As ServiceADR.ContexteBAM
        Dim bam As New ServiceADR.ContexteBAM
        bam.Version = "01_02"
        bam.Id = Guid.NewGuid.ToString
        bam.Temps = Date.Now
        bam.Emetteur = cps_id
        bam.COUVERTURE = New ServiceADR.Couverture

        bam.COUVERTURE.GrandRegime = code_Regime
        Try
            ' And evaluates both sides, so a Nothing or empty code makes the Length or
            ' Convert.ToInt32 call throw, and the empty Catch leaves Organisme unset. Text such as
            ' "0123" parses to 123 > 0 and is sent as "0123"; "000" parses to 0 and is skipped.
            If code_Caisse.Length > 0 And Convert.ToInt32(code_Caisse) > 0 Then
                bam.COUVERTURE.Organisme = code_Caisse
            End If
        Catch
        End Try
        Try
            ' Same rule as the regime fund code: CodeCentre is set only when the text parses to a
            ' positive integer.
            If code_Centre.Length > 0 And Convert.ToInt32(code_Centre) > 0 Then
                bam.COUVERTURE.CodeCentre = code_Centre
            End If
        Catch
        End Try
        bam.COUVERTURE.ASSURE = New ServiceADR.Assure
        bam.COUVERTURE.ASSURE.Id = New ServiceADR.NIR
        bam.COUVERTURE.ASSURE.Id.Num = NIR_Assure
        bam.COUVERTURE.ASSURE.Id.Cle = cle_NIR_Assure

        bam.COUVERTURE.BENEFICIAIRE = New ServiceADR.Beneficiaire


        ' Birth date arrives as yyyymmdd text; characters 1-4, 5-6 and 7-8 become "yyyy-mm-dd".
        bam.COUVERTURE.BENEFICIAIRE.DateNai = getDateText_YYYY_MM_DD_FromXMLDate(date_Naissance)


        bam.COUVERTURE.BENEFICIAIRE.Rang = rang
        ' VB treats a Nothing string as equal to "", so a missing NIR_Beneficiaire element also
        ' skips this block and no certified NIR is sent.
        If NIR_Beneficiaire <> "" Then
            bam.COUVERTURE.BENEFICIAIRE.Nir = New ServiceADR.NIRCertifie
            bam.COUVERTURE.BENEFICIAIRE.Nir.Num = NIR_Beneficiaire
            bam.COUVERTURE.BENEFICIAIRE.Nir.Cle = cle_NIR_Beneficiaire
            ' With the Specified flag False, the XML serializer leaves DateCertification out
            ' instead of sending a default date.
            If date_Certification_NIR.Length = 0 Then
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = False
            Else
                ' The yyyymmdd certification text is rebuilt as yyyy-mm-dd so CDate can parse it.
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertification = CDate(Mid$(date_Certification_NIR, 1, 4) & "-" & Mid$(date_Certification_NIR, 5, 2) & "-" & Mid$(date_Certification_NIR, 7, 2))
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = True
            End If
        End If
        Return bam
    End Function

    Public Function Create_Adr_Request() As ServiceADR.Requete_SE_REQ_ADR
        Dim adrr As New ServiceADR.Requete_SE_REQ_ADR
        ' dateReference (dd/MM/yyyy) is reordered to yyyy-MM-dd before CDate, which keeps the
        ' parse independent of the day/month order of the current culture.
        adrr.DatedeReference = CDate(getDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference))
        adrr.BeneficiaireDeSoins = New ServiceADR.BeneficiaireDeSoins_SE_REQ_ADR
        adrr.BeneficiaireDeSoins.DatedeNaissance = getDateText_YYYY_MM_DD_FromXMLDate(date_Naissance)
        adrr.BeneficiaireDeSoins.SituationAdministrativeAMO = New ServiceADR.SituationAdministrativeAMO_SE_REQ_ADR
        adrr.BeneficiaireDeSoins.SituationAdministrativeAMO.RangdeNaissance = rang
        ' The beneficiary NIR is optional here, as in Create_Bam, but the insured person's NIR and
        ' key are always included.
        If NIR_Beneficiaire <> "" Then
            adrr.BeneficiaireDeSoins.NIRcertifie = New ServiceADR.Matricule_SE_REQ_ADR
            adrr.BeneficiaireDeSoins.NIRcertifie.Num = NIR_Beneficiaire
            adrr.BeneficiaireDeSoins.NIRcertifie.Cle = cle_NIR_Beneficiaire
        End If

        adrr.BeneficiaireDeSoins.Assure = New ServiceADR.Assure_SE_REQ_ADR
        adrr.BeneficiaireDeSoins.Assure.NIRassure = New ServiceADR.Matricule_SE_REQ_ADR
        adrr.BeneficiaireDeSoins.Assure.NIRassure.Num = NIR_Assure
        adrr.BeneficiaireDeSoins.Assure.NIRassure.Cle = cle_NIR_Assure
        Return (adrr)
    End Function

    ''' <summary>
    ''' Reads the input file named by the first command-line argument, or TLSI\FisiADR.XML next to
    ''' the executable. Every child of every "request" element is visited; if several requests
    ''' exist, later values overwrite earlier ones, and unknown tags are ignored.
    ''' </summary>
    Private Sub Load_XML()

        Dim xdoc As New XmlDocument
        Dim xFILE As String = Application.StartupPath & "\TLSI\FisiADR.XML"

        commandlineargs = Environment.GetCommandLineArgs()
        ' Index 0 of GetCommandLineArgs is the program itself, so index 1 is the first real
        ' argument.
        If commandlineargs.Count > 1 Then ' Argument passed ?

            If commandlineargs(1) <> "" Then
                xFILE = commandlineargs(1)
            End If
        End If
        xdoc.Load(xFILE)


        Dim req As XmlNode
        Dim n As XmlNode

        Dim requestList As XmlNodeList
        requestList = xdoc.DocumentElement.GetElementsByTagName("request")

        For Each req In requestList
            For Each n In req.ChildNodes
                If n.LocalName = "donnes_Vitale" Then
                    For Each nc As XmlNode In n.ChildNodes
                        If nc.LocalName = "nature" Then
                            nature = nc.InnerText
                        ElseIf nc.LocalName = "numserie" Then
                            numserie = nc.InnerText
                        ElseIf nc.LocalName = "NIR_Assure" Then
                            NIR_Assure = nc.InnerText
                        ElseIf nc.LocalName = "cle_NIR_Assure" Then
                            cle_NIR_Assure = nc.InnerText
                        ElseIf nc.LocalName = "date_Certification_NIR" Then
                            date_Certification_NIR = nc.InnerText
                        ElseIf nc.LocalName = "code_Regime" Then
                            code_Regime = nc.InnerText
                        ElseIf nc.LocalName = "code_Caisse" Then
                            code_Caisse = nc.InnerText
                        ElseIf nc.LocalName = "code_Centre" Then
                            code_Centre = nc.InnerText
                        ElseIf nc.LocalName = "nom_Usuel" Then
                            nom_Usuel = nc.InnerText
                        ElseIf nc.LocalName = "nom_Famille" Then
                            nom_Famille = nc.InnerText
                        ElseIf nc.LocalName = "prenom" Then
                            prenom_Beneficiaire = nc.InnerText
                        ElseIf nc.LocalName = "NIR_Beneficiaire" Then
                            NIR_Beneficiaire = nc.InnerText
                        ElseIf nc.LocalName = "cle_NIR_Beneficiaire" Then
                            cle_NIR_Beneficiaire = nc.InnerText
                        ElseIf nc.LocalName = "date_Certification_NIR" Then
                            date_Certification_NIR = nc.InnerText
                        ElseIf nc.LocalName = "date_Naissance" Then
                            date_Naissance = nc.InnerText
                        ElseIf nc.LocalName = "rang" Then
                            rang = nc.InnerText
                        ElseIf nc.LocalName = "date_Reference" Then
                            ' Replaces today's date, set by ADR_Service, with the date from the
                            ' file, converted by the accesAdr helper; the result is later sliced
                            ' as dd/MM/yyyy.
                            dateReference = accesAdr.getDateText_DD_MM_YYYY_FromXMLDate(nc.InnerText)
                        End If
                    Next

                ElseIf n.LocalName = "donnes_Session" Then

                    For Each nc As XmlNode In n.ChildNodes
                        If nc.LocalName = "useVitale" Then
                            ' Convert.ToBoolean accepts only "True"/"False" text (any case). Other
                            ' text throws out of Load_XML, and ADR_Service swallows the error, so
                            ' no call is made.
                            useVitale = Convert.ToBoolean(nc.InnerText)
                        End If
                        If nc.LocalName = "compteur" Then
                            ' CInt throws on non-numeric text, with the same effect as a bad
                            ' boolean.
                            compteur = CInt(nc.InnerText)
                        End If
                        If nc.LocalName = "resCPS" Then
                        End If
                        If nc.LocalName = "resvitale" Then
                        End If
                        If nc.LocalName = "versionTC" Then
                            versiontc = nc.InnerText
                        End If
                        If nc.LocalName = "numeroDInstanceLps" Then
                            numeroDInstanceLps = nc.InnerText
                        End If
                        If nc.LocalName = "pointini" Then
                        End If
                        If nc.LocalName = "directCall" Then
                            directCall = Convert.ToBoolean(nc.InnerText)
                        End If
                        If nc.LocalName = "forcerAppelDuService" Then
                            forcerAppelDuService = Convert.ToBoolean(nc.InnerText)
                        End If
                    Next
                ElseIf n.LocalName = "donnes_CPS" Then
                    For Each nc As XmlNode In n.ChildNodes
                        If nc.LocalName = "type_Carte" Then
                            type_Carte = nc.InnerText
                        ElseIf nc.LocalName = "type_Id_National" Then
                            type_Id_National = nc.InnerText
                        ElseIf nc.LocalName = "id_National" Then
                            id_National = nc.InnerText
                            ' An identifier starting with "99" sets the shared test-card flag,
                            ' which later selects the first IDAM value in ADR_Service_Private.
                            ' Nothing in this module resets it to False.
                            If Left(id_National, 2) = "99" Then
                                ServiceCommon.carte_de_test = True
                            End If

                        ElseIf nc.LocalName = "cle_Id_National" Then
                            cle_Id_National = nc.InnerText
                        ElseIf nc.LocalName = "nom_Patronymique" Then
                            nom_Patronymique = nc.InnerText
                        ElseIf nc.LocalName = "prenom_Usuel" Then
                            prenom_Usuel = nc.InnerText
                        ElseIf nc.LocalName = "identifiant_Type" Then
                            identifiant_Type = nc.InnerText
                        ElseIf nc.LocalName = "cle_Identifiant_Type" Then
                            cle_Identifiant_Type = nc.InnerText
                        ElseIf nc.LocalName = "code_specialite" Then
                            code_specialite = nc.InnerText
                        End If
                    Next
                End If
            Next
        Next req
    End Sub

    ''' <summary>
    ''' Pure slicing with no validation: "DD/MM/YYYY" becomes "YYYY-MM-DD". Shorter text just yields
    ''' shorter pieces, and the error only shows up in the following CDate.
    ''' </summary>
    Public Function getDateText_YYYY_MM_DD_From_DD_MM_YYYY(ByVal xmlDate As String) As String
        Dim resultDate As String

        resultDate = Mid$(xmlDate, 7, 4) & "-" & Mid$(xmlDate, 4, 2) & "-" & Mid$(xmlDate, 1, 2)
        Return resultDate
    End Function

    ''' <summary>
    ''' Converts yyyymmdd text into yyyy-mm-dd by position, without validation.
    ''' </summary>
    Public Function getDateText_YYYY_MM_DD_FromXMLDate(ByVal xmlDate As String) As String
        Dim resultDate As String

        resultDate = Mid$(xmlDate, 1, 4) & "-" & Mid$(xmlDate, 5, 2) & "-" & Mid$(xmlDate, 7, 2)
        Return resultDate
    End Function

    ''' <summary>
    ''' Every exception from loading or calling is swallowed here, so callers learn the outcome only
    ''' through ADRResponse.xml, FisiADR.log and the adr_exit event.
    ''' </summary>
    Public Sub ADR_Service(ByVal args As String)

        Try
            ' Default reference date; ToShortDateString follows the current culture, while later
            ' slicing assumes dd/MM/yyyy.
            dateReference = Date.Today.ToShortDateString()
            Load_XML()
            ADR_Service_Private()
        Catch ex As Exception
            'do nothing
        End Try
        RaiseEvent adr_exit()
    End Sub

    ''' <summary>
    ''' Returns early at each exit point: a cache hit, an initialization failure, a handled fault,
    ''' or a caught exception. Only a successful live call reaches the message box at the end.
    ''' </summary>
    Private Sub ADR_Service_Private()

        Try

            Dim baseFolder As String = My.Application.Info.DirectoryPath + "\TLSI\Reponses_ADR\"
            If Not Directory.Exists(baseFolder) Then
                Directory.CreateDirectory(baseFolder)
            End If
            Dim reponsesFolder As DirectoryInfo = New DirectoryInfo(baseFolder)
            ' Deletes cached answers last written before midnight today, so the cache only keeps
            ' files from the current day.
            For Each file1 As FileInfo In reponsesFolder.GetFiles
                Dim writetime = file1.LastWriteTime
                If writetime.CompareTo(Date.Today) < 0 Then
                    file1.Delete()
                End If
            Next

            Dim dateDeReference = CDate(getDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference))
            Dim yearDeReference = Format(Year(dateDeReference), "0000")
            Dim monthDeReference = Format(Month(dateDeReference), "00")
            Dim dayDeReference = Format(dateDeReference.Day, "00")
            Dim dateTextDeReference = yearDeReference & monthDeReference & dayDeReference
            ' The cache key is the insured NIR, its key, the birth-date text, the rank and the
            ' reference date as yyyymmdd, joined with no separators.
            Dim fileName As String = NIR_Assure & cle_NIR_Assure & date_Naissance & rang & dateTextDeReference

            Dim adrResponse As New XmlDocument
            Dim fileAdr As String = baseFolder & fileName & ".xml"
            ' A cached file is reused only if its DatedelaReponse is today or later. It is first
            ' looked up without a namespace and then in urn:ir:se_info_adr. If the element is
            ' missing or unparsable, the error is caught and the code falls through to a live
            ' call.
            If forcerAppelDuService = False Then
                Try
                    If File.Exists(fileAdr) Then
                        adrResponse.Load(fileAdr)

                        Dim dateDeLaReponseNodes As XmlNodeList = adrResponse.GetElementsByTagName("DatedelaReponse")
                        If dateDeLaReponseNodes.Count = 0 Then
                            dateDeLaReponseNodes = adrResponse.GetElementsByTagName("DatedelaReponse", "urn:ir:se_info_adr")
                        End If

                        Dim dateDeLaReponseElement As XmlElement = CType(dateDeLaReponseNodes(0), XmlElement)
                        Dim dateDeLaReponse As String = dateDeLaReponseElement.InnerText
                        Dim dateDeLaReponseOK As Date = CDate(dateDeLaReponse)

                        ' DateDiff in days from today to the response date is >= 0 when the
                        ' response date is today or in the future.
                        If DateDiff(DateInterval.Day, Date.Today, dateDeLaReponseOK) >= 0 Then
                            ' Copies the cached answer to the same ADRResponse.xml that a live
                            ' call would write, so the consumer reads one place either way.
                            adrResponse.Save(Application.StartupPath & "/TLSI/ADRResponse.xml")
                            Return '#### SORTIE SI ON TROUVE COMPATIBLE AVEC LE CACHE LOCAL
                        End If
                    End If
                Catch ex As Exception
                    'ne rien faire
                End Try
            End If
            Dim serviceAdr As New ServiceADR.ADRServicePortTypeClient
            Dim security As New ServiceADR.SecurityHeaderType


            Dim tcp As ServiceADR.ContexteLPS
            ' encoursagrement comes from an imported module. A value of 1 or a test card picks the
            ' first software identifier; anything else picks the second.
            If encoursagrement = 1 Or ServiceCommon.carte_de_test = True Then
                tcp = createContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12AW0", versiontc)
            Else
                tcp = createContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12CW1", versiontc)
            End If

            Dim bam As ServiceADR.ContexteBAM
            bam = Create_Bam(type_Id_National & id_National)
            Dim adrrq As ServiceADR.Requete_SE_REQ_ADR
            adrrq = Create_Adr_Request()
            'debug

            ServiceCommon.serializeToFile(Application.StartupPath & "/TLSI/testAdr.xml", adrrq, "http://www.InterRegimes.fr/HR5")

            ' The request bundles an empty security header, the LPS context, a new message id, the
            ' BAM context and the request body; the security header is filled or handled by the
            ' endpoint set up below.
            Dim request As New ServiceADR.acquerirLesDroitsRequest(security, tcp, createMessageID(), bam, adrrq)


            ' The log line is date;time;REQUETE;DEB;counter, appended to FisiADR.log.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE;DEB;" & Format(noreq, "00000000") & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", messagelog, True)

            Dim rep, r As String
            rep = "FisiHRI" 'chaine pour la localisation de l entree et valeur par defaut
            r = "tracexmlrq" 'chaine pour la localisation de l entree
            If GetPrivateProfileint(rep, r, 0, tcecini) = 1 Then

            End If

            Dim numsscnum As String = numserie.ToString.TrimStart("0"c).PadLeft(12, "0"c)
            Dim b As Boolean
            ' Configures the client endpoint with card and session data; numserie is left-padded,
            ' for example "12345" becomes "000000012345". A False result stops here, without
            ' writing ADRResponse.xml or any log entry.
            b = ServiceCommon.common_service_initialization(serviceAdr.Endpoint, useVitale, identifiant_Type + cle_Identifiant_Type, code_specialite, type_Id_National + id_National, numserie.PadLeft(12, "0"c), compteur, Mmain.G_resCPS, Mmain.G_resVitale)

            If Not b Then
                Return
            End If

            Try

                ' On success the answer is written twice: to ADRResponse.xml for the caller and to
                ' the cache file for later same-day requests.
                Dim adrResponseContent = serviceAdr.acquerirLesDroits(request)
                ServiceCommon.serializeToFile(Application.StartupPath & "/TLSI/ADRResponse.xml", adrResponseContent, "http://www.InterRegimes.fr/HR5")

                ServiceCommon.serializeToFile(fileAdr, adrResponseContent, "http://www.InterRegimes.fr/HR5")

            Catch ex As ServiceModel.FaultException

                ' stringCode is passed into GetMessageFault and then written as the error code in
                ' the <errors> document.
                Dim stringCode As String = ""
                messageErreur = ServiceCommon.GetMessageFault(ex, stringCode)

                messagelog = DateTime.Now.ToLongDateString() & ": message id = " & tcp.Id & ": cps = " & id_National & ": lpsInst = " & tcp.LPS.Instance & " : erreur = " & messageErreur & vbCrLf
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", messagelog, True)

                If directCall Then
                    Dim encoding As UTF8Encoding = New UTF8Encoding(True)
                    ' File number 98 is opened with OpenMode.Output, which truncates it, so any
                    ' earlier ADRResponse.xml content is replaced by the error document.
                    FileOpen(98, Application.StartupPath & "\TLSI\ADRResponse.xml", OpenMode.Output)
                    PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                    PrintLine(98, "<errors>")
                    PrintLine(98, "     <error>")
                    PrintLine(98, "         <code>" & stringCode & "</code>")
                    PrintLine(98, "         <message>" & System.Security.SecurityElement.Escape(messageErreur) & "</message>")
                    PrintLine(98, "     </error>")
                    PrintLine(98, "</errors>")
                    FileClose(98)
                Else
                End If

                Return
            End Try


        Catch ex As ServiceModel.CommunicationObjectAbortedException
            Return
        Catch ex As ServiceModel.CommunicationException
            Dim messageErr = ex.Message
            ' After a communication error, a ping with a 500 ms timeout checks connectivity. A
            ' failed or throwing ping replaces the technical message with a connection hint; a
            ' successful ping keeps ex.Message.
            Dim ping As Ping = New Ping()
            Try
                Dim reply As PingReply = ping.Send("google.fr", 500)
                If reply.Status = IPStatus.Success Then
                    'ne pas modifier messageErr
                Else
                    messageErr = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch ex2 As Exception
                messageErr = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            messagelog = DateTime.Now.ToLongDateString() & ": cps = " & id_National & " : erreur = " & messageErr & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", messagelog, True)
            If directCall Then
                Dim encoding As UTF8Encoding = New UTF8Encoding(True)
                FileOpen(98, Application.StartupPath & "\TLSI\ADRResponse.xml", OpenMode.Output)
                PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" & messageErr & "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            Else

            End If

            Return
        Catch ex As ThreadAbortException
            ' Logged with fixed text in the same date;time;REQUETE layout as the start line.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE;ERR;" & "Thread Aborted" & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", messagelog, True)
            Return
        Catch ex As Exception
            ' Catches everything else, such as folder, date-parsing or serialization failures, and
            ' logs only the exception message.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE;ERR;" & ex.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", messagelog, True)
            Return
        End Try

        ' Reached only after a successful live call, because every other path has already
        ' returned.
        If messagecompletude <> "" Then
            MsgBox(messagecompletude)
        End If
    End Sub

End Module
