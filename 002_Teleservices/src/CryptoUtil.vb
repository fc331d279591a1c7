Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

''' <summary>
''' Encrypts and decrypts bytes and files in several formats: by running an external openssl.exe cms
''' command, by password-based AES with an 8-byte header and random salt, by AES with an RSA-wrapped
''' session key, and by CMS EnvelopedData addressed to an X.509 certificate. The password methods
''' derive key and IV with a private MD5 loop, then share EncryptBytesAes and
''' DecryptBytesFromBytesAes, which use zero padding, so each encrypt method pairs with the decrypt
''' method using the same derivation. The OpenSSL helpers return the output path or an empty string
''' on failure. encryptDataOpenSSL builds on encryptFileOpenSSL through fixed temporary files in the
''' instance directory.
''' </summary>
Public Module CryptoUtil
    ''' <summary>
    ''' szOID_DATA marks the plaintext content type and szOID_NIST_AES128_CBC selects the content
    ''' cipher in both CMS methods; these are mutable Public fields, so reassigning one changes
    ''' every later envelope.
    ''' </summary>
    Public szOID_DATA As String = "1.2.840.113549.1.7.1"
    Public szOID_PKCS_7 As String = "1.2.840.113549.1.7"
    Public szOID_RSA_RSA As String = "1.2.840.113549.1.1.1"
    Public szOID_RSAES_OAEP As String = "1.2.840.113549.1.1.7"
    Public szOID_NIST_AES128_CBC As String = "2.16.840.1.101.3.4.1.2"

    ''' <summary>
    ''' Runs openssl.exe cms -decrypt on fileName, writing DER output to outFile, with
    ''' pathCertificat passed as the final quoted argument. Returns outFile on success and an empty
    ''' string when the process exits non-zero or anything throws, so callers must test for the
    ''' empty string. The executable is looked up under the resources path, while the encrypt
    ''' helpers use the instance path.
    ''' </summary>
    Public Function decryptFileOpenSSL(fileName As String, pathCertificat As String, outFile As String) As String
        Dim dirRessources = structures_publiques_generales.cheminRessourcesApplication
        Dim pathOpenSSL As String = dirRessources + "\OpenSsl\openssl.exe"

        Try
            ' Deleting any existing output first means a leftover file from an earlier run cannot
            ' pass for this run's result.
            If File.Exists(outFile) Then File.Delete(outFile)
            Dim outputProcess = New Process

            ' Redirecting stdout and stderr requires UseShellExecute = False.
            outputProcess.StartInfo.RedirectStandardOutput = True
            outputProcess.StartInfo.RedirectStandardError = True
            outputProcess.StartInfo.UseShellExecute = False
            outputProcess.StartInfo.CreateNoWindow = True
            outputProcess.EnableRaisingEvents = False
            outputProcess.StartInfo.WorkingDirectory = dirRessources + "\OpenSsl"
            outputProcess.StartInfo.FileName = pathOpenSSL
            ' Each path is wrapped in quotes so folders containing spaces stay single arguments.
            outputProcess.StartInfo.Arguments = "cms -decrypt -aes128 -binary -in " + ControlChars.Quote + fileName + ControlChars.Quote + " -outform der -out " + ControlChars.Quote + outFile + ControlChars.Quote + " " + ControlChars.Quote + pathCertificat + ControlChars.Quote


            If outputProcess.Start Then
                outputProcess.WaitForExit()
                Dim outputString As String = outputProcess.StandardOutput.ReadToEnd()
                Dim messageError As String = outputProcess.StandardError.ReadToEnd()
                ' A non-zero exit code means openssl reported failure; its stderr text goes to the
                ' log and the empty-string failure value is returned.
                If outputProcess.ExitCode <> 0 Then
                    OutilsCommunication.Log("échec du décryptage OpenSSL (decryptFileOpenSSL): code " & outputProcess.ExitCode & " " & messageError)
                    Return ""
                End If
            End If
            Return outFile
        Catch ex As Exception
            ' This command text is built only for the log entry and is never executed.
            Dim commande = dirRessources + "\OpenSsl\" + pathOpenSSL + " cms -encrypt -aes128 -binary -in " + ControlChars.Quote + fileName + ControlChars.Quote + " -outform der -out " + ControlChars.Quote + outFile + ControlChars.Quote + " " + ControlChars.Quote + pathCertificat + ControlChars.Quote
            Dim msg As String
            ' Appends the inner exception message when there is one.
            If ex.InnerException Is Nothing Then
                msg = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " + ex.Message + vbCrLf + "Commande = " + commande
            Else
                msg = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " + ex.Message + " " + ex.InnerException.Message + vbCrLf + "Commande = " + commande
            End If
            OutilsCommunication.Log(msg)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same process pattern as decryptFileOpenSSL but with cms -encrypt -aes128, so pathCertificat
    ''' is the recipient certificate whose public key wraps the AES-128 content key. Returns
    ''' outFile, or an empty string on a non-zero exit or an exception.
    ''' </summary>
    Public Function encryptFileOpenSSL(fileName As String, pathCertificat As String, outFile As String) As String
        Dim dirRessources = CommonServices.cheminInstanceApplication
        Dim pathOpenSSL As String = dirRessources + "\OpenSsl\openssl.exe"

        Try
            If File.Exists(outFile) Then File.Delete(outFile)
            Dim outputProcess = New Process

            outputProcess.StartInfo.RedirectStandardOutput = True
            outputProcess.StartInfo.RedirectStandardError = True
            outputProcess.StartInfo.UseShellExecute = False
            outputProcess.StartInfo.CreateNoWindow = True
            outputProcess.EnableRaisingEvents = False
            outputProcess.StartInfo.WorkingDirectory = dirRessources + "\OpenSsl"
            outputProcess.StartInfo.FileName = pathOpenSSL
            outputProcess.StartInfo.Arguments = "cms -encrypt -aes128 -binary -in " + ControlChars.Quote + fileName + ControlChars.Quote + " -outform der -out " + ControlChars.Quote + outFile + ControlChars.Quote + " " + ControlChars.Quote + pathCertificat + ControlChars.Quote


            If outputProcess.Start Then
                outputProcess.WaitForExit()
                Dim outputString As String = outputProcess.StandardOutput.ReadToEnd()
                Dim messageError As String = outputProcess.StandardError.ReadToEnd()
                ' Non-zero exit means openssl failed; stderr is logged and the empty failure value
                ' returned.
                If outputProcess.ExitCode <> 0 Then
                    OutilsCommunication.Log("échec de l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): code " & outputProcess.ExitCode & " " & messageError)
                    Return ""
                End If
            End If
            Return outFile
        Catch ex As Exception
            Dim commande = dirRessources + "\OpenSsl\" + pathOpenSSL + " cms -encrypt -aes128 -binary -in " + ControlChars.Quote + fileName + ControlChars.Quote + " -outform der -out " + ControlChars.Quote + outFile + ControlChars.Quote + " " + ControlChars.Quote + pathCertificat + ControlChars.Quote
            Dim msg As String
            If ex.InnerException Is Nothing Then
                msg = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " + ex.Message + vbCrLf + "Commande = " + commande
            Else
                msg = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " + ex.Message + " " + ex.InnerException.Message + vbCrLf + "Commande = " + commande
            End If
            OutilsCommunication.Log(msg)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes the buffer to tmpFact.txt in the instance directory, encrypts that file to
    ''' tmpFact.pkcs7 with encryptFileOpenSSL, deletes the plaintext file and reads the DER result
    ''' back. Returns Nothing after showing a popup when encryption failed. With fixed file names,
    ''' each call overwrites the previous call's output, since encryptFileOpenSSL deletes outFile
    ''' first.
    ''' </summary>
    Public Function encryptDataOpenSSL(ByRef data As Byte(), pathCertificat As String) As Byte()
        Dim fichierEncryptedBytes() As Byte
        Dim dirRessources = CommonServices.cheminInstanceApplication

        'ecrire les datas dans un fichier puis cryptée
        Dim file As FileStream = New FileStream(dirRessources & "\tmpFact.txt", FileMode.Create)
        file.Write(data, 0, data.Length)
        file.Close()

        Dim cheminEncrypt = dirRessources & "\tmpFact.pkcs7"
        cheminEncrypt = CryptoUtil.encryptFileOpenSSL(dirRessources & "\tmpFact.txt", pathCertificat, cheminEncrypt)
        ' The plaintext temp file is removed whether or not encryption succeeded.
        System.IO.File.Delete(dirRessources & "\tmpFact.txt")

        'si le fichier est encrypté , le lire pour redonner les bytes cryptés
        If cheminEncrypt = "" Then
            Dim pathOpenSSL As String = dirRessources + "\OpenSsl\openssl.exe"
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(
                "Impossible de Crypter les Fichiers à Envoyer avec le Certificat! OpenSSL est-il Correctement Installé?" + vbCrLf +
                "Chemin = " + pathOpenSSL,
                PopupErreurType.Flash, "")
            Return Nothing
        Else
            Dim fileCrypted As FileStream = New FileStream(cheminEncrypt, FileMode.Open)
            ' Reads the whole DER envelope into memory before the file is closed.
            fichierEncryptedBytes = StreamUtil.GetBytesFromStream(fileCrypted)
            fileCrypted.Close()

            Return fichierEncryptedBytes
        End If
    End Function

    '''décrypte et chiffre avec aes ('l'aléatoire est seulement pour le salt, inutile ici)
    Public Function edfpa(ByRef data As Byte(), ByVal passphrase As SecureString) As Byte()
        'Génération du "salt" (sel)
        Dim salt(7) As Byte
        Dim rng As RandomNumberGenerator = New RNGCryptoServiceProvider() 'Génération aléatoire.
        ' GetNonZeroBytes keeps every salt byte in the range 1 to 255.
        rng.GetNonZeroBytes(salt)
        Dim signature As String = "s"

        'La méthode utilisée pour générer la clé (Key)
        'et le vecteur d'initiation (IV) est :
        'deriveKeyAndIV Par mot de passe.
        Dim key, IV As Byte()
        signature = signature.ToUpper & "a"
        dKIV(passphrase, salt, key, IV)

        'Chiffrement
        signature = signature & "l" & "t" & "e"
        ' With zero padding, 20 bytes of data encrypt to 32 bytes, while 32 bytes stay 32 with no
        ' extra block; empty data throws in EncryptBytes.
        Dim encrypted_data As Byte() = EncryptBytesAes(data, key, IV)
        ' The header now reads "Salted__": "s" upper-cased to "S", then "a", "lte" and "d__",
        ' giving exactly the 8 bytes copied to offset 0 below.
        signature = signature & "d" & "_" & "_"
        'Fin du chiffrement

        'On prépare la longueur totale du tableau final.
        Dim total_milange_salt_donnees_chiffrees As Byte() =
            New Byte(salt.Length + encrypted_data.Length + 8 - 1) {}

        'On mélange le tout :
        'Si vous avez bien compris la structure du résultat que vous visez,
        'lisez ceci :

        System.Buffer.BlockCopy(System.Text.Encoding.ASCII.GetBytes(signature), 0, total_milange_salt_donnees_chiffrees, 0, 8)
        ' Salt fills offsets 8 to 15 and the ciphertext starts at offset 16.
        System.Buffer.BlockCopy(salt, 0, total_milange_salt_donnees_chiffrees, 8, salt.Length)
        System.Buffer.BlockCopy(encrypted_data, 0, total_milange_salt_donnees_chiffrees, salt.Length + 8, encrypted_data.Length)

        Return total_milange_salt_donnees_chiffrees
        'fonction renvoyant le tableau d'octets final qui servira à stocker le tout.
    End Function

    ''' <summary>
    ''' Same steps and layout as edfpa, but the passphrase is a plain String turned into UTF-8 bytes
    ''' for the MD5 derivation; DecryptDataFromPassword_Aes undoes it.
    ''' </summary>
    Public Function EncryptDataFromPassword_Aes(ByRef data As Byte(), ByVal passphrase As String) As Byte()
        'Génération du "salt" (sel)
        Dim salt(7) As Byte
        Dim rng As RandomNumberGenerator = New RNGCryptoServiceProvider() 'Génération aléatoire.
        rng.GetNonZeroBytes(salt)
        Dim signature As String = "s"

        'La méthode utilisée pour générer la clé (Key)
        'et le vecteur d'initiation (IV) est :
        'deriveKeyAndIV Par mot de passe.
        Dim key, IV As Byte()
        signature = signature.ToUpper & "a"
        DeriveKeyAndIV_MD5_str(passphrase, salt, key, IV)

        'Chiffrement
        signature = signature & "l" & "t" & "e"
        Dim encrypted_data As Byte() = EncryptBytesAes(data, key, IV)
        signature = signature & "d" & "_" & "_"
        'Fin du chiffrement

        'On prépare la longueur totale du tableau final.
        Dim total_milange_salt_donnees_chiffrees As Byte() =
            New Byte(salt.Length + encrypted_data.Length + 8 - 1) {}

        'On mélange le tout :
        'Si vous avez bien compris la structure du résultat que vous visez,
        'lisez ceci :

        System.Buffer.BlockCopy(System.Text.Encoding.ASCII.GetBytes(signature), 0, total_milange_salt_donnees_chiffrees, 0, 8)
        System.Buffer.BlockCopy(salt, 0, total_milange_salt_donnees_chiffrees, 8, salt.Length)
        System.Buffer.BlockCopy(encrypted_data, 0, total_milange_salt_donnees_chiffrees, salt.Length + 8, encrypted_data.Length)

        Return total_milange_salt_donnees_chiffrees
        'fonction renvoyant le tableau d'octets final qui servira à stocker le tout.
    End Function

    ''' <summary>
    ''' Encrypts with a fresh AES session key and IV, PKCS7-padded by AesManaged's default, and
    ''' prefixes the result with that key wrapped by the RSA public key and the plain 16-byte IV.
    ''' For a 2048-bit RSA key the layout is 256 wrapped-key bytes, 16 IV bytes, then ciphertext, so
    ''' a reader must know the RSA size to split it.
    ''' </summary>
    Public Function EncryptDataFromPublicKey_Aes(ByRef data As Byte(), publicKey As AsymmetricAlgorithm) As Byte()
        Dim algorithm As AesManaged = CType(createAlgorithmAES_2(), AesManaged)

        Dim key, IV As Byte()
        ' Binds to the AesManaged overload because algorithm is typed AesManaged; key receives the
        ' wrapped session key, not the raw one.
        CreateKeyAndIV_From_PublicKey(algorithm, publicKey, key, IV)

        'Chiffrement
        Dim encryptor As ICryptoTransform = algorithm.CreateEncryptor(algorithm.Key, IV)
        Dim encrypted_data As Byte() = EncryptBytes(data, encryptor)

        'On prépare la longueur totale du tableau final.
        Dim total_milange_salt_donnees_chiffrees As Byte() =
            New Byte(key.Length + IV.Length + encrypted_data.Length - 1) {}

        'On mélange le tout :
        'Si vous avez bien compris la structure du résultat que vous visez,
        'lisez ceci :

        System.Buffer.BlockCopy(key, 0, total_milange_salt_donnees_chiffrees, 0, key.Length)
        System.Buffer.BlockCopy(IV, 0, total_milange_salt_donnees_chiffrees, key.Length, IV.Length)
        System.Buffer.BlockCopy(encrypted_data, 0, total_milange_salt_donnees_chiffrees, key.Length + IV.Length, encrypted_data.Length)

        Return total_milange_salt_donnees_chiffrees
        'fonction renvoyant le tableau d'octets final qui servira à stocker le tout.
    End Function

    ''' <summary>
    ''' Builds a CMS EnvelopedData message for the holder of cert: the data is typed as plain data,
    ''' encrypted with AES-128-CBC, and the recipient is identified by issuer name and serial
    ''' number, so the receiver's certificate must match both. Returns the DER encoding.
    ''' </summary>
    Public Function EncryptDataFromCertificate_PKCS7(ByRef data As Byte(), cert As X509Certificate2) As Byte()

        Dim contentInfo As New ContentInfo(New Oid(szOID_DATA), data)

        Dim oid As New Oid(szOID_NIST_AES128_CBC)
        Dim encryptionAlgorithm As New AlgorithmIdentifier(oid) 'not required to use 'AlgorithmIdentifier'
        Dim envelopedCms As New System.Security.Cryptography.Pkcs.EnvelopedCms(contentInfo, encryptionAlgorithm)

        Dim recipient As New CmsRecipient(SubjectIdentifierType.IssuerAndSerialNumber, cert)

        Dim cryptedData() As Byte

        ' Adds a document-name attribute with the value "a" that travels unencrypted beside the
        ' ciphertext.
        envelopedCms.UnprotectedAttributes.Add(New Pkcs9DocumentName("a"))
        ' Encrypt needs only the public key of cert; the content key is generated inside the call.
        envelopedCms.Encrypt(recipient)

        cryptedData = envelopedCms.Encode()

        Return cryptedData
    End Function

    ''' <summary>
    ''' Decodes a DER EnvelopedData message and decrypts it with cert as the candidate recipient;
    ''' cert must give access to the matching private key, or Decrypt throws a
    ''' CryptographicException. Returns the recovered plaintext.
    ''' </summary>
    Public Function DecryptDataFromCertificate_PKCS7(ByRef data As Byte(), cert As X509Certificate2) As Byte()

        Dim collection As New X509Certificate2Collection
        collection.Add(cert)


        Dim contentInfo As New ContentInfo(New Oid(szOID_DATA), data)

        Dim oid As New Oid(szOID_NIST_AES128_CBC)
        Dim encryptionAlgorithm As New AlgorithmIdentifier(oid) 'not required to use 'AlgorithmIdentifier'
        Dim envelopedCms As New System.Security.Cryptography.Pkcs.EnvelopedCms(contentInfo, encryptionAlgorithm)

        Dim recipient As New CmsRecipient(SubjectIdentifierType.IssuerAndSerialNumber, cert)

        ' Decode replaces the content and algorithm given to the constructor with those read from
        ' data.
        envelopedCms.Decode(data)
        envelopedCms.Decrypt(collection)


        Return envelopedCms.ContentInfo.Content
    End Function

    ''' <summary>
    ''' Reverses edfpa: skips the 8 header bytes without checking them, reads the salt from offsets
    ''' 8 to 15, treats the rest as ciphertext and derives key and IV with dKIV; 48 input bytes give
    ''' 32 ciphertext bytes. Trailing zero bytes left by the zero padding stay in the result.
    ''' </summary>
    Public Function ddfpa(ByRef encryptedBytesWithSalt As Byte(), ByVal passphrase As SecureString) As Byte()
        'read salt
        Dim salt(7) As Byte
        ' An input of exactly 16 bytes yields an empty ciphertext array, which
        ' DecryptBytesFromBytesAes rejects with an exception.
        Dim encrypted_data(encryptedBytesWithSalt.Length - salt.Length - 8 - 1) As Byte
        System.Buffer.BlockCopy(encryptedBytesWithSalt, 8, salt, 0, salt.Length)
        'read encrypted data
        System.Buffer.BlockCopy(encryptedBytesWithSalt, salt.Length + 8, encrypted_data, 0, encrypted_data.Length)

        Dim key, IV As Byte()
        dKIV(passphrase, salt, key, IV)

        'Dechiffrement
        Dim algorithm As SymmetricAlgorithm = createAlgorithmAES()
        Dim decryptor As ICryptoTransform = algorithm.CreateDecryptor(key, IV)
        ' BlockSize >> 3 turns 128 bits into 16 bytes.
        Return DecryptBytesFromBytesAes(encrypted_data, decryptor, algorithm.BlockSize >> 3)
    End Function

    ''' <summary>
    ''' Counterpart of EncryptDataFromPassword_Aes with the same offsets, deriving from the UTF-8
    ''' bytes of the passphrase.
    ''' </summary>
    Public Function DecryptDataFromPassword_Aes(ByRef encryptedBytesWithSalt As Byte(), ByVal passphrase As String) As Byte()
        'read salt
        Dim salt(7) As Byte
        Dim encrypted_data(encryptedBytesWithSalt.Length - salt.Length - 8 - 1) As Byte
        System.Buffer.BlockCopy(encryptedBytesWithSalt, 8, salt, 0, salt.Length)
        'read encrypted data
        System.Buffer.BlockCopy(encryptedBytesWithSalt, salt.Length + 8, encrypted_data, 0, encrypted_data.Length)

        Dim key, IV As Byte()
        DeriveKeyAndIV_MD5_str(passphrase, salt, key, IV)

        'Dechiffrement
        Dim algorithm As SymmetricAlgorithm = createAlgorithmAES()
        Dim decryptor As ICryptoTransform = algorithm.CreateDecryptor(key, IV)
        Return DecryptBytesFromBytesAes(encrypted_data, decryptor, algorithm.BlockSize >> 3)
    End Function

    ''' <summary>
    ''' Wraps the current algorithm key with RSA PKCS#1 v1.5 key exchange and returns the IV as is.
    ''' Reading algorithm.Key here fixes the random key that the caller then uses for its encryptor.
    ''' </summary>
    Private Sub CreateKeyAndIV_From_PublicKey(algorithm As AesManaged, publicKey As AsymmetricAlgorithm, ByRef key As Byte(), ByRef iv As Byte())
        Dim publicKeyProvider As RSACryptoServiceProvider = CType(publicKey, RSACryptoServiceProvider)

        Dim keyFormatter As RSAPKCS1KeyExchangeFormatter = New RSAPKCS1KeyExchangeFormatter(publicKeyProvider)

        key = keyFormatter.CreateKeyExchange(algorithm.Key, algorithm.GetType())
        iv = algorithm.IV
    End Sub

    ''' <summary>
    ''' Same as the AesManaged overload for any SymmetricAlgorithm; the cast to
    ''' RSACryptoServiceProvider throws InvalidCastException for other RSA types.
    ''' </summary>
    Private Sub CreateKeyAndIV_From_PublicKey(algorithm As SymmetricAlgorithm, publicKey As AsymmetricAlgorithm, ByRef key As Byte(), ByRef iv As Byte())
        Dim publicKeyProvider As RSACryptoServiceProvider = CType(publicKey, RSACryptoServiceProvider)

        Dim keyFormatter As RSAPKCS1KeyExchangeFormatter = New RSAPKCS1KeyExchangeFormatter(publicKeyProvider)

        key = keyFormatter.CreateKeyExchange(algorithm.Key, algorithm.GetType())
        iv = algorithm.IV
    End Sub


    ''' <summary>
    ''' PBKDF2 derivation: Rfc2898DeriveBytes defaults to 1000 iterations of HMAC-SHA1 and needs a
    ''' salt of at least 8 bytes. Successive GetBytes calls continue one stream, so the IV follows
    ''' the key bytes; with KeySize 128 each is 16 bytes.
    ''' </summary>
    Private Sub DeriveKeyAndIV_For_Symmetric_Alg(algorithm As SymmetricAlgorithm, passphrase As String, salt() As Byte, ByRef key As Byte(), ByRef iv As Byte())
        Dim deriver As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(passphrase, salt)
        key = deriver.GetBytes(algorithm.KeySize >> 3)
        iv = deriver.GetBytes(algorithm.BlockSize >> 3)
    End Sub

    ''' <summary>
    ''' UTF-8 gives more bytes than characters for non-ASCII text, so "é" becomes 2 bytes.
    ''' </summary>
    Private Sub DeriveKeyAndIV_MD5_str(passphrase As String, salt As Byte(), ByRef key As Byte(), ByRef iv As Byte())
        DeriveKeyAndIV_MD5(Encoding.UTF8.GetBytes(passphrase), salt, key, iv)
    End Sub

    ''' <summary>
    ''' Copies the SecureString as ANSI bytes to unmanaged memory, then into a managed array of
    ''' length + 1 bytes whose last byte stays zero, and derives from that whole array. The
    ''' unmanaged copy is zeroed and freed in Finally even if derivation throws.
    ''' </summary>
    Private Sub dKIV(passphrase As SecureString, salt As Byte(), ByRef key As Byte(), ByRef iv As Byte())
        Dim length As Integer = passphrase.Length
        Dim passwd(length - 1) As Byte
        passwd = New Byte(length) {}
        Dim ptr As IntPtr = Marshal.SecureStringToGlobalAllocAnsi(passphrase)
        Try
            Marshal.Copy(ptr, passwd, 0, length)
            DeriveKeyAndIV_MD5(passwd, salt, key, iv)
        Finally
            Marshal.ZeroFreeGlobalAllocAnsi(ptr)
        End Try
    End Sub

    ''' <summary>
    ''' Fills 48 bytes by chaining MD5: each pass hashes the previous digest, the password, the salt
    ''' and one trailing zero byte, since the mix array is one element longer than the three parts,
    ''' and appends the 16-byte digest. The first pass starts from a one-byte zero block. Three
    ''' passes run since 3 × 16 = 48; bytes 0-31 become the key and 32-47 the IV. An 8-byte password
    ''' and 8-byte salt give an 18-byte first mix and 33-byte later ones.
    ''' </summary>
    Private Sub DeriveKeyAndIV_MD5(password() As Byte, salt() As Byte, ByRef key As Byte(), ByRef iv As Byte())
        Dim md5Bytes As List(Of Byte) = New List(Of Byte)(48) 'tableau qui contiendra le hash dee longueur 384 bits (256+128)
        Dim block() As Byte = New Byte(0) {}

        Dim MD5hasher As MD5 = MD5.Create() 'Création de l'objet qui effectue le hash

        Dim completed As Boolean = False
        While Not completed
            'Mélange du sel, du mot de passe et du résultat du hashage précédent:
            Dim mix() As Byte = New Byte(block.Length + password.Length + salt.Length) {}
            System.Buffer.BlockCopy(block, 0, mix, 0, block.Length)
            System.Buffer.BlockCopy(password, 0, mix, block.Length, password.Length)
            System.Buffer.BlockCopy(salt, 0, mix, block.Length + password.Length, salt.Length)
            'Application du hash
            block = MD5hasher.ComputeHash(mix)
            'Ajoutez le résultat à notre tableau de résultats:
            md5Bytes.AddRange(block)
            If md5Bytes.Count >= 48 Then
                completed = True
            End If
        End While

        'Répartition du résultat dans la clé et l'IV:
        key = New Byte(31) {}
        iv = New Byte(15) {}
        md5Bytes.CopyTo(0, key, 0, 32)
        md5Bytes.CopyTo(32, iv, 0, 16)
        ' Clear releases the resources held by the hasher.
        MD5hasher.Clear()
    End Sub

    ''' <summary>
    ''' Uses the CBC mode and zero padding of createAlgorithmAES; the key length actually used is
    ''' that of key, 32 bytes from the MD5 derivation, not the KeySize of 128 set on the algorithm.
    ''' </summary>
    Private Function EncryptBytesAes(data() As Byte, key() As Byte, iv() As Byte) As Byte()
        Dim algorithm As SymmetricAlgorithm = createAlgorithmAES()
        Dim enc As ICryptoTransform = algorithm.CreateEncryptor(key, iv)
        Return EncryptBytes(data, enc)
    End Function

    ''' <summary>
    ''' Null or empty data throws ArgumentNullException, so zero-length plaintext cannot be
    ''' encrypted.
    ''' </summary>
    Private Function EncryptBytes(data() As Byte, encryptor As ICryptoTransform) As Byte()
        If data Is Nothing OrElse data.Length <= 0 Then
            Throw New ArgumentNullException("data")
        End If

        If encryptor Is Nothing Then
            Throw New ArgumentNullException("encryptor")
        End If

        Dim memStream As MemoryStream = Nothing

        memStream = New MemoryStream()
        ' Disposing the CryptoStream at End Using writes the final padded block, so ToArray must
        ' come after it; MemoryStream.ToArray still works on a closed stream.
        Using encStream As New CryptoStream(memStream, encryptor, CryptoStreamMode.Write)
            encStream.Write(data, 0, data.Length)
        End Using
        Return memStream.ToArray()
    End Function

    ''' <summary>
    ''' Decrypts through a write-mode CryptoStream. Null or empty data and a null decryptor throw at
    ''' once; a failure during decryption shows a popup and returns Nothing.
    ''' </summary>
    Private Function DecryptBytesFromBytesAes(data() As Byte, decryptor As ICryptoTransform, blockSize As Integer) As Byte()
        If data Is Nothing OrElse data.Length <= 0 Then
            Throw New ArgumentNullException("data")
        End If

        If decryptor Is Nothing Then
            Throw New ArgumentNullException("decryptor")
        End If

        Dim result As Byte() = Nothing

        Try
            Using memStream As New MemoryStream()
                Using decryptStream As New CryptoStream(memStream, decryptor, CryptoStreamMode.Write)
                    ' Extends data with zeros to a block multiple: 20 bytes with blockSize 16 give
                    ' padding 12 and a 32-byte buffer, while 32 bytes give padding 0.
                    Dim padding As Integer = (blockSize - (data.Length Mod blockSize)) Mod blockSize
                    Dim dataWithoutPadding(data.Length + padding - 1) As Byte
                    data.CopyTo(dataWithoutPadding, 0)

                    decryptStream.Write(dataWithoutPadding, 0, dataWithoutPadding.Length)
                End Using

                ' Zero padding is not stripped here, so padding and any trailing zeros of the
                ' plaintext remain in the result.
                result = memStream.ToArray()
            End Using
        Catch ex As Exception
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(ex.Message, PopupErreurType.Flash, "")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' RijndaelManaged with a 128-bit block behaves as AES; PaddingMode.Zeros rounds ciphertext up
    ''' to the next 16-byte multiple.
    ''' </summary>
    Private Function createAlgorithmAES() As SymmetricAlgorithm
        Dim algorithm As SymmetricAlgorithm = New RijndaelManaged()
        algorithm.Mode = CipherMode.CBC
        algorithm.KeySize = 128
        algorithm.BlockSize = 128
        algorithm.Padding = PaddingMode.Zeros 'notice
        Return algorithm
    End Function

    ''' <summary>
    ''' Called only by EncryptDataFromPublicKey_Aes; AesManaged keeps its default PKCS7 padding and
    ''' generates a random key and IV when they are first read.
    ''' </summary>
    Private Function createAlgorithmAES_2() As SymmetricAlgorithm
        Dim algorithm As AesManaged = New AesManaged()
        algorithm.Mode = CipherMode.CBC
        algorithm.KeySize = 128
        algorithm.BlockSize = 128
        Return algorithm
    End Function
End Module
