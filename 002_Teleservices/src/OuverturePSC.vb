Option Compare Text

''' <summary>
''' Ouverture d'une connexion Pro Santé Connect : le code à retrouver sur l'application e-CPS
''' (codeAffiche) et le moyen choisi (mode : "MOBILE" pour l'application, "CARD" pour la carte CPS).
''' mode reste vide tant que l'utilisateur n'a pas choisi.
''' </summary>
Public Class OuverturePSC
    Inherits System.Windows.Forms.Form

    Public mode As String = ""
    Public codeAffiche As Integer = New Random().Next(10, 100)

    Public Sub New()
        Text = "Pro Santé Connect"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        ClientSize = New Size(340, 110)
        Controls.Add(New Label With {.Text = "Code à retrouver sur l'e-CPS : " & codeAffiche, .Location = New Point(12, 12), .AutoSize = True})
        Dim btMobile As New Button With {.Text = "Application e-CPS", .Location = New Point(12, 60), .Width = 150}
        Dim btCarte As New Button With {.Text = "Carte CPS", .Location = New Point(176, 60), .Width = 150}
        AddHandler btMobile.Click, Sub() mode = "MOBILE"
        AddHandler btCarte.Click, Sub() mode = "CARD"
        Controls.AddRange(New Control() {btMobile, btCarte})
    End Sub
End Class
