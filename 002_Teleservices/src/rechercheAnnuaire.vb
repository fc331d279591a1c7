' A Windows Forms dialog that searches a health-professional directory and hands the chosen entry
' back through the public field infosMedecin. A caller may set nomMedecin and prenomMedecin before
' showing it. Load strips their accents, fills the name boxes and searches at once if a surname is
' present. The search button turns the filled criteria into one LDAP filter through getInfosPS,
' keeps the results in lPs and lists them. Validating, by button or double-click, takes the
' selected row, or builds an entry from the typed names when nothing is selected, then closes the
' form. Option Compare Text makes the = string tests here case-insensitive.
Option Compare Text

Imports System.ComponentModel

Public Class rechercheAnnuaire
    Public nomMedecin As String = ""
    Public prenomMedecin As String = ""
    ''' <summary>
    ''' Stays Nothing until Button2_Click runs, so a caller reading it after the form closes can
    ''' tell whether a choice was made.
    ''' </summary>
    Public infosMedecin As DMPLibrary.Tools.CDAReader.annuaireSante = Nothing
    Public rechercheMsSanteOk As Boolean = False

    ''' <summary>
    ''' Row order in ListView1 follows this list, and Button2_Click relies on that to map a selected
    ''' index back to an entry.
    ''' </summary>
    Private lPs As List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
    Dim corresProfession
    Private lMedecins As List(Of accesMSSante.medecinRecherche)

    ''' <summary>
    ''' Les professionnels de l'annuaire qui répondent aux critères renseignés (début du nom, du prénom,
    ''' de la messagerie ; partie de l'adresse, de la raison sociale ; spécialité, profession et RPPS
    ''' exacts). "[' ]" dans un nom, une apostrophe ou un espace, y vaut n'importe quels caractères.
    ''' </summary>
    Private Function getInfosPS(nom As String, prenom As String, adresse As String, specialite As String, profession As String, raisonSociale As String, rpps As String, mssante As String) As List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Dim criteres As New List(Of String)
        Dim ajoute = Sub(attribut As String, avant As String, valeur As String, apres As String)
                         ' Blank or whitespace values add no criterion. The "[' ]" replacement
                         ' runs on the already escaped value, so the marker turns into "*" only if
                         ' echapperLDAP passes it through unchanged.
                         If valeur.Trim.Length > 0 Then criteres.Add("(" & attribut & "=" & avant & accesMSSante.echapperLDAP(valeur.Trim).Replace("[' ]", "*") & apres & ")")
                     End Sub
        ' If echapperLDAP leaves plain letters as they are, nom "Dupont" alone gives the criterion
        ' "(sn=Dupont*)" and the final filter "(&(sn=Dupont*))".
        ajoute("sn", "", nom, "*")
        ajoute("givenName", "", prenom, "*")
        ajoute("street", "*", adresse, "*")
        ajoute("title", "", specialite, "")
        ajoute("businessCategory", "", profession, "")
        ajoute("o", "*", raisonSociale, "*")
        ajoute("uid", "", rpps, "")
        ajoute("mail", "", mssante, "*")
        ' With every field empty, no directory query is sent and an empty list comes back.
        If criteres.Count = 0 Then Return New List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Return accesMSSante.rechercherAnnuaire("(&" & String.Join("", criteres) & ")")
    End Function

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        ListView1.Items.Clear()

        ' An apostrophe in either name box becomes the "[' ]" marker that getInfosPS widens to a
        ' wildcard. The specialty combo feeds the "title" criterion and the profession combo feeds
        ' "businessCategory".
        lPs = getInfosPS(tbNom.Text.Replace("'", "[' ]"), tbPrenom.Text.Replace("'", "[' ]"), tbAdresse.Text, videsinothing(CStr(cbSpecialite.SelectedValue)), videsinothing(CStr(cbProfession.SelectedValue)), tbRaisonSociale.Text, tbRpps.Text, tbMssante.Text)

        For Each ps In lPs
            Dim item = New ListViewItem
            item.Text = ps.nom
            item.SubItems.Add(ps.prenom)
            item.SubItems.Add(ps.adresse)
            item.SubItems.Add(ps.IdentificationNationalePP)
            item.SubItems.Add(ps.mailMsSante)
            ' Codes not found in the table leave an empty cell, so every row keeps eight cells
            ' aligned with the eight columns made in Load.
            Dim r = structures_publiques_generales.getProfessionFromCode(ps.specialite)
            If r Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(r.displayName)
            End If
            r = structures_publiques_generales.getProfessionFromCode(ps.savoirFaire)
            If r Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(r.displayName)
            End If
            item.SubItems.Add(ps.raisonSociale)

            ListView1.Items.Add(item)
        Next

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        If ListView1.SelectedItems.Count > 0 Then
            ' Indices past the end of lPs are read from lMedecins, offset by lPs.Count. With 3
            ' directory results, index 4 gives lMedecins(1).
            If ListView1.SelectedIndices(0) < lPs.Count Then
                infosMedecin = lPs(ListView1.SelectedIndices(0))
            Else
                infosMedecin = New DMPLibrary.Tools.CDAReader.annuaireSante
                Dim l = lMedecins(ListView1.SelectedIndices(0) - lPs.Count)
                infosMedecin.nom = l.nom
                infosMedecin.prenom = l.prenom
                ' Only the first address of the entry is used.
                infosMedecin.adresse = l.adresses(0).nom & " " & l.adresses(0).rue & l.adresses(0).ville
                infosMedecin.rue = l.adresses(0).rue
                infosMedecin.ville = l.adresses(0).ville
                infosMedecin.cp = l.adresses(0).cp
                infosMedecin.mailMsSante = l.mail
            End If
        Else
            ' Without a selection, the result carries just the typed names, so validating never
            ' leaves infosMedecin as Nothing.
            infosMedecin = New DMPLibrary.Tools.CDAReader.annuaireSante
            infosMedecin.nom = tbNom.Text
            infosMedecin.prenom = tbPrenom.Text
        End If

        Me.Close()
    End Sub

    Private Sub rechercheAnnuaire_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Rows 2 to 4 and their controls start collapsed. btAgrandir_Click decides which way to
        ' toggle from row 2's height, so it has to start at 0.
        Me.TableLayoutPanel1.RowStyles(2).Height = 0
        Me.TableLayoutPanel1.RowStyles(3).Height = 0
        Me.TableLayoutPanel1.RowStyles(4).Height = 0

        Me.Label3.Visible = False
        Me.tbAdresse.Visible = False
        Me.Label4.Visible = False
        Me.tbRpps.Visible = False
        Me.Label5.Visible = False
        Me.cbProfession.Visible = False
        Me.Label6.Visible = False
        Me.cbSpecialite.Visible = False
        Me.Label7.Visible = False
        Me.tbMssante.Visible = False
        Me.Label8.Visible = False
        Me.tbRaisonSociale.Visible = False

        Me.cbProfession.Items.Clear()
        Me.cbSpecialite.Items.Clear()

        Dim dicoProfession As New Dictionary(Of String, String)
        Dim dicoSpecialite As New Dictionary(Of String, String)

        ' The empty key gives each combo a blank first choice, so no profession or specialty
        ' criterion is applied until one is chosen.
        dicoProfession.Add("", "")
        dicoSpecialite.Add("", "")
        ' The table is loaded only when typesProfessions is still Nothing, and is reused on later
        ' loads.
        If typesProfessions Is Nothing Then typesProfessions = DMPLibrary.Tools.Tables.chargerTable("JDV_J65-SubjectRole-DMP.xml")

        For i = 0 To typesProfessions.Length - 1
            If IsNumeric(typesProfessions(i).code) Then
                ' Numeric codes become professions, with repeats skipped.
                If Not dicoProfession.ContainsKey(typesProfessions(i).code) Then dicoProfession.Add(typesProfessions(i).code, typesProfessions(i).displayName)
            ElseIf Strings.Left(typesProfessions(i).code, 2) = "SM" Then
                dicoSpecialite.Add(typesProfessions(i).code, typesProfessions(i).displayName)
            End If
        Next

        ' Each combo binds to a list of KeyValuePair items, so SelectedValue gives the code (Key)
        ' and the display shows the label (Value).
        Me.cbProfession.DataSource = dicoProfession.ToList
        Me.cbSpecialite.DataSource = dicoSpecialite.ToList

        Me.cbProfession.ValueMember = "Key"
        Me.cbProfession.DisplayMember = "Value"
        Me.cbSpecialite.ValueMember = "Key"
        Me.cbSpecialite.DisplayMember = "Value"

        ListView1.Clear()

        ListView1.Font = New Drawing.Font("Arial", 10, FontStyle.Regular)
        ListView1.Columns.Add("Nom", 120, HorizontalAlignment.Center)
        ListView1.Columns.Add("Prenom", 120, HorizontalAlignment.Center)
        ListView1.Columns.Add("Adresse", 120, HorizontalAlignment.Center)
        ListView1.Columns.Add("Identifiant", 50, HorizontalAlignment.Center)
        ListView1.Columns.Add("Mail Santé", 100, HorizontalAlignment.Center)
        ListView1.Columns.Add("Profession", 100, HorizontalAlignment.Center)
        ListView1.Columns.Add("Spécialité", 100, HorizontalAlignment.Center)
        ListView1.Columns.Add("Raison Sociale", 100, HorizontalAlignment.Center)
        ListView1.View = View.Details
        Button1.Focus()

        ' The accent-free names feed the search. Because a non-empty surname searches immediately,
        ' the list is already filled when the dialog appears.
        tbNom.Text = SupprimeTousLesAccents(nomMedecin)
        tbPrenom.Text = SupprimeTousLesAccents(prenomMedecin)
        If tbNom.Text.Length > 0 Then Button1_Click(sender, e)

    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As System.EventArgs) Handles ListView1.DoubleClick
        ' A double-click validates the row under the cursor the same way as Button2.
        Button2_Click(ListView1, e)
    End Sub

    Private Sub tbNom_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tbNom.KeyUp
        ' Only the surname box starts a search on Enter.
        If e.KeyCode = Keys.Enter Then
            Button1_Click(sender, e)
        End If
    End Sub

    Private Sub btAgrandir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAgrandir.Click
        If Me.TableLayoutPanel1.RowStyles(2).Height = 0 Then
            Me.TableLayoutPanel1.RowStyles(2).Height = 30
            Me.TableLayoutPanel1.RowStyles(3).Height = 30
            Me.TableLayoutPanel1.RowStyles(4).Height = 30
            ' Lets the row resize go through before the hidden controls are shown.
            Application.DoEvents()
            Me.Label3.Visible = True
            Me.tbAdresse.Visible = True
            Me.Label4.Visible = True
            Me.tbRpps.Visible = True
            Me.Label5.Visible = True
            Me.cbProfession.Visible = True
            Me.Label6.Visible = True
            Me.cbSpecialite.Visible = True
            Me.Label7.Visible = True
            Me.tbMssante.Visible = True
            Me.Label8.Visible = True
            Me.tbRaisonSociale.Visible = True
        Else
            Me.TableLayoutPanel1.RowStyles(2).Height = 0
            Me.TableLayoutPanel1.RowStyles(3).Height = 0
            Me.TableLayoutPanel1.RowStyles(4).Height = 0
            Me.Label3.Visible = False
            Me.tbAdresse.Visible = False
            Me.Label4.Visible = False
            Me.tbRpps.Visible = False
            Me.Label5.Visible = False
            Me.cbProfession.Visible = False
            Me.Label6.Visible = False
            Me.cbSpecialite.Visible = False
            Me.Label7.Visible = False
            Me.tbMssante.Visible = False
            Me.Label8.Visible = False
            Me.tbRaisonSociale.Visible = False
        End If
    End Sub

End Class
