' Talks to the remote APCV authentication and signature SOAP services through generated WCF
' clients, and turns the returned profile into the shared card structures used by the rest of the
' program. AuthentifierAPCV opens or restores a context, keeps it in lastContextAPCV and passes
' the profile to handle_APCV_response_2, which fills VITALE, ins_assure_apcv, lastType and
' numserie. SignerAPCV and the destroy routines then reuse lastContextAPCV, so a successful
' authentication must come first. Each call picks its URL from the approval and test flags, runs
' commonAPCVInit and creerContexteLPS_APCV, writes request and response XML under a TLSI folder,
' and aborts the client at the end. Errors are logged to FisiAPCV.log and shown as popups instead
' of being thrown, and Option Compare Text makes = and <> string tests in this module
' case-insensitive.
Option Compare Text

Imports System.CodeDom
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Net.WebRequestMethods
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Security
Imports System.ServiceModel.Security.Tokens
Imports System.Text
Imports System.Threading
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization
Imports NS_CEGI
Imports Structures_publiques_cartevitale
Imports Structures_publiques_cps
Imports Structures_publiques_generales
Imports Structures_publiques_services
Imports System.Security.Cryptography
Imports TLSi_AssertionLibrary
Imports Teleservices.ServiceAUTH_APCV

Public Module ApcvService

    ''' <summary>
    ''' Context of the current APCV session, shared by every service call here: set by
    ''' AuthentifierAPCV, read by create_req_destroy and create_req_sign, and reset to Nothing only
    ''' after a successful destroy or a rejected restore.
    ''' </summary>
    Public lastContextAPCV As ServiceAUTH_APCV.ContexteApCVRepType = Nothing
    ''' <summary>
    ''' Outcome of the last destroy call: "OK-0" when the server returned status Item0, "NOK-1"
    ''' otherwise; it stays unchanged when the call throws, and is "" before any destroy.
    ''' </summary>
    Public retourDestroy As String = ""

#Region "DestroyContext"
    ''' <summary>
    ''' Permet de detruire le context courant de la session en cours. Effectue des requettes soap au contexte courant
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DetruireContexteAPCVCourant()
        Try
            ' With no stored context there is nothing to destroy, so no client is built and no
            ' request is sent.
            If lastContextAPCV Is Nothing Then
                Return
            End If
            Dim security As New SecurityHeaderType()

            Dim server_auth_url As String = ""
            ' The address comes from parametre with a key and a default; the default is the
            ' qualification address when encoursagrement is 1 or a test card is in use, and the
            ' production address otherwise.
            If (encoursagrement = 1) Or carte_de_test Then
                server_auth_url = structures_publiques_generales.parametre("Teleservices", "apcvauth", "https://qualiflps.ecv-xp.sesam-vitale.fr:443/wssoap/apcv/auth/1/0")
            Else
                server_auth_url = structures_publiques_generales.parametre("Teleservices", "apcvauth", "https://ias.apcv.sesam-vitale.fr:443/wssoap/apcv/auth/1/0")
            End If
            ' Order matters: the client must exist before commonAPCVInit can configure its
            ' Endpoint, and the LPS context is built after that setup.
            Dim APCV As New Teleservices.ServiceAUTH_APCV.ServiceAUTHClient(LiaisonTeleservice(server_auth_url), New EndpointAddress(server_auth_url))
            commonAPCVInit(server_auth_url, APCV.Endpoint)
            Dim lps As ContexteLPS = creerContexteLPS_APCV()
            DetruireContexteAPCV(APCV, lps)
        Catch ex As Exception
            ' Any failure here is only logged, so the caller gets no signal beyond retourDestroy
            ' and lastContextAPCV.
            Log(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the destroy request for lastContextAPCV through an already set-up client; the caller
    ''' supplies the LPS context, and AuthentifierAPCV calls this before each fresh authentication.
    ''' </summary>
    Private Sub DetruireContexteAPCV(ByRef APCV As ServiceAUTH_APCV.ServiceAUTHClient, ByRef lps As ContexteLPS)
        Dim detruireContexteRepType As ServiceAUTH_APCV.DetruireContexteApCVRepType

        ' Every exception is swallowed, so a network or server failure leaves lastContextAPCV and
        ' retourDestroy as they were.
        Try
            If lastContextAPCV IsNot Nothing Then
                Dim detruireContexteReqType As ServiceAUTH_APCV.DetruireContexteApCVReqType
                detruireContexteReqType = create_req_destroy()

                Dim security As New SecurityHeaderType
                detruireContexteRepType = APCV.detruireContexteApCV(security, lps, CreateMessageID(), detruireContexteReqType)
                'sauvergarder l appel precedent

                If detruireContexteRepType.CodeStatut.ToString() = "Item0" Then
                    retourDestroy = "OK-0"
                    lastContextAPCV = Nothing
                Else
                    retourDestroy = "NOK-1"
                End If

                ' The response is written to disk whatever the status, so the last destroy reply
                ' can be inspected after the fact.
                SerializeToFile(Application.StartupPath & "/TLSI/DES_APCVResponse.xml", detruireContexteRepType, "http://www.sesam-vitale.fr/apcv/auth/1/0")
            End If
        Catch ex As Exception
            'Don't check the error while destroying
        End Try
    End Sub
#End Region

#Region "Common"

    ''' <summary>
    ''' Builds the LPS context sent with every request from the national id type plus id, an
    ''' application name and an identifier that differs between the approval/test mode and
    ''' production; the branch depends on nomApplication, compared case-insensitively.
    ''' </summary>
    Private Function creerContexteLPS_APCV() As ContexteLPS
        If nomApplication = "TELTAREX" Then
            Dim v As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
            v = "9.04" 'test pour remplacer le 8.22 par 9.04 le vendredi 15/06/2018
            If (encoursagrement = 1) Or carte_de_test Then
                creerContexteLPS_APCV = CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "LTS07NF19AW0", "9.04", v)
            Else
                creerContexteLPS_APCV = CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "LTS07NF19EW1", "9.04", v)
            End If

        Else
            ' Writes the module-level versiontc as a side effect, so other code reading it sees
            ' this value after any APCV call.
            versiontc = "2.15"
            If (encoursagrement = 1) Or carte_de_test Then
                creerContexteLPS_APCV = CreateContexteLPS(type_Id_National & id_National, "TALROTIA", "TRN00NF12AW0", "2.15", versiontc)
            Else
                creerContexteLPS_APCV = CreateContexteLPS(type_Id_National & id_National, "TALROTIA", "TRN00NF12CW1", "2.15", versiontc)
            End If

        End If
    End Function

    ''' <summary>
    ''' Initialisation commune au contexte du service APCV
    ''' </summary>
    ''' <param name="URL_HR">L'adresse du service APCV appelé</param>
    ''' <param name="_Endpoint">Le point de terminaison du client du service</param>
    ''' <remarks></remarks>
    Private Sub commonAPCVInit(ByVal URL_HR As String, ByRef _Endpoint As ServiceModel.Description.ServiceEndpoint)
        ' Appends a start line to FisiAPCV.log with the timestamp and a size field of 0 formatted
        ' as 00000000.
        Dim size As Long = 0
        Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;DEB;" & Format(size, "00000000") & vbCrLf
        My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", LogText, True)

        Dim _identifiant_Type As String
        ' The billing identifier is the identifier type followed by its key; in replacement mode
        ' the replacement identifier and its key are used instead.
        _identifiant_Type = identifiant_Type + cle_Identifiant_Type
        'si le mode remplacement a été charge , le poste a été paramétré par un identifiant établissement
        If moderemplacement = 1 Then
            _identifiant_Type = identremplace + cleidentremplace
        End If
        ' A missing serial number becomes empty and is then left-padded with zeros to 12
        ' characters, e.g. "1234" becomes "000000001234" and "" becomes twelve zeros.
        If numserie Is Nothing Then
            numserie = ""
        End If
        ' When the shared initialization fails, the routine logs and returns without setting the
        ' network options below, and the caller is not told and goes on with its request.
        If Not common_service_initialization(False, _identifiant_Type, Code_specialite,
                                             type_Id_National & id_National, numserie.PadLeft(12, "0"c), compteur, G_resCPS, G_resVitale, _Endpoint, URL_HR, "") Then
            Log("Fin service APCV")
            Exit Sub
        End If

        ' ServicePointManager settings are process-wide, so they apply to every HTTP connection
        ' the program opens, not only to this client.
        ServicePointManager.Expect100Continue = True

        ' Server certificates are accepted only when the TLS stack reports no policy error (see
        ' ValidateServerCertificate).
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateServerCertificate
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateServerCertificate

    End Sub

