' Shows a reply form whose send button turns the rich-text body in RichTextBox2 into HTML and
' sends it by one of two routes chosen from the MAIL section of the ini file. On the MsSante
' route, a successful send is recorded with ajouterDocumentMsSante and the form closes. On the
' SMTP route, the client is set up from the ini values and each address in mailOrigine gets its
' own message. The caller must set the public fields before the form loads.
Imports System.Net
Imports RtfPipe
Public Class FrmMail
    ''' <summary>
    ''' FrmMail_Load reads objetOrigine.Length, so objetOrigine must not be Nothing when the form is
    ''' shown.
    ''' </summary>
    Public objetOrigine As String
    Public messageOrigine As String
    Public mailOrigine As String
    Public messageIdOrigine As String
    Public accuseDeReception As Boolean
    ''' <summary>
    ''' An empty value means the MsSante configuration has not been loaded yet. The first MsSante
    ''' send fills it.
    ''' </summary>
    Public iniConfigMsSante As String = ""
    Public typeDocument As String
    Public numMedecin As Integer


    Private Sub btEnvoyer_Click(sender As Object, e As EventArgs) Handles btEnvoyer.Click
        Dim bodyHTML As String
        ' RtfPipe converts only the RTF content, so the result is wrapped in html tags here.
        bodyHTML = "<html>" + Rtf.ToHtml(RichTextBox2.Rtf) + "</html>"


        ' The default of 1 means that when the MsSante key is absent from the ini file, the
        ' MsSante route is used.
        If GetPrivateProfileInt("MAIL", "MsSante", 1, Filenameini) = 1 Then
            If iniConfigMsSante.Length = 0 Then
                iniConfigMsSante = teleservices_dossier_patient.getConfigIniMsSante()
            End If
            ' The attachment list stays empty, so only the subject and the HTML body are sent.
            Dim listePieceJointe As New List(Of pieceJointe)
            If envoyerPJVersMsSante(numMedecin, typeDocument, mailOrigine, tbObjet.Text, listePieceJointe, accuseDeReception, bodyHTML, messageIdOrigine, cbPrioritaire.Checked) Then
                ' The form closes only after a successful send. On failure it stays open so the
                ' user can retry. The hh pattern is 12-hour: 14:05:09 on 7 March gives
                ' "0307020509".
                teleservices_lib_dmp.ajouterDocumentMsSante(DateTime.Now, 80, DateTime.Now.ToString("MMddhhmmss"), mailOrigine, tbObjet.Text)
                Me.Close()
            Else
                teleservices_librairie.afficherPopUp("Le mail n'a pas pu être envoyé", PopupErreurType.craoix, "")
            End If

        Else

            Cursor.Current = Cursors.WaitCursor
            ' Initialisation des variables 
            Dim port As Integer
            Dim adresseExpediteur As String
            Dim smtpPassword As String
            Dim dataBuffer As String = ""
            ' The API writes at most 250 characters into this buffer, and Left then keeps only the
            ' dataLen characters it returned.
            dataBuffer = Space(255)
            Dim dataLen As Integer
            dataLen = GetPrivateProfileString("MAIL", "SMTP", "", dataBuffer, 250, Filenameini)
            Dim smtp As String
            smtp = Microsoft.VisualBasic.Left(dataBuffer, dataLen)

            dataBuffer = Space(255)
            dataLen = GetPrivateProfileString("MAIL", "Port", "25", dataBuffer, 250, Filenameini)
            port = Microsoft.VisualBasic.Left(dataBuffer, dataLen)

            dataBuffer = Space(255)
            dataLen = GetPrivateProfileString("MAIL", "Adresse", "", dataBuffer, 250, Filenameini)
            adresseExpediteur = Microsoft.VisualBasic.Left(dataBuffer, dataLen)

            dataLen = GetPrivateProfileString("MAIL", "Smtppassword", "", dataBuffer, 250, Filenameini)
            smtpPassword = Microsoft.VisualBasic.Left(dataBuffer, dataLen)

            Dim smtpUtilisateur As Net.NetworkCredential = Nothing
            ' Credentials are built only when a password is configured. Otherwise Nothing is
            ' passed and the client gets no credentials.
            If smtpPassword.Length > 0 Then
                smtpUtilisateur = New NetworkCredential(adresseExpediteur, smtpPassword)
            End If


            Dim enableSSL = IIf(GetPrivateProfileInt("MAIL", "enableSMTPSSL", "0", Filenameini) = "1", True, False)

            SMTPUtil.initialiserClientSMTP(smtp, port, adresseExpediteur, smtpUtilisateur, enableSSL)

            ' verification des adresses
            Dim liste_mail_dest As String()
            ' For an input such as "a@x;;b@y;", the split gives empty entries, which the length
            ' test below skips.
            liste_mail_dest = mailOrigine.Split(";")
            Dim listeEchecs As New List(Of String)
            Dim aleatoire As Random = New Random()
            For i = 0 To liste_mail_dest.Length - 1
                If liste_mail_dest(i).Length <> 0 Then

                    Dim appel As New SMTPUtil.appelSmtpStructure
                    appel.adresseDestinataire = liste_mail_dest(i)
                    appel.sujetMessage = tbObjet.Text
                    appel.bodyMessage = bodyHTML
                    appel.bodyhtml = True

                    ' A failure is recorded and the loop goes on. After each address, the thread
                    ' pauses for Next(1500)+500, which is 500 to 1999 ms.
                    If SMTPUtil.envoyerSMTP(appel, False, False) = False Then
                        listeEchecs.Add(liste_mail_dest(i))
                    End If

                    'on attend un peu pour laisser du temps aux serveurs
                    Threading.Thread.Sleep(aleatoire.Next(1500) + 500)
                End If
            Next i

            ' Failed addresses are listed, separated by spaces, in a single message box.
            If listeEchecs.Count = 0 Then
                MsgBox("Envoi effectué.", vbOKOnly + vbInformation, "IxraNix - Mail")
            Else
                MsgBox("Echec de l'envoi !" & vbCrLf & Join(listeEchecs.ToArray, " "), vbOKOnly + vbCritical, "IxraNix - Mail")
            End If

            ' The wait cursor is set and restored only on the SMTP route.
            Cursor.Current = Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' When objetOrigine is non-empty the subject is locked. When it is empty the user must type a
    ''' subject.
    ''' </summary>
    Private Sub FrmMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RichTextBox1.Text = messageOrigine
        If objetOrigine.Length > 0 Then
            tbObjet.Text = objetOrigine
            tbObjet.Enabled = False
        Else
            tbObjet.Enabled = True
        End If
    End Sub
End Class
