''' <summary>
''' Form that shows the patient's birth date and sex, which are set before loading.
''' </summary>
Public Class AlerteInfosPatient
    Public sexe As String = ""
    Public dateNaiss As String = ""

    Private Sub AlerteInfosPatient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblDateNaiss.Text = dateNaiss
        lblSexe.Text = sexe
    End Sub
End Class
