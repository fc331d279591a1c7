<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ToolStripButton_Dialog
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
	Public WithEvents ToolStripExemple As System.Windows.Forms.ToolStrip
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents CBancrage As System.Windows.Forms.ComboBox
	Public WithEvents checkbox1 As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStripExemple = New System.Windows.Forms.ToolStrip()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CBancrage = New System.Windows.Forms.ComboBox()
        Me.checkbox1 = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ToolStripExemple
        '
        Me.ToolStripExemple.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripExemple.Name = "ToolStripExemple"
        Me.ToolStripExemple.Size = New System.Drawing.Size(420, 25)
        Me.ToolStripExemple.TabIndex = 0
        Me.ToolStripExemple.Dock = System.Windows.Forms.DockStyle.None
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Taille des images"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(170, 45)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox1.TabIndex = 2
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"16", "32", "48"})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Position"
        '
        'CBancrage
        '
        Me.CBancrage.Location = New System.Drawing.Point(170, 75)
        Me.CBancrage.Name = "CBancrage"
        Me.CBancrage.Size = New System.Drawing.Size(120, 21)
        Me.CBancrage.TabIndex = 4
        Me.CBancrage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBancrage.Items.AddRange(New Object() {"En haut", "En bas", "A gauche", "A droite"})
        '
        'checkbox1
        '
        Me.checkbox1.Location = New System.Drawing.Point(12, 105)
        Me.checkbox1.Name = "checkbox1"
        Me.checkbox1.Size = New System.Drawing.Size(250, 20)
        Me.checkbox1.TabIndex = 5
        Me.checkbox1.Text = "Afficher le texte des boutons"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(252, 155)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(333, 155)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ToolStripButton_Dialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 190)
        Me.Controls.Add(Me.ToolStripExemple)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CBancrage)
        Me.Controls.Add(Me.checkbox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ToolStripButton_Dialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Barre d'outils"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
