' Windows form that shows CCAM referential values for a fund number (caisse) and a reference date
' (ref) in a five-column grid, one tab at a time: general values, modifier values, grouping codes
' or unplanned-association values. Timer1_Tick is the single refresh path. It rebuilds the grid
' with InitialiserGrid, validates the two inputs and passes them to interface_entree_CCAM, then
' fills rows through RechercherValeurCCAM and AjouterLigneGrid, which share the ligne_ec row
' counter. Changing an input disables the edit buttons and enables actualiser until the next
' refresh, and grid_CellClick uses that state to decide whether a row may be edited or reverted.
' Edits go through modal dialogs or cancellation calls, and each one is followed by a direct
' Timer1_Tick call; Option Compare Text makes the code and "Oui" string tests case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports TransCAM_Library

''' <summary>
''' Window size and position are kept in the CCAM_TcsoinIni file under the section CCAMdonnees. The
''' edit buttons are shown only when CCAMrecherche.CCAM_bAvecModification is set at load.
''' </summary>
Friend Class CCAMdonnees
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Used only as the defaults for the saved width and height read in CCAMdonnees_Load.
	''' </summary>
	Const MIN_WIDTH As Short = 622
	Const MIN_HEIGHT As Short = 433

	''' <summary>
	''' Number of rows added since the last InitialiserGrid. AjouterLigneGrid uses this value minus
	''' one as the index of the new row, so after a reset rows must only be added through that
	''' method.
	''' </summary>
	Private ligne_ec As Integer
	''' <summary>
	''' Selected tab index: 0 general, 1 modifiers, 2 grouping codes, 3 associations. It is set by
	''' TabControl1_SelectedIndexChanged and chooses the column headers in InitialiserGrid, the rows
	''' in Timer1_Tick and the action of both edit buttons.
	''' </summary>
	Private optionec As Short
    ''' <summary>
    ''' Gate for modif_SelectedIndexChanged. It stays False until ChargerValeursCombos has filled
    ''' the modifier list, so adding entries cannot start a refresh.
    ''' </summary>
    Private modificateurs_ok As Boolean
    ''' <summary>
    ''' Gate for assoc_SelectedIndexChanged. It is set only after the first entry of assoc has been
    ''' selected, so that initial selection never starts a refresh.
    ''' </summary>
    Private associations_ok As Boolean
    ''' <summary>
    ''' While True, TabControl1_SelectedIndexChanged ignores tab changes. CCAMdonnees_Load sets it
    ''' back to False before scheduling the first refresh.
    ''' </summary>
    Public enchargement As Boolean = False
    Private Sub actualiser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles actualiser.Click
        ' Errors are ignored here. An unparsable date leaves ref.Text as typed and still goes on
        ' to the refresh; a valid date is rewritten through CDate, which raises ref_TextChanged.
        On Error Resume Next
        ref.Text = CDate(ref.Text)
        ChargerValeursCombos()
        ' The timer works as a one-shot because Timer1_Tick disables it first. This schedules a
        ' single refresh for when the event loop next runs.
        Timer1.Enabled = True
    End Sub

    Private Sub assoc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles assoc.SelectedIndexChanged
        ' The edit buttons are disabled because any selected row belongs to the previous
        ' association type. The grid is then rebuilt at once.
        If associations_ok Then
            btnmod.Enabled = False
            btnann.Enabled = False
            Timer1_Tick(Timer1, New System.EventArgs())
        End If
    End Sub

	''' <summary>
	''' On the grouping-code tab, this cancels every added code after confirmation. On the other
	''' tabs, it reverts the selected row's value, which grid_CellClick allows only for an editable
	''' row that has a modification date.
	''' </summary>
	Private Sub btnann_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnann.Click
        Dim msg As String
        Dim r As MsgBoxResult

        If optionec = 2 Then
            msg = "Confirmez-vous la suppression de tous les codes regroupement" & vbCrLf
            msg = msg & "qui ont été ajoutés au référentiel CCAM?"
            r = MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "FISI - Gestion de la CCAM")
            If r = MsgBoxResult.Yes Then
                ' A False return leaves both the grid and the save flag untouched.
                If Not interface_entree_CCAM.annulerModificationDonnee("TB13-1") Then
                    Exit Sub
                End If
                ' Marks the referential as changed. The flag is set only after the cancellation
                ' call has returned True.
                structures_variables_globales_interface.CCAM_ReferentielAsauver = True
                grid.Rows.Clear()
                Timer1_Tick(Timer1, New System.EventArgs())
            End If
        Else
            ' Needs a selected row because SelectedRows(0) is read. On these tabs the button is
            ' enabled only from grid_CellClick, after a row has been clicked.
            If interface_entree_CCAM.annulerModificationDonneeTB(grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value) Then
                structures_variables_globales_interface.CCAM_ReferentielAsauver = True
                Timer1_Tick(Timer1, New System.EventArgs())
            End If
        End If
	End Sub
	
	''' <summary>
	''' On the grouping-code tab, opens the dialog that adds a code at the reference date.
	''' Elsewhere, opens the numeric entry dialog for the selected row's code. The six codes handled
	''' below are exactly the ones Timer1_Tick marks as modifiable; any other code does nothing.
	''' </summary>
	Private Sub btnmod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnmod.Click
		Dim code As Object
		If optionec = 2 Then
            ' The dialog gets the reference date as text. Afficher is called before ShowDialog,
            ' which blocks until the dialog closes.
            CCAMnouveauRegroupement.date_effet = ref.Text
            CCAMnouveauRegroupement.Afficher()
            CCAMnouveauRegroupement.ShowDialog()
            CCAMnouveauRegroupement = Nothing
            ' The refresh after the dialog closes shows any code that was added.
            Timer1_Tick(Timer1, New System.EventArgs())
		Else
			' Requires a selected row, which grid_CellClick guarantees before it enables this
			' button on these tabs.
			code = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
			If code = "TB07-1" Then
                CCAMsaisieNumerique.libelle_origine = "Seuil d'éxonération du ticket modérateur" & vbCrLf & "(en centimes d'Euros) :"
                ' Cell 2 holds the displayed value. It is passed unchanged for the two amount
                ' codes TB07-1 and TB12-1.
                CCAMsaisieNumerique.valeur_origine = grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value
                CCAMsaisieNumerique.date_effet = ref.Text
                ' Every branch limits the entry to at most 7 characters.
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            ElseIf code = "TB12-1" Then
                CCAMsaisieNumerique.libelle_origine = "Forfait applicable pour des PS non conventionnés" & vbCrLf & "(en centimes d'Euros) :"
                CCAMsaisieNumerique.valeur_origine = grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            ElseIf code = "TB12-2" Then
                CCAMsaisieNumerique.libelle_origine = "Taux de réduction applicable à la base de remboursement (BR)" & vbCrLf & "pour des PS non conventionnés (en millièmes) :"
                ' VB.Val keeps only the leading number before the value reaches the dialog. For
                ' example, "150 abc" becomes "150" and an empty cell becomes "0".
                CCAMsaisieNumerique.valeur_origine = CStr(VB.Val(grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value))
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            ElseIf code = "TB11-1" Then
                CCAMsaisieNumerique.libelle_origine = "Forfait associé à un modificateur" & vbCrLf & "(en centimes d'Euros) :"
                CCAMsaisieNumerique.valeur_origine = CStr(VB.Val(grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value))
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            ElseIf code = "TB02-1" Then
                CCAMsaisieNumerique.libelle_origine = "Règle tarifaire pour une association non prévue" & vbCrLf & "(en millièmes) :"
                CCAMsaisieNumerique.valeur_origine = CStr(VB.Val(grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value))
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            ElseIf code = "TB11-2" Then
                CCAMsaisieNumerique.libelle_origine = "Taux associé à un modificateur (en millièmes) :"
                CCAMsaisieNumerique.valeur_origine = CStr(VB.Val(grid.Rows(grid.SelectedRows(0).Index).Cells(2).Value))
                CCAMsaisieNumerique.date_effet = ref.Text
                CCAMsaisieNumerique.longueur_max = 7
                CCAMsaisieNumerique.code_ccam = grid.Rows(grid.SelectedRows(0).Index).Cells(0).Value
                CCAMsaisieNumerique.Afficher()
                CCAMsaisieNumerique.ShowDialog()
                CCAMsaisieNumerique = Nothing
                Timer1_Tick(Timer1, New System.EventArgs())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any change to the fund number makes the displayed rows stale. Editing is blocked and
    ''' actualiser is offered until Timer1_Tick runs and disables it again.
    ''' </summary>
    Private Sub caisse_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caisse.TextChanged
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Closing raises CCAMdonnees_FormClosed, which stores the window geometry.
        Me.Close()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        interface_entree_CCAM.CCAM_AffichageVersionReferentiel()
    End Sub

    ''' <summary>
    ''' Restores the saved geometry and fills the inputs from the CCAMrecherche defaults. It then
    ''' loads the combos and schedules the first refresh through Timer1, so the refresh runs after
    ''' loading has finished.
    ''' </summary>
    Private Sub CCAMdonnees_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' GetPrivateProfileInt returns the given default (MIN_WIDTH, MIN_HEIGHT, 67 or 3) when the
        ' key is missing.
        Me.Width = DeclareCS32.GetPrivateProfileInt("CCAMdonnees", "widthn", MIN_WIDTH, CCAMrecherche.CCAM_TcsoinIni)
        Me.Height = DeclareCS32.GetPrivateProfileInt("CCAMdonnees", "heightn", MIN_HEIGHT, CCAMrecherche.CCAM_TcsoinIni)
        Me.Top = DeclareCS32.GetPrivateProfileInt("CCAMdonnees", "topn", 67, CCAMrecherche.CCAM_TcsoinIni)
        Me.Left = DeclareCS32.GetPrivateProfileInt("CCAMdonnees", "leftn", 3, CCAMrecherche.CCAM_TcsoinIni)
        ' Setting caisse and ref here raises their TextChanged handlers, which enable actualiser.
        ' The refresh in Timer1_Tick turns it off again.
        caisse.Text = CCAMrecherche.CCAM_DefautNoCaisseExecutant
        ' The association label and combo share the position of the modifier ones.
        ' TabControl1_SelectedIndexChanged makes at most one of the two pairs visible.
        lblassoc.Top = lblmodif.Top
        lblassoc.Left = lblmodif.Left
        assoc.Top = modif.Top
        assoc.Left = modif.Left
        If CCAMrecherche.CCAM_bAvecModification Then
            btnmod.Visible = True
            btnann.Visible = True
        Else
            btnmod.Visible = False
            btnann.Visible = False
        End If
        ' Shown as dd/MM/yyyy, the same format Timer1_Tick restores when the typed date is
        ' invalid.
        ref.Text = CCAMrecherche.CCAM_DateReference.ToString("dd/MM/yyyy")
        ligne_ec = 0
        ' Cleared before ChargerValeursCombos runs, so filling the list cannot reach
        ' modif_SelectedIndexChanged too early.
        modificateurs_ok = False
        ChargerValeursCombos()
        enchargement = False
        Timer1.Enabled = True
    End Sub

    Private Sub CCAMdonnees_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim s As String
        Dim retour As Integer
        ' Geometry is saved only in the Normal state. A minimized or maximized form keeps the last
        ' normal values in the ini file.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before a positive number (Str(622) is " 622"). Trim removes
            ' that space before the value is written.
            s = VB.Trim(Str(Me.Width))
            retour = DeclareCS32.WritePrivateProfileString("CCAMdonnees", "widthn", s, CCAMrecherche.CCAM_TcsoinIni)
            s = VB.Trim(Str(Me.Height))
            retour = DeclareCS32.WritePrivateProfileString("CCAMdonnees", "heightn", s, CCAMrecherche.CCAM_TcsoinIni)
            s = VB.Trim(Str(Me.Top))
            retour = DeclareCS32.WritePrivateProfileString("CCAMdonnees", "topn", s, CCAMrecherche.CCAM_TcsoinIni)
            s = VB.Trim(Str(Me.Left))
            retour = DeclareCS32.WritePrivateProfileString("CCAMdonnees", "leftn", s, CCAMrecherche.CCAM_TcsoinIni)
        End If
    End Sub

    Private Sub modif_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modif.SelectedIndexChanged
        ' The new modifier is read from modif.Text by Timer1_Tick in its optionec 1 case.
        If modificateurs_ok Then
            btnmod.Enabled = False
            btnann.Enabled = False
            Timer1_Tick(Timer1, New System.EventArgs())
        End If
    End Sub

    Private Sub ref_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ref.TextChanged
        ' The text is passed through trtdatechange and written back. The displayed rows then count
        ' as stale, exactly as after a fund number change.
        ref.Text = interface_entree_generale_librairie.trtdatechange(ref)
        btnmod.Enabled = False
        btnann.Enabled = False
        actualiser.Enabled = True
    End Sub

    ''' <summary>
    ''' Central refresh, called by the timer and directly by handlers and by the code that runs
    ''' after dialogs. It disables the timer first so a pending tick does not repeat the work.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim resultat As String

        Timer1.Enabled = False

        ' Columns and rows are rebuilt before validation, so an invalid input leaves an empty grid
        ' with headers only.
        InitialiserGrid()
        grid.Enabled = True

        ' An empty or non-numeric fund number is reset to the default, and the refresh stops. The
        ' reset raises caisse_TextChanged, which enables actualiser again.
        If Len(caisse.Text) = 0 Or VB.IsNumeric(caisse.Text) = False Then
            MsgBox("Le numéro de caisse spécifié est invalide : affichage du détail impossible", MsgBoxStyle.Exclamation, "FISI - Gestion de la CCAM")
            caisse.Text = CCAMrecherche.CCAM_DefautNoCaisseExecutant
            Exit Sub
        End If
        ' Dates shorter than 8 characters are rejected even when IsDate accepts them; for example,
        ' "1/2/24" has only 6 characters.
        If Len(ref.Text) < 8 Or VB.IsDate(ref.Text) = False Then
            MsgBox("La date de référence spécifiée est invalide : affichage du détail impossible", MsgBoxStyle.Exclamation, "FISI - Gestion de la CCAM")
            ref.Text = CCAMrecherche.CCAM_DateReference.ToString("dd/MM/yyyy")
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'On initialise les valeurs du contexte de travail sur le REFERENTIEL
        interface_entree_CCAM.setDonneesGenerales(caisse.Text, ref.Text)
        ' Rows appear in the order of the calls below. The values returned by RechercherValeurCCAM
        ' are not used.
        Select Case optionec
            Case 0
                resultat = RechercherValeurCCAM("TB07-1", "Seuil d'éxonération du ticket modérateur (en centimes d'Euros)", True, 2)
                ' Places the public-holiday row right after TB07-1, or adds nothing if the check
                ' reports an error.
                AfficherJourFerie()
                resultat = RechercherValeurCCAM("TB12-1", "Forfait applicable pour des PS non conventionnés (en centimes d'Euros)", True, 2)
                resultat = RechercherValeurCCAM("TB12-2", "Taux de réduction applicable à la base de remboursement (BR) pour des PS non conventionnés (en millièmes)", True, 3)
                resultat = RechercherValeurCCAM("TB15-2", "Nombre de modificateurs transmissibles à l'AMC", False, 2)
                resultat = RechercherValeurCCAM("TB19-1", "Nombre de modificateurs tarifant", False)
                resultat = RechercherValeurCCAM("TB20-1", "Codes 'Associations non prévues' utilisables conjointement.", False)
                ' Fixed informational row in light red, marked non-modifiable, with automatic
                ' height.
                AjouterLigneGrid("TB21-1", "Liste des mots-clés", "[Voir les zones 'mots-clés' de l'écran de recherche CCAM]", "Non", "", 0, &HC0C0FF)
                btnmod.Enabled = False
                btnann.Enabled = False
            Case 1
                ' The chosen modifier is passed on before the TB06 to TB15 lookups and the
                ' compatibility rows.
                interface_entree_CCAM.setTypeModificateurs(modif.Text)
                resultat = RechercherValeurCCAM("TB06-1", "Age minimum pour un code modificateur", False)
                resultat = RechercherValeurCCAM("TB06-2", "Age maximum pour un code modificateur", False)
                AfficherModificateursCompatibles()
                resultat = RechercherValeurCCAM("TB10-1", "Top contrôle de cohérence d'un modificateur", False, 2)
                resultat = RechercherValeurCCAM("TB10-2", "Top présence multiple d'un modificateur", False)
                resultat = RechercherValeurCCAM("TB11-1", "Forfait associé à un modificateur (en centimes d'Euros)", True, 2)
                resultat = RechercherValeurCCAM("TB11-2", "Taux associé à un modificateur (en millièmes)", True, 2)
                resultat = RechercherValeurCCAM("TB15-1", "Modificateur pour l'Assurance Maladie Complémentaire (AMC)", False, 2)
                btnmod.Enabled = False
                btnann.Enabled = False
            Case 2
                ' Adding a code is always possible on this tab. Cancelling all additions is
                ' allowed only when at least one listed code is marked as modified.
                If ChargerCodesRegroupement() = True Then
                    btnmod.Enabled = True
                    btnann.Enabled = True
                Else
                    btnmod.Enabled = True
                    btnann.Enabled = False
                End If
                grid.Enabled = True
            Case 3
                interface_entree_CCAM.setTypeAssociations(assoc.Text)
                resultat = RechercherValeurCCAM("TB02-1", "Règle tarifaire pour association non prévue", True, 2)
                btnmod.Enabled = False
                btnann.Enabled = False
        End Select
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The grid now matches the inputs. grid_CellClick reads this disabled state before it
        ' allows editing.
        actualiser.Enabled = False
        ' No row stays selected. On tabs 0, 1 and 3, btnmod and btnann therefore stay disabled
        ' until a row is clicked.
        grid.ClearSelection()
    End Sub

    ''' <summary>
    ''' Removes every column and row and recreates five columns named col0 to col4. Only the headers
    ''' of columns 1 and 2 depend on optionec; the widths are the same for all tabs. Resetting
    ''' ligne_ec here keeps it equal to the row count.
    ''' </summary>
    Public Sub InitialiserGrid()
        Dim i As Short
        ligne_ec = 0
        i = 0
        grid.Columns.Clear()
        grid.Rows.Clear()
        grid.Columns.Add("col" & VB.Trim(Str(i)), "Code")
        Select Case optionec
            Case 0, 1, 3
                i = 1
                grid.Columns.Add("col" & VB.Trim(Str(i)), "Description")
                i = 2
                grid.Columns.Add("col" & VB.Trim(Str(i)), "Valeur")
            Case 2
                i = 1
                grid.Columns.Add("col" & VB.Trim(Str(i)), "Code regroupement")
                i = 2
                grid.Columns.Add("col" & VB.Trim(Str(i)), "Libellé")
        End Select
        i = 3
        grid.Columns.Add("col" & VB.Trim(Str(i)), "Mod?")
        i = 4
        grid.Columns.Add("col" & VB.Trim(Str(i)), "Date d'effet")
        grid.Set_Colwidth(0, 60)
        grid.Set_Colwidth(1, 210)
        grid.Set_Colwidth(2, 210)
        grid.Set_Colwidth(3, 100)
        grid.Set_Colwidth(4, 102)
    End Sub

    ''' <summary>
    ''' Appends one row with the code in column 0 and tints the other four cells with couleur, an
    ''' OLE (BGR) color where 0 means white. nbrelig is the row height in lines of 16 pixels; a
    ''' value of 0 makes the height follow the length of valeur.
    ''' </summary>
    Public Sub AjouterLigneGrid(ByRef id As String, ByRef des As String, ByRef valeur As String, ByRef modif As String, ByRef datmod As String, ByRef nbrelig As Integer, ByRef couleur As Integer)
        Dim i As Short
        Dim l As Integer
        ligne_ec = ligne_ec + 1
        grid.Rows.Add()
        l = ligne_ec - 1
        i = 0
        grid.Rows(l).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft
        grid.Rows(l).Cells(i).Value = id
        i = 1
        grid.Rows(l).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft
        grid.Rows(l).Cells(i).Value = des
        If couleur <> 0 Then
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.Color.White
        End If
        i = 2
        grid.Rows(l).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft
        grid.Rows(l).Cells(i).Value = valeur
        If couleur <> 0 Then
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.Color.White
        End If
        i = 3
        grid.Rows(l).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft
        grid.Rows(l).Cells(i).Value = modif
        If couleur <> 0 Then
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.Color.White
        End If
        i = 4
        grid.Rows(l).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft
        grid.Rows(l).Cells(i).Value = datmod
        If couleur <> 0 Then
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.ColorTranslator.FromOle(couleur)
        Else
            grid.Rows(l).Cells(i).Style.BackColor = System.Drawing.Color.White
        End If
        ' Automatic height gives one line per started block of 40 characters of the trimmed value.
        ' There is at least one line because the loop body runs before the test. Example: 95
        ' characters gives 55, 15 and then -25, so 3 lines and a height of 240*3/15 = 48.
        If nbrelig = 0 Then
            Dim longueur_val As Integer
            Dim nb_ligval As Integer
            longueur_val = VB.Len(VB.Trim(valeur))
            nb_ligval = 0
            Do
                nb_ligval = nb_ligval + 1
                longueur_val = longueur_val - 40
            Loop Until longueur_val <= 0
            grid.Rows(l).Height = (240 * nb_ligval / 15)
        Else
            ' Fixed height; for example, nbrelig 2 gives 32 pixels.
            grid.Rows(l).Height = (240 * nbrelig / 15)
        End If
    End Sub

    ''' <summary>
    ''' Looks up codeccam at the reference date and adds its row. lignesaffichees is the line count
    ''' passed on to AjouterLigneGrid. Callers pass constants, so resetting it here does not affect
    ''' them.
    ''' </summary>
    Public Function RechercherValeurCCAM(ByRef codeccam As String, ByRef libelleccam As String, ByRef ccam_modifiable As Boolean, Optional ByRef lignesaffichees As Integer = 0) As String
        Dim resultat As String
        Dim tiret_txt As String = ""
        Dim modif As String
        Dim nbre_lignes_dat_eff As Boolean = False
        Dim depassement As Boolean = False
        Dim couleurssai As Integer
        Dim datmodsai As String = ""
        ' nbre_lignes_dat_eff, tiret_txt, depassement and datmodsai are read after this call as
        ' the lookup's outputs. tiret_txt is the text shown in column 2.
        resultat = interface_entree_CCAM.getValeurCCAM_Recherche(codeccam, ref.Text, nbre_lignes_dat_eff, tiret_txt, depassement, datmodsai)
        ' In this case the row is shown in light red, non-modifiable and without a date, and only
        ' when there is text. depassement False switches the row to automatic height. The cursor
        ' is reset before the caller has added its remaining rows.
        If nbre_lignes_dat_eff Then
            If tiret_txt.Length > 0 Then
                If depassement = False Then
                    lignesaffichees = 0
                End If
                AjouterLigneGrid(codeccam, libelleccam, tiret_txt, "Non", "", lignesaffichees, &HC0C0FF)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Return resultat
        End If
        couleurssai = 0
        ' Modifiable values are shown in pale green, or in bright green when a modification date
        ' exists. That date in column 4 is what lets grid_CellClick enable btnann.
        If ccam_modifiable = True Then
            modif = "Oui"
            couleurssai = &HC0FFC0
            If VB.Len(datmodsai) > 0 Then
                couleurssai = &HFF00
            End If
        Else
            modif = "Non"
        End If
        AjouterLigneGrid(codeccam, libelleccam, tiret_txt, modif, datmodsai, lignesaffichees, couleurssai)
        Return resultat
    End Function

    ''' <summary>
    ''' Fills modif and assoc with "code - libelle" entries valid at the reference date and selects
    ''' the first entry when nothing is selected. Entries already present are not added twice, and
    ''' entries from an earlier date are not removed. Returns False as soon as either list is
    ''' Nothing; the callers ignore the result.
    ''' </summary>
    Public Function ChargerValeursCombos() As Boolean
        Dim i As Integer
        Dim max As Integer
        Dim val As String
        Dim lst As List(Of interface_entree_CCAM.infosAssociation)
        Dim modifsaffectes As Boolean
        Dim assocsaffectes As Boolean
        'On charge la liste des valeurs possibles des modificateurs et la sélectionne
        lst = interface_entree_CCAM.getListeModificateursActe(ref.Text)
        If lst Is Nothing Then
            'rien de valide trouvé : on n'analyse pas + loin
            Return False
        End If
        modifsaffectes = False
        ' An empty list leaves modifsaffectes False, so no selection is forced.
        max = lst.Count - 1
        For i = 0 To max
            val = lst.Item(i).code & " - " & lst.Item(i).libelle
            If Not modif.Items.Contains(val) Then modif.Items.Add(val)
            modifsaffectes = True
        Next
        ' Set before the initial selection below, so selecting modif's first entry raises
        ' modif_SelectedIndexChanged and refreshes the grid. associations_ok, by contrast, is set
        ' only after assoc's selection.
        modificateurs_ok = True
        'On charge la liste des valeurs possibles des associations non prévues et la sélectionne
        lst = interface_entree_CCAM.getListeAssociationsActeContexte(ref.Text)
        ' If this second list is Nothing, associations_ok is not set, and assoc changes never
        ' refresh the grid.
        If lst Is Nothing Then
            Return False
        End If
        assocsaffectes = False
        max = lst.Count - 1
        For i = 0 To max
            val = lst.Item(i).code & " - " & lst.Item(i).libelle
            If Not assoc.Items.Contains(val) Then assoc.Items.Add(val)
            assocsaffectes = True
        Next
        If modifsaffectes Then
            If modif.SelectedIndex = -1 Then modif.SelectedIndex = 0
        End If
        If assocsaffectes Then
            If assoc.SelectedIndex = -1 Then assoc.SelectedIndex = 0
        End If
        associations_ok = True
        Return True
    End Function

    ''' <summary>
    ''' Compares every other modif entry with the current one and adds two TB09-1 rows, listing
    ''' compatible and incompatible codes in the form "X; Y; ". If any call reports comp True, the
    ''' method returns without adding either row.
    ''' </summary>
    Public Sub AfficherModificateursCompatibles()
        Dim vallib As String
        Dim courant As String
        Dim test As String
        Dim i As Integer
        Dim comp As Boolean
        Dim modifscompatibles As String = ""
        Dim modifsincompatibles As String = ""

        vallib = modif.Text
        ' CCAM_RenvoyerCodeCombo turns a combo text into its code. The current code is skipped in
        ' the loop below.
        courant = interface_entree_CCAM.CCAM_RenvoyerCodeCombo(vallib)
        For i = 0 To modif.Items.Count - 1
            vallib = modif.GetItemText(modif.Items(i))
            test = interface_entree_CCAM.CCAM_RenvoyerCodeCombo(vallib)
            If test <> courant Then
                comp = False
                Dim v1 As Boolean
                ' comp is reset before each call and checked first. v1 then decides which list
                ' receives the code.
                v1 = interface_entree_CCAM.getCompatibiliteActe(test, ref.Text, comp)
                If comp Then Exit Sub
                If v1 Then
                    modifscompatibles = modifscompatibles & test & "; "
                Else
                    modifsincompatibles = modifsincompatibles & test & "; "
                End If
            End If
        Next i

        AjouterLigneGrid("TB09-1", "Modificateurs compatibles", modifscompatibles, "Non", "", 0, 0)
        AjouterLigneGrid("TB09-1", "Modificateurs non compatibles", modifsincompatibles, "Non", "", 0, 0)

    End Sub

    ''' <summary>
    ''' Adds a TB08-1 row, two lines high, with Oui or Non depending on whether ref.Text is a public
    ''' holiday. If errc comes back True, no row is added.
    ''' </summary>
    Public Sub AfficherJourFerie()
        Dim jf As Boolean
        Dim test As String = ""
        Dim errc As Boolean

        jf = interface_entree_CCAM.estJourFerie(ref.Text, errc)
        If errc Then Exit Sub
        If jf Then
            test = "Oui"
        Else
            test = "Non"
        End If

        AjouterLigneGrid("TB08-1", "La date de référence (" & ref.Text & ") est-elle un jour férie", test, "Non", "", 2, 0)

    End Sub

    ''' <summary>
    ''' Adds one TB13-1 row per grouping code valid at the reference date, with its code, label, Oui
    ''' or Non and modification date; modified codes are shown in bright green. Returns True only
    ''' when at least one code is modified; a Nothing or empty list gives False.
    ''' </summary>
    Public Function ChargerCodesRegroupement() As Boolean
        Dim lst As List(Of interface_entree_CCAM.infosCodeRegroupement)
        Dim i As Integer
        lst = interface_entree_CCAM.getListeCodesRegroupement(ref.Text)
        If lst Is Nothing Then
            ' Leaving before any assignment returns the default value, False.
            Exit Function
        End If
        ChargerCodesRegroupement = False
        For i = 0 To lst.Count - 1
            Dim couleurssai As Integer
            Dim modif As String
            If lst.Item(i).modif = True Then
                couleurssai = &HFF00
                modif = "Oui"
                ChargerCodesRegroupement = True
            Else
                couleurssai = 0
                modif = "Non"
            End If
            AjouterLigneGrid("TB13-1", lst.Item(i).code, lst.Item(i).lib_Renamed, modif, lst.Item(i).datemodif, 0, couleurssai)
        Next
        
    End Function

    ''' <summary>
    ''' Enables editing only for rows whose Mod? column says Oui. If the inputs have changed since
    ''' the last refresh and editing is allowed, the user is told to refresh first. Reverting also
    ''' needs a non-empty Date d'effet cell; Len of an empty cell is 0.
    ''' </summary>
    Private Sub grid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grid.CellClick
        ' A click on the header row has a RowIndex of -1.
        If e.RowIndex < 0 Then Exit Sub
        If grid.Rows(e.RowIndex).Cells(3).Value = "Oui" Then
            If actualiser.Enabled = True And CCAMrecherche.CCAM_bAvecModification = True Then
                MsgBox("Les valeurs affichées ne correspondent pas aux spécifications d'affichage actuelles." & vbCrLf & "Vous devez appuyer sur le bouton 'Actualiser l'affichage' si vous désirez modifier cette donnée...", MsgBoxStyle.Information, "FISI - Gestion de la CCAM")
                btnmod.Enabled = False
                btnann.Enabled = False
            Else
                btnmod.Enabled = True
                If Len(grid.Rows(e.RowIndex).Cells(4).Value) > 0 Then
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
    ''' Ignored while enchargement is True. j is the tab index plus one: tab 1 shows the modifier
    ''' combo, tab 2 relabels the buttons for grouping codes, tab 3 shows the association combo, and
    ''' any other tab hides both combos. optionec then takes the tab index itself, which matches the
    ''' cases in Timer1_Tick.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If enchargement = True Then Exit Sub
        Dim j As Object
        ' sender is late-bound under Option Strict Off, so SelectedIndex is read from whichever
        ' control raised the event.
        j = sender.SelectedIndex + 1
        If j = 2 Then
            lblmodif.Visible = True
            modif.Visible = True
            lblassoc.Visible = False
            assoc.Visible = False
            btnmod.Text = "&Modifier cette donnée"
            btnann.Text = "&Annuler la modification apportée à cette donnée"
        ElseIf j = 3 Then
            lblmodif.Visible = False
            modif.Visible = False
            lblassoc.Visible = False
            assoc.Visible = False
            btnmod.Text = "Ajouter un &Code"
            btnann.Text = "&Annuler tous les ajouts de codes"
        ElseIf j = 4 Then
            lblmodif.Visible = False
            modif.Visible = False
            lblassoc.Visible = True
            assoc.Visible = True
            btnmod.Text = "&Modifier cette donnée"
            btnann.Text = "&Annuler la modification apportée à cette donnée"
        Else
            lblmodif.Visible = False
            modif.Visible = False
            lblassoc.Visible = False
            assoc.Visible = False
            btnmod.Text = "&Modifier cette donnée"
            btnann.Text = "&Annuler la modification apportée à cette donnée"
        End If
        ' Rows are cleared here, and the direct refresh below rebuilds both columns and rows for
        ' the new optionec.
        grid.Rows.Clear()
        optionec = sender.SelectedIndex
        Timer1_Tick(Timer1, New System.EventArgs())
    End Sub

    Private Sub CCAMdonnees_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    Private Sub grid_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grid.CellContentClick

    End Sub

End Class
