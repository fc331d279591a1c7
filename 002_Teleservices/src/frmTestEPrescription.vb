' Test form for finding and opening electronic prescriptions through the ePrescription module. On
' load, and when Button1 is clicked, it searches for prescriptions created within a date window
' and lists their numbers. Selecting a number copies it into tbEpresc and shows the date that
' getDateDeIdentifiantEPrescription returns for it, and a double-click shows the prescription's
' date and medication lines. Button2 consults the number in tbEpresc and hands the result to the
' shared chargerEPrescriptionFrmMethode delegate before closing, and the QR code button opens a
' reader whose callback fills tbEpresc in the same way. Errors are logged, and shown in popups
' except during load.
Option Compare Text
Imports System.Security.Cryptography.X509Certificates
Imports TLSi_AssertionLibrary
Imports LordeRia
Imports structures_publiques_generalesVB.teleservices_librairie
Imports Structures_publiques_services
Imports System.ServiceModel

Partial Public Class frmTestEPrescription

    ''' <summary>
    ''' Prescription type used by the load-time search and in its log entries; it must be set before
    ''' the form loads, because Load reads it.
    ''' </summary>
    Public typePrescription As String

    ''' <summary>
    ''' Shared receiver for a consulted prescription, so one handler serves every instance of this
    ''' form; Button2 invokes it, so it must be assigned beforehand or the Invoke call throws and
    ''' ends up in the generic handler.
    ''' </summary>
    Public Shared chargerEPrescriptionFrmMethode As chargerEPrescriptionFrmMethodeType = Nothing

    Public Delegate Sub chargerEPrescriptionFrmMethodeType(ByRef infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR,
                                                           ByRef INFOMODIFICATION As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF(),
                                                           ByRef INFOEXECUTION As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC())

    ''' <summary>
    ''' QR reader form, created on the first click of btQrCode and reused after that.
    ''' </summary>
    Public frmQrCode As frmLectQrCode = Nothing
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' Unlike Load, this search always uses the "PRODUITS_SANTE" type and passes the picker
            ' Date values rather than formatted text, with one day added to the upper bound.
            Dim tabPrescriptions = ePrescription.rechercherEprescription("PRODUITS_SANTE", "CREATION",
                                                                       DateDebut.Value, DateFin.Value.AddDays(1),
                                                                       True, False, "")
            Dim result As String = ""
            ' Clearing happens after the search returns, so a search that throws leaves the
            ' previous results in the list.
            ListePrescriptions.Clear()


            ' A Nothing result leaves the list empty.
            If tabPrescriptions IsNot Nothing Then
                For i As Integer = 0 To tabPrescriptions.Length - 1
                    ePrescription.getDateDeIdentifiantEPrescription(tabPrescriptions(i).PRESCRIPTION.Numero)
                    result += tabPrescriptions(i).PRESCRIPTION.Numero + vbCrLf

                    ListePrescriptions.Items.Add(tabPrescriptions(i).PRESCRIPTION.Numero)
                Next
            End If
        Catch Aex As AssertionException
            ' Log line fields are the timestamp (day/month/year, then
            ' hours:minutes:seconds:hundredths), REQUETE, ERR, then the message and full exception
            ' text; WriteAllText is called with append set to True.
            Dim message As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & Aex.Message & " details : " & Aex.ToString & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiADR.log", message, True)
            ' Option Compare Text makes this comparison case-insensitive, so any casing of the
            ' message triggers the card-reinsertion popup.
            If Aex.Message = "Slot CPS invalide" Then
                afficherPopUp("Erreur de lecture de la carte CPS" & vbCrLf _
                            & vbCrLf _
                            & "Veuillez enlevez et remettre la carte CPS du lecteur" & vbCrLf _
                            & vbCrLf _
                            & "Puis appuyez sur ""OK""", PopupErreurType.Err, "")
            End If
            ePrescription.logEPrescription(message, "PRODUITS_SANTE", "lire", "PR_AUT")

        Catch ex As ServiceModel.FaultException
            ' The FaultException clause must stay before the generic Exception clause, otherwise
            ' SOAP faults would never reach it.
            ServiceCommon.release_tlsi_mutex()
            Dim soapFatemp As String = ""
            ' The text filled into soapFatemp is what gets logged as the SOAP fault, while the
            ' returned text goes to the general log and the popup.
            Dim erreur As String = ServiceCommon.GetMessageFault(ex, soapFatemp)
            ePrescription.logEPrescription(soapFatemp, "PRODUITS_SANTE", "lire", "PR_WS_R_SOAP")
            erreur = "exception dans appeler ePrescription : " + erreur
            OutilsCommunication.Log(erreur)
            afficherPopUp(erreur, PopupErreurType.Err, "")
        Catch ex As Exception
            ServiceCommon.release_tlsi_mutex()
            Dim erreur As String
            If ex.InnerException Is Nothing Then
                erreur = "exception dans appeler ePrescription : " + ex.Message + " " + ex.StackTrace
            Else
                erreur = "exception dans appeler ePrescription  : " + ex.Message + " " + ex.InnerException.Message + " " + ex.StackTrace
            End If
            ePrescription.logEPrescription(erreur, "PRODUITS_SANTE", "lire", "PR_AUT")
            OutilsCommunication.Log(erreur)
            afficherPopUp(erreur, PopupErreurType.Err, "")
        End Try

    End Sub

    ''' <summary>
    ''' Consults the prescription typed in tbEpresc and passes it to the registered loader.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            Dim infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR
            Dim INFOMODIFICATION() As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF
            Dim INFOEXECUTION() As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC
            ' Only a return value of 0 is treated as success; any other value leaves the form open
            ' with no message from this method.
            Dim erreur1 As Integer = ePrescription.consulterEprescription(tbEpresc.Text, infoPrescription, INFOMODIFICATION, INFOEXECUTION)
            If erreur1 = 0 Then
                ' The three results go through the delegate by reference before the form closes.
                chargerEPrescriptionFrmMethode.Invoke(infoPrescription, INFOMODIFICATION, INFOEXECUTION)
                Me.Close()
            End If
        Catch Aex As AssertionException
            Dim message As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & Aex.Message & " details : " & Aex.ToString & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiADR.log", message, True)
            If Aex.Message = "Slot CPS invalide" Then
                afficherPopUp("Erreur de lecture de la carte CPS" & vbCrLf _
                            & vbCrLf _
                            & "Veuillez enlevez et remettre la carte CPS du lecteur" & vbCrLf _
                            & vbCrLf _
                            & "Puis appuyez sur ""OK""", PopupErreurType.Err, "")
            End If
            ePrescription.logEPrescription(message, "", "lire", "PR_AUT")
        Catch ex As ServiceModel.FaultException
            ServiceCommon.release_tlsi_mutex()
            Dim soapFatemp As String = ""
            Dim erreur As String = ServiceCommon.GetMessageFault(ex, soapFatemp)
            ePrescription.logEPrescription(soapFatemp, "", "lire", "PR_WS_C_SOAP")
            erreur = "exception dans appeler ePrescription : " + erreur
            OutilsCommunication.Log(erreur)
            afficherPopUp(erreur, PopupErreurType.Err, "")
        Catch ex As Exception
            ServiceCommon.release_tlsi_mutex()
            Dim erreur As String
            If ex.InnerException Is Nothing Then
                erreur = "exception dans appeler ePrescription : " + ex.Message + " " + ex.StackTrace
            Else
                erreur = "exception dans appeler ePrescription  : " + ex.Message + " " + ex.InnerException.Message + " " + ex.StackTrace
            End If
            ePrescription.logEPrescription(erreur, "", "lire", "PR_AUT")
            OutilsCommunication.Log(erreur)
            afficherPopUp(erreur, PopupErreurType.Err, "")
        End Try


    End Sub

    Private Sub frmTestEPrescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The window runs from 58 days before now up to now; with the one-day shift below, the
            ' end string names tomorrow, so prescriptions created today fall inside the range.
            DateDebut.Value = Date.Now.AddDays(-58)
            DateFin.Value = Date.Now

            ' Dates are sent as dd/MM/yyyy strings, so the time of day is dropped from both
            ' bounds.
            Dim tabPrescriptions = ePrescription.rechercherEprescription(typePrescription, "CREATION",
                                                                           DateDebut.Value.ToString("dd/MM/yyyy"), DateFin.Value.AddDays(1).ToString("dd/MM/yyyy"),
                                                                           True, False, "")
            Dim result As String = ""
            ListePrescriptions.Clear()

            If tabPrescriptions IsNot Nothing Then
                For i As Integer = 0 To tabPrescriptions.Length - 1
                    ePrescription.getDateDeIdentifiantEPrescription(tabPrescriptions(i).PRESCRIPTION.Numero)
                    result += tabPrescriptions(i).PRESCRIPTION.Numero + vbCrLf

                    ListePrescriptions.Items.Add(tabPrescriptions(i).PRESCRIPTION.Numero)
                Next
            End If

        Catch ex As ServiceModel.FaultException
            ServiceCommon.release_tlsi_mutex()
            Dim soapFatemp As String = ""
            Dim erreur As String = ServiceCommon.GetMessageFault(ex, soapFatemp)
            ePrescription.logEPrescription(soapFatemp, typePrescription, "lire", "PR_WS_R_SOAP")
            erreur = "exception dans appeler ePrescription : " + erreur
            OutilsCommunication.Log(erreur)

        Catch ex As Exception
            ServiceCommon.release_tlsi_mutex()
            Dim erreur As String
            If ex.InnerException Is Nothing Then
                erreur = "exception dans appeler ePrescription : " + ex.Message + " " + ex.StackTrace
            Else
                erreur = "exception dans appeler ePrescription  : " + ex.Message + " " + ex.InnerException.Message + " " + ex.StackTrace
            End If
            ePrescription.logEPrescription(erreur, typePrescription, "lire", "PR_AUT")
            OutilsCommunication.Log(erreur)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected prescription's content; only the first selected item is used.
    ''' </summary>
    Private Sub ListePrescriptions_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListePrescriptions.MouseDoubleClick
        If ListePrescriptions.SelectedItems.Count > 0 Then
            Dim infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR
            Dim INFOMODIFICATION() As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF
            Dim INFOEXECUTION() As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC
            Dim erreur As Integer = ePrescription.consulterEprescription(ListePrescriptions.SelectedItems(0).Text, infoPrescription, INFOMODIFICATION, INFOEXECUTION)
            If erreur = 0 Then
                Dim libMolecule As String
                ' CStr formats the date according to the current culture.
                libMolecule = "PRESCRIPTION.Date = " + CStr(infoPrescription.PRESCRIPTION.Date) + vbCrLf
                ' An empty medication list skips the loop, so only the date line is shown.
                For j As Integer = 0 To infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX.Count - 1
                    libMolecule = libMolecule + infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX(j).Molecules + vbCrLf
                    libMolecule = libMolecule + infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX(j).Posologie + vbCrLf

                Next

                ' The Err popup type is used to display the content.
                afficherPopUp(libMolecule, teleservices_librairie.PopupErreurType.Err, "")
            End If
        End If
    End Sub

    Private Sub ListePrescriptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListePrescriptions.SelectedIndexChanged
        If ListePrescriptions.SelectedItems.Count > 0 Then
            tbEpresc.Text = ListePrescriptions.SelectedItems(0).Text
            ' ToShortDateString follows the current culture.
            lblDate.Text = ePrescription.getDateDeIdentifiantEPrescription(tbEpresc.Text).ToShortDateString
        End If
    End Sub

    ''' <summary>
    ''' Callback run by the QR reader once it finishes; it hides the reader and then reads the
    ''' shared result of LectQrCode.lectQrCode_Instance.
    ''' </summary>
    Sub retour_IdPresc()
        frmQrCode.Visible = False
        ' A non-empty error message takes priority, and the identifier box is left unchanged.
        If LectQrCode.lectQrCode_Instance.messageErreur.Length > 0 Then
            teleservices_librairie.afficherPopUp(LectQrCode.lectQrCode_Instance.messageErreur, teleservices_librairie.PopupErreurType.Err, "")
            Exit Sub
        End If
        ' An empty identifier still clears the text box, but the date lookup is skipped so it
        ' never runs on empty text.
        tbEpresc.Text = LectQrCode.lectQrCode_Instance.idPresc
        If LectQrCode.lectQrCode_Instance.idPresc.Length > 0 Then
            lblDate.Text = ePrescription.getDateDeIdentifiantEPrescription(tbEpresc.Text).ToShortDateString
        End If

    End Sub

    Private Sub btQrCode_Click(sender As Object, e As EventArgs) Handles btQrCode.Click
        ' The callback and locSync are registered only when the reader is first created, so later
        ' clicks just show the same reader again.
        If frmQrCode Is Nothing Then
            frmQrCode = New frmLectQrCode

            frmLectQrCode.frmQrCode.majIdPresc = New BasicCallbackMethode(AddressOf retour_IdPresc)
            frmLectQrCode.frmQrCode.locSync = Me
        End If
        frmQrCode.Show()
    End Sub

End Class
