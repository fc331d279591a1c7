''' <summary>
''' Holds two special-case settings from its form, whether the patient is an attack victim and the
''' prescription origin, copied into public fields whenever the checkbox or combo changes.
''' </summary>
Public Class CasParticuliers
    Public victimeAttentat As Boolean = False
    Public OriginePrescription As String = ""

    Private Sub victimeAttentatCb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles victimeAttentatCb.CheckedChanged
        victimeAttentat = victimeAttentatCb.Checked
    End Sub

    Private Sub OriginePrescriptionCb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OriginePrescriptionCb.SelectedIndexChanged
        OriginePrescription = OriginePrescriptionCb.Text
    End Sub
End Class
