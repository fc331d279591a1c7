Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Pkcs
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System

Friend Module CryptoUtil

    ''' <summary>
    ''' OID strings handed to Oid constructors by the two PKCS#7 functions: szOID_DATA tags the
    ''' plain content and szOID_NIST_AES128_CBC is the content-encryption algorithm given to
    ''' EnvelopedCms. They are Public fields, not constants, so any code in the assembly can
    ''' reassign them and change what those functions produce.
    ''' </summary>
    Public szOID_DATA As String = "1.2.840.113549.1.7.1"

    Public szOID_PKCS_7 As String = "1.2.840.113549.1.7"
    Public szOID_RSA_RSA As String = "1.2.840.113549.1.1.1"
    Public szOID_RSAES_OAEP As String = "1.2.840.113549.1.1.7"
    Public szOID_NIST_AES128_CBC As String = "2.16.840.1.101.3.4.1.2"
    ''' <summary>
    ''' Encrypts fileName for the recipient certificate at pathCertificat by running openssl.exe
    ''' from the application's OpenSsl folder with cms -encrypt, writing DER output to the fixed
    ''' file tmpFact.pkcs7 in the application folder. It returns that path on success. It logs and
    ''' returns an empty string when OpenSSL exits with a nonzero code or an exception is thrown, so
    ''' callers test for "" rather than catching.
    ''' </summary>
    Function encryptFileOpenSSL(ByVal fileName As String, ByVal pathCertificat As String) As String
        Dim appPath As String = My.Application.Info.DirectoryPath
        Dim pathToOpenssl As String = appPath & "\OpenSsl\openssl.exe"
        Dim outputFile As String = appPath & "\tmpFact.pkcs7"
        Try
            ' The previous run's output is removed first so a leftover file cannot be returned as
            ' this run's result.
            If (System.IO.File.Exists(outputFile)) Then
                System.IO.File.Delete(outputFile)
            End If
            Dim p As New System.Diagnostics.Process()
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.RedirectStandardError = True
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True
            p.EnableRaisingEvents = False
            p.StartInfo.WorkingDirectory = appPath & "\OpenSsl"
            p.StartInfo.FileName = pathToOpenssl
            ' Each path is wrapped in double quotes so paths containing spaces stay single
            ' arguments; the certificate path comes last, where cms -encrypt takes recipient
            ' certificates.
            p.StartInfo.Arguments = "cms -encrypt -aes128 -binary -in """ & fileName & """ -outform der -out """ & outputFile & """ """ & pathCertificat & """"
            If (p.Start()) Then
                ' Both redirected streams are read only after the process has exited; only the
                ' error text is used, in the log line below.
                p.WaitForExit()
                Dim cmdOuput As String = p.StandardOutput.ReadToEnd()
                Dim cmdErrOuput As String = p.StandardError.ReadToEnd()
                If p.ExitCode <> 0 Then
                    interface_entree_generale_librairie.Log("échec de l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): code " & p.ExitCode & " " & cmdErrOuput)
                    Return ""
                End If
            End If
            Return outputFile
        Catch ex As Exception
            ' The rebuilt command text is appended to the log message, together with the inner
            ' exception's message when there is one.
            Dim Cmd As String = appPath & "\OpenSsl\" & pathToOpenssl & " cms -encrypt -aes128 -binary -in """ & fileName & """ -outform der -out """ & outputFile & """ """ & pathCertificat & """"
            Dim Err As String
            If ex.InnerException Is Nothing Then
                Err = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " & ex.Message & vbCrLf & "Commande = " & Cmd
            Else
                Err = "exception l'encryptage OpenSSL (smtpUtil.encryptFileOpenSSL): " & ex.Message & " " & ex.InnerException.Message & vbCrLf & "Commande = " & Cmd
            End If
            interface_entree_generale_librairie.Log(Err)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Wraps encryptFileOpenSSL for in-memory data: the bytes are written to tmpFact.txt in the
    ''' application folder, encrypted to a DER CMS file, and that file is read back. It shows a
    ''' message box and returns Nothing when encryption fails. Both temporary names are fixed, so
    ''' two calls must not run at the same time, and tmpFact.pkcs7 stays on disk until the next
    ''' encryption deletes it.
    ''' </summary>
    Function encryptDataOpenSSL(ByRef data() As Byte, ByVal pathCertificat As String) As Byte()
        Dim appPath As String = My.Application.Info.DirectoryPath
        Dim fs = New IO.FileStream(appPath & "\tmpFact.txt", IO.FileMode.Create)
        fs.Write(data, 0, data.Length)
        fs.Close()


        Dim encFile As String = encryptFileOpenSSL(appPath & "\tmpFact.txt", pathCertificat)
        ' The plaintext temp file is deleted before the result is checked, so it is removed on
        ' success and failure alike.
        System.IO.File.Delete(appPath & "\tmpFact.txt")
        If encFile = "" Then
            Dim pathToOpenssl As String = appPath & "\OpenSsl\openssl.exe"
            MessageBox.Show("Impossible de Crypter les Fichiers à Envoyer avec le Certificat! OpenSSL est-il Correctement Installé?" & vbCrLf & "Chemin = " & pathToOpenssl)
            Return Nothing
        End If

        Dim fstream As New FileStream(encFile, FileMode.Open)
        Dim enc = StreamUtil.getBytesFromStream(fstream)
        fstream.Close()

        Return enc
    End Function

    ''' <summary>
    ''' Produces the salted layout also read by OpenSSL: the ASCII marker "Salted__", an 8-byte
    ''' random salt, then the ciphertext. Key (32 bytes) and IV (16 bytes) come from
    ''' DeriveKeyAndIV_MD5, and EncryptBytesAes encrypts in CBC mode with zero padding. Example: 20
    ''' bytes of data pad to 32 bytes of ciphertext, giving 8 + 8 + 32 = 48 bytes.
    ''' DecryptDataFromPassword_Aes reverses it with the same passphrase.
    ''' </summary>
    Function EncryptDataFromPassword_Aes(ByRef data() As Byte, ByVal passphrase As String) As Byte()

        Dim key As Byte() 'AES Key
        Dim iv As Byte()  'AES IV

        'generate random salt
        Dim salt As Byte() = New Byte(7) {}
        Dim rGen = New RNGCryptoServiceProvider()
        ' GetNonZeroBytes fills all 8 salt bytes with random values, none of them zero.
        rGen.GetNonZeroBytes(salt)

        'Derive key and IV from passphrase
        DeriveKeyAndIV_MD5(passphrase, salt, key, iv)

        'encrypt bytes
        Dim encryptedBytes As Byte() = EncryptBytesAes(data, key, iv)

        'cretae output
        Dim concatenatedBytes As Byte() = New Byte(salt.Length + encryptedBytes.Length + 8 - 1) {}
        System.Buffer.BlockCopy(System.Text.Encoding.ASCII.GetBytes("Salted__"), 0, concatenatedBytes, 0, 8)
        System.Buffer.BlockCopy(salt, 0, concatenatedBytes, 8, salt.Length)
        System.Buffer.BlockCopy(encryptedBytes, 0, concatenatedBytes, salt.Length + 8, encryptedBytes.Length)

        Return concatenatedBytes

    End Function

    ''' <summary>
    ''' Hybrid encryption: a new AesManaged supplies a random key and IV, and the key is wrapped
    ''' with the RSA public key. The data is encrypted in CBC mode with AesManaged's default PKCS7
    ''' padding. Output is wrapped key, then the unencrypted 16-byte IV, then ciphertext. With a
    ''' 2048-bit RSA key and 20 bytes of data that is 256 + 16 + 32 = 304 bytes, so a reader must
    ''' know the RSA key size to find where the IV starts.
    ''' </summary>
    Function EncryptDataFromPublicKey_Aes(ByRef data() As Byte, ByVal publicKey As AsymmetricAlgorithm) As Byte()

        'Create AES algo
        Dim aesAlg As AesManaged = createAlgorithmAES_2()

        Dim key As Byte() 'AES Key encrypted with the certificate public key
        Dim iv As Byte()  'AES IV
        'Encrypt the AES key with the certificate public key, and get the IV
        CreateKeyAndIV_From_PublicKey(aesAlg, publicKey, key, iv)

        'Create encryptor
        Dim encryptor As ICryptoTransform = aesAlg.CreateEncryptor(aesAlg.Key, iv)

        'encrypt bytes
        Dim encryptedBytes As Byte() = EncryptBytes(data, encryptor)

        'cretae output
        Dim concatenatedBytes As Byte() = New Byte(key.Length + iv.Length + encryptedBytes.Length - 1) {}
        System.Buffer.BlockCopy(key, 0, concatenatedBytes, 0, key.Length)
        System.Buffer.BlockCopy(iv, 0, concatenatedBytes, key.Length, iv.Length)
        System.Buffer.BlockCopy(encryptedBytes, 0, concatenatedBytes, key.Length + iv.Length, encryptedBytes.Length)

        Return concatenatedBytes

    End Function
    ''' <summary>
    ''' Builds a CMS EnvelopedData message for one recipient: the content is tagged with szOID_DATA
    ''' and encrypted with the algorithm named by szOID_NIST_AES128_CBC. The content key is wrapped
    ''' for cert, and its recipient entry is identified by issuer name and serial number. A
    ''' document-name attribute with value "a" is added unencrypted. The DER encoding returned here
    ''' is what DecryptDataFromCertificate_PKCS7 takes.
    ''' </summary>
    Function EncryptDataFromCertificate_PKCS7(ByRef data() As Byte, ByVal cert As X509Certificate2) As Byte()

        Dim contentInfo1 As ContentInfo = New ContentInfo(New Oid(szOID_DATA), data)
        Dim algoOid As New Oid(szOID_NIST_AES128_CBC)

        Dim algo As AlgorithmIdentifier = New AlgorithmIdentifier(algoOid)
        Dim env As EnvelopedCms = New EnvelopedCms(contentInfo1, algo)

        Dim cmsRecipient1 As CmsRecipient = New CmsRecipient(SubjectIdentifierType.IssuerAndSerialNumber, cert)
        Dim docName = New Pkcs9DocumentName("a")
        env.UnprotectedAttributes.Add(docName)

        env.Encrypt(cmsRecipient1)
        Dim coded As Byte() = env.Encode()
        Return coded

    End Function

    ''' <summary>
    ''' Reverses EncryptDataFromCertificate_PKCS7. Decode replaces the envelope's content and
    ''' settings with those parsed from data. Decrypt then needs a recipient certificate with an
    ''' accessible private key, with col offering cert as a candidate, and the decrypted content is
    ''' returned. Invalid bytes or no usable key make Decode or Decrypt throw
    ''' CryptographicException.
    ''' </summary>
    Function DecryptDataFromCertificate_PKCS7(ByRef data() As Byte, ByVal cert As X509Certificate2) As Byte()

        Dim col = New X509Certificate2Collection()
        col.Add(cert)

        Dim contentInfo1 As ContentInfo = New ContentInfo(New Oid(szOID_DATA), data)
        Dim algoOid As New Oid(szOID_NIST_AES128_CBC)
        Dim algo As AlgorithmIdentifier = New AlgorithmIdentifier(algoOid)
        Dim env As EnvelopedCms = New EnvelopedCms(contentInfo1, algo)

        Dim cmsRecipient1 As CmsRecipient = New CmsRecipient(SubjectIdentifierType.IssuerAndSerialNumber, cert)

        env.Decode(data)
        env.Decrypt(col)

        Return env.ContentInfo.Content
    End Function

    ''' <summary>
    ''' Reads the layout written by EncryptDataFromPassword_Aes: bytes 0–7 are skipped without
    ''' checking the marker, bytes 8–15 are the salt, and the rest is ciphertext. Input shorter than
    ''' 16 bytes gives a negative array size and the allocation throws; exactly 16 leaves the
    ''' ciphertext empty, which DecryptBytesFromBytesAes rejects. Zero padding is not stripped, so
    ''' 20 plaintext bytes come back as 32, the last 12 being zero.
    ''' </summary>
    Function DecryptDataFromPassword_Aes(ByRef encryptedBytesWithSalt() As Byte, ByVal passphrase As String) As Byte()

        'Get salt and encrypted bytes
        Dim salt As Byte() = New Byte(7) {}
        Dim encryptedBytes As Byte() = New Byte(encryptedBytesWithSalt.Length - salt.Length - 8 - 1) {}
        System.Buffer.BlockCopy(encryptedBytesWithSalt, 8, salt, 0, salt.Length)
        System.Buffer.BlockCopy(encryptedBytesWithSalt, salt.Length + 8, encryptedBytes, 0, encryptedBytes.Length)

        Dim key As Byte() 'AES key
        Dim iv As Byte()  'AES IV

        'derive key and IV from passphrase
        DeriveKeyAndIV_MD5(passphrase, salt, key, iv)

        'Create algorithm (decryptor)
        Dim algo As SymmetricAlgorithm = createAlgorithmAES()
        ' With the 128-bit block size, BlockSize >> 3 passed below is 16, the byte length the
        ' ciphertext is aligned to.
        Dim decryptor As ICryptoTransform = algo.CreateDecryptor(key, iv)

        'Decrypt bytes
        Dim decryptedByte As Byte() = DecryptBytesFromBytesAes(encryptedBytes, decryptor, algo.BlockSize >> 3)

        Return decryptedByte

    End Function

#Region "Helper"
    ''' <summary>
    ''' Wraps the algorithm's current key with the RSA public key using PKCS#1 v1.5 key exchange,
    ''' and returns the IV unwrapped. Any publicKey that is not an RSACryptoServiceProvider makes
    ''' DirectCast throw InvalidCastException. This overload is chosen for AesManaged arguments; the
    ''' next one has the same body for any SymmetricAlgorithm.
    ''' </summary>
    Private Sub CreateKeyAndIV_From_PublicKey(ByVal algorithm As AesManaged, ByVal publicKey As AsymmetricAlgorithm, ByRef key As Byte(), ByRef iv As Byte())
        Dim rsaProv As RSACryptoServiceProvider = DirectCast(publicKey, RSACryptoServiceProvider)
        Dim rsaFormatter As RSAPKCS1KeyExchangeFormatter = New RSAPKCS1KeyExchangeFormatter(rsaProv)
        key = rsaFormatter.CreateKeyExchange(algorithm.Key, algorithm.GetType())
        iv = algorithm.IV
    End Sub

    Private Sub CreateKeyAndIV_From_PublicKey(ByVal algorithm As SymmetricAlgorithm, ByVal publicKey As AsymmetricAlgorithm, ByRef key As Byte(), ByRef iv As Byte())
        Dim rsaProv As RSACryptoServiceProvider = DirectCast(publicKey, RSACryptoServiceProvider)
        Dim rsaFormatter As RSAPKCS1KeyExchangeFormatter = New RSAPKCS1KeyExchangeFormatter(rsaProv)
        key = rsaFormatter.CreateKeyExchange(algorithm.Key, algorithm.GetType())
        iv = algorithm.IV
    End Sub


    ''' <summary>
    ''' Derives key and IV with PBKDF2 through Rfc2898DeriveBytes at its default iteration count; a
    ''' salt shorter than 8 bytes makes the constructor throw. Both values come from one derived
    ''' stream: with 128-bit key and block sizes, the key is the first 16 bytes and the IV the next
    ''' 16.
    ''' </summary>
    Private Sub DeriveKeyAndIV_For_Symmetric_Alg(ByVal algorithm As SymmetricAlgorithm, ByVal passphrase As String, ByVal salt As Byte(), ByRef key As Byte(), ByRef iv As Byte())
        Dim k1 = New Rfc2898DeriveBytes(passphrase, salt)
        'set key value derived from passphrase
        key = k1.GetBytes(algorithm.KeySize >> 3) '(requires byte count rather than bit count)
        'set iv value derived form passphrase
        iv = k1.GetBytes(algorithm.BlockSize >> 3) '(requires byte count rather than bit count)
    End Sub

    ''' <summary>
    ''' Each round MD5-hashes the previous digest, the UTF-8 passphrase and the salt, then appends
    ''' the 16-byte result. currentHash starts as a one-byte array holding zero, so the first round
    ''' hashes that byte before password and salt. The key is bytes 0–31 of the concatenation and
    ''' the IV bytes 32–47. Encryption and decryption must both use this routine for the values to
    ''' match.
    ''' </summary>
    Private Sub DeriveKeyAndIV_MD5(ByVal passphrase As String, ByVal salt As Byte(), ByRef key As Byte(), ByRef iv As Byte())
        Dim concatenatedHashes As List(Of Byte) = New List(Of Byte)(48)

        Dim password As Byte() = System.Text.Encoding.UTF8.GetBytes(passphrase)
        Dim currentHash As Byte() = New Byte(0) {}
        Dim md5Hasher As MD5 = MD5.Create()
        Dim enoughBytesForKey As Boolean = False

        'See:: http://www.openssl.org/docs/crypto/EVP_BytesToKey.html#KEY_DERIVATION_ALGORITHM
        'keep hashing key material until ehough bytes
        Dim preHash As Byte()
        While (Not enoughBytesForKey)
            preHash = New Byte(currentHash.Length + password.Length + salt.Length - 1) {}
            System.Buffer.BlockCopy(currentHash, 0, preHash, 0, currentHash.Length)
            System.Buffer.BlockCopy(password, 0, preHash, currentHash.Length, password.Length)
            System.Buffer.BlockCopy(salt, 0, preHash, currentHash.Length + password.Length, salt.Length)
            currentHash = md5Hasher.ComputeHash(preHash)
            concatenatedHashes.AddRange(currentHash)

            ' Each round adds 16 bytes, so the loop always stops after three rounds (16, 32, 48).
            If (concatenatedHashes.Count >= 48) Then enoughBytesForKey = True
        End While

        key = New Byte(31) {}
        iv = New Byte(15) {}
        concatenatedHashes.CopyTo(0, key, 0, 32)
        concatenatedHashes.CopyTo(32, iv, 0, 16)

        md5Hasher.Clear()

    End Sub

    ''' <summary>
    ''' Uses the CBC, zero-padding algorithm from createAlgorithmAES; the key and IV passed in
    ''' replace the ones it generated.
    ''' </summary>
    Private Function EncryptBytesAes(ByVal data As Byte(), ByVal key As Byte(), ByVal iv As Byte()) As Byte()
        Dim aesAlg As SymmetricAlgorithm = createAlgorithmAES()
        Dim encryptor As ICryptoTransform = aesAlg.CreateEncryptor(key, iv)
        Return EncryptBytes(data, encryptor)
    End Function

    ''' <summary>
    ''' Null or empty data throws ArgumentNullException.
    ''' </summary>
    Private Function EncryptBytes(ByVal data As Byte(), ByVal encryptor As ICryptoTransform) As Byte()

        If data Is Nothing Or data.Length <= 0 Then Throw New ArgumentNullException("data")
        If encryptor Is Nothing Then Throw New ArgumentNullException("encryptor")

        Dim msEncrypt As MemoryStream = Nothing

        msEncrypt = New MemoryStream()

        ' Disposing the CryptoStream at the end of this block writes the final padded block and
        ' closes msEncrypt. ToArray still returns a closed MemoryStream's bytes, so it must come
        ' after the block rather than inside it.
        Using csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)
            csEncrypt.Write(data, 0, data.Length)
        End Using

        Return msEncrypt.ToArray()

    End Function

    ''' <summary>
    ''' Decrypts by writing data through decryptor into memory, after extending ciphertext that is
    ''' not a multiple of blockSize with zero bytes. Null or empty data throws ArgumentNullException
    ''' before the Try. Any later failure is shown in a message box and the method returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Private Function DecryptBytesFromBytesAes(ByVal data As Byte(), ByVal decryptor As ICryptoTransform, ByVal blockSize As Integer) As Byte()

        If data Is Nothing Or data.Length <= 0 Then Throw New ArgumentNullException("data")
        If decryptor Is Nothing Then Throw New ArgumentNullException("decryptor")

        Dim decrypted As Byte() = Nothing
        Try

            Using msDecrypt As New MemoryStream
                Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Write)
                    ' The outer Mod keeps aligned input unchanged. With blockSize 16, 40 bytes
                    ' need (16 − 8) Mod 16 = 8 zero bytes to reach 48, while 32 bytes need (16 −
                    ' 0) Mod 16 = 0.
                    Dim blocksToPad As Integer = (blockSize - (data.Length Mod blockSize)) Mod blockSize
                    Dim dataPadded As Byte() = New Byte(data.Length + blocksToPad - 1) {}
                    data.CopyTo(dataPadded, 0)
                    csDecrypt.Write(dataPadded, 0, dataPadded.Length)
                End Using
                ' Read after the CryptoStream is disposed so the last block has been written; the
                ' closed MemoryStream still returns its contents.
                decrypted = msDecrypt.ToArray()
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return decrypted

    End Function

    ''' <summary>
    ''' RijndaelManaged with a 128-bit block behaves as AES in CBC mode. Zero padding adds nothing
    ''' to input that is already a multiple of 16 bytes, and it is not removed on decryption.
    ''' Callers pass their own key and IV to CreateEncryptor or CreateDecryptor.
    ''' </summary>
    Private Function createAlgorithmAES() As SymmetricAlgorithm
        Dim algo As SymmetricAlgorithm = New RijndaelManaged()

        algo.Mode = CipherMode.CBC
        algo.KeySize = 128
        algo.BlockSize = 128
        algo.Padding = PaddingMode.Zeros '= same as PHP

        Return algo

    End Function

    ''' <summary>
    ''' Padding is left at AesManaged's default, PKCS7, so EncryptDataFromPublicKey_Aes always adds
    ''' 1 to 16 padding bytes, unlike the zero-padded password functions.
    ''' </summary>
    Private Function createAlgorithmAES_2() As SymmetricAlgorithm
        Dim aesAlg As AesManaged = New AesManaged()

        'Let's guarantee the settings since MS and .NET Framework can silently change them. (damn..)
        aesAlg.Mode = CipherMode.CBC 'OpenSSL works in CBC Mode
        aesAlg.KeySize = 128
        aesAlg.BlockSize = 128

        Return aesAlg

    End Function
#End Region


End Module
