<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CCAMrecherche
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents rcodeacte As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents rlibelle As System.Windows.Forms.TextBox
	Public WithEvents cmdRechercher As System.Windows.Forms.Button
	Public WithEvents Listeactes As System.Windows.Forms.ListBox
	Public WithEvents cmdDetail As System.Windows.Forms.Button
	Public WithEvents cmdSelection As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rcodeacte = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rlibelle = New System.Windows.Forms.TextBox()
        Me.cmdRechercher = New System.Windows.Forms.Button()
        Me.Listeactes = New System.Windows.Forms.ListBox()
        Me.cmdDetail = New System.Windows.Forms.Button()
        Me.cmdSelection = New System.Windows.Forms.Button()
        Me.cmdFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Code acte"
        '
        'rcodeacte
        '
        Me.rcodeacte.Location = New System.Drawing.Point(95, 12)
        Me.rcodeacte.Name = "rcodeacte"
        Me.rcodeacte.Size = New System.Drawing.Size(100, 20)
        Me.rcodeacte.TabIndex = 1
        Me.rcodeacte.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(210, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Libellé"
        '
        'rlibelle
        '
        Me.rlibelle.Location = New System.Drawing.Point(275, 12)
        Me.rlibelle.Name = "rlibelle"
        Me.rlibelle.Size = New System.Drawing.Size(180, 20)
        Me.rlibelle.TabIndex = 3
        '
        'cmdRechercher
        '
        Me.cmdRechercher.Location = New System.Drawing.Point(465, 10)
        Me.cmdRechercher.Name = "cmdRechercher"
        Me.cmdRechercher.Size = New System.Drawing.Size(83, 25)
        Me.cmdRechercher.TabIndex = 4
        Me.cmdRechercher.Text = "Rechercher"
        Me.cmdRechercher.UseVisualStyleBackColor = True
        '
        'Listeactes
        '
        Me.Listeactes.Location = New System.Drawing.Point(12, 45)
        Me.Listeactes.Name = "Listeactes"
        Me.Listeactes.Size = New System.Drawing.Size(536, 270)
        Me.Listeactes.TabIndex = 5
        '
        'cmdDetail
        '
        Me.cmdDetail.Location = New System.Drawing.Point(12, 325)
        Me.cmdDetail.Name = "cmdDetail"
        Me.cmdDetail.Size = New System.Drawing.Size(100, 25)
        Me.cmdDetail.TabIndex = 6
        Me.cmdDetail.Text = "Détail"
        Me.cmdDetail.UseVisualStyleBackColor = True
        '
        'cmdSelection
        '
        Me.cmdSelection.Location = New System.Drawing.Point(367, 325)
        Me.cmdSelection.Name = "cmdSelection"
        Me.cmdSelection.Size = New System.Drawing.Size(100, 25)
        Me.cmdSelection.TabIndex = 7
        Me.cmdSelection.Text = "Sélectionner"
        Me.cmdSelection.UseVisualStyleBackColor = True
        '
        'cmdFermer
        '
        Me.cmdFermer.Location = New System.Drawing.Point(473, 325)
        Me.cmdFermer.Name = "cmdFermer"
        Me.cmdFermer.Size = New System.Drawing.Size(75, 25)
        Me.cmdFermer.TabIndex = 8
        Me.cmdFermer.Text = "Fermer"
        Me.cmdFermer.UseVisualStyleBackColor = True
        '
        'CCAMrecherche
        '
        Me.AcceptButton = Me.cmdRechercher
        Me.CancelButton = Me.cmdFermer
        Me.ClientSize = New System.Drawing.Size(560, 360)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rcodeacte)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.rlibelle)
        Me.Controls.Add(Me.cmdRechercher)
        Me.Controls.Add(Me.Listeactes)
        Me.Controls.Add(Me.cmdDetail)
        Me.Controls.Add(Me.cmdSelection)
        Me.Controls.Add(Me.cmdFermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CCAMrecherche"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recherche d'actes CCAM"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
