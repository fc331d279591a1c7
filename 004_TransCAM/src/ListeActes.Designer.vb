<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListeActes
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
        InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents recupperso As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents tbSaisie As System.Windows.Forms.TextBox
        Public WithEvents Timer1 As System.Windows.Forms.Timer
        Public WithEvents tbRecherche As System.Windows.Forms.TextBox
        Public WithEvents Command2 As System.Windows.Forms.Button
        Public WithEvents Command1 As System.Windows.Forms.Button
        Public WithEvents Label1 As System.Windows.Forms.Label
        Public WithEvents lblentree As System.Windows.Forms.Label
        Public WithEvents lbl3 As System.Windows.Forms.Label
        Public WithEvents lbl1 As System.Windows.Forms.Label
        Public WithEvents lbl2 As System.Windows.Forms.Label
        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ListeActes))
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.tbRecherche = New System.Windows.Forms.TextBox()
            Me.recupperso = New System.Windows.Forms.Button()
            Me.Command4 = New System.Windows.Forms.Button()
            Me.Command3 = New System.Windows.Forms.Button()
            Me.tbSaisie = New System.Windows.Forms.TextBox()
            Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
            Me.Command2 = New System.Windows.Forms.Button()
            Me.Command1 = New System.Windows.Forms.Button()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.lblentree = New System.Windows.Forms.Label()
            Me.lbl3 = New System.Windows.Forms.Label()
            Me.lbl1 = New System.Windows.Forms.Label()
            Me.lbl2 = New System.Windows.Forms.Label()
            Me.FGPerso = New Fisigrille.Fisigrille()
            Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FGccam = New Fisigrille.Fisigrille()
            Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FGsaisies = New Fisigrille.Fisigrille()
            Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.titre = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.acte = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.montant = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Tabstrip1 = New System.Windows.Forms.TabControl()
            Me.TabPage1 = New System.Windows.Forms.TabPage()
            Me.TabPage2 = New System.Windows.Forms.TabPage()
            Me.TabPage3 = New System.Windows.Forms.TabPage()
            Me.TabPage4 = New System.Windows.Forms.TabPage()
            Me.nvliste = New System.Windows.Forms.Button()
            Me.cbListe = New System.Windows.Forms.ComboBox()
            Me.supprListe = New System.Windows.Forms.Button()
            Me.lbl4 = New System.Windows.Forms.Label()
            Me.modifListe = New System.Windows.Forms.Button()
            CType(Me.FGPerso, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.FGccam, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.FGsaisies, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Tabstrip1.SuspendLayout()
            Me.SuspendLayout()
            '
            'tbRecherche
            '
            Me.tbRecherche.AcceptsReturn = True
            Me.tbRecherche.BackColor = System.Drawing.SystemColors.Window
            Me.tbRecherche.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.tbRecherche.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.tbRecherche.ForeColor = System.Drawing.SystemColors.WindowText
            Me.tbRecherche.Location = New System.Drawing.Point(76, 32)
            Me.tbRecherche.MaxLength = 0
            Me.tbRecherche.Name = "tbRecherche"
            Me.tbRecherche.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.tbRecherche.Size = New System.Drawing.Size(63, 20)
            Me.tbRecherche.TabIndex = 0
            Me.ToolTip1.SetToolTip(Me.tbRecherche, "Entrez les premières lettres de l'acte personnel à rechercher (Entrée=Sélection, A" & _
                    "lt+P=Actes personnels, Alt+C=Actes personnels CCAM")
            '
            'recupperso
            '
            Me.recupperso.BackColor = System.Drawing.SystemColors.Control
            Me.recupperso.Cursor = System.Windows.Forms.Cursors.Default
            Me.recupperso.ForeColor = System.Drawing.SystemColors.ControlText
            Me.recupperso.Location = New System.Drawing.Point(135, 76)
            Me.recupperso.Name = "recupperso"
            Me.recupperso.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.recupperso.Size = New System.Drawing.Size(160, 51)
            Me.recupperso.TabIndex = 15
            Me.recupperso.Text = "Recopie des tarifs personnels CCAM d'un autre praticien"
            Me.recupperso.UseVisualStyleBackColor = True
            '
            'Command4
            '
            Me.Command4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Command4.BackColor = System.Drawing.SystemColors.Control
            Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
            Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Command4.Location = New System.Drawing.Point(134, 373)
            Me.Command4.Name = "Command4"
            Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Command4.Size = New System.Drawing.Size(132, 25)
            Me.Command4.TabIndex = 4
            Me.Command4.Text = "Supprimer cette saisie"
            Me.Command4.UseVisualStyleBackColor = True
            '
            'Command3
            '
            Me.Command3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Command3.BackColor = System.Drawing.SystemColors.Control
            Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
            Me.Command3.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Command3.Location = New System.Drawing.Point(572, 373)
            Me.Command3.Name = "Command3"
            Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Command3.Size = New System.Drawing.Size(67, 25)
            Me.Command3.TabIndex = 6
            Me.Command3.Text = "&Ok"
            Me.Command3.UseVisualStyleBackColor = True
            '
            'tbSaisie
            '
            Me.tbSaisie.AcceptsReturn = True
            Me.tbSaisie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.tbSaisie.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            Me.tbSaisie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.tbSaisie.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.tbSaisie.ForeColor = System.Drawing.SystemColors.WindowText
            Me.tbSaisie.Location = New System.Drawing.Point(5, 349)
            Me.tbSaisie.MaxLength = 0
            Me.tbSaisie.Name = "tbSaisie"
            Me.tbSaisie.ReadOnly = True
            Me.tbSaisie.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.tbSaisie.Size = New System.Drawing.Size(637, 20)
            Me.tbSaisie.TabIndex = 8
            '
            'Timer1
            '
            Me.Timer1.Interval = 500
            '
            'Command2
            '
            Me.Command2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Command2.BackColor = System.Drawing.SystemColors.Control
            Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
            Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Command2.Location = New System.Drawing.Point(499, 373)
            Me.Command2.Name = "Command2"
            Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Command2.Size = New System.Drawing.Size(67, 25)
            Me.Command2.TabIndex = 5
            Me.Command2.Text = "&Annuler"
            Me.Command2.UseVisualStyleBackColor = True
            '
            'Command1
            '
            Me.Command1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Command1.BackColor = System.Drawing.SystemColors.Control
            Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
            Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Command1.Location = New System.Drawing.Point(2, 373)
            Me.Command1.Name = "Command1"
            Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Command1.Size = New System.Drawing.Size(132, 25)
            Me.Command1.TabIndex = 3
            Me.Command1.Text = "Paramétrer la &Liste"
            Me.Command1.UseVisualStyleBackColor = True
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.BackColor = System.Drawing.SystemColors.Control
            Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label1.Location = New System.Drawing.Point(4, 34)
            Me.Label1.Name = "Label1"
            Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Label1.Size = New System.Drawing.Size(66, 13)
            Me.Label1.TabIndex = 13
            Me.Label1.Text = "Recherche :"
            '
            'lblentree
            '
            Me.lblentree.BackColor = System.Drawing.SystemColors.Control
            Me.lblentree.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblentree.ForeColor = System.Drawing.Color.Red
            Me.lblentree.Location = New System.Drawing.Point(132, 34)
            Me.lblentree.Name = "lblentree"
            Me.lblentree.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblentree.Size = New System.Drawing.Size(145, 17)
            Me.lblentree.TabIndex = 12
            Me.lblentree.Text = "<Entrée> pour valider"
            Me.lblentree.TextAlign = System.Drawing.ContentAlignment.TopCenter
            Me.lblentree.Visible = False
            '
            'lbl3
            '
            Me.lbl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl3.BackColor = System.Drawing.SystemColors.Control
            Me.lbl3.Cursor = System.Windows.Forms.Cursors.Default
            Me.lbl3.ForeColor = System.Drawing.Color.Red
            Me.lbl3.Location = New System.Drawing.Point(4, 334)
            Me.lbl3.Name = "lbl3"
            Me.lbl3.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lbl3.Size = New System.Drawing.Size(638, 21)
            Me.lbl3.TabIndex = 11
            Me.lbl3.Text = "Bouton roulette : Annuler"
            Me.lbl3.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'lbl1
            '
            Me.lbl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl1.BackColor = System.Drawing.SystemColors.Control
            Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
            Me.lbl1.ForeColor = System.Drawing.Color.Red
            Me.lbl1.Location = New System.Drawing.Point(7, 300)
            Me.lbl1.Name = "lbl1"
            Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lbl1.Size = New System.Drawing.Size(635, 17)
            Me.lbl1.TabIndex = 10
            Me.lbl1.Text = "Bouton droit : Sélectionner et Valider"
            Me.lbl1.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'lbl2
            '
            Me.lbl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl2.BackColor = System.Drawing.SystemColors.Control
            Me.lbl2.Cursor = System.Windows.Forms.Cursors.Default
            Me.lbl2.ForeColor = System.Drawing.Color.Red
            Me.lbl2.Location = New System.Drawing.Point(4, 317)
            Me.lbl2.Name = "lbl2"
            Me.lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lbl2.Size = New System.Drawing.Size(638, 17)
            Me.lbl2.TabIndex = 9
            Me.lbl2.Text = "Bouton gauche : Sélectionner"
            Me.lbl2.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'FGPerso
            '
            Me.FGPerso.AllowUserToAddRows = False
            Me.FGPerso.AllowUserToDeleteRows = False
            Me.FGPerso.AllowUserToResizeColumns = False
            Me.FGPerso.AllowUserToResizeRows = False
            Me.FGPerso.BackgroundColor = System.Drawing.SystemColors.Control
            Me.FGPerso.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.FGPerso.ColumnHeadersVisible = False
            Me.FGPerso.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
            Me.FGPerso.Location = New System.Drawing.Point(7, 57)
            Me.FGPerso.MultiSelect = False
            Me.FGPerso.Name = "FGPerso"
            Me.FGPerso.ReadOnly = True
            Me.FGPerso.RowHeadersVisible = False
            Me.FGPerso.RowTemplate.Height = 18
            Me.FGPerso.RowTemplate.ReadOnly = True
            Me.FGPerso.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.FGPerso.Size = New System.Drawing.Size(225, 108)
            Me.FGPerso.TabIndex = 50
            '
            'Column1
            '
            Me.Column1.HeaderText = "Column1"
            Me.Column1.Name = "Column1"
            Me.Column1.ReadOnly = True
            '
            'Column2
            '
            Me.Column2.HeaderText = "Column2"
            Me.Column2.Name = "Column2"
            Me.Column2.ReadOnly = True
            '
            'FGccam
            '
            Me.FGccam.AllowUserToAddRows = False
            Me.FGccam.AllowUserToDeleteRows = False
            Me.FGccam.AllowUserToResizeColumns = False
            Me.FGccam.AllowUserToResizeRows = False
            Me.FGccam.BackgroundColor = System.Drawing.SystemColors.Control
            Me.FGccam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.FGccam.ColumnHeadersVisible = False
            Me.FGccam.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.Column3, Me.DataGridViewTextBoxColumn2})
            Me.FGccam.Location = New System.Drawing.Point(238, 56)
            Me.FGccam.MultiSelect = False
            Me.FGccam.Name = "FGccam"
            Me.FGccam.ReadOnly = True
            Me.FGccam.RowHeadersVisible = False
            Me.FGccam.RowTemplate.Height = 18
            Me.FGccam.RowTemplate.ReadOnly = True
            Me.FGccam.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.FGccam.Size = New System.Drawing.Size(225, 108)
            Me.FGccam.TabIndex = 51
            '
            'DataGridViewTextBoxColumn1
            '
            Me.DataGridViewTextBoxColumn1.HeaderText = "Column1"
            Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
            Me.DataGridViewTextBoxColumn1.ReadOnly = True
            '
            'Column3
            '
            Me.Column3.HeaderText = "Column3"
            Me.Column3.Name = "Column3"
            Me.Column3.ReadOnly = True
            '
            'DataGridViewTextBoxColumn2
            '
            Me.DataGridViewTextBoxColumn2.HeaderText = "Column2"
            Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
            Me.DataGridViewTextBoxColumn2.ReadOnly = True
            '
            'FGsaisies
            '
            Me.FGsaisies.AllowUserToAddRows = False
            Me.FGsaisies.AllowUserToDeleteRows = False
            Me.FGsaisies.AllowUserToOrderColumns = True
            Me.FGsaisies.AllowUserToResizeColumns = False
            Me.FGsaisies.AllowUserToResizeRows = False
            Me.FGsaisies.BackgroundColor = System.Drawing.SystemColors.Control
            Me.FGsaisies.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.FGsaisies.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.titre, Me.acte, Me.montant})
            Me.FGsaisies.Location = New System.Drawing.Point(469, 56)
            Me.FGsaisies.MultiSelect = False
            Me.FGsaisies.Name = "FGsaisies"
            Me.FGsaisies.ReadOnly = True
            Me.FGsaisies.RowHeadersVisible = False
            Me.FGsaisies.RowTemplate.Height = 18
            Me.FGsaisies.RowTemplate.ReadOnly = True
            Me.FGsaisies.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.FGsaisies.Size = New System.Drawing.Size(225, 108)
            Me.FGsaisies.TabIndex = 52
            '
            'DataGridViewTextBoxColumn3
            '
            Me.DataGridViewTextBoxColumn3.HeaderText = "Column1"
            Me.DataGridViewTextBoxColumn3.MinimumWidth = 2
            Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
            Me.DataGridViewTextBoxColumn3.ReadOnly = True
            Me.DataGridViewTextBoxColumn3.Visible = False
            Me.DataGridViewTextBoxColumn3.Width = 2
            '
            'titre
            '
            Me.titre.HeaderText = "Titre"
            Me.titre.Name = "titre"
            Me.titre.ReadOnly = True
            '
            'acte
            '
            Me.acte.FillWeight = 50.0!
            Me.acte.HeaderText = "Acte"
            Me.acte.Name = "acte"
            Me.acte.ReadOnly = True
            Me.acte.Width = 50
            '
            'montant
            '
            Me.montant.FillWeight = 50.0!
            Me.montant.HeaderText = "Montant"
            Me.montant.Name = "montant"
            Me.montant.ReadOnly = True
            Me.montant.Width = 50
            '
            'Tabstrip1
            '
            Me.Tabstrip1.Controls.Add(Me.TabPage1)
            Me.Tabstrip1.Controls.Add(Me.TabPage2)
            Me.Tabstrip1.Controls.Add(Me.TabPage3)
            Me.Tabstrip1.Controls.Add(Me.TabPage4)
            Me.Tabstrip1.Dock = System.Windows.Forms.DockStyle.Top
            Me.Tabstrip1.Location = New System.Drawing.Point(0, 0)
            Me.Tabstrip1.Name = "Tabstrip1"
            Me.Tabstrip1.SelectedIndex = 0
            Me.Tabstrip1.Size = New System.Drawing.Size(646, 21)
            Me.Tabstrip1.TabIndex = 53
            '
            'TabPage1
            '
            Me.TabPage1.Location = New System.Drawing.Point(4, 22)
            Me.TabPage1.Name = "TabPage1"
            Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage1.Size = New System.Drawing.Size(638, 0)
            Me.TabPage1.TabIndex = 0
            Me.TabPage1.Text = "Actes Personnels"
            Me.TabPage1.UseVisualStyleBackColor = True
            '
            'TabPage2
            '
            Me.TabPage2.Location = New System.Drawing.Point(4, 22)
            Me.TabPage2.Name = "TabPage2"
            Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
            Me.TabPage2.Size = New System.Drawing.Size(638, 0)
            Me.TabPage2.TabIndex = 1
            Me.TabPage2.Text = "Actes personnels CCAM"
            Me.TabPage2.UseVisualStyleBackColor = True
            '
            'TabPage3
            '
            Me.TabPage3.Location = New System.Drawing.Point(4, 22)
            Me.TabPage3.Name = "TabPage3"
            Me.TabPage3.Size = New System.Drawing.Size(638, 0)
            Me.TabPage3.TabIndex = 2
            Me.TabPage3.Text = "Saisies enregistrées"
            Me.TabPage3.UseVisualStyleBackColor = True
            '
            'TabPage4
            '
            Me.TabPage4.Location = New System.Drawing.Point(4, 22)
            Me.TabPage4.Name = "TabPage4"
            Me.TabPage4.Size = New System.Drawing.Size(411, 0)
            Me.TabPage4.TabIndex = 3
            Me.TabPage4.Text = "+"
            Me.TabPage4.UseVisualStyleBackColor = True
            '
            'nvliste
            '
            Me.nvliste.BackColor = System.Drawing.SystemColors.Control
            Me.nvliste.Cursor = System.Windows.Forms.Cursors.Default
            Me.nvliste.ForeColor = System.Drawing.SystemColors.ControlText
            Me.nvliste.Location = New System.Drawing.Point(24, 189)
            Me.nvliste.Name = "nvliste"
            Me.nvliste.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.nvliste.Size = New System.Drawing.Size(118, 37)
            Me.nvliste.TabIndex = 54
            Me.nvliste.Text = "Créer une nouvelle liste"
            Me.nvliste.UseVisualStyleBackColor = True
            Me.nvliste.Visible = False
            '
            'cbListe
            '
            Me.cbListe.FormattingEnabled = True
            Me.cbListe.Location = New System.Drawing.Point(135, 151)
            Me.cbListe.Name = "cbListe"
            Me.cbListe.Size = New System.Drawing.Size(160, 21)
            Me.cbListe.TabIndex = 55
            Me.cbListe.Visible = False
            '
            'supprListe
            '
            Me.supprListe.BackColor = System.Drawing.SystemColors.Control
            Me.supprListe.Cursor = System.Windows.Forms.Cursors.Default
            Me.supprListe.ForeColor = System.Drawing.SystemColors.ControlText
            Me.supprListe.Location = New System.Drawing.Point(280, 189)
            Me.supprListe.Name = "supprListe"
            Me.supprListe.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.supprListe.Size = New System.Drawing.Size(118, 37)
            Me.supprListe.TabIndex = 56
            Me.supprListe.Text = "Supprimer la liste sélectionnée"
            Me.supprListe.UseVisualStyleBackColor = True
            Me.supprListe.Visible = False
            '
            'lbl4
            '
            Me.lbl4.AutoSize = True
            Me.lbl4.Location = New System.Drawing.Point(172, 130)
            Me.lbl4.Name = "lbl4"
            Me.lbl4.Size = New System.Drawing.Size(105, 13)
            Me.lbl4.TabIndex = 57
            Me.lbl4.Text = "Listes personnelles : "
            Me.lbl4.Visible = False
            '
            'modifListe
            '
            Me.modifListe.BackColor = System.Drawing.SystemColors.Control
            Me.modifListe.Cursor = System.Windows.Forms.Cursors.Default
            Me.modifListe.ForeColor = System.Drawing.SystemColors.ControlText
            Me.modifListe.Location = New System.Drawing.Point(152, 189)
            Me.modifListe.Name = "modifListe"
            Me.modifListe.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.modifListe.Size = New System.Drawing.Size(118, 37)
            Me.modifListe.TabIndex = 58
            Me.modifListe.Text = "Modifier la liste sélectionnée"
            Me.modifListe.UseVisualStyleBackColor = True
            Me.modifListe.Visible = False
            '
            'ListeActes
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.CancelButton = Me.Command3
            Me.ClientSize = New System.Drawing.Size(646, 402)
            Me.Controls.Add(Me.modifListe)
            Me.Controls.Add(Me.lbl4)
            Me.Controls.Add(Me.supprListe)
            Me.Controls.Add(Me.cbListe)
            Me.Controls.Add(Me.nvliste)
            Me.Controls.Add(Me.recupperso)
            Me.Controls.Add(Me.Tabstrip1)
            Me.Controls.Add(Me.FGsaisies)
            Me.Controls.Add(Me.FGccam)
            Me.Controls.Add(Me.FGPerso)
            Me.Controls.Add(Me.Command4)
            Me.Controls.Add(Me.Command3)
            Me.Controls.Add(Me.tbSaisie)
            Me.Controls.Add(Me.tbRecherche)
            Me.Controls.Add(Me.Command2)
            Me.Controls.Add(Me.Command1)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.lblentree)
            Me.Controls.Add(Me.lbl3)
            Me.Controls.Add(Me.lbl1)
            Me.Controls.Add(Me.lbl2)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Location = New System.Drawing.Point(47, 123)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.MinimumSize = New System.Drawing.Size(435, 296)
            Me.Name = "ListeActes"
            Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Text = "Liste des actes personnels"
            CType(Me.FGPerso, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.FGccam, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.FGsaisies, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Tabstrip1.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
#End Region
    Friend WithEvents FGPerso As Fisigrille.Fisigrille
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FGccam As Fisigrille.Fisigrille
    Friend WithEvents FGsaisies As Fisigrille.Fisigrille
    Friend WithEvents Tabstrip1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents titre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents acte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents montant As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents nvliste As System.Windows.Forms.Button
    Friend WithEvents cbListe As System.Windows.Forms.ComboBox
    Public WithEvents supprListe As System.Windows.Forms.Button
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Public WithEvents modifListe As System.Windows.Forms.Button
End Class
