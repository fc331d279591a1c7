' Gets a beneficiary's insurance rights (ADR) from a SOAP teleservice and leaves the XML answer in
' the TLSI folder for the rest of the program. ADR_Service runs ADR_Service_Private, logs any
' exception that escapes it, and then raises adr_exit. ADR_Service_Private first looks for a
' cached answer written today, keyed on the insured's identity and the reference date. Only when
' no usable cached answer exists does it initialise the session, build the request with
' Create_Adr_Request and call acquerirLesDroits. Callers must set public fields such as
' dateReference and forcerAppelDuService first. Option Compare Text makes each = string test here
' case-insensitive.
Option Compare Text
Imports System.IO
Imports System.ServiceModel

Public Module AdrService
    Public Event adr_exit()
    ''' <summary>
    ''' When True, the cached answer lookup is skipped and the service is always called; the fixed
    ''' test-card branch resets it to False.
    ''' </summary>
    Public forcerAppelDuService As Boolean = False

    Private messagecompletude As String = ""
    ''' <summary>
    ''' Only used, zero-padded to eight digits, in the request log line.
    ''' </summary>
    Private noreq As Long = 0
    Private messageErreur As String = ""
    Private messagelog As String = ""
    Public useVitale As Boolean
    ''' <summary>
    ''' When True, fault and communication failures are also written to ADRResponse.xml as a small
    ''' errors XML document.
    ''' </summary>
    Public directCall As Boolean
    Private loadingForm As Boolean = True
    Private commandlineargs As String()
    ''' <summary>
    ''' Expected as DD/MM/YYYY text, because both methods convert it with
    ''' GetDateText_YYYY_MM_DD_From_DD_MM_YYYY.
    ''' </summary>
    Public dateReference As String
    Public nature As String
    Public nom_Usuel As String
    Public nom_Famille As String
    Public nom_Patronymique As String
    Public prenom_Usuel As String
    Public prenom_Beneficiaire As String
    Public type_Carte As String

    ''' <summary>
    ''' Builds the request tree from shared values: reference date, birth date, rank, and the
    ''' insured's NIR with its key.
    ''' </summary>
    Public Function Create_Adr_Request() As Requete_SE_REQ_ADR

        Dim adr_Request As Requete_SE_REQ_ADR = New Requete_SE_REQ_ADR()
        adr_Request.DatedeReference = GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference)

        adr_Request.BeneficiaireDeSoins = New BeneficiaireDeSoins_SE_REQ_ADR()
        adr_Request.BeneficiaireDeSoins.DatedeNaissance = GetDateText_YYYY_MM_DD_FromXMLDate(Date_Naissance)
        adr_Request.BeneficiaireDeSoins.SituationAdministrativeAMO = New SituationAdministrativeAMO_SE_REQ_ADR()
        adr_Request.BeneficiaireDeSoins.SituationAdministrativeAMO.RangdeNaissance = rang
        ' The certified NIR is sent only for a beneficiary other than the insured: if
        ' NIR_Beneficiaire is empty or equals NIR_Assure, the element stays Nothing.
        If NIR_Beneficiaire.Length > 0 And NIR_Assure <> NIR_Beneficiaire Then
            adr_Request.BeneficiaireDeSoins.NIRcertifie = New Matricule_SE_REQ_ADR
            adr_Request.BeneficiaireDeSoins.NIRcertifie.Num = NIR_Beneficiaire
            adr_Request.BeneficiaireDeSoins.NIRcertifie.Cle = Cle_NIR_Beneficiaire
        End If
        adr_Request.BeneficiaireDeSoins.Assure = New Assure_SE_REQ_ADR
        adr_Request.BeneficiaireDeSoins.Assure.NIRassure = New Matricule_SE_REQ_ADR
        adr_Request.BeneficiaireDeSoins.Assure.NIRassure.Num = NIR_Assure
        adr_Request.BeneficiaireDeSoins.Assure.NIRassure.Cle = Cle_NIR_Assure


        Return adr_Request
    End Function

    ''' <summary>
    ''' Exceptions are logged here rather than rethrown, so adr_exit is raised whether the call
    ''' succeeded or failed.
    ''' </summary>
    Public Sub ADR_Service(args As String)
        Try
            ADR_Service_Private()
        Catch ex As Exception
            Dim message_Erreur As String
            If ex.InnerException Is Nothing Then
                message_Erreur = "exception dans appeler ADR : " + ex.Message + " " + ex.StackTrace
            Else
                message_Erreur = "exception dans appeler ADR  : " + ex.Message + " " + ex.InnerException.Message + " " + ex.StackTrace
            End If
            Log(message_Erreur)
        End Try

        'On fait remonter l'event à teleservices
        RaiseEvent adr_exit()
    End Sub

    ''' <summary>
    ''' The returned "Retour n" strings identify the exit path: 1 cached answer, 2 failed
    ''' initialisation, 3 service fault, 4 communication error, 5 thread abort, 6 other error, 7
    ''' fresh answer.
    ''' </summary>
    Private Function ADR_Service_Private()
        Try
            Dim répertoire As String = cheminInstanceApplication + ("\TLSI\Reponses_ADR\")
            If (Not System.IO.Directory.Exists(répertoire)) Then
                System.IO.Directory.CreateDirectory(répertoire)
            End If

            Dim di As New IO.DirectoryInfo(répertoire)
            ' Purges cached answers last written before midnight today, so any cache file still
            ' present was written today.
            For Each aFile As IO.FileInfo In di.GetFiles()
                If aFile.LastWriteTime.CompareTo(Date.Today) < 0 Then aFile.Delete()
            Next
            Dim dateDeReference = GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateReference)
            Dim dr As Date = CDate(dateDeReference)
            ' Builds YYYYMMDD with zero padding, so month 3 becomes "03" and the cache name has a
            ' fixed width.
            Dim strdr As String = _
                    Format(Year(dr), "0000") + Format(Month(dr), "00") + Format(dr.Day, "00")

            ' One cache file per insured, key, birth date, rank and reference date; the same
            ' patient on the same reference date reuses it.
            Dim nom_Fichier As String = (NIR_Assure + Cle_NIR_Assure + Date_Naissance + rang + strdr)
            Dim xmlResponse As New Xml.XmlDocument()
            Dim fileName As String = répertoire + nom_Fichier + ".xml"

            ' When the card's regime, fund and centre fields hold these three fixed values, the
            ' cache lookup is forced and uses a fixed file in the TLSI folder.
            If VITALE.assure.Fields IsNot Nothing AndAlso (VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" _
                And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" _
                And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999") Then
                forcerAppelDuService = False
                fileName = cheminInstanceApplication & "\TLSI\REP ADRi P. DUPONT.xml"
            End If


            If (Not forcerAppelDuService) Then
                'on teste si on a deja une ADR
                Try

                    If File.Exists(fileName) Then
                        xmlResponse.Load(fileName)
                        Dim node As Xml.XmlNodeList = xmlResponse.GetElementsByTagName("DatedelaReponse")
                        ' The element is looked up first without a namespace, then in the
                        ' urn:ir:se_info_adr namespace, so both serialised forms are read.
                        If node.Count = 0 Then node = xmlResponse.GetElementsByTagName("DatedelaReponse", "urn:ir:se_info_adr")

                        Dim de As Date = CDate((CType(node(0), Xml.XmlElement)).InnerText)
                        ' The difference is counted from today to the answer date, so a cached
                        ' answer dated today or later is reused.
                        Dim duree As Long = DateDiff(DateInterval.Day, Date.Today, de)

                        If duree >= 0 Then

                            xmlResponse.Save(cheminInstanceApplication + "/TLSI/ADRResponse.xml")
                            Return "Retour 1"

                        End If

                    End If


                Catch ex As Exception
                    Dim message_Erreur As String
                    If ex.InnerException Is Nothing Then
                        message_Erreur = "exception dans appeler ADR : " + ex.Message + " " + ex.StackTrace
                    Else
                        message_Erreur = "exception dans appeler ADR  : " + ex.Message + " " + ex.InnerException.Message + " " + ex.StackTrace
                    End If
                    Log(message_Erreur)
                End Try
            End If

            Dim client As New ADRServicePortTypeClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
            Dim hdr As SecurityHeaderType = New SecurityHeaderType()

            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;DEB;" & Format(noreq, "00000000") & vbCrLf

            ' Leading zeros are dropped and the value is re-padded to 12 characters, e.g. "00123"
            ' becomes "000000000123".
            Dim numser As String = numserie.ToString().TrimStart("0"c).PadLeft(12, "0"c)
            Dim identifiant_global As String = (identifiant_Type + cle_Identifiant_Type)
            ' In replacement mode, TELTAREX sends the replacement identifier with its key, other
            ' applications send it without.
            If moderemplacement = 1 Then
                If nomApplication = "TELTAREX" Then
                    identifiant_global = identremplace + cleidentremplace
                Else
                    identifiant_global = identremplace
                End If
            End If

            ' A False result ends the call before any request is sent.
            If Not common_service_initialization(useVitale, identifiant_global, Code_specialite, _
                                                             (type_Id_National + id_National), numserie.PadLeft(12, "0"c), compteur, G_resCPS, G_resVitale, client.Endpoint, "", "") Then

                Return "Retour 2"
            End If

            Dim contexte_LPS As ContexteLPS
            If nomApplication = "TELTAREX" Then
                ' The minor version is padded to two digits, so version 3.5 gives "3.05".
                Dim versionGTP As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
                ' An accreditation in progress or a test card selects the first context set;
                ' otherwise the second set is used.
                If encoursagrement = 1 Or carte_de_test Then
                    contexte_LPS = CreateContexteLPS((type_Id_National + id_National), "TELTAREX", "LTS07NF19AW0", "8.08", versionGTP)
                Else
                    contexte_LPS = CreateContexteLPS((type_Id_National + id_National), "TELTAREX", "LTS07NF19EW1", "9.04", versionGTP)
                End If
            Else
                If encoursagrement = 1 Or carte_de_test Then
                    contexte_LPS = CreateContexteLPS((type_Id_National + id_National), "TRANSCAM", "TRN00NF12AW0", "2.07", versiontc)
                Else
                    contexte_LPS = CreateContexteLPS((type_Id_National + id_National), "TRANSCAM", "TRN00NF12CW1", "2.15", versiontc)
                End If
            End If
            Try
                Dim bam As ContexteBAM = Create_Bam((type_Id_National + id_National), False)
                Dim request As Requete_SE_REQ_ADR = Create_Adr_Request()
                ' The outgoing request is kept on disk for inspection before the call.
                SerializeToFile(cheminInstanceApplication + "/TLSI/testAdr.xml", request, "http://www.InterRegimes.fr/HR5")

                Dim sd As acquerirLesDroitsRequest = New acquerirLesDroitsRequest(hdr, contexte_LPS, CreateMessageID, bam, request)

                Dim responseGTP As acquerirLesDroitsResponse = client.acquerirLesDroits(sd)

                SerializeToFile(cheminInstanceApplication + "/TLSI/ADRResponse.xml", responseGTP, "http://www.InterRegimes.fr/HR5")

                ' The same answer goes to the cache file, which the next call with the same key
                ' reuses today.
                SerializeToFile(fileName, responseGTP, "http://www.InterRegimes.fr/HR5")


            Catch ex As System.ServiceModel.FaultException

                Dim code_erreur As String = ""

                messageErreur = GetMessageFault(ex, code_erreur)

                messagelog = DateTime.Today.ToString("dd/MM/yyyy") + " " + DateTime.Now.TimeOfDay.ToString() + ": message id = " + contexte_LPS.Id + ": cps = " + id_National + _
                    ": lpsInst = " + contexte_LPS.LPS.Instance + " : erreur = " + messageErreur + vbCrLf


                My.Computer.FileSystem.WriteAllText(cheminInstanceApplication + "/TLSI/FisiADR.log", messagelog, True)
                ' Option Compare Text makes this match case-insensitive; the assertion file is
                ' deleted so that a new one is obtained next time.
                If code_erreur = "siram_120" Then
                    'on supprime l'assertion PS trop vieille
                    File.Delete(cheminInstanceApplication + "/TLSI/assertionPS.xml")
                End If
                If (directCall) Then
                    Dim utF8Stream As New System.Text.UTF8Encoding(True)

                    FileOpen(98, cheminInstanceApplication + "\TLSI\ADRResponse.xml", OpenMode.Output)
                    PrintLine(98, "<?xml version=" + Chr(34) + "1.0" + Chr(34) + " encoding=" + Chr(34) + "ISO8859-1" + Chr(34) + " ?>")
                    PrintLine(98, "<errors>")
                    PrintLine(98, "     <error>")
                    ' Escape protects the XML from characters such as < or & in the fault code and
                    ' message.
                    PrintLine(98, "         <code>" + System.Security.SecurityElement.Escape(code_erreur) + "</code>")
                    PrintLine(98, "         <message>" + System.Security.SecurityElement.Escape(messageErreur) + "</message>")
                    PrintLine(98, "     </error>")
                    PrintLine(98, "</errors>")
                    FileClose(98)
                End If

                Return "Retour 3"

            Finally
                ' A faulted channel cannot be closed cleanly, so it is aborted; a failing Close
                ' also falls back to Abort.
                If client.State = CommunicationState.Faulted Then
                    client.Abort()
                Else
                    Try
                        client.Close()
                    Catch
                        client.Abort()
                    End Try
                End If
            End Try

        Catch ex As System.ServiceModel.CommunicationObjectAbortedException
            Return "Retour 4"
        Catch ex As System.ServiceModel.CommunicationException
            Dim messageCom As String = ex.Message
            Dim pingSender As New System.Net.NetworkInformation.Ping
            Try
                ' A ping with a 500 ms timeout tells a general loss of connectivity apart from a
                ' service error; any failure replaces the message with connection advice.
                Dim reply As System.Net.NetworkInformation.PingReply = pingSender.Send("google.fr", 500)
                If reply.Status <> Net.NetworkInformation.IPStatus.Success Then
                    messageCom = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch ex2 As Exception
                messageCom = "Votre connection Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try


            messagelog = Date.Now.ToLongDateString + ": cps = " + id_National + " : erreur = " + messageCom + vbCrLf

            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiADR.log", messagelog, True)
            If (directCall) Then
                Dim utF8Stream As New System.Text.UTF8Encoding(True)

                FileOpen(98, Application.StartupPath + "\TLSI\ADRResponse.xml", OpenMode.Output)
                PrintLine(98, "<?xml version=" + Chr(34) + "1.0" + Chr(34) + " encoding=" + Chr(34) + "ISO8859-1" + Chr(34) + " ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" + messageCom + "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            End If

            Return "Retour 4"
        Catch ex As Threading.ThreadAbortException
            ' The thread abort is logged so the interrupted request leaves a trace in FisiADR.log.
            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;Thread Aborted" & vbCrLf

            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication + "/TLSI/FisiADR.log", messagelog, True)
            Return "Retour 5"
        Catch ex As Exception

            messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbCrLf

            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication + "/TLSI/FisiADR.log", messagelog, True)

            Return "Retour 6"
        End Try
        ' Reached only after a successful live call, since every other path has already returned.
        If messagecompletude <> "" Then teleservices_librairie.afficherPopUp(messagecompletude, PopupErreurType.informaire, "")


        Return "Retour 7"
    End Function



End Module
