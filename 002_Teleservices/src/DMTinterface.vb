Option Compare Text

''' <summary>
''' Confirmation de la télédéclaration de médecin traitant : le médecin déclaré (nom, prénom) ;
''' « Déclarer » poursuit, « Annuler » abandonne.
''' </summary>
Public Class DMTinterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole dialog in code. Trim drops the extra space when the first name is empty, so
    ''' the label then shows only the surname.
    ''' </summary>
    Public Sub New(nomMedecin As String, prenomMedecin As String)
        Text = "Déclaration de médecin traitant"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(380, 110)
        Controls.Add(New Label With {.Text = "Déclarer le Dr " & Trim(nomMedecin & " " & prenomMedecin) & " comme médecin traitant du patient ?", .Location = New Point(12, 12), .Size = New Size(356, 50)})
        ' When the form is shown with ShowDialog, clicking either button closes it and returns
        ' that button's DialogResult: OK for Déclarer, Cancel for Annuler.
        Dim btOk As New Button With {.Text = "Déclarer", .Location = New Point(200, 72), .DialogResult = DialogResult.OK}
        Dim btAnnuler As New Button With {.Text = "Annuler", .Location = New Point(290, 72), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {btOk, btAnnuler})
        ' Enter triggers Déclarer and Escape triggers Annuler, giving the same results as clicking
        ' the buttons.
        AcceptButton = btOk
        CancelButton = btAnnuler
    End Sub
End Class
