''' <summary>
''' Asked once, at the first start where the ini file has no tiersPayantAMO option: the choice of
''' third-party payment on the compulsory (AMO) part, written as [options] tiersPayantAMO (1 on, 0
''' off).
''' </summary>
Friend Class ChoixModeTiersPayant
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' With nothing chosen, the dialog stays open.
        If RadioButton1.Checked = False And RadioButton2.Checked = False Then
            MsgBox("Choix obligatoire au premier lancement" & vbCrLf & "Choisissez un mode de gestion pour le Tiers Payant AMO")
            Exit Sub
        End If
        If RadioButton1.Checked Then
            WritePrivateProfileString("options", "tiersPayantAMO", Str(1), tcecini)
        Else
            WritePrivateProfileString("options", "tiersPayantAMO", Str(0), tcecini)
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
