' Stands in for the card reader's ApCV read callback and the QR-code form's majIdPrescAPCV
' callback while this form is open, routing both to LireCarteVitaleAPCV. The previous delegates
' are saved on load and put back on any close, whether a token arrives, Command2 is clicked or the
' form is closed otherwise. The form reports the outcome only through succes.
Imports LordeRia
Public Class FrmAuthentificationAppliCarteVitale
    Public succes As Boolean = False
    Dim saveAPCV As NFCReader.CallBack_LireVitaleAPCV
    Dim saveAPCVQrCode As StringCallbackMethode
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        factory.cardReader.lireVitaleAPCV = saveAPCV
        frmLectQrCode.frmQrCode.majIdPrescAPCV = saveAPCVQrCode
        Me.Close()
    End Sub

    Private Sub FrmAuthentificationAppliCarteVitale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        saveAPCV = factory.cardReader.lireVitaleAPCV
        saveAPCVQrCode = frmLectQrCode.frmQrCode.majIdPrescAPCV
        factory.cardReader.lireVitaleAPCV = AddressOf LireCarteVitaleAPCV
        frmLectQrCode.frmQrCode.majIdPrescAPCV = AddressOf LireCarteVitaleAPCV
    End Sub
    Private Sub FrmAuthentificationAppliCarteVitale_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        factory.cardReader.lireVitaleAPCV = saveAPCV
        frmLectQrCode.frmQrCode.majIdPrescAPCV = saveAPCVQrCode
    End Sub
    ''' <summary>
    ''' Called in place of either saved callback; stores the token and sets succes before restoring
    ''' the saved delegates, so the caller sees success once the form closes.
    ''' </summary>
    Public Sub LireCarteVitaleAPCV(tokenVitale As String)
        accesAPCV._tokenVitale = tokenVitale
        succes = True
        factory.cardReader.lireVitaleAPCV = saveAPCV
        frmLectQrCode.frmQrCode.majIdPrescAPCV = saveAPCVQrCode
        Me.Close()
    End Sub
End Class
