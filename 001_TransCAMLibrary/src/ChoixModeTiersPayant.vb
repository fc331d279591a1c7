''' <summary>
''' The first-run choice of the tiers payant on the compulsory part (AMO), asked by
''' trtPremierChoixTiersPayantAMO while options/tiersPayantAMO is absent from the ini: OK stores 1
''' (tiers payant AMO by default) or 0 (the patient pays), so the question is asked only once.
''' </summary>
Friend Class ChoixModeTiersPayant
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' With nothing chosen, the dialog stays open.
        If RadioButton1.Checked = False And RadioButton2.Checked = False Then
            MsgBox("Choix obligatoire au premier lancement" & vbCrLf & "Choisissez un mode de gestion pour le Tiers Payant AMO")
            Exit Sub
        End If
        If RadioButton1.Checked = True Then
            WritePrivateProfileString("options", "tiersPayantAMO", Str(1), tcecini)
        Else
            WritePrivateProfileString("options", "tiersPayantAMO", Str(0), tcecini)
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
