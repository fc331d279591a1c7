' Implements a search window for electronic prescriptions. The user's patient identifiers, birth
' date, rank and date range are copied into shared ServiceCommon fields and passed to
' ePrescription.rechercherEprescription. Each result is shown in ListePrescriptions, and its
' identifier is kept at the same index in listeEPrescriptionId. Selecting a row, or reading a QR
' code through frmLectQrCode, fills tbEpresc. Consulting that identifier hands the details to the
' shared chargerEPrescriptionFrmMethode delegate, and double-clicking a row shows a summary
' instead. Option Compare Text makes the string tests in this class, such as the "TOUTES
' PRESCRIPTIONS" and "Slot CPS invalide" checks, ignore case.
Option Compare Text
Imports System.ServiceModel
Imports TLSi_AssertionLibrary

Public Class frmRechercheEPrescription
    Public typePrescription As String
    ''' <summary>
    ''' Created on the first QR button click and reused after that, so the retour_IdPresc callback
    ''' is registered only once.
    ''' </summary>
    Public frmQrCode As frmLectQrCode = Nothing
    ''' <summary>
    ''' Parallel to ListePrescriptions.Items: index i in this list holds the identifier of row i,
    ''' which the selection and double-click handlers rely on. Both lists must be filled and cleared
    ''' together.
    ''' </summary>
    Public listeEPrescriptionId As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Shared callback that receives a consulted prescription. It must be assigned before
    ''' btConsulterPrescription is used, because the click handler invokes it directly on success.
    ''' </summary>
    Public Shared chargerEPrescriptionFrmMethode As chargerEPrescriptionFrmMethodeType = Nothing
    ''' <summary>
    ''' The three parameters match the outputs of ePrescription.consulterEprescription: the
    ''' prescription, its modification records and its execution records.
    ''' </summary>
    Public Delegate Sub chargerEPrescriptionFrmMethodeType(ByRef infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR, ByRef INFOMODIFICATION() As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF, ByRef INFOEXECUTION() As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC)

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel InitializeComponent().

    End Sub
    ''' <summary>
    ''' Appends one list row per search result and records its identifier at the matching index of
    ''' listeEPrescriptionId. When res is Nothing, nothing is added.
    ''' </summary>
    Public Sub ajouterEPrescriptionList(ByRef res() As ePrescriptionService.ARRECHEPRESCR)
        Dim newItem As String = ""
        If Not (res Is Nothing) Then
            For i As Integer = 0 To res.Length - 1
                ' The prescription date is decoded from the prescription number itself, not read
                ' from a separate field.
                Dim dateEPresc As Date = Teleservices.ePrescription.getDateDeIdentifiantEPrescription(res(i).PRESCRIPTION.Numero)
                newItem = newItem & res(i).PRESCRIPTION.Numero & vbCrLf

                Dim nirOuvrantDroit As String
                ' Uses the patient's own NIR when present, otherwise the NIROD value; the
                ' two-character key from getCleNir is then appended.
                If res(i).PATIENT.NumNIR IsNot Nothing Then
                    nirOuvrantDroit = res(i).PATIENT.NumNIR
                Else
                    nirOuvrantDroit = res(i).PATIENT.NumNIROD
                End If
                nirOuvrantDroit = nirOuvrantDroit & Teleservices.fonctionsCommunes.getCleNir(nirOuvrantDroit)
                ' Hyphens are stripped from the birth date, e.g. "1990-12-31" becomes "19901231",
                ' before the local patient lookup.
                Dim dateNaissance As String = res(i).PATIENT.DateNai.Replace("-", "")
                Dim infoPatient As structures_publiques_cartevitale.donnpatass = structures_publiques_generalesVB.teleservices_librairie.getInfosPatientBaseSelection(nirOuvrantDroit, dateNaissance, res(i).PATIENT.Rang)
                ' Added before the display row in both branches, so the two lists stay
                ' index-aligned.
                listeEPrescriptionId.Add(res(i).PRESCRIPTION.Numero)
                ' With no local patient match, the row shows the NIR with key and the raw birth
                ' date; otherwise it shows the upper-cased surname and the first name. Both forms
                ' end with the prescription date.
                If infoPatient Is Nothing Then
                    ListePrescriptions.Items.Add(nirOuvrantDroit & " né le " & res(i).PATIENT.DateNai & vbCrLf & dateEPresc.ToString("dd/MM/yyyy"))
                Else
                    ListePrescriptions.Items.Add(infoPatient.nom.ToUpper & " " & infoPatient.prenom & vbCrLf & dateEPresc.ToString("dd/MM/yyyy"))
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Runs the search. It first resets and refills the shared ServiceCommon criteria, then clears
    ''' both lists and queries one prescription type or all seven.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btRechercherPrescription.Click
        Try
            ' paraOK stays True only when both NIR boxes are empty, and it is passed to every
            ' search call.
            Dim paraOK As Boolean = True
            ServiceCommon.NIR_Assure = ""
            ServiceCommon.NIR_Beneficiaire = ""
            If tbOuvrantDroit.Text.Length > 0 Then
                paraOK = False
                ServiceCommon.NIR_Assure = tbOuvrantDroit.Text.Replace(" ", "")
            End If
            If tbBeneficiaire.Text.Length > 0 Then
                paraOK = False
                ServiceCommon.NIR_Beneficiaire = tbBeneficiaire.Text.Replace(" ", "")
            End If
            ' A parseable date is formatted as yyyyMMdd plus six zeros. Otherwise a 10-character
            ' text is read positionally as dd/MM/yyyy, so "31/12/1990" gives "19901231000000".
            ' Anything else clears the date.
            If IsDate(tbDateNaissance.Text) Then
                Dim dateN As Date = CDate(tbDateNaissance.Text)
                ServiceCommon.Date_Naissance = dateN.ToString("yyyyMMdd000000")
            ElseIf tbDateNaissance.Text.Length = 10 Then
                ServiceCommon.Date_Naissance = tbDateNaissance.Text.Substring(6, 4) & tbDateNaissance.Text.Substring(3, 2) & tbDateNaissance.Text.Substring(0, 2) & "000000"
            Else
                ServiceCommon.Date_Naissance = ""
            End If
            ' A non-numeric rank, including an empty box, defaults to 1.
            If IsNumeric(tbRang.Text) Then
                ServiceCommon.rang = tbRang.Text
            Else
                ServiceCommon.rang = 1
            End If
            ' The type check comes after the shared criteria are set but before the lists are
            ' cleared, so a missing type leaves earlier results on screen.
            If cbTypePresc.Text.Length = 0 Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Veuillez Rentrer un Type de Prescription", PopupErreurType.TypeOk, "")
                Exit Sub
            End If
            ListePrescriptions.Clear()
            listeEPrescriptionId.Clear()
            ' "TOUTES PRESCRIPTIONS" runs seven separate searches, one per fixed type, and appends
            ' each result set in turn. An exception in one search stops the remaining ones and
            ' keeps the rows already added.
            If cbTypePresc.Text = "TOUTES PRESCRIPTIONS" Then
                Dim res As ePrescriptionService.ARRECHEPRESCR()
                ' Every call passes the day after DateFin as its upper bound, e.g. an end date of
                ' 15/03 is sent as 16/03.
                res = ePrescription.rechercherEprescription("PRODUITS_SANTE", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("BIO", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("KINE", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("INFIRMIER", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("PEDICURE", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("ORTHOPHONISTE", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
                res = ePrescription.rechercherEprescription("ORTHOPTISTE", cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
            Else
                Dim res As ePrescriptionService.ARRECHEPRESCR()
                res = ePrescription.rechercherEprescription(cbTypePresc.Text, cbTypeDate.Text, DateDebut.Value, DateFin.Value.AddDays(1), False, paraOK, cbSousTypePrescription.Text)
                ajouterEPrescriptionList(res)
            End If
        Catch ex As AssertionException
            Dim message As String = Format(Now(), "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & " details : " & ex.ToString & vbCrLf
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", message, True)
            If ex.Message = "Slot CPS invalide" Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Erreur de lecture de la carte CPS" & vbCrLf & vbCrLf & "Veuillez enlevez et remettre la carte CPS du lecteur" & vbCrLf & vbCrLf & "Puis appuyez sur ""OK""", PopupErreurType.TypeOk, "")
            End If
            ePrescription.logEPrescription(message, "PRODUITS_SANTE", "lire", "PR_AUT")
        Catch ex As FaultException
            ServiceCommon.release_tlsi_mutex()
            Dim ModeDegradeLog As String = ""
            ' ModeDegradeLog is passed by reference to GetMessageFault and then given to
            ' logEPrescription.
            Dim util1 As String = ServiceCommon.GetMessageFault(ex, ModeDegradeLog)
            ePrescription.logEPrescription(ModeDegradeLog, "PRODUITS_SANTE", "lire", "PR_WS_R_SOAP")
            util1 = "exception dans appeler ePrescription : " & util1
            OutilsCommunication.Log(util1)
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(util1, PopupErreurType.TypeOk, "")
        Catch ex As Exception
            ServiceCommon.release_tlsi_mutex()
            Dim util1 As String
            If ex.InnerException Is Nothing Then
                util1 = "exception dans appeler ePrescription : " & ex.Message & " " & ex.StackTrace
            Else
                util1 = "exception dans appeler ePrescription  : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
            End If
            ePrescription.logEPrescription(util1, "PRODUITS_SANTE", "lire", "PR_AUT")
            OutilsCommunication.Log(util1)
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(util1, PopupErreurType.TypeOk, "")

        End Try
    End Sub

    ''' <summary>
    ''' Consults the identifier typed in tbEpresc. On success it forwards the three ByRef outputs to
    ''' the shared delegate and closes this window. Not found and assertion statuses show a popup;
    ''' any other status does nothing.
    ''' </summary>
    Private Sub btConsulterPrescription_Click(sender As Object, e As EventArgs) Handles btConsulterPrescription.Click
        Dim infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR = Nothing
        Dim INFOMODIFICATION() As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF = Nothing
        Dim INFOEXECUTION() As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC = Nothing
        Try
            Dim resConsulter As ePrescription.statutConsulterEPrescType = ePrescription.consulterEprescription(tbEpresc.Text, infoPrescription, INFOMODIFICATION, INFOEXECUTION)
            If resConsulter = ePrescription.statutConsulterEPrescType.actionOk Then
                chargerEPrescriptionFrmMethode.Invoke(infoPrescription, INFOMODIFICATION, INFOEXECUTION)
                Me.Close()
            ElseIf resConsulter = ePrescription.statutConsulterEPrescType.PasDeEPrescription Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Cette ePrescription n'existe pas", PopupErreurType.TypeOk, "")
            ElseIf resConsulter = ePrescription.statutConsulterEPrescType.EnErreurAssertion Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Erreur dans la génération de la requète", PopupErreurType.TypeOk, "")
            End If
        Catch ex As FaultException
            ServiceCommon.release_tlsi_mutex()
            Dim ModeDegradeLog As String = ""
            Dim util1 As String = ServiceCommon.GetMessageFault(ex, ModeDegradeLog)
            ePrescription.logEPrescription(ModeDegradeLog, "", "lire", "PR_WS_C_SOAP")
            util1 = "exception dans appeler ePrescription : " & util1
            OutilsCommunication.Log(util1)
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(util1, PopupErreurType.TypeOk, "")
        Catch ex As Exception
            ServiceCommon.release_tlsi_mutex()
            Dim util1 As String
            If ex.InnerException Is Nothing Then
                util1 = "exception dans appeler ePrescription : " & ex.Message & " " & ex.StackTrace
            Else
                util1 = "exception dans appeler ePrescription  : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
            End If
            ePrescription.logEPrescription(util1, "", "lire", "PR_AUT")
            OutilsCommunication.Log(util1)
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(util1, PopupErreurType.TypeOk, "")

        End Try

    End Sub
    ''' <summary>
    ''' Defaults the search range to the last 58 days, ending today.
    ''' </summary>
    Private Sub frmTestEPrescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DateDebut.Value = Date.Now.AddDays(-58)
        DateFin.Value = Date.Now
    End Sub

    ''' <summary>
    ''' Double-click gives a quick preview rather than loading the prescription. The selected row
    ''' index is mapped through listeEPrescriptionId to its identifier. The popup lists the
    ''' prescription date, then the molecules and posology of each medication line, when such lines
    ''' exist.
    ''' </summary>
    Private Sub ListePrescriptions_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListePrescriptions.MouseDoubleClick
        Dim infoPrescription As ePrescriptionService.INFOPRESCRIPTION_SE_ARCONSEPRESCR = Nothing
        Dim INFOMODIFICATION() As ePrescriptionService.INFOMODIFICATION_SE_ARCONSEPRESCR_INF_MODIF = Nothing
        Dim INFOEXECUTION() As ePrescriptionService.INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC = Nothing
        If (ListePrescriptions.SelectedItems.Count > 0) Then
            Try

            Dim resConsulter As ePrescription.statutConsulterEPrescType = ePrescription.consulterEprescription(listeEPrescriptionId(ListePrescriptions.SelectedIndices(0)), infoPrescription, INFOMODIFICATION, INFOEXECUTION)
            If resConsulter = ePrescription.statutConsulterEPrescType.actionOk Then
                Dim str As String = "PRESCRIPTION.Date = " & infoPrescription.PRESCRIPTION.Date & vbCrLf
                If infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX IsNot Nothing Then
                For i As Integer = 0 To infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX.Count - 1
                    str = str & infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX(i).Molecules & vbCrLf
                    str = str & infoPrescription.PRESCRIPTION.CONTENUPRESCRIPTION.LIGMEDICAMENTEUX(i).Posologie & vbCrLf
                Next
                End If
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(str, PopupErreurType.TypeOk, "")

            ElseIf resConsulter = ePrescription.statutConsulterEPrescType.PasDeEPrescription Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Cette ePrescription n'existe pas", PopupErreurType.TypeOk, "")
            ElseIf resConsulter = ePrescription.statutConsulterEPrescType.EnErreurAssertion Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Erreur dans la génération de la requète", PopupErreurType.TypeOk, "")
            End If
            Catch ex As Exception
                ServiceCommon.release_tlsi_mutex()
                Dim util1 As String = "exception dans appeler ePrescription : " & ex.Message
                OutilsCommunication.Log(util1)
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(util1, PopupErreurType.TypeOk, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected row's identifier into tbEpresc and shows the date decoded from it, ready
    ''' for btConsulterPrescription.
    ''' </summary>
    Private Sub ListePrescriptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListePrescriptions.SelectedIndexChanged
        If (ListePrescriptions.SelectedItems.Count > 0) Then
            tbEpresc.Text = listeEPrescriptionId(ListePrescriptions.SelectedIndices(0))
            lblDate.Text = ePrescription.getDateDeIdentifiantEPrescription(tbEpresc.Text).ToShortDateString
        End If
    End Sub
    ''' <summary>
    ''' Callback run by the QR reader form. It hides that form, then shows its error message if one
    ''' is set, or else copies the read identifier. The date label is updated only when the
    ''' identifier is non-empty.
    ''' </summary>
    Public Sub retour_IdPresc()
        frmQrCode.Visible = False
        If (LordeRia.LectQrCode.lectQrCode_Instance.messageErreur.Length > 0) Then
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(LordeRia.LectQrCode.lectQrCode_Instance.messageErreur, PopupErreurType.TypeOk, "")
        Else
            tbEpresc.Text = LordeRia.LectQrCode.lectQrCode_Instance.idPresc
            If (LordeRia.LectQrCode.lectQrCode_Instance.idPresc.Length > 0) Then
                lblDate.Text = ePrescription.getDateDeIdentifiantEPrescription(tbEpresc.Text).ToShortDateString
            End If
        End If
    End Sub
    ''' <summary>
    ''' The reader form is created once and reused by later clicks. retour_IdPresc is hooked as its
    ''' majIdPresc callback at creation.
    ''' </summary>
    Private Sub btQrCode_Click(sender As Object, e As EventArgs) Handles btQrCode.Click
        If frmQrCode Is Nothing Then
            frmQrCode = New frmLectQrCode
            frmLectQrCode.frmQrCode.majIdPresc = AddressOf retour_IdPresc
        End If
        frmQrCode.Show()
    End Sub

    ''' <summary>
    ''' Each change is reformatted by trtNIRChange, and the caret is moved back to the end so typing
    ''' continues naturally. At exactly 15 characters, the first 13 are checked against the last 2
    ''' as NIR and key. The text is shown in the system window-text colour when valid and in red
    ''' otherwise; other lengths keep the current colour.
    ''' </summary>
    Private Sub tbOuvrantDroit_TextChanged(sender As Object, e As EventArgs) Handles tbOuvrantDroit.TextChanged
        tbOuvrantDroit.Text = interface_generale.trtNIRChange(tbOuvrantDroit.Text)
        tbOuvrantDroit.SelectionStart = tbOuvrantDroit.Text.Length
        If (Me.tbOuvrantDroit.Text.Length = 15) Then
            If (Teleservices.fonctionsCommunes.isNirEtCleValide(Strings.Left(tbOuvrantDroit.Text, 13), Strings.Right(tbOuvrantDroit.Text, 2))) Then
                tbOuvrantDroit.ForeColor = ColorTranslator.FromOle(&H80000008)
            Else
                tbOuvrantDroit.ForeColor = ColorTranslator.FromOle(&HFF)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same reformatting and key check as tbOuvrantDroit, applied to the beneficiary NIR.
    ''' </summary>
    Private Sub tbBeneficiaire_TextChanged(sender As Object, e As EventArgs) Handles tbBeneficiaire.TextChanged

        tbBeneficiaire.Text = interface_generale.trtNIRChange(tbBeneficiaire.Text)
        tbBeneficiaire.SelectionStart = tbBeneficiaire.Text.Length
        If (Me.tbBeneficiaire.Text.Length = 15) Then
            If (Teleservices.fonctionsCommunes.isNirEtCleValide(Strings.Left(tbBeneficiaire.Text, 13), Strings.Right(tbBeneficiaire.Text, 2))) Then
                tbBeneficiaire.ForeColor = ColorTranslator.FromOle(&H80000008)
            Else
                tbBeneficiaire.ForeColor = ColorTranslator.FromOle(&HFF)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates an M-level QR code image for "Bonjour" as an RTF fragment. It wraps the fragment
    ''' in a minimal RTF document and writes it as ASCII bytes to a fixed file, replacing any
    ''' existing file.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim res As String = ePrescription.getRTFImageQrCode(QRCoder.QRCodeGenerator.ECCLevel.M, "Bonjour")
        res = "{\rtf1{\fonttbl}{\colortbl;}{\stylesheet}{\info}" & res & "}"

        Dim fs As IO.FileStream = IO.File.Open("c:\teltarex\imageRTF.rtf", IO.FileMode.Create)
        Dim info As Byte() = System.Text.Encoding.ASCII.GetBytes(res)
        fs.Write(info, 0, info.Length)
        fs.Close()

    End Sub
End Class
