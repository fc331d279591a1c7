Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Security.Cryptography.X509Certificates
Imports System.IO


Module ProcessusEnArrierePlan

    ''' <summary>
    ''' The background thread created and started by lancer_thread.
    ''' </summary>
    Dim trd As Thread


    Public thread_enabled As Boolean = True

    ''' <summary>
    ''' Loops forever, sleeping 500000 ms (about 8 min 20 s) between CRL checks. Every exception,
    ''' including the Win32Exception from verifier_crl, is swallowed so the loop keeps running.
    ''' </summary>
    Private Sub ThreadTask()
        While True
            Thread.Sleep(500000)
            'Ajout de la vérification pour la liste de révocation des certificats pour la facturation
            Try
                If verifier_crl() Then

                End If
            Catch ex As Exception
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Returns True when a download of the revocation list was attempted, and False otherwise. A
    ''' download happens when the file is missing or its parsed ThisUpdate is more than four days
    ''' old. The path is relative, so it uses the current directory.
    ''' </summary>
    Public Function verifier_crl() As Boolean
        Dim dummy As Byte() = Nothing
        Dim fileCrl As FileStream = Nothing

        If Not File.Exists("crl_facturation.crl") Then
            dummy = CertificateUtil.getDataLDAP("cn=AC-FACTURATION-TEST,ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
            If dummy IsNot Nothing Then
                ' mise a l'emplacement par defaut
                StreamUtil.exporterDataDansFichier(dummy, "crl_facturation.crl")
            End If
            Return True ' on force la lecture du certificat nouvellement chargé, car la récupéeration ci-dessus risque d'échouer
        End If

        Dim date_crl = File.GetCreationTime("crl_facturation.crl")


        ' While the file's creation time is at most four days old, the file is not parsed at all.
        If (DateTime.Compare(DateTime.Now, date_crl.AddDays(4)) <= 0) Then
            Return False
        Else

            fileCrl = File.Open("crl_facturation.crl", System.IO.FileMode.Open)
            dummy = StreamUtil.getBytesFromStream(fileCrl)
            If fileCrl IsNot Nothing Then
                fileCrl.Close()
            End If

        End If


        Dim CryptoStore As IntPtr = IntPtr.Zero
        Dim DataBlobContext As IntPtr = IntPtr.Zero
        Dim DataBlobHandle As GCHandle = New GCHandle
        Dim DataBlobOjectHandle As GCHandle = New GCHandle
        Try


            ' Allouer de la mémoire pour les données à stocker
            DataBlobHandle = GCHandle.Alloc(dummy, GCHandleType.Pinned)

            ' Insérer les données pinned dans un blob
            Dim DataBlob As New CryptoApi.CRYPTOAPI_BLOB()
            DataBlob.cbData = dummy.Length
            DataBlob.pbData = DataBlobHandle.AddrOfPinnedObject()
            DataBlobOjectHandle = GCHandle.Alloc(DataBlob, GCHandleType.Pinned)

            ' Ajouter les données dans le Store
            If Not CryptoApi.CryptQueryObject(2, DataBlobOjectHandle.AddrOfPinnedObject(), 8, 2, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, CryptoStore, IntPtr.Zero, DataBlobContext) Then
                ' On failure the handles are still freed in Finally, and the exception reaches the
                ' caller.
                Throw New Win32Exception(Marshal.GetLastWin32Error())
            End If


            Dim crlContext = CType(Marshal.PtrToStructure(DataBlobContext, GetType(CryptoApi.CRL_CONTEXT)), CryptoApi.CRL_CONTEXT)
            Dim crlInfo = CType(Marshal.PtrToStructure(crlContext.pCrlInfo, GetType(CryptoApi.CRL_INFO)), CryptoApi.CRL_INFO)

            ' ThisUpdate and NextUpdate are FILETIME values converted to local time. Only
            ' ThisUpdate drives the refresh below.
            Dim registeredDate = Date.FromFileTime(crlInfo.ThisUpdate)
            Dim nextUpdate = DateTime.FromFileTime(crlInfo.NextUpdate)

            If (DateTime.Compare(DateTime.Now, registeredDate.AddDays(4)) > 0) Then
                dummy = CertificateUtil.getDataLDAP("cn=AC-FACTURATION-TEST,ou=AC-FACTURATION-TEST,ou=AC-SESAM-VITALE-TEST-2034,o=sesam-vitale,c=fr", "certificateRevocationList", "annuaire.sesam-vitale.fr")
                If dummy IsNot Nothing Then
                    ' mise a l'emplacement par defaut
                    StreamUtil.exporterDataDansFichier(dummy, "crl_facturation.crl")
                End If
                Return True

            End If


        Finally

            ' The pinned handles and the CRL context are freed on every exit from the Try block,
            ' including the early Return True and exceptions.
            If DataBlobHandle.IsAllocated Then
                DataBlobHandle.Free()
            End If
            If DataBlobOjectHandle.IsAllocated Then
                DataBlobOjectHandle.Free()
            End If
            ' Détruire le context
            If Not DataBlobContext.Equals(IntPtr.Zero) Then
                CryptoApi.CertFreeCRLContext(DataBlobContext)

            End If


        End Try
        Return False
    End Function

    Public Sub lancer_thread()
        thread_enabled = True
        trd = New Thread(AddressOf ThreadTask)
        ' Runs as a background thread, so it does not keep the process alive at shutdown.
        trd.Priority = ThreadPriority.Lowest
        trd.IsBackground = True
        trd.Start()
    End Sub

End Module
