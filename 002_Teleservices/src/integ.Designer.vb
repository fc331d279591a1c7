<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class integ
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents btninteg As System.Windows.Forms.Button
	Public WithEvents btndef As System.Windows.Forms.Button
	Public WithEvents btnann As System.Windows.Forms.Button
	Public WithEvents secu As System.Windows.Forms.TextBox
	Public WithEvents dnaiss As System.Windows.Forms.TextBox
	Public WithEvents prenom As System.Windows.Forms.TextBox
	Public WithEvents nom As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents btMetadata As System.Windows.Forms.PictureBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btninteg = New System.Windows.Forms.Button()
        Me.btndef = New System.Windows.Forms.Button()
        Me.btnann = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.tbCodeLieu = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.secu = New System.Windows.Forms.TextBox()
        Me.dnaiss = New System.Windows.Forms.TextBox()
        Me.prenom = New System.Windows.Forms.TextBox()
        Me.nom = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btMetadata = New System.Windows.Forms.PictureBox()
        Me.Liste = New Fisigrille.Fisigrille()
        Me.Cmemo = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Frame1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.btMetadata, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Liste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(189, 332)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(195, 23)
        Me.Command1.TabIndex = 13
        Me.Command1.Text = "Intégrer dans un nouveau dossier"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'btninteg
        '
        Me.btninteg.BackColor = System.Drawing.SystemColors.Control
        Me.btninteg.Cursor = System.Windows.Forms.Cursors.Default
        Me.btninteg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btninteg.Location = New System.Drawing.Point(1, 0)
        Me.btninteg.Name = "btninteg"
        Me.btninteg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btninteg.Size = New System.Drawing.Size(175, 23)
        Me.btninteg.TabIndex = 6
        Me.btninteg.Text = "Intégrer dans ce dossier"
        Me.btninteg.UseVisualStyleBackColor = False
        '
        'btndef
        '
        Me.btndef.BackColor = System.Drawing.SystemColors.Control
        Me.btndef.Cursor = System.Windows.Forms.Cursors.Default
        Me.btndef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btndef.Location = New System.Drawing.Point(394, 332)
        Me.btndef.Name = "btndef"
        Me.btndef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btndef.Size = New System.Drawing.Size(130, 23)
        Me.btndef.TabIndex = 7
        Me.btndef.Text = "Sélection d'origine"
        Me.btndef.UseVisualStyleBackColor = False
        '
        'btnann
        '
        Me.btnann.BackColor = System.Drawing.SystemColors.Control
        Me.btnann.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnann.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnann.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnann.Location = New System.Drawing.Point(531, 332)
        Me.btnann.Name = "btnann"
        Me.btnann.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnann.Size = New System.Drawing.Size(69, 23)
        Me.btnann.TabIndex = 8
        Me.btnann.Text = "Annuler"
        Me.btnann.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.tbCodeLieu)
        Me.Frame1.Controls.Add(Me.GroupBox2)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.secu)
        Me.Frame1.Controls.Add(Me.dnaiss)
        Me.Frame1.Controls.Add(Me.prenom)
        Me.Frame1.Controls.Add(Me.nom)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(7, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(668, 73)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Recherche du patient"
        '
        'tbCodeLieu
        '
        Me.tbCodeLieu.AcceptsReturn = True
        Me.tbCodeLieu.BackColor = System.Drawing.SystemColors.Window
        Me.tbCodeLieu.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbCodeLieu.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbCodeLieu.Location = New System.Drawing.Point(581, 47)
        Me.tbCodeLieu.MaxLength = 0
        Me.tbCodeLieu.Name = "tbCodeLieu"
        Me.tbCodeLieu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbCodeLieu.Size = New System.Drawing.Size(78, 20)
        Me.tbCodeLieu.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Location = New System.Drawing.Point(501, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(158, 31)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sexe"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(82, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(33, 17)
        Me.RadioButton2.TabIndex = 16
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "H"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(45, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(31, 17)
        Me.RadioButton1.TabIndex = 15
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "F"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(502, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(73, 29)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Code Lieu de Naissance : "
        '
        'secu
        '
        Me.secu.AcceptsReturn = True
        Me.secu.BackColor = System.Drawing.SystemColors.Window
        Me.secu.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.secu.ForeColor = System.Drawing.SystemColors.WindowText
        Me.secu.Location = New System.Drawing.Point(352, 47)
        Me.secu.MaxLength = 0
        Me.secu.Name = "secu"
        Me.secu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.secu.Size = New System.Drawing.Size(143, 20)
        Me.secu.TabIndex = 4
        '
        'dnaiss
        '
        Me.dnaiss.AcceptsReturn = True
        Me.dnaiss.BackColor = System.Drawing.SystemColors.Window
        Me.dnaiss.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.dnaiss.ForeColor = System.Drawing.SystemColors.WindowText
        Me.dnaiss.Location = New System.Drawing.Point(119, 42)
        Me.dnaiss.MaxLength = 0
        Me.dnaiss.Name = "dnaiss"
        Me.dnaiss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dnaiss.Size = New System.Drawing.Size(80, 20)
        Me.dnaiss.TabIndex = 3
        '
        'prenom
        '
        Me.prenom.AcceptsReturn = True
        Me.prenom.BackColor = System.Drawing.SystemColors.Window
        Me.prenom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prenom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prenom.Location = New System.Drawing.Point(352, 16)
        Me.prenom.MaxLength = 0
        Me.prenom.Name = "prenom"
        Me.prenom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prenom.Size = New System.Drawing.Size(144, 20)
        Me.prenom.TabIndex = 2
        '
        'nom
        '
        Me.nom.AcceptsReturn = True
        Me.nom.BackColor = System.Drawing.SystemColors.Window
        Me.nom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nom.Location = New System.Drawing.Point(119, 16)
        Me.nom.MaxLength = 0
        Me.nom.Name = "nom"
        Me.nom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nom.Size = New System.Drawing.Size(147, 20)
        Me.nom.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(224, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(153, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "No de Sécurité Sociale  : "
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(119, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Date de naissance  : "
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(272, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(74, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "1er Prénom : "
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(13, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(101, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Nom de Naissance: "
        '
        'btMetadata
        '
        Me.btMetadata.BackgroundImage = My.Resources.Resources.metadataIconPetit1
        Me.btMetadata.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btMetadata.Location = New System.Drawing.Point(681, 37)
        Me.btMetadata.Name = "btMetadata"
        Me.btMetadata.Size = New System.Drawing.Size(32, 32)
        Me.btMetadata.TabIndex = 13
        Me.btMetadata.TabStop = False
        '
        'Liste
        '
        Me.Liste.AllowUserToAddRows = False
        Me.Liste.AllowUserToDeleteRows = False
        Me.Liste.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Liste.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Liste.DefaultCellStyle = DataGridViewCellStyle1
        Me.Liste.Location = New System.Drawing.Point(7, 85)
        Me.Liste.Name = "Liste"
        Me.Liste.ReadOnly = True
        Me.Liste.RowHeadersVisible = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Liste.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.Liste.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Liste.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Liste.Size = New System.Drawing.Size(706, 241)
        Me.Liste.TabIndex = 14
        '
        'Cmemo
        '
        Me.Cmemo.BackColor = System.Drawing.SystemColors.Control
        Me.Cmemo.Checked = True
        Me.Cmemo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cmemo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmemo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmemo.Location = New System.Drawing.Point(1, 29)
        Me.Cmemo.Name = "Cmemo"
        Me.Cmemo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmemo.Size = New System.Drawing.Size(157, 17)
        Me.Cmemo.TabIndex = 15
        Me.Cmemo.Text = "Mémoriser ce choix"
        Me.Cmemo.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Cmemo)
        Me.GroupBox1.Controls.Add(Me.btninteg)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 332)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(181, 49)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 130
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Column3"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 70
        '
        'Column4
        '
        Me.Column4.HeaderText = "Column4"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "Column5"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Column6"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 70
        '
        'Column7
        '
        Me.Column7.HeaderText = "Column7"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 50
        '
        'Column8
        '
        Me.Column8.HeaderText = "Column8"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'integ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnann
        Me.ClientSize = New System.Drawing.Size(742, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.btMetadata)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Liste)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.btndef)
        Me.Controls.Add(Me.btnann)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "integ"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Intégrer dans IxraNix"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.btMetadata, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Liste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
	Friend WithEvents Liste As Fisigrille.Fisigrille
	Public WithEvents Cmemo As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents tbCodeLieu As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
	Public WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