#End Region

#Region "service__AUTH_APCV"


    ''' <summary>
    ''' Identities read from the last APCV profile: the insured person first, then each further
    ''' individual in response order; cleared and refilled by handle_APCV_response_2.
    ''' </summary>
    Public ins_assure_apcv As New List(Of INDIVIDU_INS)
    ''' <summary>
    ''' Authenticates with a card token, or restores the existing context when reconnect is True;
    ''' sansRetour skips profile loading and the callback and only keeps the serial number; errors
    ''' end in a popup, never in an exception to the caller.
    ''' </summary>
    Public Sub AuthentifierAPCV(ByVal tokenVitale As String, Optional ByVal sansRetour As Boolean = False, Optional ByVal reconnect As Boolean = False)


        Dim server_full_path As String



        Dim APCV As Teleservices.ServiceAUTH_APCV.ServiceAUTHClient = Nothing

        Dim lps As ContexteLPS




        Try


            ' Makes sure the TLSI folder exists before any log or XML file is written into it.
            IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI")

            Log("Debut Service AUTH APCV")

            server_full_path = ""
            If (encoursagrement = 1) Or carte_de_test Then
                server_full_path = structures_publiques_generales.parametre("Teleservices", "apcvauth", "https://qualiflps.ecv-xp.sesam-vitale.fr:443/wssoap/apcv/auth/1/0")
            Else
                server_full_path = structures_publiques_generales.parametre("Teleservices", "apcvauth", "https://ias.apcv.sesam-vitale.fr:443/wssoap/apcv/auth/1/0")
            End If

            Dim _ep As New EndpointAddress(server_full_path)


            APCV = New Teleservices.ServiceAUTH_APCV.ServiceAUTHClient(LiaisonTeleservice(server_full_path), _ep)


            Dim security As New SecurityHeaderType()

            ' Must run after the client is created because it works on APCV.Endpoint.
            commonAPCVInit(server_full_path, APCV.Endpoint)

            lps = creerContexteLPS_APCV()

            Try
                ' A fresh authentication first destroys any previous context so the server does
                ' not keep two sessions; a reconnect keeps it because it is the one being
                ' restored.
                If Not reconnect Then
                    DetruireContexteAPCV(APCV, lps)
                End If

                If reconnect Then
                    Dim restitueContexteReqRestituer As New ServiceAUTH_APCV.RestituerContexteApCVReqType()

                    Dim authRequest As ServiceAUTH_APCV.restituerContexteApCVRequest = New ServiceAUTH_APCV.restituerContexteApCVRequest(security, lps, CreateMessageID(), restitueContexteReqRestituer)

                    ' The request is serialized before the call so it is on disk even when the
                    ' call throws.
                    SerializeToFile(cheminInstanceApplication & "/TLSI/testAPCV_AUTH.xml", authRequest, "http://www.sesam-vitale.fr/apcv/auth/1/0")
                    'call service
                    Dim restitueContexteRepReponse As ServiceAUTH_APCV.RestituerContexteApCVRepType = APCV.restituerContexteApCV(security, lps, CreateMessageID(), restitueContexteReqRestituer)
                    'récupérer réponse dans reponse : ServiceReponseAUTH
                    SerializeToFile(cheminInstanceApplication & "/TLSI/AUTH_APCVResponse.xml", restitueContexteRepReponse, "http://www.sesam-vitale.fr/apcv/auth/1/0")
                    'récupérer les données de l'assuré
                    If Not restitueContexteRepReponse.CodeStatut = ServiceAUTH_APCV.CodeStatutRestituerContexteApCVType.Item1 Then
                        ' Any status other than Item1 is taken as a valid restored context, whose
                        ' profile is reloaded into the shared structures as after a fresh login.
                        lastContextAPCV = restitueContexteRepReponse.ContexteApCV
                        'traiter représentant
                        handle_APCV_response_2(restitueContexteRepReponse.ProfilApCV)
                        ' Overwrites the serial number that handle_APCV_response_2 just set, with
                        ' the same profile value.
                        numserie = restitueContexteRepReponse.ProfilApCV.Identification.numSerie
                    Else
                        ' On Item1 the context is dropped so later sign or destroy calls fail
                        ' instead of reusing it, and the user is asked to authenticate again.
                        lastContextAPCV = Nothing
                        teleservices_librairie.afficherPopUp("Contexte non valide, veuillez vous authentifier à nouveau", PopupErreurType.Information, "")
                    End If
                Else
                    ' The token becomes the request data, and the practitioner's specialty and
                    ' billing identifier are attached (see create_req_auth).
                    Dim authRequetReq As ServiceAUTH_APCV.AuthentifierUtilisateurProximiteReqType = create_req_auth(tokenVitale)

                    Dim authRequest As ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest = New ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest(security, lps, CreateMessageID(), authRequetReq)
                    'serialisation requete
                    SerializeToFile(cheminInstanceApplication & "/TLSI/testAPCV_AUTH.xml", authRequest, "http://www.sesam-vitale.fr/apcv/auth/1/0")
                    'call service
                    Dim reponse As Teleservices.ServiceAUTH_APCV.AuthentifierUtilisateurProximiteRepType = APCV.authentifierUtilisateurProximite(security, lps, CreateMessageID(), authRequetReq)
                    'récupérer réponse dans reponse : ServiceReponseAUTH
                    SerializeToFile(cheminInstanceApplication & "/TLSI/AUTH_APCVResponse.xml", reponse, "http://www.sesam-vitale.fr/apcv/auth/1/0")
                    'récupérer les données de l'assuré
                    lastContextAPCV = reponse.ContexteApCV
                    ' The context is stored before the profile is read, so it is kept even if
                    ' profile loading fails.
                    If Not sansRetour Then
                        ' The callback runs only when the profile loaded without error and a
                        ' callback is registered; Invoke runs it on frmSync's UI thread and waits
                        ' for it to finish.
                        If handle_APCV_response_2(reponse.ProfilApCV) AndAlso retourAPCV IsNot Nothing Then
                            frmSync.Invoke(retourAPCV)
                        End If
                    Else
                        'APCV_ SIDF : recup du numserie pour la lecture de transaction sans retour
                        numserie = reponse.ProfilApCV.Identification.numSerie
                    End If
                End If

                Log("Fin service APCV")
            Catch ex As ServiceModel.FaultException
                ' SOAP faults from the service calls are caught here, logged with the message id,
                ' the practitioner id and the LPS instance, then shown to the user.
                Dim codeerreur As String = ""
                Dim errstring As String = GetMessageFault(ex, codeerreur)
                Dim log_APCV As String = DateTime.Now.ToLongDateString & ": message id = " & lps.Id & ": cps = " & id_National & ": lpsInst = " & lps.LPS.Instance & " : erreur = " & errstring
                My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", log_APCV, True)
                gererErreur(errstring)
            End Try

        Catch ex As ServiceModel.CommunicationObjectAbortedException
            'deja ferme, pas la peine de fermer
        Catch ex As ServiceModel.CommunicationException

            ' Handles transport failures and faults raised outside the inner Try;
            ' CommunicationObjectAbortedException is caught by the earlier Catch because VB takes
            ' the first matching Catch and that type derives from CommunicationException.
            Dim faultString As String = ""
            Dim myPing As New NetworkInformation.Ping
            Try
                Dim myPingReply As NetworkInformation.PingReply = myPing.Send("google.fr", 500)
                If myPingReply.Status <> NetworkInformation.IPStatus.Success Then
                    faultString = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch e As Exception
                faultString = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            'Essai de parsing de l erreur pour une correction
            If Not ex.InnerException Is Nothing Then
                Try
                    ' Reads the HTTP body of the failed reply; if the inner exception is not a
                    ' WebException or has no response, the cast or the null access throws and the
                    ' message of the outer exception is used.
                    Dim responseStream As System.IO.Stream = CType(ex.InnerException, System.Net.WebException).Response.GetResponseStream()
                    Dim responseReader As New StreamReader(responseStream, System.Text.Encoding.UTF8)
                    Dim responseText As String = responseReader.ReadToEnd
                    responseReader.Close()
                    Dim objDoc As XDocument = XDocument.Parse(responseText)
                    objDoc.Save(cheminInstanceApplication & "/TLSI/AUTH_APCV_ERROR.xml")
                    ' The body is saved to a file and then parsed by handle_APCV_fault into
                    ' reason, detail and code.
                    faultString = handle_APCV_fault(cheminInstanceApplication & "/TLSI/AUTH_APCV_ERROR.xml")
                Catch e As Exception
                    'probleme lecture
                    faultString = ex.Message
                End Try
            Else
                faultString = ex.Message

            End If
            ' Only the timestamp, practitioner id and message are logged here, since the LPS
            ' context may not exist yet.
            Dim log_APCV As String = DateTime.Now.ToLongDateString & ": cps = " & id_National & " : erreur = " & faultString
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", log_APCV, True)
            gererErreur(faultString)

        Catch ex As ThreadAbortException
            ' Only logged, with no popup; the runtime re-raises ThreadAbortException at the end of
            ' this Catch anyway.
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;Thread Aborted" & vbCrLf
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", LogText, True)
        Catch ex As TLSi_AssertionLibrary.AssertionException
            'assertion error : pas de signal, the end is the end ... 
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", LogText, True)

            ' Assertion failures show the whole exception text, stack included, instead of just
            ' the message.
            gererErreur(ex.ToString)
        Catch ex As Exception
            ' Any other error is logged and shown with its message only.
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiAPCV.log", LogText, True)

            gererErreur(ex.Message)

        Finally
            ' Runs on every path; Abort tears the channel down at once without a graceful close,
            ' which also works on a faulted client.
            If APCV IsNot Nothing Then
                APCV.Abort()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validation du certificat serveur : seuls les certificats sans erreur de politique SSL sont acceptés
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="certificate"></param>
    ''' <param name="chain"></param>
    ''' <param name="sslPolicyErrors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate _
  As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain _
  As System.Security.Cryptography.X509Certificates.X509Chain,
  ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        ' Accepts the certificate only when SslPolicyErrors is None, so a name mismatch or an
        ' untrusted chain refuses the connection.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function
#End Region

#Region "service__SIGN_APCV"


    ''' <summary>
    ''' Asks the signature service to sign an invoice under the current APCV context and returns the
    ''' reply, or Nothing after any error (already logged and shown to the user).
    ''' </summary>
    Public Function SignerAPCV(facture As Structures_publiques_services.FactureAPCV) As ServiceSignAPCV.SignerVitaleRepType
        Dim APCV As Teleservices.ServiceSignAPCV.ServiceSIGNClient = Nothing
        Dim lps As ContexteLPS

        Try

            Log("Debut Service Signature APCV")

            Dim security As New SecurityHeaderType()

            Dim server_sign_url As String = ""
            If (encoursagrement = 1) Or carte_de_test Then
                ' Same choice of address as authentication, with the signature service key and
                ' defaults.
                server_sign_url = structures_publiques_generales.parametre("Teleservices", "apcvsign", "https://qualiflps.ecv-xp.sesam-vitale.fr//wssoap/apcv/sign/1/0")
            Else
                server_sign_url = structures_publiques_generales.parametre("Teleservices", "apcvsign", "https://ias.apcv.sesam-vitale.fr:443/wssoap/apcv/sign/1/0")

            End If
            APCV = New Teleservices.ServiceSignAPCV.ServiceSIGNClient(LiaisonTeleservice(server_sign_url), New EndpointAddress(server_sign_url))


            commonAPCVInit(server_sign_url, APCV.Endpoint)

            ' The LPS context is built after commonAPCVInit, in the same order as in
            ' AuthentifierAPCV.
            lps = creerContexteLPS_APCV()

            Try

                Dim signerVitaleReqReq As ServiceSignAPCV.SignerVitaleReqType

                ' Needs lastContextAPCV from an earlier authentication; without it the request
                ' builder throws and the general Catch returns Nothing.
                signerVitaleReqReq = create_req_sign(facture)
                ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/testAPCV_SIGN.xml", signerVitaleReqReq, "http://www.sesam-vitale.fr/apcv/auth/1/0")

                ' A new message id is generated for each call; the same LPS context and an empty
                ' security header go with every request.
                Dim signerVitaleRep As ServiceSignAPCV.SignerVitaleRepType = APCV.signerVitale(security, lps, CreateMessageID(), signerVitaleReqReq)

                ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/SIGN_APCVResponse.xml", signerVitaleRep, "http://www.sesam-vitale.fr/apcv/auth/1/0")

                ' Returning from inside Try still runs the Finally block, so the client is aborted
                ' after the reply is captured.
                Return signerVitaleRep


            Catch ex As ServiceModel.FaultException
                Dim codeerreur As String = ""
                Dim errstring As String = GetMessageFault(ex, codeerreur)
                Dim log_APCV As String = DateTime.Now.ToLongDateString & ": message id = " & lps.Id & ": cps = " & id_National & ": lpsInst = " & lps.LPS.Instance & " : erreur = " & errstring
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiAPCV.log", log_APCV, True)

                gererErreur(errstring)
                ' A SOAP fault gives Nothing after the log and popup, so callers must test for
                ' Nothing before reading the reply.
                Return Nothing
            End Try
        Catch ex As ServiceModel.CommunicationObjectAbortedException
            'deja ferme, pas la peine de fermer
            Return Nothing
        Catch ex As ServiceModel.CommunicationException

            Dim faultString As String = ""
            Dim myPing As New NetworkInformation.Ping
            Try
                Dim myPingReply As NetworkInformation.PingReply = myPing.Send("google.fr", 500)
                If myPingReply.Status <> NetworkInformation.IPStatus.Success Then
                    faultString = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch e As Exception
                faultString = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try

            If Not ex.InnerException Is Nothing Then
                Try
                    'Essai de parsing de l erreur pour une correction
                    Dim responseStream As System.IO.Stream = CType(ex.InnerException, System.Net.WebException).Response.GetResponseStream()
                    Dim responseReader As New StreamReader(responseStream, System.Text.Encoding.UTF8)
                    Dim responseText As String = responseReader.ReadToEnd
                    responseReader.Close()
                    Dim objDoc As XDocument = XDocument.Parse(responseText)
                    objDoc.Save(Application.StartupPath & "/TLSI/AUTH_APCV_ERROR.xml")
                    faultString = handle_APCV_fault(Application.StartupPath & "/TLSI/AUTH_APCV_ERROR.xml")
                Catch e As Exception
                    'probleme lecture
                    faultString = ex.Message
                End Try
            Else
                faultString = ex.Message
            End If


            Dim log_APCV As String = DateTime.Now.ToLongDateString & ": cps = " & id_National & " : erreur = " & faultString
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiAPCV.log", log_APCV, True)

            gererErreur(faultString)
            ' After a transport error the caller gets Nothing just as for a fault, and can tell
            ' the two apart only from the log.
            Return Nothing
        Catch ex As ThreadAbortException
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;Thread Aborted" & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiAPCV.log", LogText, True)
            Return Nothing
        Catch ex As TLSi_AssertionLibrary.AssertionException
            'assertion error : pas de signal, the end is the end ... 
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiAPCV.log", LogText, True)
            gererErreur(ex.ToString)
            Return Nothing
        Catch ex As Exception
            Dim LogText As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiAPCV.log", LogText, True)
            gererErreur(ex.Message)
            Return Nothing

        Finally
            ' The client is aborted on every exit path, including the early returns in the Catch
            ' blocks.
            If APCV IsNot Nothing Then
                APCV.Abort()
            End If
        End Try

    End Function

#End Region

#Region "test algo APCV"
    ''' <summary>
    ''' Marks the IMT run as failed, stamps the time on medecinIMT and launches the given callback
    ''' through IMTservice.
    ''' </summary>
    Private Sub gereErreur(methode As Structures_publiques_services.BasicCallbackMethode)
        statutIMT_exec = statutIMTType.EnErreur
        IMTservice.medecinIMT.temps = Date.Now
        IMTservice.lanceCallBack(methode)
    End Sub
#End Region

    ''' <summary>
    ''' Card type of the last profile loaded, used by create_req_sign to choose the invoice type; it
    ''' keeps the enum's default 0 until a profile is read.
    ''' </summary>
    Public lastType As ServiceAUTH_APCV.TypeCarteType
#Region "creation variable"
    ''' <summary>
    ''' Builds the authentication request: the token as data plus the practitioner's AMO specialty
    ''' code and billing identifier (identifier type followed by its key).
    ''' </summary>
    Private Function create_req_auth(tokenVitale As String) As ServiceAUTH_APCV.AuthentifierUtilisateurProximiteReqType
        Dim req_auth As New ServiceAUTH_APCV.AuthentifierUtilisateurProximiteReqType
        ' A token beginning with "?DE" is remapped character by character through Azerty2Qwerty
        ' before being sent; StartsWith here is case-sensitive.
        If tokenVitale.StartsWith("?DE") Then
            tokenVitale = Azerty2Qwerty(tokenVitale)
        End If
        req_auth.Donnees = tokenVitale
        req_auth.ProfessionnelSante = New ServiceAUTH_APCV.ProfessionnelSanteType()
        req_auth.ProfessionnelSante.CodeSpecialiteAMO = vrai_code_specialite
        req_auth.ProfessionnelSante.IdentifiantFacturation = identifiant_Type & cle_Identifiant_Type
        Return req_auth
    End Function

    ''' <summary>
    ''' Needs lastContextAPCV to be set; the destroy request carries only its identifier.
    ''' </summary>
    Private Function create_req_destroy() As ServiceAUTH_APCV.DetruireContexteApCVReqType
        Dim req_destroy As New ServiceAUTH_APCV.DetruireContexteApCVReqType()
        req_destroy.ContexteApCV = New ServiceAUTH_APCV.ContexteApCVReqType
        req_destroy.ContexteApCV.Identifiant = lastContextAPCV.Identifiant
        Return req_destroy
    End Function

    ''' <summary>
    ''' Builds the signature request from the invoice plus module-level state: the current context,
    ''' insured and beneficiary NIRs, names, AMO codes from VITALE or fixed values, and practitioner
    ''' data.
    ''' </summary>
    Private Function create_req_sign(facture As FactureAPCV) As ServiceSignAPCV.SignerVitaleReqType
        Dim req_sign As New ServiceSignAPCV.SignerVitaleReqType()
        req_sign.ContexteApCV = New ServiceSignAPCV.ContexteApCVReqType()
        req_sign.ContexteApCV.Identifiant = lastContextAPCV.Identifiant
        req_sign.Facture = New ServiceSignAPCV.FactureType()
        req_sign.Facture.NIRAssure = New ServiceSignAPCV.NIRType
        req_sign.Facture.NIRAssure.Value = NIR_Assure
        req_sign.Facture.NIRAssure.cle = Cle_NIR_Assure
        ' D cards give a D invoice, the enum value 0 (also lastType's default before any profile
        ' is read) gives R, and every other card type gives T.
        If lastType = ServiceAUTH_APCV.TypeCarteType.D Then
            req_sign.Facture.type = ServiceSignAPCV.TypeFactureType.D
        ElseIf lastType = 0 Then
            req_sign.Facture.type = ServiceSignAPCV.TypeFactureType.R
        Else
            req_sign.Facture.type = ServiceSignAPCV.TypeFactureType.T
        End If
        req_sign.ResumeFacture = New ServiceSignAPCV.ResumeFactureType()
        req_sign.ResumeFacture.Beneficiaire = New ServiceSignAPCV.BeneficiaireType()
        req_sign.ResumeFacture.Beneficiaire.NIRCertifie = New ServiceSignAPCV.NIRType()
        req_sign.ResumeFacture.Beneficiaire.NIRCertifie.Value = NIR_Beneficiaire
        req_sign.ResumeFacture.Beneficiaire.NIRCertifie.cle = Cle_NIR_Beneficiaire
        ' An empty family name is sent as Nothing rather than as an empty string.
        req_sign.ResumeFacture.Beneficiaire.NomFamille = IIf(ServiceCommon.nom_patronymique.Length = 0, Nothing, ServiceCommon.nom_patronymique)
        req_sign.ResumeFacture.Beneficiaire.NomUsage = ServiceCommon.nom_usuel
        req_sign.ResumeFacture.Beneficiaire.Prenom = ServiceCommon.prenom_beneficiaire
        ' The AMC block is added only when a number is present; with VB string comparison a
        ' Nothing numeroAMC equals "" and is skipped too.
        If facture.numeroAMC <> "" Then
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMC = New ServiceSignAPCV.OrganismeAMCType()
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMC.numeroAMC = facture.numeroAMC
        End If
        req_sign.ResumeFacture.Beneficiaire.OrganismeAMO = New ServiceSignAPCV.OrganismeAMOType()

        ' With apcv_en_SMG the AMO regime, fund and centre are fixed values; otherwise they come
        ' from VITALE.assure, which handle_APCV_response_2 filled from the profile.
        If apcv_en_SMG Then
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeRegime = "08"
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeCaisse = "835"
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeCentre = "0300"
        Else
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeRegime = VITALE.assure.Fields(VITALE_CODE_REGIME)
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeCaisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
            req_sign.ResumeFacture.Beneficiaire.OrganismeAMO.codeCentre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        End If
        req_sign.ResumeFacture.ProfessionnelSante = New ServiceSignAPCV.ProfessionnelSanteType()
        req_sign.ResumeFacture.ProfessionnelSante.IdentifiantFacturation = identifiant_Type & cle_Identifiant_Type
        req_sign.ResumeFacture.ProfessionnelSante.IdNatPS = id_National
        ' When both fields 5 and 7 of the current situation are filled, field 7 alone is the name;
        ' otherwise fields 6 and 5 of the first CPS block are joined with a space, each passed
        ' through ucasejc.
        If situcps(situec).Fields(5) <> "" And situcps(situec).Fields(7) <> "" Then
            req_sign.ResumeFacture.ProfessionnelSante.Nom = ucasejc(situcps(situec).Fields(7))
        Else
            req_sign.ResumeFacture.ProfessionnelSante.Nom = ucasejc(bloc1cps.Fields(6)) & " " & ucasejc(bloc1cps.Fields(5))
        End If

        req_sign.ResumeFacture.Resume = New ServiceSignAPCV.ResumeType()
        ' If the current culture does not use "." as decimal separator, the thread's culture is
        ' replaced by a copy that does; the change stays on the thread after this function
        ' returns.
        Dim strcultureinfo As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
        Dim cultureinfo As New System.Globalization.CultureInfo(strcultureinfo)
        If (cultureinfo.NumberFormat.NumberDecimalSeparator <> ".") Then
            cultureinfo.NumberFormat.NumberDecimalSeparator = "."
            System.Threading.Thread.CurrentThread.CurrentCulture = cultureinfo
        End If

        req_sign.ResumeFacture.Resume.DateFacture = facture.dateFacture
        ' With the separator forced to ".", 12.5 is formatted as "12.50" and not "12,50".
        req_sign.ResumeFacture.Resume.MontantPaye = facture.montantPaye.ToString("0.00")
        req_sign.ResumeFacture.Resume.MontantTotalFacture = facture.montantFacture.ToString("0.00")
        req_sign.ResumeFacture.Resume.NumeroFacture = facture.numeroFacture


        req_sign.Facture.DonneeFSE = facture.donneeFSE

        req_sign.Facture.DonneeDRE = facture.donneeDRE
        req_sign.Facture.NIRAssure = New ServiceSignAPCV.NIRType
        req_sign.Facture.NIRAssure.Value = NIR_Assure
        req_sign.Facture.NIRAssure.cle = Cle_NIR_Assure

        ' One entry per service line, indexed from 0; with no lines Dim x(-1) gives an empty
        ' array.
        Dim prestations(facture.prest.Count - 1) As ServiceSignAPCV.PrestationType

        For i As Integer = 0 To facture.prest.Count - 1
            Dim prest As New ServiceSignAPCV.PrestationType()
            prest.CodeActe = facture.prest(i).Item1
            ' Each tuple holds the act code, amount and execution date; the amount uses the same
            ' "0.00" format as the invoice totals.
            prest.Montant = facture.prest(i).Item2.ToString("0.00")
            prest.DateExecution = facture.prest(i).Item3
            prestations(i) = prest
        Next


        req_sign.ResumeFacture.Resume.ListePrestation = prestations
        Return req_sign

    End Function

    ''' <summary>
    ''' Reads a saved SOAP fault file and returns "reason, new line, detail (code: value)", the
    ''' value being the seventh attribute of the first detail child.
    ''' </summary>
    Private Function handle_APCV_fault(path As String) As String
        Dim code_erreur As String = ""
        Dim erreur As String = ""
        Dim errstring As String = ""

        Dim responseDoc As XmlDocument = New XmlDocument()
        responseDoc.Load(path)

        ' Takes the first soap:Fault element; if there is none the loop throws, and the caller
        ' falls back to the exception message.
        Dim xroot As XmlNode = responseDoc.DocumentElement.GetElementsByTagName("soap:Fault")(0)
        For Each node As XmlNode In xroot.ChildNodes

            Select Case (node.LocalName.ToUpper())
                Case "REASON"
                    code_erreur = node.FirstChild.InnerText
                Case "DETAIL"
                    errstring = node.FirstChild.InnerText
                    ' Attributes(6) is the seventh attribute by position, so a detail element with
                    ' fewer attributes throws here.
                    erreur = node.FirstChild.Attributes(6).InnerText
            End Select
        Next


        ' A fault missing REASON or DETAIL leaves that part empty, e.g. only a reason gives
        ' "reason, new line, (code: )".
        Return code_erreur & vbCrLf & errstring & " (code: " & erreur & ")"
    End Function

    ''' <returns>true if the tiers is different form assure</returns>
    ''' <remarks></remarks>
    Public Function handle_APCV_response(Optional ByVal path_reponse As String = Nothing) As Boolean
        Dim assure_tiers As Boolean

        Dim responseDoc As XmlDocument = New XmlDocument()
        ' VB compares a string with Nothing as with "", so both an omitted and an empty path load
        ' DMTResponse.xml from the TLSI folder.
        If path_reponse <> Nothing Then
            responseDoc.Load(path_reponse)
        Else
            responseDoc.Load(My.Application.Info.DirectoryPath & "\TLSI\DMTResponse.xml")
        End If

        Dim xroot As XmlNode = responseDoc.DocumentElement.GetElementsByTagName("REPMTRAIT")(0)
        For Each node As XmlNode In xroot.ChildNodes

            Select Case (node.LocalName.ToUpper())
                Case "DECLARATION"
                    For Each node_sub As XmlNode In node.ChildNodes
                        Select Case (node_sub.LocalName.ToUpper())
                            Case "ORGANISME"
                                For Each node_org_child As XmlNode In node_sub.ChildNodes
                                    Select Case (node_org_child.LocalName.ToUpper())
                                        Case "GRANDREGIME"

                                        Case "ORGANISME"

                                        Case "NOM"

                                    End Select
                                Next
                            Case "NUMERO"
                        End Select
                    Next
                Case "TEMPS"

            End Select
        Next

        If Not NIR_Beneficiaire = "" Then

        End If

        Return assure_tiers

    End Function

    ''' <summary>
    ''' Signature of the callback AuthentifierAPCV runs after a successful login.
    ''' </summary>
    Public Delegate Sub CallBack_RetourAPCV()
    ''' <summary>
    ''' Callback set by the caller; left as Nothing, no callback is made after authentication.
    ''' </summary>
    Public retourAPCV As CallBack_RetourAPCV
    ''' <summary>
    ''' When True, create_req_sign sends fixed AMO regime, fund and centre codes instead of the card
    ''' values.
    ''' </summary>
    Public apcv_en_SMG As Boolean = False
    ''' <summary>
    ''' Form whose thread runs retourAPCV through Invoke; it must be set whenever retourAPCV is.
    ''' </summary>
    Public frmSync As Form

    ''' <summary>
    ''' Rebuilds VITALE and ins_assure_apcv from an APCV profile: the insured person goes to
    ''' benef(1), each further individual to benef(i + 2), and indbvit ends one past the last filled
    ''' slot; returns False on any exception, leaving the structures partly rebuilt.
    ''' </summary>
    Public Function handle_APCV_response_2(ByRef profilAPCV As ProfilApCVType) As Boolean
        Try


            ' A demonstration card only triggers an information popup; the profile is still
            ' loaded.
            If profilAPCV.Identification.type = ServiceAUTH_APCV.TypeCarteType.D Then
                teleservices_librairie.afficherPopUp("Attention Support ApCV de démonstration", PopupErreurType.Information, "")
            End If


            ' Saved for create_req_sign, which chooses the invoice type from it.
            lastType = profilAPCV.Identification.type

            ' réinitialise les structures d'import de la carte vitale
            ' il n y avait que l'assure dans les ap_cv
            ' les autres informations sont initalisé pour eviter les erreurs 
            chargerconstcommelirevitale()

            chargerconstcommedroitsvitaleunquarante()

            ' The list is emptied before refilling, so it never mixes identities from two
            ' profiles.
            ins_assure_apcv.Clear()

            Dim ins_assure_apcv_temp As New INDIVIDU_INS

            numserie = profilAPCV.Identification.numSerie

            ' VITALE is reset, its accident and family sub-records get one empty slot with a count
            ' of 0, and Initialize then runs before the beneficiary arrays are rebuilt.
            VITALE = Nothing

            VITALE.accidenttravail.Type = 0
            ReDim VITALE.accidenttravail.Fields(0)
            VITALE.accidenttravail.FieldsCount = 0

            VITALE.amofamille.Type = 0
            ReDim VITALE.amofamille.Fields(0)
            VITALE.amofamille.FieldsCount = 0

            VITALE.Initialize()
            VITALE.cbenef(1).nbdonneescomp = 0
            VITALE.cbenef(1).nbmutuelle = 0
            VITALE.cbenef(1).nbpercc = 0
            VITALE.cbenef(1).nbperdamo = 0
            VITALE.cbenef(1).nbpermutuelle = 0

            ' ReDim(14) gives 15 fields, indices 0 to 14, for the insured record.
            ReDim VITALE.assure.Fields(14)
            VITALE.assure.Type = &H65I

            VITALE.assure.Fields(VITALE_NUMERO_SERIE) = profilAPCV.Identification.numSerie

            ' Stores the enum's numeric value as text, e.g. a member whose value is 2 becomes "2".
            VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION) = CStr(CInt(profilAPCV.Identification.type))

            VITALE.assure.Fields(VITALE_NUMERO_IMMAT) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.ContratAMO.NIRAssure.Value
            VITALE.assure.Fields(VITALE_CLE_MATRICULE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.ContratAMO.NIRAssure.cle
            VITALE.assure.Fields(VITALE_CODE_REGIME) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.ContratAMO.OrganismeAMO.codeRegime
            VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.ContratAMO.OrganismeAMO.codeCentre
            VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.ContratAMO.OrganismeAMO.codeCaisse

            ' The management code is always "00" for a profile loaded here.
            VITALE.assure.Fields(VITALE_CODE_GESTION) = "00"

            If Not profilAPCV.Individu Is Nothing Then
                ' ReDim(n + 1) gives indices 0 to n + 1, so with two individuals benef has slots 0
                ' to 3: the insured at 1 and the individuals at 2 and 3, with slot 0 unused.
                ReDim VITALE.benef(profilAPCV.Individu.Length + 1)
                ReDim VITALE.cbenef(profilAPCV.Individu.Length + 1)
            Else
                ReDim VITALE.benef(1)
            End If

            'handle assure

            Dim ins_histo_temp As New List(Of INS)
            Dim ins_temp As New INS
            'ins
            ins_temp.OID = profilAPCV.Utilisateur.IdentitePatient.INSACTIF.OID
            ' The INS check date is when the profile was read, not a date from the server.
            ins_temp.dateVerif = Date.Now
            ins_temp.num_identifiant = profilAPCV.Utilisateur.IdentitePatient.INSACTIF.IdIndividu.NumIdentifiant
            ins_temp.cle = profilAPCV.Utilisateur.IdentitePatient.INSACTIF.IdIndividu.Cle
            ins_histo_temp.Add(ins_temp)
            ins_assure_apcv_temp.ins_histo = ins_histo_temp


            ins_assure_apcv_temp.NirIndividu = profilAPCV.Utilisateur.IdentitePatient.INSACTIF.IdIndividu.NumIdentifiant & profilAPCV.Utilisateur.IdentitePatient.INSACTIF.IdIndividu.Cle
            ins_assure_apcv_temp.sexe = profilAPCV.Utilisateur.IdentitePatient.TIQ.Sexe
            ins_assure_apcv_temp.DateNaissance = profilAPCV.Utilisateur.IdentitePatient.TIQ.DateNaissance
            ins_assure_apcv_temp.LieuNaissance = profilAPCV.Utilisateur.IdentitePatient.TIQ.LieuNaissance
            ins_assure_apcv_temp.nom_naissance = profilAPCV.Utilisateur.IdentitePatient.TIQ.NomNaissance
            ins_assure_apcv_temp.prenom = profilAPCV.Utilisateur.IdentitePatient.TIQ.Prenom
            ' If the identity has no first name, the AMO first name in upper case is used.
            If videsinothing(ins_assure_apcv_temp.prenom).Length = 0 Then
                ins_assure_apcv_temp.prenom = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.Prenom.ToUpper
            End If
            ins_assure_apcv_temp.prenoms = profilAPCV.Utilisateur.IdentitePatient.TIQ.ListePrenom

            ins_assure_apcv_temp.nom_utilise = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.NomUsage
            ' Without a usage name the birth name is used, and benef(1) then gets that same value
            ' as its usual name.
            If videsinothing(ins_assure_apcv_temp.nom_utilise).Length = 0 Then
                ins_assure_apcv_temp.nom_utilise = ins_assure_apcv_temp.nom_naissance
            End If

            ' The insured person is always added first, before any other individual.
            ins_assure_apcv.Add(ins_assure_apcv_temp)


            ' ReDim(17) gives 18 fields, matching FieldsCount.
            ReDim VITALE.benef(1).Fields(17)
            VITALE.benef(1).FieldsCount = 18
            VITALE.benef(1).Type = &H68

            VITALE.benef(1).Fields(VITALE_NOM_PATRO) = videsinothing(profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.NomFamille)
            VITALE.benef(1).Fields(VITALE_NOM_USUEL) = ins_assure_apcv_temp.nom_utilise
            VITALE.benef(1).Fields(VITALE_PRENOM) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.Prenom.ToUpper
            Dim initialdate As String = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.DateNaissance.Value
            ' Turns a "yyyy-MM-dd" date into the card format by dropping the dashes and adding
            ' "0000", e.g. "1980-05-12" gives "198005120000"; a shorter string throws and the
            ' function returns False.
            VITALE.benef(1).Fields(VITALE_DATE_NAISSANCE) = initialdate.Substring(0, 4) & initialdate.Substring(5, 2) & initialdate.Substring(8, 2) & "0000"
            VITALE.benef(1).Fields(VITALE_RANG_GEMELLAIRE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.DateNaissance.rang
            VITALE.benef(1).Fields(VITALE_NIR_CERTIFIE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.NIRCertifie.Value
            VITALE.benef(1).Fields(VITALE_CLE_NIR_CERTIFIE) = profilAPCV.Utilisateur.CarteVitaleIndividu.IdentiteAMO.NIRCertifie.cle
            ' The insured person's quality is always "0"; the other individuals take theirs from
            ' the profile.
            VITALE.benef(1).Fields(VITALE_QUALITE) = "0"

            If Not profilAPCV.Individu Is Nothing Then
                For i As Integer = 0 To profilAPCV.Individu.Length - 1
                    Dim ins_assure_apcv_temp_bis As New INDIVIDU_INS
                    ins_assure_apcv_temp_bis.ins_histo = New List(Of INS)
                    ins_temp = New INS
                    ' An individual without identity data still gets an INS entry, with an empty
                    ' number, so ins_assure_apcv stays aligned with the profile order.
                    If profilAPCV.Individu(i).IdentitePatient Is Nothing Then
                        ins_temp.num_identifiant = ""
                    Else

                        ins_temp.OID = profilAPCV.Individu(i).IdentitePatient.INSACTIF.OID
                        ins_temp.dateVerif = Date.Now
                        ins_temp.num_identifiant = profilAPCV.Individu(i).IdentitePatient.INSACTIF.IdIndividu.NumIdentifiant
                        ins_temp.cle = profilAPCV.Individu(i).IdentitePatient.INSACTIF.IdIndividu.Cle

                        ins_assure_apcv_temp_bis.NirIndividu = profilAPCV.Individu(i).IdentitePatient.INSACTIF.IdIndividu.NumIdentifiant & profilAPCV.Individu(i).IdentitePatient.INSACTIF.IdIndividu.Cle
                        ins_assure_apcv_temp_bis.sexe = profilAPCV.Individu(i).IdentitePatient.TIQ.Sexe
                        ins_assure_apcv_temp_bis.DateNaissance = profilAPCV.Individu(i).IdentitePatient.TIQ.DateNaissance
                        ins_assure_apcv_temp_bis.LieuNaissance = profilAPCV.Individu(i).IdentitePatient.TIQ.LieuNaissance
                        ins_assure_apcv_temp_bis.nom_naissance = profilAPCV.Individu(i).IdentitePatient.TIQ.NomNaissance
                        ins_assure_apcv_temp_bis.prenom = profilAPCV.Individu(i).IdentitePatient.TIQ.Prenom
                        ins_assure_apcv_temp_bis.prenoms = profilAPCV.Individu(i).IdentitePatient.TIQ.ListePrenom

                    End If
                    ins_assure_apcv_temp_bis.ins_histo.Add(ins_temp)
                    ' The first name falls back to the AMO first name, unlike the insured person's
                    ' without upper-casing.
                    If videsinothing(ins_assure_apcv_temp_bis.prenom).Length = 0 Then
                        ins_assure_apcv_temp_bis.prenom = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.Prenom
                    End If
                    ins_assure_apcv_temp_bis.nom_utilise = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.NomUsage
                    ins_assure_apcv.Add(ins_assure_apcv_temp_bis)

                    ' Individual i goes to slot i + 2, one after the insured at slot 1.
                    ReDim VITALE.benef(i + 2).Fields(17)
                    VITALE.benef(i + 2).FieldsCount = 18
                    VITALE.benef(i + 2).Type = &H68

                    ' Names of the other individuals go through normalizeSansAccent, while the
                    ' insured's names are stored as received.
                    VITALE.benef(i + 2).Fields(VITALE_NOM_PATRO) = normalizeSansAccent(videsinothing(profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.NomFamille))
                    VITALE.benef(i + 2).Fields(VITALE_NOM_USUEL) = normalizeSansAccent(videsinothing(profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.NomUsage))
                    VITALE.benef(i + 2).Fields(VITALE_PRENOM) = normalizeSansAccent(profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.Prenom)
                    initialdate = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.DateNaissance.Value
                    VITALE.benef(i + 2).Fields(VITALE_DATE_NAISSANCE) = initialdate.Substring(0, 4) & initialdate.Substring(5, 2) & initialdate.Substring(8, 2) & "0000"
                    VITALE.benef(i + 2).Fields(VITALE_RANG_GEMELLAIRE) = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.DateNaissance.rang
                    VITALE.benef(i + 2).Fields(VITALE_NIR_CERTIFIE) = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.NIRCertifie.Value
                    VITALE.benef(i + 2).Fields(VITALE_CLE_NIR_CERTIFIE) = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.NIRCertifie.cle
                    VITALE.benef(i + 2).Fields(VITALE_QUALITE) = profilAPCV.Individu(i).CarteVitaleIndividu.IdentiteAMO.Qualite

                Next
            End If
            ' With no individuals indbvit is 2, one past the insured's slot; with three it becomes
            ' 5, one past slot 4.
            indbvit = 2


            If Not profilAPCV.Individu Is Nothing Then
                indbvit += profilAPCV.Individu.Length
            End If


            ' True only when every step ran without throwing; AuthentifierAPCV runs its callback
            ' only then.
            Return True
        Catch ex As Exception
            'erreur lecture du profil
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the error in an error popup, after a fixed French line saying that the service call
    ''' failed.
    ''' </summary>
    Private Sub gererErreur(ByVal erreur As String)
        Dim assert_msg As String

        assert_msg = "Une erreur est survenue durant l'appel du service." & vbCrLf & vbCrLf & erreur

        teleservices_librairie.afficherPopUp(assert_msg, PopupErreurType.Erreur, "")
    End Sub

    ''' <summary>
    ''' Replaces each character found in the azerty string with the character at the same index in
    ''' the qwerty string and copies every other character unchanged, e.g. "a" becomes "q" and "z"
    ''' becomes "w".
    ''' </summary>
    Private Function Azerty2Qwerty(ByVal strTexteAModifier As String) As String

        Dim resultat As String
        Dim azerty As String
        Dim qwerty As String
        Dim curChar As Char
        Dim findChar As Integer

        azerty = "azertyuiopqsdfghjklmwxcvbn,;:!AZERTYUIOPQSDFGHJKLMWXCVBN?./§&é""'(-è_çà)"
        qwerty = "qwertyuiopasdfghjkl;zxcvbnm,./QWERTYUIOPASDFGHJKL;ZXCVBNM,./1234567890-"

        resultat = ""
        For Each curChar In strTexteAModifier
            ' IndexOf(Char) is an ordinal search, not touched by Option Compare Text, so upper and
            ' lower case letters map through their own entries.
            findChar = azerty.IndexOf(curChar)
            If findChar <> -1 Then
                resultat &= qwerty.ElementAt(findChar)
            Else
                resultat &= curChar
            End If
        Next

        Return resultat

    End Function

#End Region

End Module
