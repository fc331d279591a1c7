''' <summary>
''' Dialog choosing between two management modes: OK means the first radio button, No the second,
''' and closing it any other way yields Cancel.
''' </summary>
Friend Class frmchoixtypetpamosocial
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' With neither option checked, the dialog stays open and shows a message.
        If RadioButton1.Checked = False And RadioButton2.Checked = False Then
            MsgBox("Choix obligatoire au premier lancement" & vbCrLf & "Choisissez un mode de gestion pour le TP ACS")
            Exit Sub
        End If
        If RadioButton1.Checked = True Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.No
        End If
        Close()
    End Sub

    Private Sub frmchoixtypetpamosocial_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Other ways of closing are normalized to Cancel, so callers see only OK, No or Cancel.
        If Not (DialogResult = DialogResult.OK Or DialogResult = DialogResult.No) Then
            DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub frmchoixtypetpamosocial_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
