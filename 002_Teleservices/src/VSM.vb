Option Compare Text

Imports DAO
Imports DMPLibrary

Partial Public Class VSM
    ''' <summary>
    ''' Signature of an optional replacement for the built-in integration step. btIntegrer_Click
    ''' passes it the filtered CDA file built from the checked incoming rows.
    ''' </summary>
    Public Delegate Sub IntegrerCallBackMethode(ByRef cda As DMPLibrary.Tools.CDAReader.CDAFile)

    ''' <summary>
    ''' Incoming CDA data. Its entries are shown in white, and they are the only ones that can be
    ''' integrated.
    ''' </summary>
    Public cda As Tools.CDAReader.CDAFile
    ''' <summary>
    ''' Data already recorded for the patient, read from the database or returned by
    ''' creerStructureDonneesVSM_Methode. It is shown in light green as a reference only.
    ''' </summary>
    Public oldPatho As Tools.CDAReader.CDAFile
    ''' <summary>
    ''' DAO database used by the default load and integration paths and by getNumCategorie.
    ''' </summary>
    Public integ_bd As DAO.Database
    ''' <summary>
    ''' Options value passed unchanged to OpenRecordset and to the default load and integration
    ''' routines.
    ''' </summary>
    Public dbOptions

    ''' <summary>
    ''' Patient identifier. A value of 0 means it is not yet known, and the default load path then
    ''' looks it up from cda.
    ''' </summary>
    Public num_patient As Integer = 0
    ''' <summary>
    ''' Set to True just before the form closes after integration, so the caller can tell
    ''' integration from cancellation.
    ''' </summary>
    Public okIntegration As Boolean = False

    ''' <summary>
    ''' When Nothing, IntegrerVSM_IxraNix is used instead.
    ''' </summary>
    Public IntegrerMethode As IntegrerCallBackMethode = Nothing
    ''' <summary>
    ''' When Nothing, the form builds oldPatho from the database itself.
    ''' </summary>
    Public creerStructureDonneesVSM_Methode As creerStructureDonneesVSM_CallBackMethode = Nothing

    ''' <summary>
    ''' Returns the existing data to compare against. VSM_Load calls it once.
    ''' </summary>
    Public Delegate Function creerStructureDonneesVSM_CallBackMethode() As DMPLibrary.Tools.CDAReader.CDAFile

    ''' <summary>
    ''' Adds pathology entries as rows whose subitems are the blank first cell, name, date, code and
    ''' the entry's position in listePatho, matching the columns from creerListViewPourPathologie.
    ''' </summary>
    Private Sub ajouterPathologiesListeView(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As DMPLibrary.Tools.CDAReader.clUnePathologie In listePatho
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                ' A row counts as a duplicate when its name matches, or when its code matches and
                ' that code is not empty. Under Option Compare Text both comparisons ignore case.
                ' Rows already in the list, including green rows loaded earlier, therefore block
                ' an incoming entry.
                If i.SubItems(1).Text = unePatho.nomPatho Or
                   (i.SubItems(3).Text = unePatho.codePatho And unePatho.codePatho.Length > 0) Then
                    alreadyExists = True
                End If
            Next
            If alreadyExists = False Then
                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho.nomPatho)
                item.SubItems.Add(unePatho.datePatho)
                item.SubItems.Add(unePatho.codePatho)
                ' Hidden idOrigine column holds the position in the source list, which
                ' btIntegrer_Click reads back to fetch the original object.
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            ' Incremented for skipped entries too, so the stored index always equals the position
            ' in listePatho rather than the row number.
            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Same scheme as ajouterPathologiesListeView, applied to allergies and adverse effects. The
    ''' columns are agent, manifestation, start date and CIS code, with the source index at subitem
    ''' 5.
    ''' </summary>
    Private Sub ajouterAllergieListeView(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clUneAllergie),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As DMPLibrary.Tools.CDAReader.clUneAllergie In listePatho
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                ' Duplicates are detected only by a non-empty CIS code, so two allergies without a
                ' code are both shown.
                If (i.SubItems(4).Text = unePatho.codeCis And unePatho.codeCis.Length > 0) Then
                    alreadyExists = True
                End If
            Next
            If alreadyExists = False Then
                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho.agent)
                item.SubItems.Add(unePatho.manifestation)
                item.SubItems.Add(unePatho.dateDebut)
                item.SubItems.Add(unePatho.codeCis)
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Plain text lists: the row holds the cleaned text at subitem 1 and the source index at
    ''' subitem 2.
    ''' </summary>
    Private Sub ajouterStrListeView(ByRef listePatho As List(Of String),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As String In listePatho
            ' Line breaks are removed and the text is trimmed before comparing and displaying, so
            ' entries that differ only by these compare equal. btIntegrer_Click later stores this
            ' cleaned text, not the original string.
            unePatho = unePatho.Replace(vbCrLf, "").Trim
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                ' Empty strings never count as duplicates, so every empty entry gets its own row.
                If (i.SubItems(1).Text = unePatho And unePatho.Length > 0) Then
                    alreadyExists = True
                End If
            Next
            If alreadyExists = False Then
                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho)
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Used for long-term treatments and vaccinations. The layout matches
    ''' creerListViewPourTraitement with the source index at subitem 5, and duplicates are found
    ''' only by a non-empty code.
    ''' </summary>
    Private Sub ajouterTraitementsListeView(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clTraitementAuLongCours),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As DMPLibrary.Tools.CDAReader.clTraitementAuLongCours In listePatho
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                If (i.SubItems(4).Text = unePatho.code And unePatho.code.Length > 0) Then
                    alreadyExists = True
                End If
            Next
            If alreadyExists = False Then
                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho.medicament)
                item.SubItems.Add(unePatho.posologie)
                item.SubItems.Add(unePatho.dateDebut)
                item.SubItems.Add(unePatho.code)
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Loader for value-type entries. Unlike the other loaders, a matching row with an older date
    ''' is replaced rather than kept.
    ''' </summary>
    Private Sub ajouterValeurListeView(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As DMPLibrary.Tools.CDAReader.clUnePathologie In listePatho
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                ' In this layout subitem 3 holds the date and subitem 4 the code, one position
                ' later than in the pathology lists because of the Valeur column.
                If (i.SubItems(1).Text = unePatho.nomPatho Or
                   (i.SubItems(4).Text = unePatho.codePatho And unePatho.codePatho.Length > 0)) Then
                    ' The displayed dd/MM/yyyy text is converted back to a Date implicitly so it
                    ' can be compared with the incoming date.
                    Dim dateA As Date = i.SubItems(3).Text
                    ' If the incoming entry is later by at least one day, the existing row is
                    ' removed and the new one is added at the end. For example, an existing row
                    ' four days older is replaced, while same-day or older incoming entries are
                    ' dropped.
                    If DateDiff(DateInterval.Day, dateA, unePatho.datePatho) > 0 Then
                        l.Items.Remove(i)
                    Else
                        alreadyExists = True
                    End If

                End If
            Next
            If alreadyExists = False Then

                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho.nomPatho)

                ' The raw state becomes display text: "false" and "true" (case-insensitive under
                ' Option Compare Text) become "non" and "oui".
                Dim v As String = unePatho.etat

                If v = "false" Then
                    v = "non"
                ElseIf v = "true" Then
                    v = "oui"
                ElseIf v.Length = 8 And IsNumeric(v) Then
                    Dim dt As Date = Nothing
                    If DateTime.TryParseExact(v, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then
                        v = dt.ToString("dd/MM/yyyy")
                    End If
                End If

                item.SubItems.Add(v)
                item.SubItems.Add(unePatho.datePatho.ToString("dd/MM/yyyy"))
                item.SubItems.Add(unePatho.codePatho)
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Documents are shown by title only, with the position in the media list at subitem 2 for
    ''' lDocuments_MouseDoubleClick. Duplicates are detected by a non-empty title.
    ''' </summary>
    Private Sub ajouterDocumentsListeView(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.mediaFile),
                                            ByRef l As ListView,
                                            ByRef bColor As Color)
        Dim index As Integer = 0

        For Each unePatho As DMPLibrary.Tools.CDAReader.mediaFile In listePatho
            Dim alreadyExists As Boolean = False
            For Each i As ListViewItem In l.Items
                If (i.SubItems(1).Text = unePatho.titre And unePatho.titre.Length > 0) Then
                    alreadyExists = True
                End If
            Next
            If alreadyExists = False Then
                Dim item As New ListViewItem
                item.BackColor = bColor
                item.SubItems.Add(unePatho.titre)
                item.SubItems.Add(index)

                item.Checked = True
                l.Items.Add(item)
            End If


            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Fills every list from one CDA structure with a single background color. That color later
    ''' tells which source a row came from.
    ''' </summary>
    Private Sub chargerVSM(ByRef vsm As Tools.CDAReader.CDAFile, bColor As Color)
        ajouterPathologiesListeView(vsm.pathologies.antecedantsMedicaux, lATCDMed, bColor)
        ajouterPathologiesListeView(vsm.pathologies.antecedantsChirurgicaux, lATCDChir, bColor)
        ajouterPathologiesListeView(vsm.pathologies.pathologies, lPatho, bColor)

        ajouterPathologiesListeView(vsm.pathologies.antecedantsFamiliaux, lATCDFamil, bColor)

        ajouterAllergieListeView(vsm.pathologies.allergies, lAll, bColor)
        ajouterAllergieListeView(vsm.pathologies.effetsIndesirables, lEffetsIndesirables, bColor)

        ajouterTraitementsListeView(vsm.pathologies.traitementAuLongCours, lALD, bColor)
        ajouterTraitementsListeView(vsm.vaccinations, lVaccins, bColor)

        ajouterStrListeView(vsm.pathologies.facteursDeRisqueProfessionnels, lFactRisquesPro, bColor)
        ajouterStrListeView(vsm.pathologies.facteursDeRisqueModeDeVie, lFactRisquesFamil, bColor)
        ajouterStrListeView(vsm.pathologies.pointsDeVigilance, lPtVigilance, bColor)

        ajouterPathologiesListeView(vsm.pathologies.dispositifsMedicaux, lDispositifsMedicaux, bColor)

        ' partie valeurs
        ajouterValeurListeView(vsm.pathologies.statutFonctionel, lStatutFonctionel, bColor)
        ajouterValeurListeView(vsm.pathologies.signesVitaux, lSignesVitaux, bColor)
        ajouterValeurListeView(vsm.pathologies.grossesses, lGrossesses, bColor)
        ajouterValeurListeView(vsm.pathologies.directivesAnticipees, lDirectivesAnticipees, bColor)

        ajouterDocumentsListeView(vsm.media, lDocuments, bColor)
    End Sub

    ''' <summary>
    ''' Clear removes both items and columns, so calling it again rebuilds the list from scratch.
    ''' </summary>
    Private Sub creerListViewPourPathologie(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        ' Column 0 matches the blank item text, and the subitems added by the loaders fill the
        ' following columns in order.
        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", CInt(lATCDMed.Width * 75 / 100), HorizontalAlignment.Center)
        ' Every list built here sizes its columns as percentages of lATCDMed's width, not of l
        ' itself. For an 800-pixel lATCDMed the widths are 600, 120 and 80.
        l.Columns.Add("Date", CInt(lATCDMed.Width * 15 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Code", CInt(lATCDMed.Width * 10 / 100), HorizontalAlignment.Center)
        ' A width of 0 hides idOrigine while it still stores the index that integration depends
        ' on.
        l.Columns.Add("idOrigine", 0)
    End Sub

    ''' <summary>
    ''' Column order must match the subitem order in ajouterAllergieListeView, because integration
    ''' reads the index back at position 5.
    ''' </summary>
    Private Sub creerListViewPourAllergie(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", CInt(l.Width * 75 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Manifestation", CInt(l.Width * 10 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Date", CInt(l.Width * 15 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Code", CInt(l.Width * 10 / 100), HorizontalAlignment.Center)
        l.Columns.Add("idOrigine", 0)
    End Sub

    ''' <summary>
    ''' Two visible columns plus the hidden index, matching ajouterStrListeView.
    ''' </summary>
    Private Sub creerListViewListeSimple(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", l.Width, HorizontalAlignment.Center)
        l.Columns.Add("idOrigine", 0)
    End Sub

    Private Sub creerListViewPourTraitement(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", CInt(l.Width * 75 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Posologie", CInt(l.Width * 10 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Date", CInt(l.Width * 15 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Code", CInt(l.Width * 10 / 100), HorizontalAlignment.Center)
        l.Columns.Add("idOrigine", 0)
    End Sub

    ''' <summary>
    ''' The Valeur column sits between label and date, which shifts date, code and index to
    ''' positions 3, 4 and 5.
    ''' </summary>
    Private Sub creerListViewPourValeur(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", CInt(l.Width * 75 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Valeur", CInt(l.Width * 15 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Date", CInt(l.Width * 15 / 100), HorizontalAlignment.Center)
        l.Columns.Add("Code", CInt(l.Width * 10 / 100), HorizontalAlignment.Center)
        l.Columns.Add("idOrigine", 0)
    End Sub

    ''' <summary>
    ''' Only the title and the hidden index. The double-click handler reads the index at position 2.
    ''' </summary>
    Private Sub creerListViewPourDocuments(ByRef l As ListView)
        l.Clear()
        l.View = View.Details

        l.Font = New Font("Arial", 12, FontStyle.Regular)

        l.Columns.Add("Activé", 20, HorizontalAlignment.Center)

        ' Ajouter les colonnes nécessaires
        l.Columns.Add("Libellé", CInt(l.Width * 75 / 100), HorizontalAlignment.Center)
        l.Columns.Add("idOrigine", 0)
    End Sub

    ''' <summary>
    ''' Order matters here. The lists must exist before loading, and the existing data is loaded
    ''' before the incoming data so incoming duplicates are skipped in favor of the green rows.
    ''' </summary>
    Private Sub VSM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        creerListViewPourPathologie(lATCDMed)
        creerListViewPourPathologie(lATCDChir)
        creerListViewPourPathologie(lATCDFamil)

        creerListViewPourPathologie(lPatho)

        creerListViewPourAllergie(lAll)
        creerListViewPourAllergie(lEffetsIndesirables)

        creerListViewPourTraitement(lALD)
        creerListViewPourTraitement(lVaccins)

        creerListViewListeSimple(lPtVigilance)
        creerListViewListeSimple(lFactRisquesFamil)
        creerListViewListeSimple(lFactRisquesPro)

        creerListViewPourPathologie(lDispositifsMedicaux)

        creerListViewPourValeur(lStatutFonctionel)
        creerListViewPourValeur(lSignesVitaux)
        creerListViewPourValeur(lGrossesses)
        creerListViewPourValeur(lDirectivesAnticipees)

        creerListViewPourDocuments(lDocuments)

        Dim rsPatho As Recordset
        If IsNothing(creerStructureDonneesVSM_Methode) Then

            ' The patient identifier is looked up from the record returned for cda only when the
            ' caller did not set num_patient.
            If num_patient = 0 Then
                rsPatho = getRsPatientIxranix(cda, integ_bd)
                num_patient = rsPatho.Fields("identifiant").Value
                rsPatho.Close()
                rsPatho = Nothing

            End If

            oldPatho = creerStructureDonneesVSM_IxraNix(num_patient, integ_bd, dbOptions)
        Else
            ' With a callback the database is not used here, and num_patient is left as it is.
            oldPatho = creerStructureDonneesVSM_Methode.Invoke()
        End If

        ' Existing data goes first in light green, then incoming data in white. The white color is
        ' what btIntegrer_Click and the double-click handler use to tell the two apart.
        chargerVSM(oldPatho, Color.LightGreen)
        chargerVSM(cda, Color.White)

        ' The care plan is only displayed here. At integration it is copied whole, with no
        ' per-item selection.
        formaterPlanDeSoinsPourAffichage(cda.pathologies.planDeSoins, rtbPlanDeSoins)
    End Sub

    ''' <summary>
    ''' Returns the id of the S_Categorie row whose label matches strCat after lowercasing and
    ''' accent removal. When no row matches, it first creates one with the given numero.
    ''' </summary>
    Public Function getNumCategorie(ByVal strCat As String, ByVal numero As Integer) As Integer
        strCat = strCat.ToLower
        strCat = SupprimeTousLesAccents(strCat)

        ' LIKE with no wildcard in the text matches the whole label. The dynaset is what allows
        ' AddNew on an empty result.
        Dim rs As Recordset = integ_bd.OpenRecordset("Select * from S_Categorie WHERE libelle LIKE '" & PrepaSQLaccents(strCat) & "'", RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        If rs.EOF Then
            rs.AddNew()
            rs.Fields("libelle").Value = strCat
            rs.Fields("modifiable").Value = 0
            rs.Fields("peutcontenir").Value = "PATHOLOGIE"
            rs.Fields("supprime").Value = 0
            rs.Fields("numero").Value = numero
            rs.Update()
            rs.Close()

            ' After inserting, the function calls itself with the normalized strCat to read the id
            ' the database assigned to the stored row.
            getNumCategorie = getNumCategorie(strCat, numero)
        Else
            getNumCategorie = rs.Fields("id").Value
            rs.Close()

        End If
    End Function

    ''' <summary>
    ''' Rebuilds listePatho in display order from the checked white rows only, leaving out unchecked
    ''' rows and green existing rows. ByRef lets the new list reach the caller's cdaFile member.
    ''' </summary>
    Private Sub ajouterListeViewPathologies(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef listePathoOrigine As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef l As ListView)
        listePatho = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        For Each item As ListViewItem In l.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                ' The hidden index at subitem 4 picks the original object from the incoming list,
                ' so that list must not change between loading and integration.
                listePatho.Add(listePathoOrigine.Item(CInt(item.SubItems(4).Text)))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as ajouterListeViewPathologies, but for value lists, whose index sits at subitem 5.
    ''' </summary>
    Private Sub ajouterListeViewPathologiesValeur(ByRef listePatho As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef listePathoOrigine As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie),
                                            ByRef l As ListView)
        listePatho = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        For Each item As ListViewItem In l.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                listePatho.Add(listePathoOrigine.Item(CInt(item.SubItems(5).Text)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a new CDA file holding only the incoming entries the user left checked, hands it to
    ''' the integration routine, then closes the form.
    ''' </summary>
    Private Sub btIntegrer_Click(sender As Object, e As EventArgs) Handles btIntegrer.Click
        Dim cdaFile As New DMPLibrary.Tools.CDAReader.CDAFile

        cdaFile.pathologies = New DMPLibrary.Tools.CDAReader.clPathologies
        ajouterListeViewPathologies(cdaFile.pathologies.antecedantsMedicaux, cda.pathologies.antecedantsMedicaux, lATCDMed)
        ajouterListeViewPathologies(cdaFile.pathologies.antecedantsChirurgicaux, cda.pathologies.antecedantsChirurgicaux, lATCDChir)
        ajouterListeViewPathologies(cdaFile.pathologies.pathologies, cda.pathologies.pathologies, lPatho)
        ajouterListeViewPathologies(cdaFile.pathologies.antecedantsFamiliaux, cda.pathologies.antecedantsFamiliaux, lATCDFamil)

        ajouterListeViewPathologies(cdaFile.pathologies.dispositifsMedicaux, cda.pathologies.dispositifsMedicaux, lDispositifsMedicaux)

        ' partie valeurs
        ajouterListeViewPathologiesValeur(cdaFile.pathologies.statutFonctionel, cda.pathologies.statutFonctionel, lStatutFonctionel)
        ajouterListeViewPathologiesValeur(cdaFile.pathologies.signesVitaux, cda.pathologies.signesVitaux, lSignesVitaux)
        ajouterListeViewPathologiesValeur(cdaFile.pathologies.grossesses, cda.pathologies.grossesses, lGrossesses)
        ajouterListeViewPathologiesValeur(cdaFile.pathologies.directivesAnticipees, cda.pathologies.directivesAnticipees, lDirectivesAnticipees)

        ' Text lists take the displayed, cleaned text, since there is no object to look up.
        cdaFile.pathologies.pointsDeVigilance = New List(Of String)
        For Each item As ListViewItem In lPtVigilance.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.pointsDeVigilance.Add(item.SubItems(1).Text)
            End If
        Next
        cdaFile.pathologies.facteursDeRisqueModeDeVie = New List(Of String)
        For Each item As ListViewItem In lFactRisquesFamil.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.facteursDeRisqueModeDeVie.Add(item.SubItems(1).Text)
            End If
        Next
        cdaFile.pathologies.facteursDeRisqueProfessionnels = New List(Of String)
        For Each item As ListViewItem In lFactRisquesPro.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.facteursDeRisqueProfessionnels.Add(item.SubItems(1).Text)
            End If
        Next

        ' Allergies, adverse effects, treatments and vaccinations all read the source index at
        ' subitem 5.
        cdaFile.pathologies.allergies = New List(Of DMPLibrary.Tools.CDAReader.clUneAllergie)
        For Each item As ListViewItem In lAll.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.allergies.Add(cda.pathologies.allergies.Item(CInt(item.SubItems(5).Text)))
            End If
        Next
        cdaFile.pathologies.effetsIndesirables = New List(Of DMPLibrary.Tools.CDAReader.clUneAllergie)
        For Each item As ListViewItem In lEffetsIndesirables.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.effetsIndesirables.Add(cda.pathologies.effetsIndesirables.Item(CInt(item.SubItems(5).Text)))
            End If
        Next

        cdaFile.pathologies.traitementAuLongCours = New List(Of DMPLibrary.Tools.CDAReader.clTraitementAuLongCours)
        For Each item As ListViewItem In lALD.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.pathologies.traitementAuLongCours.Add(cda.pathologies.traitementAuLongCours.Item(CInt(item.SubItems(5).Text)))
            End If
        Next

        cdaFile.vaccinations = New List(Of DMPLibrary.Tools.CDAReader.clTraitementAuLongCours)
        For Each item As ListViewItem In lVaccins.Items
            If item.Checked = True AndAlso item.BackColor = Color.White Then
                cdaFile.vaccinations.Add(cda.vaccinations.Item(CInt(item.SubItems(5).Text)))
            End If
        Next

        ' The care plan is passed through unchanged.
        cdaFile.pathologies.planDeSoins = cda.pathologies.planDeSoins

        If IsNothing(IntegrerMethode) Then
            IntegrerVSM_IxraNix(cdaFile, num_patient, integ_bd, dbOptions)
        Else
            IntegrerMethode.Invoke(cdaFile)
        End If

        ' Set only after integration returns. If integration throws, the flag stays False and the
        ' form stays open.
        okIntegration = True

        Me.Close()
    End Sub

    Private Sub btAnnuler_Click(sender As Object, e As EventArgs) Handles btAnnuler.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens a document. The row color picks the source list (white for cda, otherwise oldPatho),
    ''' and subitem 2 gives the index within it.
    ''' </summary>
    Private Sub lDocuments_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lDocuments.MouseDoubleClick
        Dim m As Tools.CDAReader.mediaFile

        If lDocuments.SelectedItems.Count > 0 Then
            If lDocuments.SelectedItems(0).BackColor = Color.White Then
                m = cda.media.Item(CInt(lDocuments.SelectedItems(0).SubItems(2).Text))
            Else
                m = oldPatho.media.Item(CInt(lDocuments.SelectedItems(0).SubItems(2).Text))
            End If

            ' Entries with no content are ignored.
            If Not m.contenuFichier Is Nothing Then
                ' The file name is "Fic" plus an extension derived from the document type, with no
                ' folder, so every opened document reuses the same name.
                Dim nomDoc As String = "Fic" & ServicesDMP.XDSDocumentBaseService.getExtensionFromType(m.typeFichier)

                Call StreamUtil.ExporterDataDansFichier(m.contenuFichier, nomDoc)


                Try
                    ' Existence is checked after the export, so a failed write leads to a message
                    ' rather than launching a missing file.
                    If Not System.IO.File.Exists(nomDoc) Then
                        MessageBox.Show("Impossible d'ouvrir le fichier " & nomDoc)
                    Else
                        ' The exported file is given as the process file name with no arguments,
                        ' and the handler does not wait for it.
                        Dim ok As New System.Diagnostics.Process()
                        ok.StartInfo.FileName = nomDoc
                        ok.StartInfo.Arguments = ""
                        ok.EnableRaisingEvents = False
                        ok.Start()
                    End If

                Catch ex As Exception
                    MessageBox.Show("Impossible d'ouvrir le fichier " & nomDoc & vbCrLf & ex.Message)
                End Try
            End If

        End If

    End Sub
End Class
