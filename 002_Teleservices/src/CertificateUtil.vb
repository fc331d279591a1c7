' Gathers X.509 helpers: picking a certificate from the current user's store, adding one to a
' store, reading a binary attribute from an LDAP directory, writing and reading single-certificate
' PEM files, and checking a certificate's serial number against a binary CRL. The public CRL check
' parses the CRL with CryptoAPI through the CryptoApi declarations. It then passes the unmanaged
' CRL_INFO to a private overload that walks the revoked entries. The methods share no state and
' can be called in any order. Option Compare Text makes the = string comparisons here, such as the
' serial number match and the CN test, ignore case.
Option Compare Text

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates

Public Module CertificateUtil
    Public Function GetCertificateFromStore(ByVal storeName As StoreName, ByVal certName As String) As X509Certificate2
        ' Get the certificate store for the current user.
        Dim store As New X509Store(storeName, StoreLocation.CurrentUser)
        Try
            store.Open(OpenFlags.ReadOnly)

            ' Place all currently valid certificates in an X509Certificate2Collection object.
            Dim certCollection As X509Certificate2Collection = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, False)
            For Each c As X509Certificate2 In certCollection
                Dim n = c.SubjectName.Name
            Next

            ' Matches that pass chain validation (validOnly True) are tried first. Only when none
            ' pass are all time-valid matches accepted, so a chain-valid certificate wins over a
            ' later-expiring one that fails validation.
            Dim currentCerts As X509Certificate2Collection = certCollection.Find(X509FindType.FindBySubjectName, certName, True)

            If currentCerts.Count = 0 Then
                currentCerts = certCollection.Find(X509FindType.FindBySubjectName, certName, False)
                If currentCerts.Count = 0 Then
                    Return Nothing
                End If
            End If
            ' Keep the certificate that expires last.
            Dim dateMaxi As DateTime = New DateTime(2000, 1, 1)
            Dim indexMaxi As Integer = 0
            ' The strict > keeps the first of several certificates with the same NotAfter. Every
            ' candidate passed the time-valid filter, so its NotAfter lies after now and beats the
            ' starting floor. E.g. with two matches where match 1 expires later than match 0,
            ' indexMaxi ends at 1.
            For k As Integer = 0 To currentCerts.Count - 1
                If currentCerts(k).NotAfter > dateMaxi Then
                    dateMaxi = currentCerts(k).NotAfter
                    indexMaxi = k
                End If
            Next
            Return currentCerts(indexMaxi)
        Finally
            ' Runs on every exit, including the Return statements inside the Try.
            store.Close()
        End Try
    End Function
    ''' <summary>
    ''' The X509Store(StoreLocation) constructor opens the personal 'My' store of the given
    ''' location. Any exception from opening or adding is caught and dropped, so the caller gets no
    ''' sign of failure; the store is closed either way.
    ''' </summary>
    Public Sub PutCertificateToStore(ByRef certificat As X509Certificate2, Optional ByVal loc As StoreLocation = StoreLocation.CurrentUser)
        Dim store As New X509Store(loc)

        Try
            store.Open(OpenFlags.ReadWrite)
            store.Add(certificat)
        Catch ex As Exception
        Finally
            store.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Makes one anonymous LDAP v3 base-scope search, which reads only the entry whose
    ''' distinguished name is chaineDeRecherche on the server annuaire. It returns the first value
    ''' of the first attribute of the first entry as Byte(). No entry, no attribute, or any
    ''' exception gives Nothing; this includes a value that cannot be cast to Byte().
    ''' </summary>
    Public Function getDataLDAP(ByVal chaineDeRecherche As String, ByVal attribute As String, ByVal annuaire As String) As Byte()
        Dim connection As System.DirectoryServices.Protocols.LdapConnection = Nothing
        Try
            connection = New System.DirectoryServices.Protocols.LdapConnection(New System.DirectoryServices.Protocols.LdapDirectoryIdentifier(annuaire))

            connection.AuthType = System.DirectoryServices.Protocols.AuthType.Anonymous
            connection.SessionOptions.ProtocolVersion = 3
            Dim attributes As String() = New String(1) {}
            attributes(0) = attribute

            Dim scopeDC As System.DirectoryServices.Protocols.SearchScope = System.DirectoryServices.Protocols.SearchScope.Base
            Dim searchRequest As New System.DirectoryServices.Protocols.SearchRequest(chaineDeRecherche, "(ObjectClass=*)", scopeDC, attributes)
            Dim searchResponse As System.DirectoryServices.Protocols.SearchResponse = CType(connection.SendRequest(searchRequest), System.DirectoryServices.Protocols.SearchResponse)
            For Each sre As System.DirectoryServices.Protocols.SearchResultEntry In searchResponse.Entries
                For Each attr As DictionaryEntry In sre.Attributes
                    Return CType(CType(attr.Value, System.DirectoryServices.Protocols.DirectoryAttribute).Item(0), Byte())
                Next
            Next
        Catch
        Finally
            ' Runs before the Return inside the loop completes, so the connection is disposed on
            ' every path.
            If connection IsNot Nothing Then connection.Dispose()

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exports the DER encoding between the certificate markers; InsertLineBreaks splits the Base64
    ''' text every 76 characters. StreamWriter replaces any existing file at path.
    ''' </summary>
    Public Sub ExportToPEM(ByVal cert As X509Certificate2, ByVal path As String)

        Dim builder As New StringBuilder()
        builder.AppendLine("-----BEGIN CERTIFICATE-----")
        builder.AppendLine(Convert.ToBase64String(cert.Export(X509ContentType.Cert), Base64FormattingOptions.InsertLineBreaks))
        builder.AppendLine("-----END CERTIFICATE-----")
        Dim writer As New StreamWriter(path)
        writer.Write(builder.ToString())
        writer.Close()
    End Sub
    Public Function ImportFromPEM(ByVal path As String) As X509Certificate2
        Dim cert As X509Certificate2 = Nothing

        ' FileShare.ReadWrite lets the file be read even while another process has it open for
        ' writing.
        Dim fs As FileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Try
        Dim filebytes As Byte()
        filebytes = StreamUtil.GetBytesFromStream(fs)
        Dim filestring As String
        filestring = System.Text.Encoding.ASCII.GetString(filebytes)
        ' Without both markers the method returns Nothing. If the end marker appears only before
        ' the begin marker, IndexOf gives -1 and Substring throws. Invalid Base64 makes
        ' FromBase64String throw. Such exceptions reach the caller after the Finally closes the
        ' file.
        If filestring.Contains("-----BEGIN CERTIFICATE-----") And filestring.Contains("-----END CERTIFICATE-----") Then
            ' Only the text between the first begin marker and the next end marker is kept. Any
            ' whitespace left over is ignored by FromBase64String.
            Dim startPos As Integer = filestring.IndexOf("-----BEGIN CERTIFICATE-----") + "-----BEGIN CERTIFICATE-----".Length
            filestring = filestring.Substring(startPos, filestring.IndexOf("-----END CERTIFICATE-----", startPos) - startPos)
            filestring = filestring.Trim()

            Dim certContent() As Byte
            certContent = System.Convert.FromBase64String(filestring)
            If certContent IsNot Nothing Then
                cert = New X509Certificate2(certContent)
            End If

        End If
        Finally
            fs.Close()
        End Try
        Return cert
    End Function
    ''' <summary>
    ''' A CRL that CryptQueryObject rejects gives False, the same answer as a certificate that is
    ''' not listed.
    ''' </summary>
    Public Function IsCertificateInCrl(ByVal cert As X509Certificate2, ByRef rgRawCrl As Byte()) As Boolean
        ' 1. Charger le contenu d'un CRL au format binaire
        ' 2. Verifier que le CRL ne contient pas le certificat.

        Dim hMsg As IntPtr = IntPtr.Zero
        Dim pCrl As IntPtr = IntPtr.Zero
        Dim hGCRawCrl As GCHandle = New GCHandle()
        Dim hGCBlob As GCHandle = New GCHandle()

        Try
            ' Pin CrlBytes and setup the WINCRYPT32 BLOB structure
            hGCRawCrl = GCHandle.Alloc(rgRawCrl, GCHandleType.Pinned)

            Dim blob As New CryptoApi.CRYPTOAPI_BLOB
            blob.cbData = rgRawCrl.Length
            blob.pbData = hGCRawCrl.AddrOfPinnedObject()

            ' GCHandle.Alloc boxes the structure and pins the box, so cbData and pbData must be
            ' set before this call. Later changes to blob would not reach CryptQueryObject.
            hGCBlob = GCHandle.Alloc(blob, GCHandleType.Pinned)

            If Not CryptoApi.CryptQueryObject( _
                 CryptoApi.CERT_QUERY_OBJECT_BLOB, _
                 hGCBlob.AddrOfPinnedObject(), _
                 8, _
                 CryptoApi.CERT_QUERY_FORMAT_FLAG_BINARY, _
                 0, _
                 IntPtr.Zero, _
                 IntPtr.Zero, _
                 IntPtr.Zero, _
                 hMsg, _
                 IntPtr.Zero, _
               pCrl) Then

                Return False
            End If

            ' Get the CRL & then the CRL info.
            Dim crlCtx As CryptoApi.CRL_CONTEXT = DirectCast(Marshal.PtrToStructure(pCrl, GetType(CryptoApi.CRL_CONTEXT)), CryptoApi.CRL_CONTEXT)
            Dim crlInfo As CryptoApi.CRL_INFO = DirectCast(Marshal.PtrToStructure(crlCtx.pCrlInfo, GetType(CryptoApi.CRL_INFO)), CryptoApi.CRL_INFO)

            ' crlInfo is a managed copy, but its rgCRLEntry still points into memory owned by the
            ' CRL context. The walk must therefore finish before the Finally frees pCrl.
            If IsCertificateInCrl(cert, crlInfo) Then Return True
        Finally
            If hGCRawCrl.IsAllocated() Then
                hGCRawCrl.Free()
            End If
            If hGCBlob.IsAllocated() Then
                hGCBlob.Free()
            End If
            If Not pCrl.Equals(IntPtr.Zero) Then
                CryptoApi.CertFreeCRLContext(pCrl)
            End If
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Walks cCRLEntry CRL_ENTRY structures stored back to back from rgCRLEntry, stepping by the
    ''' marshalled size of one entry. It returns True at the first serial number equal to
    ''' cert.SerialNumber.
    ''' </summary>
    Private Function IsCertificateInCrl(ByVal cert As X509Certificate2, ByVal stCrlInfo As CryptoApi.CRL_INFO) As Boolean
        Dim i, j As Integer
        Dim pCRLEntry As IntPtr = stCrlInfo.rgCRLEntry
        For i = 0 To stCrlInfo.cCRLEntry - 1

            Dim sSerialNumber As String = String.Empty
            Dim crlEntry As CryptoApi.CRL_ENTRY = DirectCast(Marshal.PtrToStructure(pCRLEntry, GetType(CryptoApi.CRL_ENTRY)), CryptoApi.CRL_ENTRY)
            Dim pSerialNumber As IntPtr = crlEntry.SerialNumber.pbData

            For j = 0 To crlEntry.SerialNumber.cbData - 1
                ' CryptoAPI keeps serial numbers least significant byte first, while
                ' X509Certificate2.SerialNumber is hex with the most significant byte first;
                ' prepending each byte reverses the order. E.g. stored bytes 0x0A then 0x01 give
                ' '0A' then '010A'. PadLeft turns 'A' into '0A' so every byte takes two digits.
                sSerialNumber = Marshal.ReadByte(pSerialNumber).ToString("X").PadLeft(2, "0"c) & sSerialNumber
                pSerialNumber += Marshal.SizeOf(GetType(Byte))
            Next

            ' Compare to the provided certificate.
            If cert.SerialNumber = sSerialNumber Then
                Return True
            End If

            pCRLEntry += Marshal.SizeOf(GetType(CryptoApi.CRL_ENTRY))
        Next
        Return False
    End Function

    ''' <summary>
    ''' Loads a certificate from raw bytes and converts its validity strings back to dates with
    ''' CDate, which parses using the current culture. It extracts the common name by splitting the
    ''' subject at commas and each part at '='. A part holding more than one '=' is skipped, and a
    ''' CN value containing a comma would be cut.
    ''' </summary>
    Private Function verifier_signature_loi(ByRef controle_signature As Byte(), ByRef controle_certificat As Byte()) As Boolean

        Dim certificat As New X509Certificate2(controle_certificat)

        Dim DateExpiration As String = certificat.GetExpirationDateString
        Dim DateEmission As String = certificat.GetEffectiveDateString

        Dim d1 As Date = CDate(DateExpiration)
        Dim d2 As Date = CDate(DateEmission)

        Dim nom As String
        Dim Tjs = certificat.Subject.Split(","c)
        For Each tj As String In Tjs
            Dim t = Trim(tj).Split("="c)
            If t.Length = 2 Then
                If t(0) = "CN" Then
                    nom = t(1)
                    Exit For
                End If
            End If
        Next

        Return True
    End Function
End Module
