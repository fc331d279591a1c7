Option Compare Text

Imports LordeRia
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.IO.Compression
Imports MimeKit
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MailKit
Imports System.Security
Imports MailKit.Net.Imap
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.Security
Imports System.Net.Mail

''' <summary>
''' Sends files and messages by SMTP through System.Net.Mail, optionally gzip-compressing and
''' certificate-encrypting each attachment first. Connection settings are read from an ini section
''' chosen from the card's billing identifier, turned into the module's shared client by
''' initialiserClientSMTP, and that client plus the stored sender address are then used by
''' envoyerSMTP. For each attachment, addAttachment compresses when the file type asks for it, then
''' fetches the encryption certificate through getCertificate, checks it against a cached revocation
''' list and its expiry date, and encrypts. While SSL is enabled, a process-wide certificate
''' validation callback sends the mail client's TLS checks to ValidateServerCertificate.
''' getCertificate_1_40_11 picks the encryption certificate name from the invoice type and optional
''' ini overrides.
''' </summary>
Public Module SMTPUtil
    Dim adresseOrigine As String
    Dim adresseExpediteur As String
    Private Const WSA_DescriptionSize As Integer = 256
    Private Const WSA_SysStatusSize As Integer = 256

    ''' <summary>
    ''' Receives what WSAStartup fills in; the description and status strings carry the fixed
    ''' lengths declared just above.
    ''' </summary>
    Structure WSADATA
        Dim wVersion As Integer
        Dim wHighVersion As Integer
        <VBFixedString(WSA_DescriptionSize)> Public szDescription As String
        <VBFixedString(WSA_SysStatusSize)> Public szSystemStatus As String
        Dim iMaxSockets As Integer
        Dim iMaxUdpDg As Integer
        Dim lpVendorInfo As Long
    End Structure

    ''' <summary>
    ''' Winsock start and cleanup imported from Ws2_32.dll with their exact exported names and ANSI
    ''' strings.
    ''' </summary>
    <Runtime.InteropServices.DllImport("Ws2_32.dll", setLastError:=True, ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
    Public Function WSAStartup(ByVal wVersionRequested As Long, ByRef data As WSADATA) As Long
    End Function

    <Runtime.InteropServices.DllImport("Ws2_32.dll", setLastError:=True, ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
    Public Function WSACleanup() As Long
    End Function

    ''' <summary>
    ''' Set to True by SendCompletedCallback when an asynchronous send ends, whether it succeeded,
    ''' failed or was cancelled.
    ''' </summary>
    Private mailSent As Boolean = False

    Public idFact As String = ""
    ''' <summary>
    ''' The module's single SMTP client: built by initialiserClientSMTP, used by envoyerSMTP, and
    ''' compared against in the validation callback; it stays Nothing until the first
    ''' initialisation.
    ''' </summary>
    Dim client As System.Net.Mail.SmtpClient = Nothing


    ''' <summary>
    ''' Handler for SmtpClient.SendCompleted; UserState must be a String or Nothing, because CType
    ''' to String throws for any other type.
    ''' </summary>
    Private Sub SendCompletedCallback(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        Dim token As String = CType(e.UserState, String)

        If e.Cancelled Then
            Console.WriteLine("[{0}] Send canceled.", token)
        End If
        If (e.Error IsNot Nothing) Then
            Console.WriteLine("[{0}] {1}", token, e.Error.ToString())
        Else
            Console.WriteLine("Message sent.")
        End If
        mailSent = True
    End Sub

    Public Function CompressZLIB_FisiSV32_data(data() As Byte) As Byte()
        Return CompressZLIB_FisiSV32_data_nom(data, "")
    End Function

    Public Function CompressZLIB_FisiSV32_data_nom(data() As Byte, nom As String) As Byte()
        Dim i As Integer
        Dim dataCompresse() As Byte

        ' The output buffer gets 10% more than the input plus 50 bytes, e.g. 1000 bytes give i =
        ' 1150, and ReDim(i) makes i + 1 elements.
        i = CInt((data.Length * 1.1) + 50) 'OK
        ReDim dataCompresse(i)

        ' i is handed over with the buffer, and the value it holds after the call becomes the
        ' array length through Resize.
        LordeRia.ZLib.FISISV_ZLIB_Compresser_buffer_GZIP_Name(dataCompresse, i, data, data.Length, nom)
        System.Array.Resize(dataCompresse, i)
        Return dataCompresse
    End Function

    ''' <summary>
    ''' Plain gzip through GZipStream, with no embedded file name, as an alternative to the LordeRia
    ''' routine above.
    ''' </summary>
    Public Function Compress(ByVal data As Byte()) As Byte()
        Dim compressedByteArray As Byte() = Nothing
        Try
            Using outStream As New MemoryStream()
                Using tinyStream As New GZipStream(outStream, CompressionMode.Compress)
                    tinyStream.Write(data, 0, data.Length)
                End Using
                ' ToArray runs only after the inner Using has closed the GZipStream, so the last
                ' compressed block and the gzip trailer are already in outStream.
                compressedByteArray = outStream.ToArray()
            End Using
        Catch ex As Exception
        End Try
        ' Any exception is swallowed and Nothing is returned, so callers must check for Nothing.
        Return compressedByteArray
    End Function

    Private Function leFichierEstIlCompresse(typeFichier As String) As Boolean
        ' Under Option Compare Text the suffix test ignores case, so "LOT/z" and "LOT/zk" count as
        ' compressed as well.
        If Right(typeFichier, 2) = "/Z" Or Right(typeFichier, 3) = "/ZK" Then
            leFichierEstIlCompresse = True
        Else
            leFichierEstIlCompresse = False
        End If
    End Function

    ' protocole d'envoi choisi dans les paramètres d'envoi (tcsoin.ini [ParamEnv] protocole, 1 par défaut)
    Private ReadOnly Property iprotocole As Integer
        Get
            ' Missing key or section yields 1; any value other than 1, 2 or 3 leaves the ini file
            ' name untouched in retrieveConnectionIniInfos.
            Return GetPrivateProfileInt("ParamEnv", "protocole", 1, tcecini)
        End Get
    End Property

    ''' <summary>
    ''' Builds the ini section name from the billing identifier and its key, picks the ini file from
    ''' the protocol, and falls back to the shared section when the personal one has no mail
    ''' address.
    ''' </summary>
    Public Sub retrieveConnectionIniInfos(ByRef pcode As String, ByRef iniFile As String, codeps As String, cleps As String)
        Dim juste As Integer
        Dim stringreadini As String
        Dim reponseChemin As String
        Dim prefixe As String = ""
        ' Protocol 1 uses a fixed ini file, 2 the FISISV32 ini, 3 the same ini with a "WS_"
        ' section prefix.
        If iprotocole = 1 Then
            iniFile = "rss.ini"
        ElseIf iprotocole = 2 Then
            iniFile = fisisv32ini
        ElseIf iprotocole = 3 Then
            prefixe = "WS_"
            iniFile = fisisv32ini
        End If

        ' Example: protocol 3, codeps "12345678", cleps "9" give the section "WS_0123456789".
        pcode = prefixe & "0" & codeps & cleps

        reponseChemin = Strings.Space(255)
        ' GetPrivateProfileString returns the count of characters copied, so Left cuts away the
        ' space padding of the buffer.
        juste = GetPrivateProfileString(pcode, "mailAddr", "", reponseChemin, 255, iniFile)
        stringreadini = Strings.Left(reponseChemin, juste)
        ' The fallback section replaces pcode only if it holds a mail address; otherwise pcode
        ' keeps the computed personal section.
        If stringreadini.Length = 0 Then
            juste = GetPrivateProfileString("ToutPraticien", "mailAddr", "", reponseChemin, 255, iniFile)
            stringreadini = Strings.Left(reponseChemin, juste)
            If stringreadini.Length > 0 Then
                pcode = "ToutPraticien"
            End If
        End If
    End Sub

    ' la section et le fichier des paramètres d'envoi de la situation de la carte CPS lue
    Public Sub retrieveConnectionIniInfos(ByRef pcode As String, ByRef iniFile As String)
        ' With no card situation selected (situec 0 or less) pcode and iniFile come back as the
        ' caller passed them.
        If situec > 0 Then retrieveConnectionIniInfos(pcode, iniFile, situcps(situec).Fields(CPS_IDENT_FACTURATION), situcps(situec).Fields(CPS_CLE_IDENT_FACTURATION))
    End Sub

    Public Sub initialiserClientSMTPDeFISISV32_Ini()

        ' Reads every SMTP setting from the section chosen by retrieveConnectionIniInfos, then
        ' hands them to initialiserClientSMTP, which must run before any envoyerSMTP call.
        If situcps(situec).Fields IsNot Nothing Then
            Dim nreadini As Integer
            Dim reponseChemin As String = Strings.Space(256)
            Dim uidIniPS As String = ""
            Dim iniFile As String = ""
            retrieveConnectionIniInfos(uidIniPS, iniFile, situcps(situec).Fields(CPS_IDENT_FACTURATION), situcps(situec).Fields(CPS_CLE_IDENT_FACTURATION))
            Dim smtpServeur As String
            nreadini = GetPrivateProfileString(uidIniPS, "SmtpServer", "", reponseChemin, 255, iniFile)
            smtpServeur = Strings.Left(reponseChemin, nreadini)
            ' Port defaults to 25 when the key is absent.
            Dim smtpPort As Integer = GetPrivateProfileInt(uidIniPS, "Smtpport", 25, iniFile)
            Dim identificationSMTP As System.Net.NetworkCredential = Nothing
            ' Credentials are built only when Smtplogin is exactly 1; otherwise identificationSMTP
            ' stays Nothing and the client keeps its default credential setting.
            If GetPrivateProfileInt(uidIniPS, "Smtplogin", 0, iniFile) = 1 Then
                Dim nomUsager As String
                Dim motDePasse As String
                nreadini = GetPrivateProfileString(uidIniPS, "Smtpuser", "", reponseChemin, 255, iniFile)
                nomUsager = Strings.Left(reponseChemin, nreadini)
                nreadini = GetPrivateProfileString(uidIniPS, "Smtppassword", "", reponseChemin, 255, iniFile)
                motDePasse = Strings.Left(reponseChemin, nreadini)
                ' User name and password are stored Base64-encoded in the ini and decoded here
                ' before use.
                nomUsager = accesPSC.Base64Decode(nomUsager, False)
                motDePasse = accesPSC.Base64Decode(motDePasse, False)

                identificationSMTP = New System.Net.NetworkCredential(nomUsager, motDePasse)
            End If
            Dim adrExpediteur As String
            nreadini = GetPrivateProfileString(uidIniPS, "MailAddr", "", reponseChemin, 255, iniFile)
            adrExpediteur = Strings.Left(reponseChemin, nreadini)
            ' The flag is read as an integer and converted to Boolean by truesiun.
            Dim enableSSL As Boolean = truesiun(GetPrivateProfileInt(uidIniPS, "enableSMTPSSL", 0, iniFile))
            initialiserClientSMTP(smtpServeur, smtpPort, adrExpediteur, identificationSMTP, enableSSL)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the shared client with a new one and records the sender address that envoyerSMTP
    ''' checks and uses as the From and receipt address.
    ''' </summary>
    Public Sub initialiserClientSMTP(smtpServeur As String, smtpPort As Integer, adrExpediteur As String,
                                     identificationSMTP As System.Net.NetworkCredential,
                                     enableSSL As Boolean)
        'Add the BypassCallback for SSL: the mail client's connections only, the others keep the default check
        If enableSSL Then
            ' The lambda reads the module field client each time it runs, so after a
            ' re-initialisation it compares against the new client; any other connection only
            ' passes with no SSL policy error at all.
            ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) If(s Is client, ValidateServerCertificate(s, c, ch, e), e = SslPolicyErrors.None)
        End If

        client = New System.Net.Mail.SmtpClient(smtpServeur, smtpPort)

        adresseExpediteur = adrExpediteur
        If identificationSMTP IsNot Nothing Then
            client.UseDefaultCredentials = False
            client.Credentials = identificationSMTP
        End If
        client.EnableSsl = enableSSL
        ' When the sender address contains the domain tested here, the authentication certificate
        ' from DMPLibrary is presented as client certificate during TLS.
        If adresseExpediteur.Contains("mssante.fr") Then
            client.ClientCertificates.Add(DMPLibrary.AuthentificationUtil.AuthentificationUtil_instance.authCertificate)
        End If
    End Sub

    ''' <summary>
    ''' Tells whether cert appears in the billing CRL, kept as crl_facturation.crl in the
    ''' application directory and refreshed over LDAP when absent or past its NextUpdate.
    ''' </summary>
    Public Function IsCertificateInCrl(cert As X509Certificate2) As Boolean
        Dim certificateList As Byte() = Nothing
        Dim f As FileStream = Nothing
        If File.Exists(My.Application.Info.DirectoryPath & "\crl_facturation.crl") Then
            f = File.Open(My.Application.Info.DirectoryPath & "\crl_facturation.crl", FileMode.Open)
            Try
                certificateList = StreamUtil.GetBytesFromStream(f)
            Finally
                f.Close()
            End Try
        End If
        ' la liste locale sert jusqu'à la prochaine mise à jour qu'elle annonce ; ensuite elle est redemandée
        ' à l'annuaire, et reste la seule si l'annuaire ne la donne pas
        If certificateList Is Nothing OrElse New Org.BouncyCastle.X509.X509CrlParser().ReadCrl(certificateList).NextUpdate < Date.UtcNow Then
            Dim listeAnnuaire As Byte()
            ' Test agreement mode or a test card selects the test CA entry; otherwise the
            ' production one.
            If encoursagrement = 1 Or carte_de_test Then
                listeAnnuaire = CertificateUtil.getDataLDAP("cn=AC-FACTURATION-TEST,ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
            Else
                listeAnnuaire = CertificateUtil.getDataLDAP("cn=AC-FACTURATION,ou=AC-FACTURATION,ou=AC-SESAM-VITALE-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
            End If
            ' A successful download replaces the list in memory and overwrites the cached file; a
            ' failed one keeps whatever was read from disk.
            If listeAnnuaire IsNot Nothing Then
                certificateList = listeAnnuaire
                StreamUtil.ExporterDataDansFichier(certificateList, My.Application.Info.DirectoryPath & "\crl_facturation.crl")
            End If
        End If
        ' The final decision is delegated to CertificateUtil.IsCertificateInCrl with the list
        ' obtained above.
        IsCertificateInCrl = CertificateUtil.IsCertificateInCrl(cert, certificateList)
    End Function

    ''' <summary>
    ''' Looks up a certificate by name in the current user's store and, when absent or a reload is
    ''' forced, fetches it from the LDAP directory or a local .cer file, then installs it.
    ''' </summary>
    Public Function getCertificate(nomCertificat As String, certificatSesamVitale As Boolean) As X509Certificate2
        Dim crt As X509Certificate2
        Dim i As Integer

        ' An empty name returns Nothing without touching the store or the ini.
        If nomCertificat = "" Then
            getCertificate = Nothing
        Else
            crt = CertificateUtil.GetCertificateFromStore(StoreName.My, nomCertificat)
            ' forceRechargeCertificat = 1 forces a reload on every call;
            ' forceRechargeProchainCertificat = 1 forces it once and is reset to 0 in the ini
            ' right away.
            i = DeclareCS32.GetPrivateProfileInt("general", "forceRechargeCertificat", 0, tcecini)
            Dim valueForceNext As Integer = DeclareCS32.GetPrivateProfileInt("general", "forceRechargeProchainCertificat", 0, tcecini)
            If valueForceNext = 1 Then
                i = 1
                WritePrivateProfileString("general", "forceRechargeProchainCertificat", "0", tcecini)
            End If
            ' For a certificate that is not a SESAM-Vitale one, nothing is fetched: the message is
            ' logged and whatever the store gave (possibly Nothing) is returned.
            If crt Is Nothing Or i = 1 Then
                If certificatSesamVitale Then
                    Dim strAC_destinataire_SV As String = ""
                    ' The DN places the requested name as cn under the test or production billing
                    ' CA, with the same mode test as the CRL download.
                    If encoursagrement = 1 Or carte_de_test Then
                        strAC_destinataire_SV = "cn=" & nomCertificat & ",ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr"
                    Else
                        strAC_destinataire_SV = "cn=" & nomCertificat & ",ou=AC-FACTURATION,ou=AC-SESAM-VITALE-2034,o=sesam-vitale,c=fr"
                    End If

                    crt = getCertificateLDAP(strAC_destinataire_SV)
                    If crt Is Nothing Then
                        OutilsCommunication.Log("Certificat 'CN=" & nomCertificat & "' non trouvé, tentative de chargement sur le poste")
                        System.Console.WriteLine("Certificat 'CN=" & nomCertificat & "' non trouvé, tentative de chargement sur le poste")
                        ' The local file name is the part before "@", e.g. "abc@domaine" loads
                        ' "abc.cer" from the application directory.
                        Dim certificatFileName As String = nomCertificat.Split("@"c)(0)
                        crt = CertificateUtil.ImportFromPEM(My.Application.Info.DirectoryPath & "\" & certificatFileName & ".cer")
                    End If

                    ' Installation tries the current user's store first and the machine store
                    ' second; if both fail, the certificate is written as PEM next to the
                    ' application and the exception is rethrown to the caller.
                    If crt IsNot Nothing Then
                        Dim storeWithFullBit As Boolean = False
                        Try
                            CertificateUtil.PutCertificateToStore(crt, StoreLocation.CurrentUser)
                            storeWithFullBit = True
                        Catch ex As Exception

                        End Try
                        If Not storeWithFullBit Then
                            Try
                                CertificateUtil.PutCertificateToStore(crt, StoreLocation.LocalMachine)
                            Catch ex As Exception
                                CertificateUtil.ExportToPEM(crt, My.Application.Info.DirectoryPath & "\" & nomCertificat & ".pem")
                                Throw ex
                            End Try
                        End If

                        ' A forced reload also leaves a PEM copy named after the full certificate
                        ' name.
                        If i = 1 Then
                            CertificateUtil.ExportToPEM(crt, My.Application.Info.DirectoryPath & "\" & nomCertificat & ".pem")
                        End If

                    End If
                Else
                    OutilsCommunication.Log("Certificat Inconnu : " & nomCertificat & vbCrLf &
                                            "Si vous Travaillez avec un OCT, veuillez voir avec cet OCT pour récupérer et installer le Certificat nécessaire")
                    System.Console.WriteLine("Certificat Inconnu : " & nomCertificat & vbCrLf &
                                            "Si vous Travaillez avec un OCT, veuillez voir avec cet OCT pour récupérer et installer le Certificat nécessaire")
                End If
            End If
            getCertificate = crt
        End If
    End Function

    ''' <summary>
    ''' Reads the binary userCertificate attribute of the given DN and builds the certificate from
    ''' its bytes; no data gives Nothing.
    ''' </summary>
    Public Function getCertificateLDAP(chaineDeRechercheCertificat As String) As X509Certificate2
        Dim crt As X509Certificate2 = Nothing
        Dim res As Byte()
        res = CertificateUtil.getDataLDAP(chaineDeRechercheCertificat, "userCertificate;binary", "annuaire.sesam-vitale.fr")
        If res IsNot Nothing Then
            crt = New X509Certificate2(res)
        End If
        Return crt
    End Function


    ''' <summary>
    ''' Accepts or rejects a server certificate from the exact SslPolicyErrors value; combined
    ''' flags, e.g. name mismatch plus chain errors (value 6), match none of the equality tests and
    ''' end in the final rejection.
    ''' </summary>
    Public Function ValidateServerCertificate(sender As Object,
                                              certificate As X509Certificate,
                                              chain As X509Chain,
                                              erreursSsl As SslPolicyErrors
                                              ) As Boolean

        If (erreursSsl = SslPolicyErrors.None) Then
            Return True
        End If
        ' A name mismatch alone is logged with the certificate subject and refused.
        If (erreursSsl = SslPolicyErrors.RemoteCertificateNameMismatch) Then
            OutilsCommunication.Log("RemoteCertificateNameMismatch " + certificate.Subject)
            Return False
        End If
        ' A host containing the domain tested here is accepted despite chain errors, before the
        ' chain is inspected.
        If sender.host.contains("mssante.fr") And erreursSsl = SslPolicyErrors.RemoteCertificateChainErrors Then
            Return True
        End If
        If erreursSsl = SslPolicyErrors.RemoteCertificateChainErrors Then
            If (chain IsNot Nothing And chain.ChainStatus IsNot Nothing) Then
                ' Any status other than NoError refuses the certificate, a self-signed one with an
                ' untrusted root being logged separately; the chain passes only when every status
                ' is NoError or the list is empty.
                For Each status As X509ChainStatus In chain.ChainStatus
                    If (certificate.Subject = certificate.Issuer) And status.Status = X509ChainStatusFlags.UntrustedRoot Then
                        ' Self-signed certificates with an untrusted root are rejected.
                        OutilsCommunication.Log("Self-signed certificates with an untrusted root are rejected. ")
                        Return False
                    Else
                        If status.Status <> X509ChainStatusFlags.NoError Then
                            OutilsCommunication.Log("status.Status : " & status.Status)
                            Return False
                        End If
                    End If
                Next
            End If
            OutilsCommunication.Log("ok untrusted root errors")
            Return True
        End If

        OutilsCommunication.Log("Certificat forcé")
        OutilsCommunication.Log("cas non accepté")
        OutilsCommunication.Log(" sslPolicyErrors : " & erreursSsl)
        Return False
    End Function

    ''' <summary>
    ''' Parameters for one envoyerSMTP call.
    ''' </summary>
    Public Class appelSmtpStructure
        Public adresseDestinataire As String = ""
        Public bodyMessage As String = ""
        Public bodyhtml As Boolean = False
        Public sujetMessage As String = ""
        ''' <summary>
        ''' A type ending in "/Z" or "/ZK" triggers compression of every attachment; a non-empty
        ''' value is also sent as the Content-Description header.
        ''' </summary>
        Public typeFichier As String = ""
        Public adresseEnvoie As String = ""
        Public piecesJointes As List(Of accesMSSante.pieceJointe) = Nothing
        ''' <summary>
        ''' A non-empty name switches on encryption: with certificatPEM_local it is the path of a
        ''' PEM file, otherwise a certificate name resolved by getCertificate.
        ''' </summary>
        Public nomCertificat As String = ""
        Public certificatPEM_local As Boolean = False
        Public certificatSesamVitale As Boolean = False
        ''' <summary>
        ''' Name stored inside the gzip data when compression applies.
        ''' </summary>
        Public nomDuFichierCompresse As String = ""
        ' le fichier joint donné par son flux (les lots, les rapports de réclamation)
        Public fluxATransmettre As Stream = Nothing
        Public nomFichierJoint As String = ""
        ' en-têtes ajoutés au message (réponse, priorité) et demande d'accusé de lecture
        Public enTetes As New Dictionary(Of String, String)
        ''' <summary>
        ''' True adds a Disposition-Notification-To header carrying the sender address.
        ''' </summary>
        Public accuseDeReception As Boolean = False
    End Class

    ''' <summary>
    ''' Turns one attachment into message content: compress, then encrypt when a certificate is
    ''' named, then attach; False means the message must not be sent.
    ''' </summary>
    Public Function addAttachment(ByRef message As MailMessage, ByRef attachment As accesMSSante.pieceJointe, ByRef parametresSmtp As appelSmtpStructure, compress As Boolean) As Boolean
        Dim zData() As Byte = attachment.contenu
        If compress Then
            zData = CompressZLIB_FisiSV32_data_nom(zData, parametresSmtp.nomDuFichierCompresse)
            ' The compressed data is also written to fichierF32_data.zip in the instance
            ' directory, overwritten by each compressed attachment.
            StreamUtil.ExporterDataDansFichier(zData, cheminInstanceApplication & "/fichierF32_data.zip")
        End If
        If parametresSmtp.nomCertificat <> "" Then
            Dim certificatDeChiffrement As X509Certificate2 = Nothing
            If parametresSmtp.certificatPEM_local Then
                certificatDeChiffrement = CertificateUtil.ImportFromPEM(parametresSmtp.nomCertificat)
            Else
                certificatDeChiffrement = getCertificate(parametresSmtp.nomCertificat, parametresSmtp.certificatSesamVitale)
            End If
            If certificatDeChiffrement Is Nothing Then
                teleservices_librairie.afficherPopUp("Certificat de Cryptage des Fichiers à Envoyer Introuvable", PopupErreurType.Erreur, "")
                Return False
            End If
            ' The certificate is refused when the CRL lists it; the error popups here appear
            ' whatever afficherMessages was passed to envoyerSMTP.
            If IsCertificateInCrl(certificatDeChiffrement) Then
                teleservices_librairie.afficherPopUp("Le Certificat de Cryptage des Fichiers a été révoqué", PopupErreurType.Erreur, "")
                Return False
            End If
            ' A certificate whose NotAfter is one day before today gives -1 and is refused; a
            ' count of 0 is still accepted.
            If CInt(DateDiff(DateInterval.Day, Date.Now, certificatDeChiffrement.NotAfter)) < 0 Then
                teleservices_librairie.afficherPopUp("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour " +
                                                     "(date limite : " + certificatDeChiffrement.NotAfter.toString("dd/MM/yyyy") + ")" +
                                                     vbCrLf +
                                                     "Veuillez contacter votre éditeur ou votre distributeur", PopupErreurType.Erreur, "")
                Return False
            End If
            Dim strPath As String = cheminInstanceApplication
            ' The encryption routine takes the certificate as a PEM file, so it is first written
            ' as Certificat.pem in the instance directory.
            CertificateUtil.ExportToPEM(certificatDeChiffrement, strPath & "\Certificat.pem")
            zData = CryptoUtil.encryptDataOpenSSL(zData, strPath & "\Certificat.pem")
        End If
        ' Nothing here comes from a failed encryption step.
        If zData Is Nothing Then
            message.Dispose()
            Return False
        End If

        Dim ms As New MemoryStream(zData)
        ' Under Option Compare Text, ".RTF" also counts as rtf; those go as normal attachments,
        ' everything else as an alternate view typed Application/EDI-consent.
        If Path.GetExtension(attachment.nomPiece) = ".rtf" Then
            Dim piecejointeMail As New System.Net.Mail.Attachment(ms, attachment.nomPiece)
            message.Attachments.Add(piecejointeMail)
        Else
            Dim alternativeMessageToDisplay As New System.Net.Mail.AlternateView(ms, New System.Net.Mime.ContentType("Application/EDI-consent; name=" & attachment.nomPiece))
            message.AlternateViews.Add(alternativeMessageToDisplay)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds and sends one message synchronously on the shared client; True only when client.Send
    ''' returned without exception.
    ''' </summary>
    Public Function envoyerSMTP(parametresSmtp As appelSmtpStructure, Optional allowRetry As Boolean = True, Optional afficherMessages As Boolean = True) As Boolean
        If parametresSmtp.adresseDestinataire.Length = 0 Then
            teleservices_librairie.afficherPopUp("adresse destinataire vide", PopupErreurType.Erreur, "")
            Return False
        End If
        ' Requires initialiserClientSMTP to have set the sender address; an empty one is logged
        ' and refused without a popup.
        If adresseExpediteur.Length = 0 Then
            OutilsCommunication.Log("adresse expediteur vide" + vbCrLf + "veuillez configurer la télétransmission pour pouvoir envoyer les traces")
            Return False
        End If
        Try
            ' Computed once, so every attachment of the message is either compressed or not.
            Dim compresseRequis As Boolean = leFichierEstIlCompresse(parametresSmtp.typeFichier)
            Dim p As New System.Net.Mail.MailAddress(adresseExpediteur)
            Dim d As New System.Net.Mail.MailAddress(parametresSmtp.adresseDestinataire)
            Dim m As New System.Net.Mail.MailMessage(p, d)

            If parametresSmtp.piecesJointes IsNot Nothing Then
                ' The first attachment that fails stops the send, and the message is disposed.
                For i = 0 To parametresSmtp.piecesJointes.Count - 1
                    If Not addAttachment(m, parametresSmtp.piecesJointes(i), parametresSmtp, compresseRequis) Then
                        m.Dispose()
                        Return False
                    End If
                Next
            End If
            If parametresSmtp.fluxATransmettre IsNot Nothing Then
                parametresSmtp.fluxATransmettre.Position = 0
                Dim fichierJoint As New accesMSSante.pieceJointe With {.nomPiece = parametresSmtp.nomFichierJoint,
                    .contenu = StreamUtil.GetBytesFromStream(parametresSmtp.fluxATransmettre)}
                If Not addAttachment(m, fichierJoint, parametresSmtp, compresseRequis) Then
                    m.Dispose()
                    Return False
                End If
            End If

            m.Subject = parametresSmtp.sujetMessage
            If parametresSmtp.bodyMessage.Length > 0 Then
                m.Body = parametresSmtp.bodyMessage
                If parametresSmtp.bodyhtml Then
                    m.IsBodyHtml = True
                End If
            End If

            ' Extra headers from enTetes are added after the fixed ones; Add appends, so a key
            ' that already exists ends up twice.
            m.Headers.Add("Mime-Version", "1.0")
            If parametresSmtp.typeFichier.Length > 0 Then
                m.Headers.Add("Content-Description", parametresSmtp.typeFichier)
            End If
            For Each enTete In parametresSmtp.enTetes
                m.Headers.Add(enTete.Key, enTete.Value)
            Next
            If parametresSmtp.accuseDeReception Then m.Headers.Add("Disposition-Notification-To", adresseExpediteur)


            ' The message is disposed whether Send succeeds or throws; the exception still reaches
            ' the Catch below.
            Try
                client.Send(m)
            Finally
                m.Dispose()
            End Try
            Return True

        Catch ex As Exception
            ' Only these two server messages trigger a retry, and the recursive call passes
            ' allowRetry False, so a message is retried at most once on a client rebuilt from the
            ' current host, port, credentials and SSL setting.
            If (ex.Message.Contains("new connection required") Or
                ex.Message.Contains("Message submission rate for this client has exceeded the configured limit")) And allowRetry Then
                'réinitialisation du ClientSMTP
                initialiserClientSMTP(client.Host, client.Port, adresseExpediteur, client.Credentials, client.EnableSsl)
                Return envoyerSMTP(parametresSmtp, False, afficherMessages)
            End If
            ' The logged text carries the recipient, the exception message, the inner message when
            ' present, and the stack trace.
            Dim str As String
            If ex.InnerException Is Nothing Then
                str = "exception dans la transmission vers " & parametresSmtp.adresseDestinataire & " : " & ex.Message & vbCrLf & ex.StackTrace
            Else
                str = "exception dans la transmission vers " & parametresSmtp.adresseDestinataire & " : " & ex.Message & " " & ex.InnerException.Message & vbCrLf & ex.StackTrace
            End If
            OutilsCommunication.Log(str)
            ' The popup can be suppressed, but the log entry is always written.
            If afficherMessages Then teleservices_librairie.afficherPopUp(str, PopupErreurType.Erreur, "")

            Return False
        End Try
    End Function

    'Certificat : c'est le numéro qui sera indiqué dans fisisv32.ini pour le certificat à utiliser
    Public Function getCertificate_1_40_11(env_type_facture As String, ByRef forcageCertificat As Boolean) As String
        ' Returns the name of the certificate to encrypt with; an empty or "1" invoice type
        ' selects the AMO name, any other value the AMC name.
        Dim res As Integer
        If encoursagrement = 1 Or carte_de_test Then
            Dim tmp_cert_amo = Space(255)
            res = GetPrivateProfileString("FORCAGE_DEBUG", "certificatAMO", "", tmp_cert_amo, 255, tcecini)
            If res > 0 Then
                tmp_cert_amo = Left(tmp_cert_amo, res)
                tmp_cert_amo = Trim(tmp_cert_amo)
                tmp_cert_amo = ""
            Else
                tmp_cert_amo = ""
            End If

            ' In test mode the override is read from the FORCAGE_DEBUG section and trimmed;
            ' otherwise a fixed test name is returned.
            Dim tmp_cert_amc = Space(255)
            res = GetPrivateProfileString("FORCAGE_DEBUG", "certificatAMC", "", tmp_cert_amc, 255, tcecini)
            If res > 0 Then
                tmp_cert_amc = Left(tmp_cert_amc, res)
                tmp_cert_amc = Trim(tmp_cert_amc)
            Else
                tmp_cert_amc = ""
            End If
            If env_type_facture.Length = 0 Then
                If tmp_cert_amo.Length > 0 Then
                    forcageCertificat = True
                    Return tmp_cert_amo
                Else
                    Return "amo_pj.vn@debug.rss.fr"
                End If

            Else
                If env_type_facture = "1" Then
                    If tmp_cert_amo.Length > 0 Then
                        forcageCertificat = True
                        Return tmp_cert_amo
                    Else
                        Return "amo_pj.vn@debug.rss.fr"
                    End If
                Else
                    If tmp_cert_amc.Length > 0 Then
                        forcageCertificat = True
                        Return tmp_cert_amc
                    Else
                        Return "amc_pj.vn@debug.rss.fr"
                    End If

                End If
            End If

        Else

            ' In production the overrides come from the FORCAGE_CERT section, and without one the
            ' fixed production names are returned.
            Dim tmp_cert_amo = Space(255)
            res = GetPrivateProfileString("FORCAGE_CERT", "certificatAMO", "", tmp_cert_amo, 255, tcecini)
            If res > 0 Then
                tmp_cert_amo = Left(tmp_cert_amo, res)
                tmp_cert_amo = Trim(tmp_cert_amo)
            Else
                tmp_cert_amo = ""
            End If


            Dim tmp_cert_amc = Space(255)
            res = GetPrivateProfileString("FORCAGE_CERT", "certificatAMC", "", tmp_cert_amc, 255, tcecini)
            If res > 0 Then
                tmp_cert_amc = Left(tmp_cert_amc, res)
                tmp_cert_amc = Trim(tmp_cert_amc)
            Else
                tmp_cert_amc = ""
            End If
            If env_type_facture.Length = 0 Then
                If tmp_cert_amo.Length > 0 Then
                    ' forcageCertificat is only ever set to True, so the caller must initialise it
                    ' to False to tell an override from a default name.
                    forcageCertificat = True
                    Return tmp_cert_amo
                Else
                    Return "amo_pj.reel@reel.rss.fr"
                End If

            Else
                If env_type_facture = "1" Then
                    If tmp_cert_amo.Length > 0 Then
                        forcageCertificat = True
                        Return tmp_cert_amo
                    Else
                        Return "amo_pj.reel@reel.rss.fr"
                    End If
                Else
                    If tmp_cert_amc.Length > 0 Then
                        forcageCertificat = True
                        Return tmp_cert_amc
                    Else
                        Return "amc_pj.reel@reel.rss.fr"
                    End If

                End If
            End If


        End If


    End Function
End Module
