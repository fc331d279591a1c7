''' <summary>
''' Clicking the btAnnuler button closes this window without doing anything else.
''' </summary>
Public Class progressionReception
    Private Sub btAnnuler_Click(sender As Object, e As EventArgs) Handles btAnnuler.Click
        Me.Close()
    End Sub
End Class
