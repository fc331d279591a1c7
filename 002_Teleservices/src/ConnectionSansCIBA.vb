''' <summary>
''' Form offering two sign-in routes. The Pro Santé Connect button passes "1" or "0" depending on
''' the test-card flag and closes the form only once a main token exists. The other button closes
''' the form and opens fcodepin2 modally with autoriseMdp set, shutting the application down if that
''' dialog is cancelled.
''' </summary>
Public Class ConnectionSansCIBA

    Private Sub btPSC_Click(sender As Object, e As EventArgs) Handles btPSC.Click
        LordeRia.accesPSC.AuthentifierProSanteConnectSansCIBA("99", CStr(IIf(structures_publiques_cps.carte_de_test, "1", "0")))

        If LordeRia.accesPSC._tokenPrincipalPSC Is Nothing Then
            MsgBox("Erreur de Connection à PSC, Veuillez Réessayer ou essayer un autre moeyn de connection")
        Else
            Me.Close()
        End If

    End Sub

    Private Sub btAutre_Click(sender As Object, e As EventArgs) Handles btAutre.Click
        Me.Close()
        Dim [CObj] As New fcodepin2
        [CObj].autoriseMdp = True
        [CObj].ShowDialog()

        If [CObj].DialogResult = DialogResult.Cancel Then
            teleservices_librairie.fermerApplication()
        End If
        [CObj].Dispose()

    End Sub
End Class
