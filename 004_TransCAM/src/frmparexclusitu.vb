Option Strict Off
Option Explicit On

''' <summary>
''' The editor of the situations excluded from the care pathway (menu parcsituexcl). The reference
''' base of this version holds no table of such situations (only the specialties' excluparc flag,
''' which frmparspecia edits), so the editor says so and changes nothing.
''' </summary>
Friend Class frmparexclusitu
    Inherits System.Windows.Forms.Form

    Public WithEvents Label1 As New System.Windows.Forms.Label
    Public WithEvents Command1 As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Text = "Situations exclues du parcours de soins"
        ClientSize = New System.Drawing.Size(360, 90)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Label1.SetBounds(8, 8, 344, 40)
        Label1.Text = "La base de référence ne contient pas de table des situations exclues du parcours de soins."
        Command1.SetBounds(272, 58, 80, 24)
        Command1.Text = "Fermer"
        Controls.AddRange(New System.Windows.Forms.Control() {Label1, Command1})
        CancelButton = Command1
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Close()
    End Sub
End Class
