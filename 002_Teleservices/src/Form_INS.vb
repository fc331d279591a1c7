Option Compare Text

''' <summary>
''' Confirmation d'un appel au téléservice INSi : les traits d'identité envoyés, que l'utilisateur
''' peut corriger avant une interrogation (le nom de naissance, les prénoms séparés par des espaces,
''' le sexe, la date et le lieu de naissance), ou l'individu à vérifier. « Fichier de test » choisit
''' une réponse enregistrée (fichierINS) qui remplace l'appel au service.
''' </summary>
Public Class Form_INS
    Inherits System.Windows.Forms.Form

    Public fichierINS As String = ""

    Private ReadOnly traits As ServiceICIR.TraitsDIdentite1
    Private ReadOnly champs As New Dictionary(Of String, TextBox)

    Public Sub New(traitsInterrogation As ServiceICIR.TraitsDIdentite1, mode As String, Optional individu As ServiceIDIR.Individu = Nothing)
        traits = traitsInterrogation
        Text = If(mode = "verification", "Vérification de l'identité INS", "Interrogation du téléservice INSi")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 230)

        Dim valeurs As New List(Of KeyValuePair(Of String, String))
        If traits IsNot Nothing Then
            valeurs.Add(New KeyValuePair(Of String, String)("Nom de naissance", traits.NomNaissance))
            valeurs.Add(New KeyValuePair(Of String, String)("Prénoms", If(traits.Prenom Is Nothing, "", String.Join(" ", traits.Prenom))))
            valeurs.Add(New KeyValuePair(Of String, String)("Sexe", traits.Sexe))
            valeurs.Add(New KeyValuePair(Of String, String)("Date de naissance", traits.DateNaissance))
            valeurs.Add(New KeyValuePair(Of String, String)("Lieu de naissance", traits.LieuNaissance))
        ElseIf individu IsNot Nothing AndAlso individu.TraitsIdentiteIndividu IsNot Nothing Then
            Dim t = individu.TraitsIdentiteIndividu
            valeurs.Add(New KeyValuePair(Of String, String)("Nom de naissance", t.NomNaissance))
            valeurs.Add(New KeyValuePair(Of String, String)("Prénoms", t.ListePrenom))
            valeurs.Add(New KeyValuePair(Of String, String)("Sexe", t.Sexe))
            valeurs.Add(New KeyValuePair(Of String, String)("Date de naissance", t.DateNaissance))
            valeurs.Add(New KeyValuePair(Of String, String)("Lieu de naissance", t.LieuNaissance))
        End If
        Dim y As Integer = 12
        For Each v In valeurs
            Controls.Add(New Label With {.Text = v.Key, .Location = New Point(12, y + 3), .AutoSize = True})
            Dim tb As New TextBox With {.Text = v.Value, .Location = New Point(140, y), .Width = 265, .ReadOnly = traits Is Nothing}
            Controls.Add(tb)
            champs(v.Key) = tb
            y += 30
        Next

        Dim btTest As New Button With {.Text = "Fichier de test...", .Location = New Point(12, 190), .Width = 120}
        Dim btOk As New Button With {.Text = "Valider", .Location = New Point(240, 190), .DialogResult = DialogResult.OK}
        Dim btAnnuler As New Button With {.Text = "Annuler", .Location = New Point(330, 190), .DialogResult = DialogResult.Cancel}
        AddHandler btTest.Click, AddressOf btTest_Click
        AddHandler btOk.Click, AddressOf btOk_Click
        Controls.AddRange(New Control() {btTest, btOk, btAnnuler})
        AcceptButton = btOk
        CancelButton = btAnnuler
    End Sub

    Private Sub btTest_Click(sender As Object, e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Réponse INSi (*.xml)|*.xml|Tous les fichiers|*.*"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                fichierINS = dlg.FileName
                DialogResult = DialogResult.OK
            End If
        End Using
    End Sub

    ' les traits corrigés repartent dans la demande
    Private Sub btOk_Click(sender As Object, e As EventArgs)
        If traits Is Nothing Then Return
        traits.NomNaissance = champs("Nom de naissance").Text.Trim
        traits.Prenom = champs("Prénoms").Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        traits.Sexe = champs("Sexe").Text.Trim
        traits.DateNaissance = champs("Date de naissance").Text.Trim
        traits.LieuNaissance = If(champs("Lieu de naissance").Text.Trim.Length = 0, Nothing, champs("Lieu de naissance").Text.Trim)
    End Sub
End Class

''' <summary>
''' Choix de la pièce d'identité qui a validé l'identité d'un patient.
''' </summary>
Public Class Form_INS_CHOIX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Niveau de confiance d'une pièce d'identité : 3 pour un passeport, une carte nationale
    ''' d'identité ou un titre de séjour ; 1 pour un acte de naissance ou un livret de famille ; 0 pour
    ''' une autre pièce ou aucune.
    ''' </summary>
    Public Shared Function getNiveauDocStr(typeDocument As String) As Integer
        Dim t As String = SupprimeTousLesAccents(fonctionsCommunes.videsinothing(typeDocument)).ToUpper.Trim
        If t.Contains("PASSEPORT") Or t = "CNI" Or t.Contains("CARTE NATIONALE") Or t.Contains("CARTE D'IDENTITE") Or t.Contains("TITRE DE SEJOUR") Or t.Contains("PERMIS DE SEJOUR") Then Return 3
        If t.Contains("ACTE DE NAISSANCE") Or t.Contains("LIVRET DE FAMILLE") Then Return 1
        Return 0
    End Function
End Class
