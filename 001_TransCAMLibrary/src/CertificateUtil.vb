Imports System.Security.Cryptography.X509Certificates
Imports System.DirectoryServices.Protocols
Imports System.Text
Imports System.IO
Imports Fisigrille
Imports System.Runtime.InteropServices
Imports System.ComponentModel


Module CertificateUtil


    Public Function GetCertificateFromStore(storeName As StoreName, certName As String) As X509Certificate2
        ' récupération du store par son nom et son emplacement
        Dim store As New X509Store(storeName, StoreLocation.CurrentUser)

        Try
            ' ouverture en lecture seule
            store.Open(OpenFlags.ReadOnly)

            ' récupération de la collection des certificats qui sont toujours valides
            Dim certCollection As X509Certificate2Collection = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, False)

            Dim enumerator As X509Certificate2Enumerator = certCollection.GetEnumerator()

            While enumerator.MoveNext()
                Dim certName2 As String = enumerator.Current.SubjectName.Name
            End While

            ' recherche du certificat par rapport au sujet du certificat
            Dim certificates As X509Certificate2Collection = certCollection.Find(X509FindType.FindBySubjectName, certName, False)

            If certificates.Count = 0 Then
                Return Nothing
            End If

            ' retourne le premier certificat
            Return certificates(0)
        Finally
            ' fermeture du store de certificat
            store.Close()
        End Try

    End Function



    Public Sub PutCertificateToStore(ByRef certificat As X509Certificate2)
        ' recuperation du store de certificat
        Dim store As New X509Store(StoreLocation.CurrentUser)

        Try
            ' ouverture en lecture et en ecriture
            store.Open(OpenFlags.ReadWrite)
            store.Add(certificat)
        Finally
            store.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no entry, no attribute or any error.
    ''' </summary>
    Public Function getDataLDAP(chaineDeRecherche As String, attribute As String, annuaire As String) As Byte()


        ' connexion à l'annuaire
        Dim conn = New LdapConnection(New LdapDirectoryIdentifier(annuaire))

        Try
            conn.AuthType = AuthType.Anonymous
            conn.SessionOptions.ProtocolVersion = 3
            Dim certAttrs(1) As String
            certAttrs(0) = attribute

            ' Base scope reads only the entry named by chaineDeRecherche; the filter matches any
            ' object class.
            Dim request As New SearchRequest(chaineDeRecherche, "(ObjectClass=*)", SearchScope.Base, certAttrs)
            Dim results As SearchResponse = CType(conn.SendRequest(request), SearchResponse)

            For Each entry As SearchResultEntry In results.Entries
                ' loop through result attributes
                Dim entryAttributes As IDictionaryEnumerator = entry.Attributes.GetEnumerator()
                While entryAttributes.MoveNext()
                    Dim entryAttribute As DictionaryEntry = CType(entryAttributes.Current, DictionaryEntry)

                    ' récupération de la première valeur de la collection
                    Return CType((CType(entryAttribute.Value, DirectoryAttribute))(0), Byte())
                End While
            Next

        Catch ex As Exception

        Finally
            ' fermeture de la connexion
            conn.Dispose()
        End Try

        Return Nothing

    End Function

    Public Sub ExportToPEM(cert As X509Certificate2, path As String)
        Dim builder As New System.Text.StringBuilder()

        builder.AppendLine("-----BEGIN CERTIFICATE-----")
        ' InsertLineBreaks wraps the Base64 text every 76 characters.
        builder.AppendLine(Convert.ToBase64String(cert.Export(X509ContentType.Cert), Base64FormattingOptions.InsertLineBreaks))
        builder.AppendLine("-----END CERTIFICATE-----")

        Dim result As String = builder.ToString
        ' An existing file at path is overwritten.
        Dim file As StreamWriter = New StreamWriter(path)
        file.Write(result)

        file.Close()

    End Sub

    ''' <summary>
    ''' Returns Nothing when either PEM marker is missing; only the first certificate block is read.
    ''' </summary>
    Public Function ImportFromPEM(path As String) As X509Certificate2
        Dim cert As X509Certificate2 = Nothing
        Dim fs As FileStream = System.IO.File.Open(path, FileMode.Open)
        Try
        Dim buffer As Byte() = StreamUtil.getBytesFromStream(fs)

        Dim s2 As String = System.Text.Encoding.ASCII.GetString(buffer)
        If s2.Contains("-----BEGIN CERTIFICATE-----") And s2.Contains("-----END CERTIFICATE-----") Then
            ' The +1 also drops the character after each marker, normally the line break; any
            ' whitespace left is ignored by FromBase64String.
            s2 = s2.Remove(s2.IndexOf("-----BEGIN CERTIFICATE-----"), "-----BEGIN CERTIFICATE-----".Length + 1)
            s2 = s2.Remove(s2.IndexOf("-----END CERTIFICATE-----"), Math.Min("-----END CERTIFICATE-----".Length + 1, s2.Length - s2.IndexOf("-----END CERTIFICATE-----")))
            s2 = s2.Trim

            Dim cert_buffer As Byte() = System.Convert.FromBase64String(s2)

            If cert_buffer IsNot Nothing Then
                cert = New System.Security.Cryptography.X509Certificates.X509Certificate2(cert_buffer)
            End If

        End If

        Finally
            fs.Close()
        End Try

        Return cert
    End Function


    ''' <summary>
    ''' rgRawCrl must hold a DER (binary) CRL; bytes that CryptQueryObject cannot read as a CRL
    ''' raise a Win32Exception.
    ''' </summary>
    Public Function IsCertificateInCrl(ByVal cert As X509Certificate2, ByRef rgRawCrl As Byte()) As Boolean
        Dim hCertStore As IntPtr = IntPtr.Zero
        Dim pCrlContext As IntPtr = IntPtr.Zero

        Dim hExcludedCertificates As GCHandle = New GCHandle
        Dim hBlobExcludedCertificates As GCHandle = New GCHandle

        Try
            ' get GC handle to have a pointer to the excluded certificate
            hExcludedCertificates = GCHandle.Alloc(rgRawCrl, GCHandleType.Pinned)

            ' initialize a CRYPTOAPI_BLOB structure
            Dim blob As New CryptoApi.CRYPTOAPI_BLOB
            blob.cbData = rgRawCrl.Length
            blob.pbData = hExcludedCertificates.AddrOfPinnedObject()

            ' get GC handle to have a pointer to the blob
            hBlobExcludedCertificates = GCHandle.Alloc(blob, GCHandleType.Pinned)

            ' load the crl
            If Not CryptoApi.CryptQueryObject(CryptoApi.CERT_QUERY_OBJECT_BLOB, hBlobExcludedCertificates.AddrOfPinnedObject(), CryptoApi.CERT_QUERY_CONTENT_FLAG_CRL, CryptoApi.CERT_QUERY_FORMAT_FLAG_BINARY, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hCertStore, IntPtr.Zero, pCrlContext) Then
                Throw New Win32Exception(Marshal.GetLastWin32Error())
            End If

            ' read the CRL_CONTEXT structure
            Dim stCrlContext As CryptoApi.CRL_CONTEXT = CType(Marshal.PtrToStructure(pCrlContext, GetType(CryptoApi.CRL_CONTEXT)), CryptoApi.CRL_CONTEXT)

            ' read the CRL_INFO structure
            Dim stCrlInfo As CryptoApi.CRL_INFO = CType(Marshal.PtrToStructure(stCrlContext.pCrlInfo, GetType(CryptoApi.CRL_INFO)), CryptoApi.CRL_INFO)

            ' check if the certificate is present in the CRL
            If IsCertificateInCrl(cert, stCrlInfo) Then
                Return True
            End If

        Finally
            ' free bytes
            If (hExcludedCertificates.IsAllocated) Then
                hExcludedCertificates.Free()
            End If

            ' free blob
            If (hBlobExcludedCertificates.IsAllocated) Then
                hBlobExcludedCertificates.Free()
            End If

            If (Not (pCrlContext.Equals(IntPtr.Zero))) Then
                ' free CRL_CONTEXT structure
                CryptoApi.CertFreeCRLContext(pCrlContext)
            End If
        End Try

        Return False
    End Function

    ' check if certificate is present in the CRL
    Private Function IsCertificateInCrl(ByVal cert As X509Certificate2, ByVal stCrlInfo As CryptoApi.CRL_INFO) As Boolean
        ' cycle into CRL entries
        Dim pCrlEntry As IntPtr = stCrlInfo.rgCRLEntry

        For i As Integer = 0 To stCrlInfo.cCRLEntry - 1
            ' define a string that contain the certificate serial number of the current CRL entry
            Dim sCRLEntryCertSerialNumber As String = String.Empty

            ' build the serial number of the current CRL entry
            Dim stCEntry As CryptoApi.CRL_ENTRY = CType(Marshal.PtrToStructure(pCrlEntry, GetType(CryptoApi.CRL_ENTRY)), CryptoApi.CRL_ENTRY)
            Dim pSerialNumber As IntPtr = stCEntry.SerialNumber.pbData

            For j As Integer = 0 To stCEntry.SerialNumber.cbData - 1
                ' bytes are in little endian order. high order digits are stored at the end.
                sCRLEntryCertSerialNumber = Marshal.ReadByte(pSerialNumber).ToString("X").PadLeft(2, "0"c) & sCRLEntryCertSerialNumber
                pSerialNumber = pSerialNumber + Marshal.SizeOf(GetType(Byte))
            Next j

            ' the certificate is present in the CRL
            If (cert.SerialNumber = sCRLEntryCertSerialNumber) Then
                Return True
            End If

            ' move to the next CRL entry
            pCrlEntry = pCrlEntry + Marshal.SizeOf(GetType(CryptoApi.CRL_ENTRY))
        Next i

        ' the certificate is not present in the CRL
        Return False
    End Function

    Private Function verifier_signature_loi(ByRef controle_signature() As Byte, ByRef controle_certificat() As Byte) As Boolean

        Dim cert_verif As New System.Security.Cryptography.X509Certificates.X509Certificate2(controle_certificat)

        Dim Dateexpiration As String = cert_verif.GetExpirationDateString
        Dim DateValidite As String = cert_verif.GetEffectiveDateString

        Dim date1 As Date = Dateexpiration
        Dim date2 As Date = DateValidite

        Dim Dn() As String = cert_verif.Subject.Split(",")
        Dim nom, prenom As String
        Dim element() As String

        For i As Integer = 0 To Dn.Length - 1

            element = Trim(Dn(i)).Split("=")

            If element.Length = 2 Then
                If element(0) = "CN" Then
                    nom = element(1)
                    Exit For
                End If
            End If
                Next

        Return True

    End Function

End Module
