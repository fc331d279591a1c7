Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms

''' <summary>
''' Sends a data stream by email as an encrypted, optionally gzip-compressed attachment, and holds
''' the gzip, revocation-list and TLS helpers this needs. initialiserClientSMTP must run first,
''' because it creates the shared client and stores the sender address that envoyerSMTP reads.
''' envoyerSMTP reads the caller's stream and compresses it when the file type asks for it. It then
''' finds the encryption certificate through getCertificate (store, directory lookup, then disk),
''' rejects it if IsCertificateInCrl reports it or it has expired, and encrypts before handing the
''' message to the client. ValidateServerCertificate is wired in as the TLS check only when SSL is
''' enabled.
''' </summary>
Module SMTPUtil
    ''' <summary>
    ''' Parameter bundle for envoyerSMTP. The strings default to empty so the Length and &lt;&gt; ""
    ''' tests never meet Nothing. fluxATransmettre has no usable default: envoyerSMTP sets its
    ''' Position, so the caller must supply a seekable stream.
    ''' </summary>
    Public Class appelSmtpStructure
        Public adresseDestinataire As String = ""
        Public sujetMessage As String = ""
        Public typeFichier As String = ""
        Public fluxATransmettre As IO.Stream = Nothing
        Public nomFichierJoint As String = ""
        Public nomCertificat As String = ""
        Public certificatPEM_local As Boolean = False
        Public certificatSesamVitale As Boolean = False
        Public nomDuFichierCompresse As String = ""
    End Class

    ''' <summary>
    ''' Filled by reference through WSAStartup. The two string fields marshal as fixed-length
    ''' strings sized by WSA_DescriptionSize and WSA_SysStatusSize.
    ''' </summary>
    Structure WSADATA
        Public wVersion As Integer
        Public wHighVersion As Integer
        <VBFixedString(WSA_DescriptionSize)>
        Public szDescription As String
        <VBFixedString(WSA_SysStatusSize)>
        Public szSystemStatus As String
        Public iMaxSockets As Integer
        Public iMaxUdpDg As Integer
        Public lpVendorInfo As Long
    End Structure

    Const WSA_DescriptionSize As Integer = 256
    Const WSA_SysStatusSize As Integer = 256

    Private adresseOrigine As String
    ''' <summary>
    ''' Set by initialiserClientSMTP and used as the From address in envoyerSMTP. It must be set
    ''' before sending, because MailAddress throws on Nothing.
    ''' </summary>
    Private adresseExpediteur As String

    Declare Function WSAStartup Lib "Ws2_32.dll" (ByVal wVersionRequested As Long, ByRef data As WSADATA) As Long
    Declare Function WSACleanup Lib "Ws2_32.dll" () As Long

    ''' <summary>
    ''' Set to True by SendCompletedCallback whatever the outcome, including cancelled or failed
    ''' sends.
    ''' </summary>
    Private mailSent As Boolean = False
    ''' <summary>
    ''' Shared by every send. The certificate callback installed in initialiserClientSMTP compares
    ''' the sender against this field each time it is called, not against the value it had when the
    ''' callback was installed.
    ''' </summary>
    Private client As System.Net.Mail.SmtpClient = Nothing

    ''' <summary>
    ''' Matches the SmtpClient.SendCompleted handler signature. UserState is expected to be a string
    ''' token, which is used as the prefix of the console lines.
    ''' </summary>
    Private Sub SendCompletedCallback(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        Dim token As String = CStr(e.UserState)

        ' Set this flag to signal the main loop for the completed message.
        If e.Cancelled Then
            Console.WriteLine("[{0}] Send canceled.", token)
        End If
        If (Not (e.Error Is Nothing)) Then
            Console.WriteLine("[{0}] {1}", token, e.Error.ToString())
        Else
            Console.WriteLine("Message sent.")
        End If
        mailSent = True
    End Sub
    ''' <summary>
    ''' Round trip through disk: the input is written to a fixed relative file, which Fisisv32
    ''' compresses into another fixed file that is then read back. Both names resolve against the
    ''' current directory and are overwritten on every call.
    ''' </summary>
    Public Function CompressZLIB_FisiSV32_fichier(ByVal data As Byte()) As Byte()
        StreamUtil.exporterDataDansFichier(data, "fichier.tmp")
        Dim _result As Integer = Fisisv32.FISISV_ZLIB_Compresser_GZIP("fichier.tmp", "fichierF32Fic.zip")
        Dim fs As System.IO.FileStream = New FileStream("fichierF32Fic.zip", FileMode.Open)
        Dim datazip As Byte() = StreamUtil.getBytesFromStream(fs)
        fs.Close()
        Return datazip
    End Function

    Public Function CompressZLIB_FisiSV32_data(data As Byte()) As Byte()
        Return CompressZLIB_FisiSV32_data_nom(data, "")
    End Function

    ''' <summary>
    ''' Asks Fisisv32 for the decompressed size first, then sizes the buffer from it. A VB array
    ''' declared with upper bound lData has lData+1 slots. For output of 100 bytes, the buffer has
    ''' 102 slots, 101 is passed as its length, and the final ReDim trims it to indices 0..99.
    ''' </summary>
    Public Function DecompressZLIB_FisiSV32_data(data As Byte()) As Byte()
        Dim lTaille As Integer = Fisisv32.FISISV_ZLIB_Get_Taille_Decompressee_buffer_GZIP(data, data.Length)
        Dim lData As Integer = lTaille + 1
        Dim deflateData(lData) As Byte
        Dim _result As Integer = Fisisv32.FISISV_ZLIB_Decompresser_buffer_GZIP(deflateData, lData, data, data.Length)
        ReDim Preserve deflateData(lTaille - 1)
        Return deflateData
    End Function

    Public Function CompressZLIB_FisiSV32_data_nom(data As Byte(), nom As String) As Byte()
        ' Output room is 10% over the input plus 50 bytes: 1000 input bytes give CInt(1150) =
        ' 1150, so the array has 1151 slots.
        Dim lenData As Integer = CInt(data.Length * 1.1 + 50)
        Dim outData(lenData) As Byte

        Dim _result As Integer = Fisisv32.FISISV_ZLIB_Compresser_buffer_GZIP_Name(outData, lenData, data, data.Length, nom)
        ' Keeps the first lenData bytes, using whatever value lenData holds after the Fisisv32
        ' call.
        ReDim Preserve outData(lenData - 1)
        Return outData

    End Function

    ''' <summary>
    ''' In-memory gzip built with the framework's GZipStream. It returns Nothing when any exception
    ''' is raised, and a valid gzip of empty content for an empty array.
    ''' </summary>
    Public Function Compress(data As Byte()) As Byte()
        Dim compressed As Byte() = Nothing
        Try

            Using compressedStream As New MemoryStream()

                Using zipStream As New System.IO.Compression.GZipStream(compressedStream, System.IO.Compression.CompressionMode.Compress)
                    zipStream.Write(data, 0, data.Length)
                End Using

                ' ToArray runs only after the inner Using has disposed zipStream, because
                ' GZipStream writes its final block and footer on disposal. Reading earlier would
                ' return truncated data.
                compressed = compressedStream.ToArray()
            End Using
        Catch ex As Exception
        End Try
        Return compressed
    End Function

    Private Function leFichierEstIlCompresse(typeFichier As String) As Boolean
        ' Case-sensitive suffix test: "XYZ/ZK" matches on the three-character check and "XYZ/Z" on
        ' the two-character one. Right returns the whole string when it is shorter than the count
        ' asked for.
        If Right(typeFichier, 2) = "/Z" Or Right(typeFichier, 3) = "/ZK" Then
            Return True
        Else
            Return False
        End If
    End Function

    ' parametrer SMTP client
    Sub initialiserClientSMTP(smtpServeur As String, smtpPort As Integer, adrExpediteur As String, identificationSMTP As NetworkCredential, enableSSL As Boolean)
        ' Replaces the process-wide ServicePointManager callback, but only when SSL is requested.
        ' Calls made without SSL leave any earlier callback in place.
        If enableSSL = True Then
            ' the mail client's connections only; the others keep the default check
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) If(s Is client, ValidateServerCertificate(s, c, ch, e), e = SslPolicyErrors.None)
        End If

        ' A new client is created on every call. Credentials are set only when some are supplied;
        ' otherwise the SmtpClient defaults stay.
        client = New System.Net.Mail.SmtpClient(smtpServeur, smtpPort)
        adresseExpediteur = adrExpediteur
        If Not identificationSMTP Is Nothing Then
            client.UseDefaultCredentials = False
            client.Credentials = identificationSMTP
        End If
        client.EnableSsl = enableSSL
    End Sub


    ' Check to see if the specified certificate has been
    ' revoked.
    Public Function IsCertificateInCrl(cert As System.Security.Cryptography.X509Certificates.X509Certificate2) As Boolean
        ' Loads the cached revocation list from the application folder and refreshes it from the
        ' directory when it is missing or stale. A refreshed copy is written back, so later calls
        ' reuse it. The actual lookup is delegated to CertificateUtil.IsCertificateInCrl, which
        ' receives Nothing if neither source yields data.
        Dim data As Byte() = Nothing
        Dim fs As System.IO.FileStream = Nothing
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\crl_facturation.crl") = True Then
            fs = System.IO.File.Open(My.Application.Info.DirectoryPath & "\crl_facturation.crl", IO.FileMode.Open)
            Try
                data = StreamUtil.getBytesFromStream(fs)
            Finally
                fs.Close()
            End Try
        End If
        ' la liste locale sert jusqu'à la prochaine mise à jour qu'elle annonce ; ensuite elle est redemandée
        ' à l'annuaire, et reste la seule si l'annuaire ne la donne pas
        If data Is Nothing OrElse New Org.BouncyCastle.X509.X509CrlParser().ReadCrl(data).NextUpdate < Date.UtcNow Then
            Dim dataAnnuaire As Byte()
            ' The test directory entry is used while encoursagrement is 1 or the card is a test
            ' card; otherwise the production entry is used.
            If structures_publiques_librairie.encoursagrement = 1 Or structures_publiques_cps.carte_de_test Then
                dataAnnuaire = CertificateUtil.getDataLDAP("cn=AC-FACTURATION-TEST,ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
            Else
                dataAnnuaire = CertificateUtil.getDataLDAP("cn=AC-FACTURATION,ou=AC-FACTURATION,ou=AC-SESAM-VITALE-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
            End If
            If Not dataAnnuaire Is Nothing Then
                data = dataAnnuaire
                StreamUtil.exporterDataDansFichier(data, My.Application.Info.DirectoryPath & "\crl_facturation.crl")
            End If
        End If

        Dim ret As Boolean = CertificateUtil.IsCertificateInCrl(cert, data)
        If Not fs Is Nothing Then
            fs.Close()
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Looks in the personal store first. For SESAM-Vitale certificates only, it then tries the
    ''' directory lookup and finally a .cer file in the application folder. Any certificate found
    ''' outside the store is added to it, so the next call succeeds at the first step. It returns
    ''' Nothing for an empty name, or when every source fails.
    ''' </summary>
    Public Function getCertificate(nomCertificat As String, certificatSesamVitale As Boolean) As X509Certificate2
        If nomCertificat = "" Then Return Nothing
        Dim certificat As X509Certificate2 = CertificateUtil.GetCertificateFromStore(StoreName.My, nomCertificat)
        If certificat Is Nothing Then
            If certificatSesamVitale = True Then
                Dim chaineRechercheLDAP As String = ""
                If structures_publiques_librairie.encoursagrement = 1 Or structures_publiques_cps.carte_de_test Then
                    chaineRechercheLDAP = "cn=" & nomCertificat & ",ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr"
                Else
                    chaineRechercheLDAP = "cn=" & nomCertificat & ",ou=AC-FACTURATION,ou=AC-SESAM-VITALE-2034,o=sesam-vitale,c=fr"
                End If
                certificat = SMTPUtil.getCertificateLDAP(chaineRechercheLDAP)
                If certificat Is Nothing Then
                    Dim messageErreur As String = "Certificat '" & "CN=" & nomCertificat & "' non trouvé, tentative de chargement sur le poste"
                    Log(messageErreur)
                    Console.WriteLine("Certificat '" & "CN=" & nomCertificat & "' non trouvé, tentative de chargement sur le poste")
                    'charger sur disque
                    Dim arrParams As String() = nomCertificat.Split("@"c)
                    ' Only the text before the first '@' names the file: "dest@domain" loads
                    ' "dest.cer", and a name without '@' is used whole.
                    Dim nomCertFichier As String = arrParams(0)
                    certificat = CertificateUtil.ImportFromPEM(My.Application.Info.DirectoryPath & "\" & nomCertFichier & ".cer")
                End If
                If Not certificat Is Nothing Then
                    CertificateUtil.PutCertificateToStore(certificat)
                End If
            Else
                Dim messageErreur As String = "Certificat Inconnu : " & nomCertificat & vbCrLf & "Si vous Travaillez avec un OCT, veuillez voir avec cet OCT pour récupérer et installer le Certificat nécessaire"
                Log(messageErreur)
                Console.WriteLine("Certificat Inconnu : " & nomCertificat & vbCrLf & "Si vous Travaillez avec un OCT, veuillez voir avec cet OCT pour récupérer et installer le Certificat nécessaire")

            End If

        End If
        Return certificat
    End Function

    ''' <summary>
    ''' Reads the binary certificate attribute of the given directory entry. It returns Nothing when
    ''' the lookup yields no data; malformed bytes make the X509Certificate2 constructor throw.
    ''' </summary>
    Public Function getCertificateLDAP(chaineDeRechercheCertificat As String) As System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim certificat As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
        Dim data As Byte() = CertificateUtil.getDataLDAP(chaineDeRechercheCertificat, "userCertificate;binary", "annuaire.sesam-vitale.fr")
        If Not data Is Nothing Then
            certificat = New X509Certificate2(data)

        End If
        Return certificat
    End Function


    ' Self-signed certificates with an untrusted root are rejected
    Public Function ValidateServerCertificate( _
      ByVal sender As Object, _
      ByVal certificate As X509Certificate, _
      ByVal chain As X509Chain, _
      ByVal sslPolicyErrors As SslPolicyErrors) _
      As Boolean
        ' Flags are compared with =, so only single-flag values reach the branches below. For
        ' example, name mismatch combined with chain errors (2 Or 4 = 6) falls through to the
        ' final rejection and logs 6.
        If sslPolicyErrors = System.Net.Security.SslPolicyErrors.None Then Return True 'tout va bien 
        If sslPolicyErrors = System.Net.Security.SslPolicyErrors.RemoteCertificateNameMismatch Then
            Log("RemoteCertificateNameMismatch " & certificate.GetName)
            'le nom correspondant ne correspond pas
            Return False
        End If
        If sslPolicyErrors = System.Net.Security.SslPolicyErrors.RemoteCertificateChainErrors Then
            ' Each chain status is examined. A self-signed certificate with an untrusted root is
            ' rejected, and so is any other status that is not NoError. The certificate is
            ' accepted only if the loop finishes without one of these.
            If Not chain Is Nothing And chain.ChainStatus() IsNot Nothing Then
                For Each status As X509ChainStatus In chain.ChainStatus()
                    If certificate.Subject = certificate.Issuer And status.Status = X509ChainStatusFlags.UntrustedRoot Then
                        ' Self-signed certificates with an untrusted root are rejected.
                        Log("Self-signed certificates with an untrusted root are rejected. ")
                        Return False
                    ElseIf status.Status <> X509ChainStatusFlags.NoError Then
                        Log("status.Status : " & CInt(status.Status))
                        Return False
                    End If
                Next
            End If
            Log("ok untrusted root errors") ' des erreurs liées a l'autorité de certification
            Return True
        End If

        ' Reached for RemoteCertificateNotAvailable and for any combination of flags.
        Log("Certificat forcé")
        Log("cas non accepté")
        Log(" sslPolicyErrors : " & CInt(sslPolicyErrors))
        Return False
    End Function

    ''' <summary>
    ''' Steps run in a fixed order: recipient check, optional compression, certificate lookup and
    ''' checks, PEM export, encryption, then the send. It returns False on an empty recipient, a
    ''' missing, revoked or expired certificate, an encryption result of Nothing, or any exception.
    ''' Exceptions are logged and shown in a message box.
    ''' </summary>
    Public Function envoyerSMTP(parametresSmtp As appelSmtpStructure) As Boolean
        If parametresSmtp.adresseDestinataire.Length = 0 Then Return False
        Try
            Dim fichierDeManiereGenerale As Boolean = leFichierEstIlCompresse(parametresSmtp.typeFichier)
            Dim from_address As System.Net.Mail.MailAddress = New System.Net.Mail.MailAddress(adresseExpediteur)
            Dim to_address As System.Net.Mail.MailAddress = New System.Net.Mail.MailAddress(parametresSmtp.adresseDestinataire)
            Dim message As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(from_address, to_address)
            ' Rewinds the stream so the full content is read even if the caller has already
            ' advanced it.
            parametresSmtp.fluxATransmettre.Position = 0
            Dim data As Byte() = StreamUtil.getBytesFromStream(parametresSmtp.fluxATransmettre)

            If fichierDeManiereGenerale Then
                data = CompressZLIB_FisiSV32_data_nom(data, parametresSmtp.nomDuFichierCompresse)
                ' The compressed bytes are also written to a fixed relative file, which nothing in
                ' this method reads back.
                StreamUtil.exporterDataDansFichier(data, "fichierF32_data.zip")
            End If
            ' With no certificate name the payload is not encrypted, and only a log line records
            ' this.
            If parametresSmtp.nomCertificat <> "" Then
                Dim cert As X509Certificate2 = Nothing
                ' With certificatPEM_local set, nomCertificat is taken as a path to a PEM file
                ' rather than as a certificate name.
                If parametresSmtp.certificatPEM_local Then
                    cert = CertificateUtil.ImportFromPEM(parametresSmtp.nomCertificat)
                Else
                    cert = SMTPUtil.getCertificate(parametresSmtp.nomCertificat, parametresSmtp.certificatSesamVitale)
                End If
                If cert Is Nothing Then
                    MessageBox.Show("Certificat de Cryptage des Fichiers à Envoyer Introuvable")
                    Return False
                Else
                    If SMTPUtil.IsCertificateInCrl(cert) Then
                        MessageBox.Show("Le Certificat de Cryptage des Fichiers a été révoqué")
                        Return False
                    End If
                    ' DateDiff counts days from now to NotAfter. A negative count stops the send
                    ' before any encryption takes place.
                    If CInt(DateDiff(DateInterval.Day, DateTime.Now, cert.NotAfter)) < 0 Then
                        MessageBox.Show("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour (date limite : " + cert.NotAfter.ToString("dd/MM/yyyy") + ")" & vbCrLf & "Veuillez contacter votre éditeur ou votre distributeur")
                        Return False
                    End If

                End If
                Dim chemin_certificat As String = My.Application.Info.DirectoryPath
                ' encryptDataOpenSSL takes a file path, so the certificate is exported to a fixed
                ' file in the application folder that each send overwrites.
                CertificateUtil.ExportToPEM(cert, chemin_certificat & "\Certificat.pem")
                data = CryptoUtil.encryptDataOpenSSL(data, chemin_certificat & "\Certificat.pem")
            Else
                Log("Nom certificat Vide !!")
            End If


            If data Is Nothing Then
                message.Dispose()
                Return False
            End If

            Dim data_stream As MemoryStream = New MemoryStream(data)

            ' The payload travels as an alternate view with a custom media type. nomFichierJoint
            ' goes in its name parameter, and typeFichier goes in the Content-Description header.
            Dim alt_view As System.Net.Mail.AlternateView = New System.Net.Mail.AlternateView(data_stream, "Application/EDI-consent; name=" + parametresSmtp.nomFichierJoint)
            message.AlternateViews.Add(alt_view)
            message.Subject = parametresSmtp.sujetMessage
            message.Headers.Add("Mime-Version", "1.0")
            message.Headers.Add("Content-Description", parametresSmtp.typeFichier)

            ' Send the message.
            Try
                ' The Finally block disposes the message and stream even if Send throws. The
                ' exception then reaches the outer Catch, which returns False.
                client.Send(message)
            Finally
                message.Dispose()
                data_stream.Close()
            End Try
            Return True
        Catch e As Exception
            Dim messageLog As String
            ' The inner exception's message is appended only when one exists, so the reported
            ' cause is not lost.
            If e.InnerException Is Nothing Then
                messageLog = "exception dans la transmission : " + e.Message
            Else
                messageLog = "exception dans la transmission : " + e.Message + " " + e.InnerException.Message
            End If
            Log(messageLog)
            MessageBox.Show(messageLog)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Acts only when situec selects a row and iprotocole is 1, 2 or 3; otherwise both ByRef
    ''' arguments keep their incoming values. pcode is built from fields 8 and 9 of the selected
    ''' row: with iprotocole 2 and fields "12" and "34", it becomes "01234" and the ini file becomes
    ''' fisisv32.ini.
    ''' </summary>
    Public Sub retrieveConnectionIniInfos(ByRef pcode As String, ByRef iniFile As String)
        If situec > 0 Then
            If iprotocole = 1 Then
                pcode = "0" & situcps(situec).Fields(8)
                iniFile = "rss.ini"
            ElseIf iprotocole = 2 Then
                pcode = "0" & situcps(situec).Fields(8) & situcps(situec).Fields(9)
                iniFile = "fisisv32.ini"
            ElseIf iprotocole = 3 Then
                pcode = "WS_0" & situcps(situec).Fields(8) & situcps(situec).Fields(9)
                iniFile = "fisisv32.ini"
            End If
        End If
    End Sub
End Module
