' Shows, for one CCAM act code, a grid of referential values that apply at a reference date and
' fund number, and lets the user edit or revert the editable ones. Load restores the window
' geometry from the INI file in CCAM_TcsoinIni and arms Timer1. Timer1_Tick validates the inputs,
' pushes the context to the library with setDonneesGenerales and setDonneesActe, fills the combos
' on its first pass, then calls RechercherValeurCCAM once per code; each call may append a row
' through AjouterLigneGrid. Changing the activity, phase, fund or date marks the grid stale until
' Actualiser or an edit re-runs the tick. Option Compare Text makes string comparisons here, such
' as the Select Case on codes and the "Oui" test, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports TransCAM_Library
Imports TransCAM_Library.interface_entree_CCAM
Imports TransCAM_Library.interface_entree_generale_librairie

Friend Class CCAMdetail
	Inherits System.Windows.Forms.Form
	
	Private Const MIN_WIDTH As Short = 623
	Private Const MIN_HEIGHT As Short = 433
	
	Private Const BUTTON_TOP As Short = 377
	Private Const LIST_HEIGHT As Short = 281
	
	''' <summary>
	''' Load sets this to False and the first successful combo load in Timer1_Tick sets it to True,
	''' so later ticks keep the user's activity and phase selections.
	''' </summary>
	Private deja_passe As Boolean
	''' <summary>
	''' Counts the rows added since InitialiserGrid; AjouterLigneGrid uses it to index the row it
	''' just appended.
	''' </summary>
	Private ligne_ec As Integer
	
	
	''' <summary>
	''' Load and Timer1_Tick read these public fields, so the caller must set them before the form
	''' is shown; CCAM_TcsoinIni is the INI path used to store the window geometry.
	''' </summary>
	Public CCAM_TcsoinIni As String
	Public CCAM_CodeActe As String
	Public CCAM_DefautCodeActivite As String
	Public CCAM_DefautCodePhase As String
	Public CCAM_bAvecModification As Boolean
	Public CCAM_DateReference As Date
	Public CCAM_DefautNoCaisseExecutant As String
	
    ''' <summary>
    ''' A new activity makes the displayed rows stale, so editing is blocked until the grid is
    ''' refreshed.
    ''' </summary>
    Private Sub activite_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles activite.SelectedIndexChanged
        'boutons "modification" et "annulation de modification" invalidés
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub
    Private Sub actualiser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles actualiser.Click
        ' If ref.Text is not a date, CDate raises, that line is skipped and the refresh still
        ' runs; Timer1_Tick then reports the invalid date.
        On Error Resume Next
        ref.Text = CDate(ref.Text)
        ' ChargerValeursCombos clears both combos, so the current choices are saved here and
        ' restored only if they still exist at the new date.
        Dim act_sel As String = activite.Text
        Dim pha_sel As String = phase.Text
        ChargerValeursCombos()
        If activite.Items.Contains(act_sel) Then activite.SelectedItem = act_sel
        If phase.Items.Contains(pha_sel) Then phase.SelectedItem = pha_sel
        ' deja_passe is already True at this point, so the tick reuses these combo contents
        ' instead of reloading them.
        Timer1.Enabled = True
    End Sub
    Private Sub btnann_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnann.Click
        Dim rc As Boolean
     ' Column 0 of the row holding the first selected cell carries the CCAM code to revert.
     rc = annulerModificationDonnee(Grid.Rows(Grid.SelectedCells.Item(0).RowIndex).Cells.Item(0).Value)
        If rc = True Then
            'on sauvegardera le referentiel
            CCAM_ReferentielAsauver = True
            ' Calls the tick handler directly so the grid is rebuilt at once with the reverted
            ' value.
            Timer1_Tick(Timer1, New System.EventArgs())
        End If
    End Sub
    Private Sub btnmod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnmod.Click
        Dim deb As Short
        Dim ligsel As Integer
        Dim code_sel As Object
        ligsel = Grid.SelectedCells.Item(0).RowIndex
     code_sel = Grid.Rows(ligsel).Cells.Item(0).Value
        ' Only the codes that Timer1_Tick adds as modifiable have a case here; any other code does
        ' nothing.
        Select Case code_sel
            Case "CCAM-37"
                CCAMsaisieNumerique.libelle_origine = "Prix unitaire de base (en centimes d'Euros) :"
                CCAMsaisieNumerique.valeur_origine = Grid.Rows(ligsel).Cells.Item(2).Value
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = Grid.Rows(ligsel).Cells.Item(0).Value
                CCAMsaisieNumerique.Afficher()
                ' ShowDialog refuses a form that is already visible, so the default instance is
                ' hidden before it is shown modally.
                CCAMsaisieNumerique.Hide()
                CCAMsaisieNumerique.ShowDialog()
                ' Assigning Nothing to the My.Forms default instance disposes it, so the next use
                ' starts from a fresh instance.
                My.Forms.CCAMsaisieNumerique = Nothing
      Timer1_Tick(Timer1, New System.EventArgs())
            Case "CCAM-39"
                CCAMsaisieNumerique.libelle_origine = "Supplément de charge en cabinet (en centimes d'Euros) :"
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = Grid.Rows(ligsel).Cells.Item(0).Value
                CCAMsaisieNumerique.valeur_origine = Grid.Rows(ligsel).Cells.Item(2).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                My.Forms.CCAMsaisieNumerique = Nothing
      Timer1_Tick(Timer1, New System.EventArgs())
            Case "CCAM-47a"
                CCAMsaisieNumerique.libelle_origine = "Majoration de prix unitaire pour DOM" & vbCrLf & "(coefficient ou taux en millièmes) :"
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = Grid.Rows(ligsel).Cells.Item(0).Value
                ' Val keeps only the leading number, so a cell such as "1250 x" is passed on as
                ' "1250".
                CCAMsaisieNumerique.valeur_origine = CStr(Val(Grid.Rows(ligsel).Cells.Item(2).Value))
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                My.Forms.CCAMsaisieNumerique = Nothing
      Timer1_Tick(Timer1, New System.EventArgs())
            Case "CCAM-42"
                CCAMsaisieRegroupement.libelle_origine = "Code regroupement :"
                CCAMsaisieRegroupement.date_effet = ref.Text
                CCAMsaisieRegroupement.code_ccam = Grid.Rows(ligsel).Cells.Item(0).Value
                ' The original value is the text of Grid.Text before its first space, for example
                ' "AB" from "AB libellé"; if there is no space, it is the value column of the
                ' selected row.
                deb = InStr(1, Grid.Text, " ")
                If deb = 0 Then
                    CCAMsaisieRegroupement.valeur_origine = Grid.Rows(ligsel).Cells.Item(2).Value
                Else
                CCAMsaisieRegroupement.valeur_origine = Microsoft.VisualBasic.Left(Grid.Text, deb - 1)
                End If
                CCAMsaisieRegroupement.Afficher()
                CCAMsaisieRegroupement.ShowDialog()
      Timer1_Tick(Timer1, New System.EventArgs())
        End Select
    End Sub
    Private Sub caisse_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caisse.TextChanged
        'boutons "modification" et "annulation de modification" invalidés
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        interface_entree_CCAM.CCAM_AffichageVersionReferentiel()
	End Sub
	
	Private Sub CCAMdetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'restauration de la position / dimensions de la fenetre
        Me.Width = DeclareCS32.GetPrivateProfileInt("CCAMdetail", "widthn", 623, Me.CCAM_TcsoinIni)
        Me.Height = DeclareCS32.GetPrivateProfileInt("CCAMdetail", "heightn", 433, Me.CCAM_TcsoinIni)
        Me.Top = DeclareCS32.GetPrivateProfileInt("CCAMdetail", "topn", 67, Me.CCAM_TcsoinIni)
        Me.Left = DeclareCS32.GetPrivateProfileInt("CCAMdetail", "leftn", 3, Me.CCAM_TcsoinIni)

        deja_passe = False

        ' The code is upper-cased once, so the title and every later library lookup use the same
        ' form.
        Me.CCAM_CodeActe = UCase(Me.CCAM_CodeActe)
        Me.Text = "Détail de l'acte '" & Me.CCAM_CodeActe & "'"


        'utilisation en saisie d'un acte
        If CCAM_bAvecModification = True Then
            'la saisie est autorisée
            btnmod.Visible = True
            btnann.Visible = True
        Else
            'la saisie n'est pas autorisée
            btnmod.Visible = False
            btnann.Visible = False
		End If

        ' Setting these texts fires their TextChanged handlers, which enable Actualiser; the end
        ' of Timer1_Tick disables it again.
        caisse.Text = Me.CCAM_DefautNoCaisseExecutant
        ref.Text = Me.CCAM_DateReference.ToString("dd/MM/yyyy")
		
		'nombre de lignes effectives dans la grille
		ligne_ec = 0
		
		' Loading is deferred to the first Timer1 tick, so Load returns before the referential is
		' queried.
		Timer1.Enabled = True
	End Sub
	
	Private Sub CCAMdetail_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub
	
	Private Sub CCAMdetail_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		
		Dim lret As Integer
        Dim la_valeur As String

		'sauvegarde de la position / dimensions de la fenetre

        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then

            'sauvegarde la dimension de la fenetre
            la_valeur = Trim(Str(Me.Width))
            lret = DeclareCS32.WritePrivateProfileString("CCAMdetail", "widthn", la_valeur, Me.CCAM_TcsoinIni)

            la_valeur = Trim(Str(Me.Height))
            lret = DeclareCS32.WritePrivateProfileString("CCAMdetail", "heightn", la_valeur, Me.CCAM_TcsoinIni)

            'sauvegarde de la position de la fenetre
            la_valeur = Trim(Str(Me.Top))
            lret = DeclareCS32.WritePrivateProfileString("CCAMdetail", "topn", la_valeur, Me.CCAM_TcsoinIni)

            la_valeur = Trim(Str(Me.Left))
            lret = DeclareCS32.WritePrivateProfileString("CCAMdetail", "leftn", la_valeur, Me.CCAM_TcsoinIni)
		End If
	
	End Sub
	
	Private Sub phase_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles phase.SelectedIndexChanged
        'boutons "modification" et "annulation de modification" invalidés
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub

    Private Sub ref_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ref.TextChanged
        ' The text returned by trtdatechange replaces the typed text before the stale-grid
        ' handling below.
        ref.Text = trtdatechange(ref)
        'boutons "modification" et "annulation de modification" invalidés
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on a timer tick and is also called directly after each edit; it validates the inputs,
    ''' then rebuilds the whole grid from the referential.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        Dim trouve As String

        ' The timer is turned off first, so each enabling produces a single refresh.
        Timer1.Enabled = False
        ' The act code must be 1 to 7 characters long; otherwise the form closes without loading
        ' anything.
        If Len(CCAM_CodeActe) = 0 Or Len(CCAM_CodeActe) > 7 Then
            MsgBox("Le code Acte '" & CCAM_CodeActe & "' est invalide." & vbCrLf & _
            "(Longueur nulle ou supérieure à 7)", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
            Me.Close()
            Return
        End If

        '----------------------------------------------------
        'Gestion de la grille d'affichage
        '----------------------------------------------------
        InitialiserGrid()

        ' Restoring the default fund fires caisse_TextChanged, which enables Actualiser so the
        ' user can retry.
        If Len(caisse.Text) = 0 Or Not IsNumeric(caisse.Text) Then
            MsgBox("Le numéro de caisse spécifié est invalide : affichage du détail impossible", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
            caisse.Text = Me.CCAM_DefautNoCaisseExecutant
            Exit Sub
        End If

        ' A date must also be at least 8 characters long, so "1/2/24" is rejected even though
        ' IsDate accepts it.
        If Len(ref.Text) < 8 Or Not IsDate(ref.Text) Then
            MsgBox("La date de référence spécifiée est invalide : affichage du détail impossible", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
            ref.Text = Me.CCAM_DateReference.ToString("dd/MM/yyyy")
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        setDonneesGenerales(caisse.Text, ref.Text)
        ' The activity code is the first character of the combo text "code - libellé"; on the
        ' first tick the combo is empty and an empty code is passed, until ChargerValeursCombos
        ' sets the defaults.
        setDonneesActe(CCAM_CodeActe, Microsoft.VisualBasic.Left(activite.Text, 1), phase.Text)

        'vérification de la présence de l'acte dans le referentiel CCAM
        trouve = RechercherValeurCCAM("CCAM-1", "Existence du code de l'acte", False)

        ' The CCAM-1 lookup yields "O" when the act exists; any other result stops the loading,
        ' and only the empty grid remains.
        If trouve <> "O" Then
            MsgBox("L'acte n'a pas été trouvé dans le référentiel CCAM", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else

            'si le référentiel a été déjà affiché : ne pas recharger les combos
            If deja_passe = False Then
                ' A failed combo load ends the tick with deja_passe still False, so the next tick
                ' tries again.
                If ChargerValeursCombos() = False Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
                deja_passe = True
            End If

            '----------------------------------------------------
            'RECUPERATION DES VALEURS CCAM par rapport aux spécifications d'affichage
            '----------------------------------------------------

            'Regroupements
            trouve = RechercherValeurCCAM("CCAM-2", "Activités applicables", False)
            trouve = RechercherValeurCCAM("CCAM-3", "Codes extension documentaire", False)

            'Nombre max. de phases de traitement (CCAM-4a) sert pour les combos
            trouve = RechercherValeurCCAM("CCAM-4a", "Nbre max. de phases de traitement", False)

            trouve = RechercherValeurCCAM("CCAM-5", "Code structuré de l'acte", False)

            'NOTIONS MODIFICATEURS  NON SAISISSABLE
            trouve = RechercherValeurCCAM("CCAM-6", "Modificateurs applicables", False)

            'Libellés de l'acte
            trouve = RechercherValeurCCAM("CCAM-7", "Libellé court", False)
            trouve = RechercherValeurCCAM("CCAM-8", "Libellé long", False)

            trouve = RechercherValeurCCAM("CCAM-9", "Type d'acte", False)
            trouve = RechercherValeurCCAM("CCAM-9.1", "Procédures incluant l'acte", False)

            'Notes
            trouve = RechercherValeurCCAM("CCAM-10", "Conditions générales", False)
            trouve = RechercherValeurCCAM("CCAM-11", "Notes", False)
            trouve = RechercherValeurCCAM("CCAM-12", "Catégorie médicale", False)

            'Actes associés
            trouve = RechercherValeurCCAM("CCAM-13", "Actes pouvant être associés", False)
            trouve = RechercherValeurCCAM("CCAM-14", "Actes incompatibles", False)
            'ACTES NON CODES: CCAM-16 
            trouve = RechercherValeurCCAM("CCAM-15", "Sexe compatible", False)
            trouve = RechercherValeurCCAM("CCAM-16a", "Arborescence", False)

            'Dates d'effet
            trouve = RechercherValeurCCAM("CCAM-18", "Date de création", False)
            trouve = RechercherValeurCCAM("CCAM-19", "Date de fin", False)

            'Numéros de recommandations médicales
            trouve = RechercherValeurCCAM("CCAM-20", "Numéros de recommandations médicales", False)

            trouve = RechercherValeurCCAM("CCAM-22", "Admission au remboursement", False)
            trouve = RechercherValeurCCAM("CCAM-24", "Acte soumis à entente préalable", False)
            trouve = RechercherValeurCCAM("CCAM-25", "Codes d'éxo. du Ticket Modérateur", False)

            trouve = RechercherValeurCCAM("CCAM-30.1", "Natures d'assurance permises", False)

            'Spécialités autorisées à exécuter l'acte
            trouve = RechercherValeurCCAM("CCAM-32a", "Spécialités autorisées à exécuter l'acte", False)

            '-----------------------------------------------------------------------
            'partie honoraires
            '-----------------------------------------------------------------------
            trouve = RechercherValeurCCAM("CCAM-37", "Prix unitaire de base" & vbCrLf & "(En centimes d'Euros)", True, 2)
            trouve = RechercherValeurCCAM("CCAM-39", "Supplément de charge en cabinet" & vbCrLf & "(En centimes d'Euros)", True, 2)

            'Nécessité d'un agrément radio
            trouve = RechercherValeurCCAM("CCAM-40a", "Nécessité d'un agrément radio", False)

            trouve = RechercherValeurCCAM("CCAM-41", "Frais de déplacement autorisés", False)
            trouve = RechercherValeurCCAM("CCAM-42", "Code regroupement", True)

            '-----------------------------------------------------------------------
            'partie implantologie
            '-----------------------------------------------------------------------
            trouve = RechercherValeurCCAM("CCAM-43a", "Acte dentaire (Nbre min. de dents)", False)
            trouve = RechercherValeurCCAM("CCAM-44", "Dents incompatibles", False)

            '-----------------------------------------------------------------------
            'partie modificateurs
            '-----------------------------------------------------------------------
            trouve = RechercherValeurCCAM("CCAM-45", "Age minimum", False)
            trouve = RechercherValeurCCAM("CCAM-46", "Age maximum", False)

            trouve = RechercherValeurCCAM("CCAM-47a", "Majoration de prix unitaire pour DOM" & vbCrLf & "(Coeff. ou taux en millièmes)", True, 2)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The grid now matches the displayed settings, so refreshing is disabled and the edit
        ' buttons wait for a cell click.
        actualiser.Enabled = False
        btnmod.Enabled = False
        btnann.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds the five columns and resets ligne_ec, so the next AjouterLigneGrid writes to row 0.
    ''' </summary>
    Public Sub InitialiserGrid()
        Dim indice As Short
        ligne_ec = 0

        Grid.Rows.Clear()
        Grid.Columns.Clear()

        indice = 0
        Grid.Columns.Add("col" & Trim(Str(indice)), "Code")
        indice = 1
        Grid.Columns.Add("col" & Trim(Str(indice)), "Description")
        indice = 2
        Grid.Columns.Add("col" & Trim(Str(indice)), "Valeur")
        indice = 3
        Grid.Columns.Add("col" & Trim(Str(indice)), "Mod?")
        indice = 4
        Grid.Columns.Add("col" & Trim(Str(indice)), "Date d'effet")
        Grid.Set_Colwidth(0, 60)
        Grid.Set_Colwidth(1, 197)
        Grid.Set_Colwidth(2, 256)
        ' A width of 0 hides the "Mod?" column, yet Grid_CellClick still reads its "Oui" value.
        Grid.Set_Colwidth(3, 0)
        Grid.Set_Colwidth(4, 69)

    End Sub

    ''' <summary>
    ''' Appends one row and fills the five cells; all parameters are ByRef, so clamping nbrelig
    ''' below changes the caller's variable.
    ''' </summary>
    Public Sub AjouterLigneGrid(ByRef id As String, ByRef des As String, ByRef valeur As String, ByRef modif As String, ByRef datmod As String, ByRef nbrelig As Integer, ByRef couleur As Integer)
        Dim col As Short
        Dim ligdeb As Integer

        ligne_ec = ligne_ec + 1
        Grid.Rows.Add()

        'positionnement sur le dernière ligne
        ligdeb = ligne_ec - 1

        'Colonne Code Id
        col = 0
        Grid.Rows(ligdeb).Cells(col).Style.Alignment = DataGridViewContentAlignment.TopLeft
        Grid.Rows(ligdeb).Cells(col).Value = id

        'Colonne description
        col = 1
        Grid.Rows(ligdeb).Cells.Item(col).Style.Alignment = DataGridViewContentAlignment.TopLeft
        Grid.Rows(ligdeb).Cells(col).Value = des
        'couleur de "retour" pour la "valeur"
        If couleur <> 0 Then
            Grid.Rows(ligdeb).Cells.Item(col).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.Color.White
		End If
		
        'Colonne valeur associée
        col = 2
        Grid.Rows(ligdeb).Cells.Item(col).Style.Alignment = DataGridViewContentAlignment.TopLeft
        Grid.Rows(ligdeb).Cells(col).Value = valeur
        'couleur de "retour" pour la "valeur"
        If couleur <> 0 Then
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.Color.White
		End If

        'Colonne données modifiables
        col = 3
        Grid.Rows(ligdeb).Cells.Item(col).Style.Alignment = DataGridViewContentAlignment.TopLeft
        Grid.Rows(ligdeb).Cells(col).Value = modif
        'couleur de "retour" pour la "valeur"
        If couleur <> 0 Then
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.Color.White
		End If
		
        'Colonne date de mod
        col = 4
        Grid.Rows(ligdeb).Cells.Item(col).Style.Alignment = DataGridViewContentAlignment.TopLeft
        Grid.Rows(ligdeb).Cells(col).Value = datmod
        'couleur de "retour" pour la "valeur"
        If couleur <> 0 Then
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            Grid.Rows(ligdeb).Cells(col).Style.BackColor = System.Drawing.Color.White
        End If

        ' With nbrelig = 0 the height is one line per started 40 characters of the trimmed value,
        ' capped at 15; for example, 95 characters gives 95, 55, 15, -25, that is 3 lines, and 240
        ' * 3 / 15 = 48 pixels.
        If nbrelig = 0 Then
            'determination du nombre de lignes necessaires pour l'affichage
            'de la valeur
            Dim lon As Integer
            Dim nblig As Integer
            lon = Len(Trim(valeur)) : nblig = 0
            ' The loop runs at least once, so an empty value still gets one line, that is 16
            ' pixels.
            Do
                nblig = nblig + 1
                lon = lon - 40
            Loop While lon > 0
            If nblig > 15 Then nblig = 15

            Grid.Rows(ligdeb).Height = 240 * nblig / 15
        Else
            ' An explicit line count is capped at 15 lines too, so a row is never taller than 240
            ' pixels.
            If nbrelig > 15 Then nbrelig = 15
            Grid.Rows(ligdeb).Height = 240 * nbrelig / 15
        End If


    End Sub

    ''' <summary>
    ''' Looks up one code at the date in ref.Text, adds the matching row and returns the library's
    ''' result unchanged; callers use it only for the CCAM-1 existence test.
    ''' </summary>
    Public Function RechercherValeurCCAM(ByRef codeccam As String, ByRef libelleccam As String, ByRef ccam_modifiable As Boolean, Optional ByVal lignesaffichees As Integer = 0) As String

        Dim modif As String
        Dim valeur, datemodif As String
        Dim rc As String
        Dim var_act As Boolean
        Dim valeurdefaut As Boolean


        'recherche de la valeur CCAM associée
        valeurdefaut = False
        datemodif = ""
        valeur = ""
        rc = getValeurCCAM_Recherche(codeccam, ref.Text, var_act, valeur, valeurdefaut, datemodif)

        ' When var_act comes back True, a non-empty value is shown in pink, not modifiable, with
        ' no date, and an empty value adds no row at all.
        If var_act = True Then
            If valeur.Length > 0 Then
                'on n'a pas trouvé la valeur recherche... 
                'mais la "bonne" a été trouvée
                If valeurdefaut = False Then lignesaffichees = 0
                AjouterLigneGrid(codeccam, libelleccam, valeur, "Non", "", lignesaffichees, RGB(255, 192, 192)) 'couleur : donnée non disponible
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            RechercherValeurCCAM = rc
            Exit Function
        End If

        Dim ajout As String
        Dim coul As Integer
        coul = 0
        ' Modifiable rows are light green, bright green when a modification date exists; such rows
        ' also enable btnann in Grid_CellClick, while non-modifiable rows stay white.
        If ccam_modifiable = True Then
            ajout = "Oui"
            coul = RGB(192, 255, 192) 'couleur : donnée modifiable
            If Len(datemodif) > 0 Then coul = RGB(0, 255, 0)

        Else
            ajout = "Non"
        End If
        AjouterLigneGrid(codeccam, libelleccam, valeur, ajout, datemodif, lignesaffichees, coul)

        RechercherValeurCCAM = rc

    End Function

    ''' <summary>
    ''' Refills the activity and phase combos for the act at the date in ref.Text, falling back to
    ''' the first entry when a default is missing; it returns False when the library yields no
    ''' association list or a phase count of -1.
    ''' </summary>
    Public Function ChargerValeursCombos() As Boolean
        Dim lesassociations As List(Of interface_entree_CCAM.infosAssociation)
        Dim i As Integer
        Dim nb As Integer


        activite.Items.Clear()
        phase.Items.Clear()

        ' The library context is reset to the default activity and phase before listing the
        ' associations.
        setDonneesActe(Me.CCAM_CodeActe, Me.CCAM_DefautCodeActivite, Me.CCAM_DefautCodePhase)

        '-----------------------------------------------------------------------------------------
        ' BOUCLE D'ALIMENTATION DE LA LISTE DEROULANTE des activites
        ' Les activites se repetent pour chaque date d'effet
        ' On ne recupere que celles qui sont actives a la date de dernier acces
        '-----------------------------------------------------------------------------------------

        'boucle d'alimentation des combos
        lesassociations = getListeAssociationsActe(ref.Text)
        If lesassociations Is Nothing Then
            Return False
        End If

        'lesassociations contient la liste des associations actives à la date de référence
        For i = 0 To lesassociations.Count - 1
            ' Items read "code - libellé"; the Left(..., 1) calls elsewhere take the first
            ' character as the activity code.
            activite.Items.Add(lesassociations(i).code & " - " & lesassociations(i).libelle)
            'pointage sur l'activité par defaut
            If Trim(lesassociations(i).code) = Me.CCAM_DefautCodeActivite Then
                activite.SelectedIndex = i
            End If
        Next i

        ''''''traitement si pas d'activité par défaut
        If activite.SelectedIndex = -1 Then
            activite.SelectedIndex = 0

            ' The library context is switched to the activity actually selected, so the message
            ' and later lookups agree.
            setDonneesActe(Me.CCAM_CodeActe, Microsoft.VisualBasic.Left(activite.Text, 1), Me.CCAM_DefautCodePhase)

            MsgBox("L'activité '" & Me.CCAM_DefautCodeActivite & "' n 'est pas associée à l'acte '" & Me.CCAM_CodeActe & "' dans le référentiel CCAM : " & vbCrLf & _
            "L'activité prise en compte pour l'affichage sera l'activité '" & Microsoft.VisualBasic.Left(activite.Text, 1) & "'", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
        End If

        'Nombre max. de phases de traitement (CCAM-4a)
        '---------------------------------------------
        nb = getNbPhasesDeTraitement(ref.Text)
        If nb = -1 Then Return False

        '-----------------------------------------------------------------------------------------
        ' BOUCLE D'ALIMENTATION DE LA LISTE DEROULANTE des phases
        ' Les phases se repetent pour chaque date d'effet
        ' ON NE PREND QUE LES PHASES VALIDES A LA DERNIERE DATE DE TRAITEMENT
        '-----------------------------------------------------------------------------------------

        'alimentation de la liste initiale
        For i = 0 To nb - 1
            phase.Items.Add(CStr(i))
            ' Val of an empty or non-numeric default gives 0, so phase "0" is then selected with
            ' no warning; a default of nb or more leaves nothing selected and triggers the message
            ' below.
            If Val(CCAM_DefautCodePhase) = i Then phase.SelectedIndex = i
        Next i

        ''''''traitement si pas de phase par défaut
        If phase.SelectedIndex = -1 Then
            phase.SelectedIndex = 0
            MsgBox("La phase '" & Me.CCAM_DefautCodePhase & "' n 'est pas associée à l'acte '" & Me.CCAM_CodeActe & "' dans le référentiel CCAM : " & vbCrLf & _
            "La phase prise en compte pour l'affichage sera la phase '" & Microsoft.VisualBasic.Left(phase.Text, 1) & "'", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "FISI - Gestion de la CCAM")
        End If

        'assurer compatibilité avec les 2 combos
        If activite.SelectedIndex = -1 Then
            activite.SelectedIndex = 0
            setDonneesActe(Me.CCAM_CodeActe, Microsoft.VisualBasic.Left(activite.Text, 1), Microsoft.VisualBasic.Left(phase.Text, 1))
        End If

        Return True

    End Function

    Private Sub grid_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellClick
        ' Errors here, for example from an empty cell value, are ignored, so a click never raises.
        On Error Resume Next
        ' Header clicks come with RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        If Grid.Rows(e.RowIndex).Cells.Item(3).Value = "Oui" Then 'si donnee modifiable
            ' While Actualiser is enabled, the grid does not match the combos, fund or date, so
            ' editing is refused until the display is refreshed.
            If actualiser.Enabled = True And Me.CCAM_bAvecModification = True Then
                MsgBox("Les valeurs affichées ne correspondent pas aux spécifications d'affichage actuelles." & vbCrLf & "Vous devez appuyer sur le bouton 'Actualiser l'affichage' si vous désirez modifier cette donnée...", vbInformation + vbOKOnly, "FISI - Gestion de la CCAM")
                btnmod.Enabled = False
                btnann.Enabled = False
            Else
                btnmod.Enabled = True
                ' Reverting is allowed only when the date column shows an existing modification.
                If Len(Grid.Rows(e.RowIndex).Cells.Item(4).Value) > 0 Then
                    btnann.Enabled = True
                Else
                    btnann.Enabled = False
                End If
            End If
        Else
            btnmod.Enabled = False
            btnann.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens a new CCAMdetailChamp dialog showing the row's code, description and full value,
    ''' useful when the value is too long for the cell.
    ''' </summary>
    Private Sub Grid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellDoubleClick
        Dim unechampform As CCAMdetailChamp
        Dim code As String

        unechampform = New CCAMdetailChamp

        If e.RowIndex >= 0 Then
            code = Grid.Rows(e.RowIndex).Cells.Item(0).Value
            unechampform.Champ = code & " : " & Grid.Rows(e.RowIndex).Cells.Item(1).Value
            unechampform.valeur = Grid.Rows(e.RowIndex).Cells.Item(2).Value
            unechampform.ShowDialog()
        End If

        unechampform = Nothing

    End Sub

    Private Sub Grid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Grid.KeyPress
        ' Pressing Enter on the current cell opens the same detail dialog as a double click.
        If e.KeyChar = Chr(Keys.Enter) Then
            If Grid.CurrentCell IsNot Nothing Then
                Grid_CellDoubleClick(Grid, New System.Windows.Forms.DataGridViewCellEventArgs(Grid.CurrentCell.ColumnIndex, Grid.CurrentCell.RowIndex))
            End If
        End If
    End Sub

    Private Sub Grid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellContentClick

    End Sub
End Class
