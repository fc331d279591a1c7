Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.ComponentModel

''' <summary>
''' Win32 CryptoAPI interop: constants, structure layouts and Declare statements for Crypt32.dll and
''' Advapi32.dll. Two shared helpers find a certificate in the current user's personal store by
''' subject text and open the RSA key container tied to a certificate context. Handles are raw
''' pointers that callers release with the matching free or close function.
''' </summary>
Public Class CryptoApi

#Region "Implémentation Microsoft CryptoApi avec gestion des CRL"
    Public Const CERT_QUERY_OBJECT_FILE As Integer = 1
    Public Const CERT_QUERY_OBJECT_BLOB As Integer = 2
    Public Const CERT_QUERY_CONTENT_CRL As Integer = 3
    ''' <summary>
    ''' Content and format codes become flag bits as 1 &lt;&lt; n, so CRL content code 3 gives 8.
    ''' </summary>
    Public Const CERT_QUERY_CONTENT_FLAG_CRL As Integer = (1 << CERT_QUERY_CONTENT_CRL)
    Public Const CERT_QUERY_FORMAT_BINARY As Integer = 1
    Public Const CERT_QUERY_FORMAT_BASE64_ENCODED As Integer = 2
    Public Const CERT_QUERY_FORMAT_ASN_ASCII_HEX_ENCODED As Integer = 3
    Public Const CERT_QUERY_FORMAT_FLAG_BINARY As Integer = (1 << CERT_QUERY_FORMAT_BINARY)
    Public Const CERT_QUERY_FORMAT_FLAG_BASE64_ENCODED As Integer = (1 << CERT_QUERY_FORMAT_BASE64_ENCODED)
    Public Const CERT_QUERY_FORMAT_FLAG_ASN_ASCII_HEX_ENCODED As Integer = (1 << CERT_QUERY_FORMAT_ASN_ASCII_HEX_ENCODED)
    ''' <summary>
    ''' Combines the format bits 2, 4 and 8 into 14, so a query accepts binary, Base64 and ASCII-hex
    ''' input at once.
    ''' </summary>
    Public Const CERT_QUERY_FORMAT_FLAG_ALL As Integer = (CERT_QUERY_FORMAT_FLAG_BINARY Or CERT_QUERY_FORMAT_FLAG_BASE64_ENCODED Or CERT_QUERY_FORMAT_FLAG_ASN_ASCII_HEX_ENCODED)
    Public Const X509_ASN_ENCODING As Integer = &H1
    Public Const PKCS_7_ASN_ENCODING As Integer = 0

    Public Const X509_NAME As Integer = 7

    Public Const CERT_SIMPLE_NAME_STR As Integer = 1
    Public Const CERT_OID_NAME_STR As Integer = 2
    Public Const CERT_X500_NAME_STR As Integer = 3

    Public Const szOID_CRL_REASON_CODE = "2.5.29.21"
    Public Const BUFSIZE As Integer = 1024

    ''' <summary>
    ''' Key specifications: CryptAcquireCertificatePrivateKey reports one of these in pdwKeySpec,
    ''' and CryptSignHash takes it in dwKeySpec to choose the key pair.
    ''' </summary>
    Public Const AT_KEYEXCHANGE As Integer = 1
    Public Const AT_SIGNATURE As Integer = 2

    ''' <summary>
    ''' Reads an object from a file or memory blob and detects its content and format from the
    ''' expected-type flags. A CRL context returned through ppvContext must later be released with
    ''' CertFreeCRLContext.
    ''' </summary>
    Declare Auto Function CryptQueryObject Lib "Crypt32.dll" (ByVal dwObjectType As Integer, _
        ByVal pvObject As IntPtr, ByVal dwExpectedContentTypeFlags As Integer, ByVal dwExpectedFormatTypeFlags As Integer, _
        ByVal dwFlags As Integer, ByVal pdwMsgAndCertEncodingType As IntPtr, ByVal pdwContentType As IntPtr, ByVal pdwFormatType As IntPtr, _
        ByRef phCertStore As IntPtr, ByVal phMsg As IntPtr, ByRef ppvContext As IntPtr) As Boolean
    Declare Auto Function CertFreeCRLContext Lib "Crypt32.dll" (ByVal pCrlContext As IntPtr) As Boolean

    Public Const CERT_STORE_PROV_SYSTEM_W As Integer = 10
    Public Const CERT_STORE_PROV_SYSTEM As Integer = CERT_STORE_PROV_SYSTEM_W
    Public Const CERT_SYSTEM_STORE_CURRENT_USER_ID As Integer = 1
    Public Const CERT_SYSTEM_STORE_LOCATION_SHIFT As Integer = 16
    ''' <summary>
    ''' Location code 1 shifted left by 16 gives 65536, the CertOpenStore flag for the current
    ''' user's stores.
    ''' </summary>
    Public Const CERT_SYSTEM_STORE_CURRENT_USER As Integer = _
                     (CERT_SYSTEM_STORE_CURRENT_USER_ID << _
                      CERT_SYSTEM_STORE_LOCATION_SHIFT)
    Public Const CERT_PERSONAL_STORE_NAME = "My"
    Public Const MY_TYPE As Integer = 0
    Public Const CERT_COMPARE_ANY As Integer = 0
    Public Const CERT_COMPARE_SHA1_HASH As Integer = 1
    Public Const CERT_COMPARE_SHIFT As Integer = 16
    ''' <summary>
    ''' Find types carry the comparison code in the high 16 bits plus an info flag in the low bits.
    ''' SHA-1 hash is 1 &lt;&lt; 16 = 65536, subject name is (2 &lt;&lt; 16) + 7 = 131079, and
    ''' subject string is (8 &lt;&lt; 16) + 7 = 524295.
    ''' </summary>
    Public Const CERT_FIND_SHA1_HASH As Integer = (CERT_COMPARE_SHA1_HASH << CERT_COMPARE_SHIFT)
    Public Const CERT_FIND_HASH As Integer = CERT_FIND_SHA1_HASH
    Public Const CERT_FIND_ANY As Integer = (CERT_COMPARE_ANY << CERT_COMPARE_SHIFT)
    Public Const CERT_COMPARE_NAME As Integer = 2
    Public Const CERT_INFO_SUBJECT_FLAG As Integer = 7
    Public Const CERT_FIND_SUBJECT_NAME As Integer = ((CERT_COMPARE_NAME << CERT_COMPARE_SHIFT) + CERT_INFO_SUBJECT_FLAG)
    Public Const CERT_COMPARE_NAME_STR_W As Integer = 8
    Public Const CERT_FIND_SUBJECT_STR_W As Integer = ((CERT_COMPARE_NAME_STR_W << CERT_COMPARE_SHIFT) + CERT_INFO_SUBJECT_FLAG)
    Public Const CERT_FIND_SUBJECT_STR As Integer = CERT_FIND_SUBJECT_STR_W
    ''' <summary>
    ''' With this flag CertCloseStore still closes the store but returns False while contexts taken
    ''' from it remain open; the store's memory lives until those contexts are freed.
    ''' </summary>
    Public Const CERT_CLOSE_STORE_CHECK_FLAG As Integer = &H2

    ''' <summary>
    ''' Managed shape of the native certificate context; pCertInfo points to a CERT_INFO.
    ''' </summary>
    Public Structure CERT_CONTEXT

        Dim dwCertEncodingType As Integer

        Dim pbCertEncoded() As Byte

        Dim cbCertEncoded As Integer

        Dim pCertInfo As IntPtr

        Dim hCertStore As IntPtr

    End Structure

    Public Structure FILETIME

        Dim dwLowDateTime As Integer

        Dim dwHighDateTime As Integer

    End Structure

    Public Structure CRYPT_ALGORITHM_IDENTIFIER

        <MarshalAs(UnmanagedType.LPStr)> _
        Dim pszObjId As String

        Dim Parameters As CRYPTOAPI_BLOB

    End Structure


    Public Structure CERT_PUBLIC_KEY_INFO

        Dim Algorithm As CRYPT_ALGORITHM_IDENTIFIER

        Dim PublicKey As CRYPT_BIT_BLOB

    End Structure

    ''' <summary>
    ''' cUnusedBits counts the unused bits in the last byte of pbData.
    ''' </summary>
    Public Structure CRYPT_BIT_BLOB

        Dim cbData As Integer

        Dim pbData() As Byte

        Dim cUnusedBits As Integer

    End Structure


    ''' <summary>
    ''' Length-prefixed native buffer: cbData bytes starting at pbData.
    ''' </summary>
    Public Structure CRYPTOAPI_BLOB

        Dim cbData As Integer

        Dim pbData As IntPtr

    End Structure


    Public Structure CERT_INFO

        Dim dwVersion As Integer

        Dim SerialNumber As CRYPTOAPI_BLOB

        Dim SignatureAlgorithm As CRYPT_ALGORITHM_IDENTIFIER

        Dim Issuer As CRYPTOAPI_BLOB

        Dim NotBefore As FILETIME

        Dim NotAfter As FILETIME

        Dim Subject As CRYPTOAPI_BLOB

        Dim SubjectPublicKeyInfo As CERT_PUBLIC_KEY_INFO

        Dim IssuerUniqueId As CRYPT_BIT_BLOB

        Dim SubjectUniqueId As CRYPT_BIT_BLOB

        Dim cExtension As Integer

        Dim rgExtension As IntPtr

    End Structure


    ''' <summary>
    ''' Native CRL context; pCrlInfo points to a CRL_INFO whose rgCRLEntry array holds cCRLEntry
    ''' CRL_ENTRY items.
    ''' </summary>
    Public Structure CRL_CONTEXT

        Dim dwCertEncodingType As Integer

        Dim pbCrlEncoded As IntPtr

        Dim cbCrlEncodede As Integer

        Dim pCrlInfo As IntPtr

        Dim hCertStore As IntPtr

    End Structure


    Public Structure CRL_ENTRY

        Dim SerialNumber As CRYPTOAPI_BLOB

        Dim RevocationDate As FILETIME

        Dim cExtension As Integer

        Dim rgExtension As IntPtr

    End Structure

    Public Structure CRL_INFO

        Dim dwVersion As Integer

        Dim SignatureAlgorithm As CRYPT_ALGORITHM_IDENTIFIER

        Dim Issuer As CRYPTOAPI_BLOB

        Dim ThisUpdate As Long
        Dim NextUpdate As Long
        Dim cCRLEntry As Integer

        Dim rgCRLEntry As IntPtr

        Dim cExtension As Integer

        Dim rgExtension As IntPtr

    End Structure
