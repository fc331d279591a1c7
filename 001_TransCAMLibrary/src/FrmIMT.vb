' Shows, in a read-only grid, the professional and address details held in IMTservice.medecinIMT,
' which must already be filled before the form loads. When the form loads, it sets up the tbInfos
' panel and then calls chargeInfos, which adds one label and value row for each field that has a
' value. Rows fill from the top in a fixed order with no gaps: Nom, Adresse, Complement, Commune,
' Code Postal, Pays, RPPS, PSAM, Adeli. Option Compare Text makes the = string tests below
' case-insensitive.
Option Compare Text

Imports TransCAM_Library
Imports Teleservices

''' <summary>
''' Formulaire informatif sur le professionnel et l'adresse de la facturation
''' ou de l'exécutant des actes
''' </summary>
Public Class FrmIMT
    ''' <summary>
    ''' Au chargement du formulaire, configure plusieurs opérations :
    '''   - mode de dimmensionnement
    '''   - couleurs utilisées 
    '''   - données de la table layou panel utilisée pour l'affichage des infos
    '''   - au moteur d'affichage des données contenues dans tbInfos
    ''' Ne prend pas de paramètres
    ''' </summary>
    Private Sub FrmIMT_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' These panel settings are made before chargeInfos runs, so rows added afterwards are laid
        ' out in a panel that already fills the form. Labels that do not set their own colour take
        ' the white text.
        Me.tbInfos.AutoSize = True
        Me.tbInfos.ForeColor = Color.White
        Me.tbInfos.Dock = DockStyle.Fill
        chargeInfos()
    End Sub
    ''' <summary>
    ''' Remplit la table des infos avec les données à afficher
    ''' On ajoute une ligne de 2 colonnes par donnée à afficher
    '''   - Un label
    '''   - Un champ directement lié à la donnée, en lecture seule
    ''' </summary>
    Private Sub chargeInfos()
        ' ligne is the next free row index. It goes up only when a row is added, so a skipped
        ' empty field leaves no blank row.
        Dim ligne As Integer = 0
        Dim adressee As String
        Dim largeur As Integer

        ' In Visual Basic, + on strings treats a Nothing part as "". If all four parts are empty,
        ' the result is three spaces, and that is the value tested below. For example, "12" with
        ' the other parts empty gives "12" followed by three spaces.
        adressee = IMTservice.medecinIMT.numAddresse + " " + IMTservice.medecinIMT.repetition + " " + IMTservice.medecinIMT.typeVoie + " " + IMTservice.medecinIMT.nomVoie
        ' Every value box gets this single width so the column stays even. For example, if the
        ' address measures 180 pixels and the complement 120 in the default font, every box is 180
        ' pixels wide. The other fields are not measured, so a longer name or RPPS may be clipped.
        largeur = Math.Max(TextRenderer.MeasureText(adressee, SystemFonts.DefaultFont).Width,
                           TextRenderer.MeasureText(IMTservice.medecinIMT.complement, SystemFonts.DefaultFont).Width)

        ' In Visual Basic, a Nothing string compares equal to "", so a missing name and an empty
        ' name are both skipped. Or evaluates both tests, and neither one throws on Nothing.
        If Not (IMTservice.medecinIMT.Nom = "" Or IMTservice.medecinIMT.Nom Is Nothing) Then
            Dim label As New Label
            label.Text = "Nom"

            Dim textbox As New TextBox
            textbox.AutoSize = True
            textbox.Text = IMTservice.medecinIMT.Nom
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (adressee = "   " Or adressee Is Nothing) Then

            Dim label As New Label
            label.Text = "Adresse"

            Dim textbox As New TextBox
            textbox.AutoSize = True
            textbox.Text = adressee
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1

        End If

        ' This block and each one after it repeat the same pattern. Each adds a label in column 0
        ' and a read-only box in column 1 on row ligne, then moves on to the next row.
        If Not (IMTservice.medecinIMT.complement = "" Or IMTservice.medecinIMT.complement Is Nothing) Then

            Dim label As New Label
            label.Text = "Complement"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.complement
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (IMTservice.medecinIMT.commune Is Nothing Or IMTservice.medecinIMT.commune = "") Then

            Dim label As New Label
            label.Text = "Commune"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.commune
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (IMTservice.medecinIMT.codePostal Is Nothing Or IMTservice.medecinIMT.codePostal = "") Then

            Dim label As New Label
            label.Text = "Code Postal"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.codePostal
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (IMTservice.medecinIMT.pays Is Nothing Or IMTservice.medecinIMT.pays = "") Then

            Dim label As New Label
            label.Text = "Pays"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.pays
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (IMTservice.medecinIMT.idRPPS Is Nothing Or IMTservice.medecinIMT.idRPPS = "") Then

            Dim label As New Label
            label.Text = "RPPS"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.idRPPS
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        If Not (IMTservice.medecinIMT.idPsam Is Nothing Or IMTservice.medecinIMT.idPsam = "") Then

            Dim label As New Label
            label.Text = "PSAM"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.idPsam
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

        ' Adeli is the last row. If every field tested above is empty, the panel ends up with no
        ' rows at all.
        If Not (IMTservice.medecinIMT.idAdeli Is Nothing Or IMTservice.medecinIMT.idAdeli = "") Then

            Dim label As New Label
            label.Text = "Adeli"

            Dim textbox As New TextBox
            textbox.Text = IMTservice.medecinIMT.idAdeli
            textbox.ReadOnly = True
            textbox.Width = largeur

            tbInfos.Controls.Add(label, 0, ligne)
            tbInfos.Controls.Add(textbox, 1, ligne)
            ligne += 1
        End If

    End Sub
End Class
