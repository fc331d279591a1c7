' Starts the IMT lookup (interrogerMedecin) on a background thread after copying the request and
' the CPS card fields into the shared IMTservice settings. appel_imt builds the request and hands
' it to AppelerIMT. In synchronous mode AppelerIMT waits up to 15 seconds and then runs the stored
' callback itself. Otherwise it lets the thread run, and imt_thread_exited marshals completion
' onto the form thread through synchronizingObject. The fields imt_thread, methode,
' synchronizingObject and killingProcess are module-wide, so a new call replaces the thread and
' callback of the previous one.
Option Compare Text
Imports System.Management
Imports System.Threading
Imports Teleservices.ServiceCommon
Imports LordeRia

Public Module accesIMT
    Const DELAI_VALIDITE_ASSERTION_PS As Integer = 3600 '1 heure
    Const DELAI_VALIDITE_ASSERTION_VITALE As Integer = 1200 '20 minutes
    ''' <summary>
    ''' Given a 4-second interval and started only on the asynchronous path when the PS assertion is
    ''' still valid.
    ''' </summary>
    Private WithEvents imtTimeOutTimer As New System.Windows.Forms.Timer
    Private assertionPsValide As Boolean = False

    Private assertionVitaleValide As Boolean = False
    Private killingProcess As Boolean = False
    Public synchronizingObject As Form = Nothing

    Public imt_thread As Thread = Nothing
    Private methode As BasicCallbackMethode
    Private imt_thread_exited_on_form_thread_callback As BasicCallbackMethode
    ''' <summary>
    ''' Does nothing when no lookup thread exists. killingProcess is raised for the 200 ms around
    ''' the mutex release so that imt_thread_exited skips its callback during that window.
    ''' </summary>
    Public Sub killImtProcess()
        If imt_thread Is Nothing = False Then
            killingProcess = True
            release_tlsi_mutex()
            Thread.Sleep(200)
            killingProcess = False
        End If
    End Sub
    ''' <summary>
    ''' Returns False without starting anything in three cases: both NIRs are empty, the same
    ''' insured is asked again without a beneficiary NIR, or Vitale card initialisation fails. The
    ''' appelAuto_IMT switch is read later, so with it turned off no thread starts, yet the call
    ''' still returns True.
    ''' </summary>
    Public Function AppelerIMT(ByRef parametresIMT As AppelTeleserviceStructure, Optional retour_imt As BasicCallbackMethode = Nothing) As Boolean

        Dim verVitale As String
        Dim datereference As String
        Dim adresse_TLSI As String
        Dim appelIMT As Integer
        Dim msg = "Appeler IMT"
        Call Log(msg)
        IMTservice.initOK = False

        If parametresIMT.nirAssure = "" And parametresIMT.nir_beneficiaire = "" Then Return False
        ' Compares the request's insured key with the NIR stored by the previous call and skips a
        ' repeated query in that case.
        If medecinIMT Is Nothing = False AndAlso parametresIMT.nir_beneficiaire = "" AndAlso parametresIMT.cle_nir_assure = medecinIMT.nirBeneficiaire Then Return False

        ' Each call starts a fresh MTstructure. The beneficiary NIR takes precedence over the
        ' insured NIR when both are present.
        medecinIMT = New MTstructure
        If parametresIMT.nir_beneficiaire = "" Then
            medecinIMT.nirBeneficiaire = parametresIMT.nirAssure
        Else
            medecinIMT.nirBeneficiaire = parametresIMT.nir_beneficiaire
        End If

        ' The callback is stored before killImtProcess, so any callback left from an earlier
        ' thread is replaced by this one.
        methode = parametresIMT.callbackSpecifique
        killImtProcess()

        If nomApplication <> "TELTAREX" Then
            If parametresIMT.useVitale Then
                Try
                    ' An exception during card initialisation is swallowed and the lookup
                    ' continues; only an explicit False return stops it.
                    If initialiser_carte_vitale(G_resVitale, CVcompteur) = False Then
                        Return False
                    End If
                Catch ex As Exception

                End Try
            End If

        End If
        statutIMT_exec = statutIMTType.EnCoursDExecution

        ' Minor version is padded to two digits, so version 3.5 gives "3.05".
        verVitale = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
        datereference = parametresIMT.dateReference.ToString("yyyyMMdd0000")
        ' A card number starting with "99" marks a test card; this module only sets carte_de_test,
        ' it never clears it.
        If Microsoft.VisualBasic.Left$(bloc1cps.Fields(2), 2) = "99" Then
            carte_de_test = True

        End If
        If (GetPrivateProfileInt("general", "recuperationResponsesIMT", 0, tcecini) = 1 And encoursagrement = 1) Or carte_de_test Then
            parametresIMT.forcerAppelDuService = False
        End If
        If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") = False Then System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        ' Only IOException is caught while filling IMTservice; any other exception propagates to
        ' the caller.
        Try


            IMTservice.useVitale = parametresIMT.useVitale
            compteur = CVcompteur
            versiontc = verVitale
            IMTservice.directCall = True
            Numerodinstancelps = getInstanceTransCAM(tcecini)
            IMTservice.forcerAppelDuService = parametresIMT.forcerAppelDuService

            IMTservice.frmSync = parametresIMT.synchronizingObject
            IMTservice.datereference = getDateText_DD_MM_YYYY_FromXMLDate(datereference)
            IMTservice.type_Carte = bloc1cps.Fields(CPS_TYPE_CARTE)
            IMTservice.nom_Patronymique = bloc1cps.Fields(CPS_NOM)
            IMTservice.prenom_Usuel = bloc1cps.Fields(CPS_PRENOM)

            InitialiserServiceDeStructure(parametresIMT)

        Catch ex As System.IO.IOException
            msg = "exception dans appeler IMT  : " & ex.Message & " " & ex.StackTrace
            If ex.InnerException Is Nothing = False Then
                msg = "exception dans appeler IMT  : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
            End If
            Call Log(msg)
            Return False

        End Try
        Dim dir_bases As String
        appelIMT = GetPrivateProfileInt("general", "appelAuto_IMT", 1, tcecini)

        adresse_TLSI = My.Application.Info.DirectoryPath
        dir_bases = adresse_TLSI & "\LordeRia.dll"
        If appelIMT = 1 Then

            ' The previous response file is deleted before a new thread starts, so an old answer
            ' cannot be read back for this request.
            If (Dir(adresse_TLSI & "\TLSI\IMTResponse.xml")) <> "" Then Kill(adresse_TLSI & "\TLSI\IMTResponse.xml")
            ' The thread's start argument is the callback handed to interrogerMedecin. The
            ' synchronous branch starts it with no argument, so that lookup gets Nothing.
            imt_thread = New Thread(
                    Sub(retour As Object)
                        interrogerMedecin(CType(retour, BasicCallbackMethode), Nothing)
                    End Sub
                    )

            imt_thread.IsBackground = True
            ' synchronizingObject is cleared so imt_thread_exited does not marshal. The stored
            ' callback then runs on the calling thread after the join, whether the lookup finished
            ' or timed out.
            If parametresIMT.synchrone Then
                synchronizingObject = Nothing
                imt_thread.Start()
                Try
                    ' After 15 seconds without completion the mutex is released and the thread
                    ' gets a further 100 ms; it is not aborted.
                    If imt_thread.Join(15000) = False Then
                        killImtProcess()
                        imt_thread.Join(100)
                    End If
                Catch ex As Exception
                    msg = "exception dans appeler IMT : " & ex.Message & " " & ex.StackTrace
                    If ex.InnerException Is Nothing = False Then
                        msg = "exception dans appeler IMT  : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
                    End If
                    Call Log(msg)
                End Try
                If methode <> Nothing Then methode()
                imt_thread = Nothing
            Else

                ' The PS identifier is built from CPS fields 1 and 2 concatenated.
                assertionPsValide = IsAssertionPsValide(bloc1cps.Fields(1) & bloc1cps.Fields(2))

                synchronizingObject = parametresIMT.synchronizingObject
                imt_thread.Start(retour_imt)


                If assertionPsValide Then imtTimeOutTimer.Interval = 4000 : imtTimeOutTimer.Start()

            End If


        End If
        ' The call is set up: the lookup's thread may now hand its answer back (lanceCallBack waits for this).
        IMTservice.initOK = True
        Return True


    End Function

    ''' <summary>
    ''' Skips all work while killImtProcess is running. With a form it calls Invoke, which blocks
    ''' until the form thread has run the callback step. A failure there records ERREUR_INCONNUE and
    ''' the message in the shared error fields. The thread reference is cleared in every case that
    ''' gets past the first check.
    ''' </summary>
    Private Sub imt_thread_exited()

        If imt_thread Is Nothing = False AndAlso killingProcess = False Then
            If synchronizingObject Is Nothing = False Then

                Try

                    imt_thread_exited_on_form_thread_callback = AddressOf imt_thread_exited_on_form_thread
                    synchronizingObject.Invoke(imt_thread_exited_on_form_thread_callback)

                Catch ex As Exception
                    statutIMT_exec = statutIMTType.ERREUR_INCONNUE
                    erreurIMT = imtErreurType.Inconnue
                    texteErreurIMT = "Erreur lors de la synchronisation du thread : " & ex.Message
                End Try
            End If
            imt_thread = Nothing

        End If

    End Sub


    Public Sub imt_thread_exited_on_form_thread()

        ' And evaluates both sides; the callback is suppressed whenever a synchronisation failure
        ' left the status at ERREUR_INCONNUE.
        If methode <> Nothing And statutIMT_exec <> statutIMTType.ERREUR_INCONNUE Then methode()

    End Sub


    ''' <summary>
    ''' Only TELTAREX passes retour_imt as the specific callback, and only FISIWEB asks for a
    ''' synchronous call. On failure, the status becomes NON_DISPONIBLE unless ERREUR_INCONNUE
    ''' is already set.
    ''' </summary>
    Public Function appel_imt(ByRef parentForm As Form, ByRef retour_imt As BasicCallbackMethode, ByVal benec As Integer, dateReference As Date, Optional useVitale As Boolean = True) As Boolean
        Dim parametresIMT As AppelTeleserviceStructure
        Dim msg = "appel_imt0"
        Call Log(msg)
        ' The structure comes from the beneficiary number and the card flag. forcerAppelDuService
        ' is then cleared here, and AppelerIMT may clear it again.
        parametresIMT = InitialiserStructureTeleservice(benec, useVitale)
        parametresIMT.dateReference = dateReference
        parametresIMT.synchronizingObject = parentForm
        If nomApplication = "TELTAREX" Then
            parametresIMT.callbackSpecifique = retour_imt
        Else
            parametresIMT.callbackSpecifique = Nothing
        End If
        If nomApplication = "FISIWEB" Then
            parametresIMT.synchrone = True
        Else
            parametresIMT.synchrone = False
        End If
        parametresIMT.forcerAppelDuService = False
        ' retour_imt is passed twice: as the thread's start argument and, for TELTAREX only, as
        ' the stored callback, so that application can receive it both from the thread and after
        ' completion.
        If AppelerIMT(parametresIMT, retour_imt) = False Then
            If statutIMT_exec <> statutIMTType.ERREUR_INCONNUE Then statutIMT_exec = statutIMTType.EnErreur
            Return False
        End If
        Return True

    End Function

End Module