#End Region

    ''' <summary>
    ''' With Auto, pvPara is marshalled as a wide string on Windows NT-based systems. This matches
    ''' the _W system-store provider, where pvPara names the store, such as
    ''' CERT_PERSONAL_STORE_NAME.
    ''' </summary>
    Declare Auto Function CertOpenStore Lib "Crypt32.dll" (ByVal lpszStoreProvider As Integer, _
        ByVal dwMsgAndCertEncodingType As Integer, _
        ByVal hCryptProv As IntPtr, _
        ByVal dwFlags As Integer, _
        ByVal pvPara As String) As IntPtr

    Declare Auto Function CertOpenSystemStore Lib "Crypt32.dll" (ByVal hprov As IntPtr, _
        ByVal szSubsystemProtocol As String) As IntPtr

    ''' <summary>
    ''' Passing IntPtr.Zero as pPrevCertContext starts at the first certificate, and a non-zero
    ''' value continues after that match and is freed by the call. A returned context that is not
    ''' passed back must be freed with CertFreeCertificateContext.
    ''' </summary>
    Declare Auto Function CertFindCertificateInStore Lib "Crypt32.dll" (ByVal hCertStore As IntPtr, _
        ByVal dwCertEncodingType As Integer, _
        ByVal dwFindFlags As Integer, _
        ByVal dwFindType As Integer, _
        ByVal pvFindPara As String, _
        ByVal pPrevCertContext As IntPtr) As IntPtr

    ''' <summary>
    ''' phCryptProv receives a provider handle for the certificate's private key and pdwKeySpec
    ''' receives AT_KEYEXCHANGE or AT_SIGNATURE. pfCallerFreeProv tells whether the caller must
    ''' release the handle with CryptReleaseContext.
    ''' </summary>
    Declare Function CryptAcquireCertificatePrivateKey Lib "Crypt32.dll" (ByVal pCert As IntPtr, _
        ByVal dwFlags As Integer, _
        ByVal pvReserverd As IntPtr, _
        ByRef phCryptProv As IntPtr, _
        ByRef pdwKeySpec As Integer, _
        ByRef pfCallerFreeProv As Boolean) As Boolean
    Declare Function CertCloseStore Lib "Crypt32.dll" (ByVal hCertStore As IntPtr, ByVal dwFlags As Integer) As Boolean

    Declare Function CryptReleaseContext Lib "Advapi32.dll" (ByVal hProv As IntPtr, ByVal dwFlags As Integer) As Boolean
    Declare Function CryptCreateHash Lib "advapi32.dll" (ByVal hProv As IntPtr, ByVal Algid As Integer, ByVal hKey As IntPtr, ByVal dwFlags As Integer, ByRef phHash As IntPtr) As Boolean
    Declare Function CryptDestroyHash Lib "advapi32.dll" (ByVal hHash As IntPtr) As Boolean
    ''' <summary>
    ''' With PP_KEYEXCHANGE_PIN or PP_SIGNATURE_PIN as dwParam, pbData carries the PIN for the
    ''' matching key.
    ''' </summary>
    Declare Function CryptSetProvParam Lib "advapi32.dll" (ByVal hProv As IntPtr, ByVal dwParam As Integer, ByVal pbData() As Byte, ByVal dwFlags As Integer) As Boolean
    Declare Function CryptHashData Lib "advapi32.dll" (ByVal hHash As IntPtr, ByVal pbData() As Byte, ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Boolean
    Public Const PP_KEYEXCHANGE_PIN As Integer = &H20
    Public Const PP_SIGNATURE_PIN As Integer = &H21
    ''' <summary>
    ''' Usually called twice: first with pbSignature set to Nothing so pdwSigLen receives the
    ''' required size, then with a buffer of that size.
    ''' </summary>
    Declare Auto Function CryptSignHash Lib "advapi32.dll" (ByVal hHash As IntPtr, ByVal dwKeySpec As Integer, ByVal sDescription As String, ByVal dwFlags As Integer, ByVal pbSignature() As Byte, ByRef pdwSigLen As Integer) As Boolean
    Public Const PROV_RSA_FULL As Integer = 1
    Public Const CRYPT_VERIFYCONTEXT As Integer = &HF0000000
    Public Const CERT_KEY_PROV_INFO_PROP_ID As Integer = 2
    ''' <summary>
    ''' Algorithm ids combine class, type and sub-id: the hash class 4 &lt;&lt; 13 is 32768, so
    ''' CALG_MD5 is 32771 and CALG_SHA1 is 32772.
    ''' </summary>
    Public Const ALG_CLASS_HASH As Integer = (4 << 13)
    Public Const ALG_TYPE_ANY As Integer = (0)
    Public Const ALG_SID_MD5 As Integer = 3
    Public Const ALG_SID_SHA1 As Integer = 4
    Public Const CALG_MD5 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5)
    Public Const CALG_SHA1 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_SHA1)

    Declare Function CertFreeCertificateContext Lib "Crypt32.dll" (ByVal pCertContext As IntPtr) As Boolean
    Declare Auto Function CryptAcquireContext Lib "advapi32.dll" _
    (ByRef hProv As IntPtr, ByVal pszContainer As String, ByVal pszProvider As String, _
    ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Boolean

    ''' <summary>
    ''' Imports the public key described by a native CERT_PUBLIC_KEY_INFO at pInfo. The handle in
    ''' phKey is what CryptVerifySignature takes, and it is released with CryptDestroyKey.
    ''' </summary>
    Declare Function CryptImportPublicKeyInfo Lib "Crypt32.dll" _
                                           (ByVal hCryptProv As IntPtr, ByVal dwCertEncodingType As Integer, _
                                            ByVal pInfo As IntPtr, ByRef phKey As IntPtr) As Boolean
    Declare Auto Function CryptVerifySignature Lib "advapi32.dll" (ByVal hHash As IntPtr, ByVal pbSignature() As Byte, ByVal dwSigLen As Integer, ByVal hPubKey As IntPtr, ByVal sDescription As String, ByVal dwFlags As Integer) As Boolean
    Declare Function CryptDestroyKey Lib "advapi32.dll" (ByVal hKey As IntPtr) As Boolean

    ''' <summary>
    ''' With pvData set to IntPtr.Zero, the call stores the property's size in pcbData; a second
    ''' call with a buffer of that size fills it.
    ''' </summary>
    Declare Function CertGetCertificateContextProperty Lib "Crypt32.dll" (ByVal pCertContext As IntPtr, ByVal dwPropId As Integer, ByVal pvData As IntPtr, ByRef pcbData As Integer) As Boolean

    ''' <summary>
    ''' Frees the previous context it is given, like CertFindCertificateInStore;
    ''' CertDuplicateCertificateContext adds a reference so a context can be kept beyond the loop.
    ''' </summary>
    Declare Function CertEnumCertificatesInStore Lib "Crypt32.dll" (ByVal hCertStore As IntPtr, ByVal pPrevCertContext As IntPtr) As IntPtr

    Declare Function CertDuplicateCertificateContext Lib "Crypt32.dll" (ByVal pCertContext As IntPtr) As IntPtr

    ''' <summary>
    ''' Returns the first certificate in the current user's personal store whose subject contains
    ''' subject, as a native context the caller frees with CertFreeCertificateContext. On any
    ''' failure the message, with the inner Win32 message when present, is shown in a message box.
    ''' That path has no Return, so the caller receives IntPtr.Zero.
    ''' </summary>
    Public Shared Function CertContextFromCertSubject(ByVal subject As String) As IntPtr
        Dim hCertStore As IntPtr = IntPtr.Zero

        Dim pCertOb As IntPtr = IntPtr.Zero

        Try

            hCertStore = CryptoApi.CertOpenSystemStore(IntPtr.Zero, CryptoApi.CERT_PERSONAL_STORE_NAME)

            If hCertStore.Equals(IntPtr.Zero) Then
                ' Declare statements record the last Win32 error, so GetLastWin32Error here
                ' explains why the store could not be opened.
                Throw New System.Exception("CertOpenStore error", New System.ComponentModel.Win32Exception(System.Runtime.InteropServices.Marshal.GetLastWin32Error))
            End If

            pCertOb = CertFindCertificateInStore(hCertStore, 0, 0, CryptoApi.CERT_FIND_SUBJECT_STR, subject, IntPtr.Zero)

            If pCertOb.Equals(IntPtr.Zero) Then
                Throw New System.Exception("CertFindCertificateInStore error", New System.ComponentModel.Win32Exception(System.Runtime.InteropServices.Marshal.GetLastWin32Error))
            End If

            Return pCertOb
        Catch ex As Exception

            If ex.InnerException Is Nothing Then
                MessageBox.Show(ex.Message)
            Else
                MessageBox.Show(ex.Message & " –> " & ex.InnerException.Message)
            End If

        Finally

            ' Closing the store here does not invalidate pCertOb on the success path, because an
            ' open certificate context keeps its store alive until it is freed.
            If (Not hCertStore.Equals(IntPtr.Zero)) Then
                CertCloseStore(hCertStore, CryptoApi.CERT_CLOSE_STORE_CHECK_FLAG)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Opens the key container named in a certificate's key-provider property. A first call with no
    ''' buffer gets the property size, then a second fills unmanaged memory that is read as
    ''' CRYPT_KEY_PROV_INFO. Failures are shown in message boxes and yield Nothing, including a
    ''' certificate without this property, which fails the first call.
    ''' </summary>
    Public Shared Function RSACryptoServiceProviderFromCertContext(ByVal pCertContext As IntPtr) As RSACryptoServiceProvider

        Dim pcbData As Integer = 0

        If Not (CryptoApi.CertGetCertificateContextProperty(pCertContext, CryptoApi.CERT_KEY_PROV_INFO_PROP_ID, IntPtr.Zero, pcbData)) Then

            System.Windows.Forms.MessageBox.Show("CertGetCertificateContextProperty error –> " & System.Runtime.InteropServices.Marshal.GetLastWin32Error.ToString)

            ' This branch retries with a 4-byte buffer only to report that call's error code;
            ' whatever it returns, the buffer is freed and Nothing is returned.
            pcbData = &H4%

            Dim pvData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(New IntPtr(pcbData))

            If Not (CryptoApi.CertGetCertificateContextProperty(pCertContext, CryptoApi.CERT_KEY_PROV_INFO_PROP_ID, pvData, pcbData)) Then

                System.Windows.Forms.MessageBox.Show("CertGetCertificateContextProperty error –> " & System.Runtime.InteropServices.Marshal.GetLastWin32Error.ToString)

            End If

            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvData)

            Return Nothing

        End If

        If pcbData <> 0 Then

            Dim pvData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pcbData)

            If Not (CryptoApi.CertGetCertificateContextProperty(pCertContext, CryptoApi.CERT_KEY_PROV_INFO_PROP_ID, pvData, pcbData)) Then

                System.Windows.Forms.MessageBox.Show("CertGetCertificateContextProperty failed: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error.ToString)

                System.Runtime.InteropServices.Marshal.FreeHGlobal(pvData)

                Return Nothing

            End If

            Try

                ' Reads the native CRYPT_KEY_PROV_INFO layout: container-name pointer at offset 0,
                ' provider-name pointer at IntPtr.Size, provider type at twice IntPtr.Size. That
                ' is 0, 8 and 16 in a 64-bit process, or 0, 4 and 8 in a 32-bit one. The values
                ' are passed in CspParameters order: type, provider, container.
                Dim cspPara As CspParameters = New CspParameters(System.Runtime.InteropServices.Marshal.ReadInt32(pvData, 2 * IntPtr.Size), System.Runtime.InteropServices.Marshal.PtrToStringUni(System.Runtime.InteropServices.Marshal.ReadIntPtr(pvData, IntPtr.Size)), System.Runtime.InteropServices.Marshal.PtrToStringUni(System.Runtime.InteropServices.Marshal.ReadIntPtr(pvData)))

                ' Both names were already copied into managed strings by PtrToStringUni, so
                ' freeing the buffer here leaves cspPara intact.
                System.Runtime.InteropServices.Marshal.FreeHGlobal(pvData)

                ' No CspProviderFlags are set in cspPara, so a container that does not exist is
                ' created with a new key pair rather than causing an error.
                Return New RSACryptoServiceProvider(cspPara)

            Catch ex As Exception

                MessageBox.Show(ex.Message)

            End Try

        End If

        Return Nothing

    End Function

End Class
