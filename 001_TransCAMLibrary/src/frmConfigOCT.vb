' Fills a combo with the names of certificates from the current user's store that are currently
' within their validity period, and lets the user load another one from a file instead.
' Certificates are reduced to their CN text; only that name reaches the combo. The OK button
' checks the recipient fields in order and closes the form only when all of them pass.
Imports System.Security.Cryptography.X509Certificates

Public Class frmConfigOCT
    Private Sub OpenCertificat_Click(sender As Object, e As EventArgs) Handles OpenCertificat.Click
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Try
            Dim cert As X509Certificate2
            cert = interface_entree_Transmission.chargerCertificat(OpenFileDialog1.FileName)
            ' The loaded certificate's name is written into the combo text, not added to the list;
            ' any load error falls to the message below.
            CertificatCombo.Text = getCertificateName(cert)

        Catch ex As Exception
            MsgBox("Impossible de charger le certificat : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For a subject "CN=Test, O=Org", CN= is found at 0, so the start is 3 and the comma at 7,
    ''' which gives Substring(3, 4) = "Test".
    ''' </summary>
    Private Function getCertificateName(ByVal certificate As X509Certificate2) As String

        Dim posBegin As Integer = certificate.SubjectName.Name.IndexOf("CN=")
        Dim posEnd As Integer = -1
        If posBegin >= 0 Then
            posBegin += 3
            posEnd = certificate.SubjectName.Name.IndexOf(",", posBegin)
        Else
            posBegin = 0
        End If

        ' Handles a CN that is the last attribute, and a subject with no CN, where the whole
        ' subject name is returned.
        If posEnd < 0 Then
            posEnd = certificate.SubjectName.Name.Length
        End If
        Return certificate.SubjectName.Name.Substring(posBegin, posEnd - posBegin)
    End Function

    Private Sub frmConfigOCT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'charger la liste des certificats valides pour la signature
        CertificatCombo.Items.Clear()
        Dim store As New X509Store(StoreLocation.CurrentUser)
        Try
            store.Open(OpenFlags.ReadOnly)
            ' The false argument skips chain validation, so only certificates outside their
            ' validity dates are dropped.
            Dim certificats As X509Certificate2Enumerator = store.Certificates.Find(X509FindType.FindByTimeValid, Date.Now, False).GetEnumerator()
            While certificats.MoveNext
                Dim certificat As X509Certificate2 = certificats.Current
                Dim name As String = getCertificateName(certificat)
                CertificatCombo.Items.Add(name)
            End While
        Finally
            ' The store is closed even when opening or searching throws.
            store.Close()
        End Try

    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        If octNumeroDuDestinataire.Text.Length = 0 Then
            MsgBox("Le numéro de destinataire est obligatoire")
            Exit Sub
        End If
        ' Needs exactly 14 characters that also pass IsNumeric.
        If Not IsNumeric(octNumeroDuDestinataire.Text) Or Not octNumeroDuDestinataire.Text.Length = 14 Then
            MsgBox("Le numéro de destinataire doit être un numéro sur 14 caractères")
            Exit Sub
        End If
        ' The first failing check shows its message and keeps the form open.
        If octApplication.Text.Length < 2 Then
            MsgBox("L''application doit être sur 2 caractères")
            Exit Sub
        End If
        If octTypeDestinataire.Text.Length < 2 Then
            MsgBox("Le type de destinataire doit être sur 2 caractères")
            Exit Sub
        End If

        Me.Close()
    End Sub

    Private Sub Button_Annuler_Click(sender As Object, e As EventArgs) Handles Button_Annuler.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The application and type fields are disabled for the first type and enabled for the second.
    ''' </summary>
    Private Sub octType1_CheckedChanged(sender As Object, e As EventArgs) Handles octType1.CheckedChanged
        octApplication.Enabled = False
        octTypeDestinataire.Enabled = False
    End Sub

    Private Sub octType2_CheckedChanged(sender As Object, e As EventArgs) Handles octType2.CheckedChanged
        octApplication.Enabled = True
        octTypeDestinataire.Enabled = True
    End Sub


End Class
