<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class MtCompManuel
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
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents G1610C10 As System.Windows.Forms.TextBox
	Public WithEvents G1610C13 As System.Windows.Forms.TextBox
	Public WithEvents G1610C15 As System.Windows.Forms.TextBox
	Public WithEvents G1610C14 As System.Windows.Forms.TextBox
	Public WithEvents G1610C12 As System.Windows.Forms.TextBox
	Public WithEvents G1610C9 As System.Windows.Forms.TextBox
	Public WithEvents G1610C8 As System.Windows.Forms.TextBox
	Public WithEvents G1610C2 As System.Windows.Forms.TextBox
	Public WithEvents G1610C4 As System.Windows.Forms.TextBox
	Public WithEvents Lactes As System.Windows.Forms.ListBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents G1610 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MtCompManuel))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.G1610 = New System.Windows.Forms.GroupBox
		Me.G1610C10 = New System.Windows.Forms.TextBox
		Me.G1610C13 = New System.Windows.Forms.TextBox
		Me.G1610C15 = New System.Windows.Forms.TextBox
		Me.G1610C14 = New System.Windows.Forms.TextBox
		Me.G1610C12 = New System.Windows.Forms.TextBox
		Me.G1610C9 = New System.Windows.Forms.TextBox
		Me.G1610C8 = New System.Windows.Forms.TextBox
		Me.G1610C2 = New System.Windows.Forms.TextBox
		Me.G1610C4 = New System.Windows.Forms.TextBox
		Me.Lactes = New System.Windows.Forms.ListBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.G1610.SuspendLayout()
		Me.SuspendLayout()
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(342, 239)
		Me.Command1.Margin = New System.Windows.Forms.Padding(0)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(92, 25)
		Me.Command1.TabIndex = 1
		Me.Command1.Text = "&Enregistrer"
		Me.Command1.UseVisualStyleBackColor = True
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(453, 239)
		Me.Command2.Margin = New System.Windows.Forms.Padding(0)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(92, 25)
		Me.Command2.TabIndex = 2
		Me.Command2.Text = "&Annuler"
		Me.Command2.UseVisualStyleBackColor = True
		Me.G1610.AutoSize = True
		Me.G1610.BackColor = System.Drawing.SystemColors.Control
		Me.G1610.Controls.Add(Me.G1610C10)
		Me.G1610.Controls.Add(Me.G1610C13)
		Me.G1610.Controls.Add(Me.G1610C15)
		Me.G1610.Controls.Add(Me.G1610C14)
		Me.G1610.Controls.Add(Me.G1610C12)
		Me.G1610.Controls.Add(Me.G1610C9)
		Me.G1610.Controls.Add(Me.G1610C8)
		Me.G1610.Controls.Add(Me.G1610C2)
		Me.G1610.Controls.Add(Me.G1610C4)
		Me.G1610.Controls.Add(Me.Lactes)
		Me.G1610.Controls.Add(Me.Label1)
		Me.G1610.Controls.Add(Me.Label17)
		Me.G1610.Controls.Add(Me.Label16)
		Me.G1610.Controls.Add(Me.Label15)
		Me.G1610.Controls.Add(Me.Label14)
		Me.G1610.Controls.Add(Me.Label13)
		Me.G1610.Controls.Add(Me.Label12)
		Me.G1610.Controls.Add(Me.Label11)
		Me.G1610.Controls.Add(Me.Label10)
		Me.G1610.ForeColor = System.Drawing.Color.Navy
		Me.G1610.Location = New System.Drawing.Point(6, 7)
		Me.G1610.Margin = New System.Windows.Forms.Padding(0)
		Me.G1610.Name = "G1610"
		Me.G1610.Padding = New System.Windows.Forms.Padding(0)
		Me.G1610.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610.Size = New System.Drawing.Size(539, 224)
		Me.G1610.TabIndex = 11
		Me.G1610.TabStop = False
		Me.G1610.Text = "Prestations facturées"
		Me.G1610C10.AcceptsReturn = True
		Me.G1610C10.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C10.Location = New System.Drawing.Point(449, 103)
		Me.G1610C10.MaxLength = 0
		Me.G1610C10.Name = "G1610C10"
		Me.G1610C10.ReadOnly = True
		Me.G1610C10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C10.Size = New System.Drawing.Size(79, 20)
		Me.G1610C10.TabIndex = 21
		Me.G1610C10.TabStop = False
		Me.G1610C10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C13.AcceptsReturn = True
		Me.G1610C13.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C13.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C13.Location = New System.Drawing.Point(449, 145)
		Me.G1610C13.MaxLength = 0
		Me.G1610C13.Name = "G1610C13"
		Me.G1610C13.ReadOnly = True
		Me.G1610C13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C13.Size = New System.Drawing.Size(79, 20)
		Me.G1610C13.TabIndex = 9
		Me.G1610C13.TabStop = False
		Me.G1610C13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C15.AcceptsReturn = True
		Me.G1610C15.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C15.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C15.Location = New System.Drawing.Point(449, 188)
		Me.G1610C15.MaxLength = 8
		Me.G1610C15.Name = "G1610C15"
		Me.G1610C15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C15.Size = New System.Drawing.Size(79, 20)
		Me.G1610C15.TabIndex = 0
		Me.G1610C15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C14.AcceptsReturn = True
		Me.G1610C14.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C14.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C14.Location = New System.Drawing.Point(449, 167)
		Me.G1610C14.MaxLength = 0
		Me.G1610C14.Name = "G1610C14"
		Me.G1610C14.ReadOnly = True
		Me.G1610C14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C14.Size = New System.Drawing.Size(79, 20)
		Me.G1610C14.TabIndex = 10
		Me.G1610C14.TabStop = False
		Me.G1610C14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C12.AcceptsReturn = True
		Me.G1610C12.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C12.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C12.Location = New System.Drawing.Point(449, 124)
		Me.G1610C12.MaxLength = 0
		Me.G1610C12.Name = "G1610C12"
		Me.G1610C12.ReadOnly = True
		Me.G1610C12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C12.Size = New System.Drawing.Size(79, 20)
		Me.G1610C12.TabIndex = 8
		Me.G1610C12.TabStop = False
		Me.G1610C12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C9.AcceptsReturn = True
		Me.G1610C9.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C9.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C9.Location = New System.Drawing.Point(449, 81)
		Me.G1610C9.MaxLength = 0
		Me.G1610C9.Name = "G1610C9"
		Me.G1610C9.ReadOnly = True
		Me.G1610C9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C9.Size = New System.Drawing.Size(79, 20)
		Me.G1610C9.TabIndex = 7
		Me.G1610C9.TabStop = False
		Me.G1610C9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C8.AcceptsReturn = True
		Me.G1610C8.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C8.Location = New System.Drawing.Point(449, 60)
		Me.G1610C8.MaxLength = 0
		Me.G1610C8.Name = "G1610C8"
		Me.G1610C8.ReadOnly = True
		Me.G1610C8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C8.Size = New System.Drawing.Size(79, 20)
		Me.G1610C8.TabIndex = 6
		Me.G1610C8.TabStop = False
		Me.G1610C8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.G1610C2.AcceptsReturn = True
		Me.G1610C2.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C2.Location = New System.Drawing.Point(449, 17)
		Me.G1610C2.MaxLength = 0
		Me.G1610C2.Name = "G1610C2"
		Me.G1610C2.ReadOnly = True
		Me.G1610C2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C2.Size = New System.Drawing.Size(79, 20)
		Me.G1610C2.TabIndex = 4
		Me.G1610C2.TabStop = False
		Me.G1610C4.AcceptsReturn = True
		Me.G1610C4.BackColor = System.Drawing.SystemColors.Window
		Me.G1610C4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.G1610C4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.G1610C4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.G1610C4.Location = New System.Drawing.Point(449, 39)
		Me.G1610C4.MaxLength = 0
		Me.G1610C4.Name = "G1610C4"
		Me.G1610C4.ReadOnly = True
		Me.G1610C4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.G1610C4.Size = New System.Drawing.Size(79, 20)
		Me.G1610C4.TabIndex = 5
		Me.G1610C4.TabStop = False
		Me.Lactes.BackColor = System.Drawing.SystemColors.Window
		Me.Lactes.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lactes.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Lactes.Location = New System.Drawing.Point(9, 19)
		Me.Lactes.Name = "Lactes"
		Me.Lactes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lactes.Size = New System.Drawing.Size(261, 186)
		Me.Lactes.TabIndex = 3
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(355, 106)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(88, 13)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "Montant facturé :"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label17.AutoSize = True
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(290, 190)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(153, 13)
		Me.Label17.TabIndex = 19
		Me.Label17.Text = "Montant remboursement AMC :"
		Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label16.AutoSize = True
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16.Location = New System.Drawing.Point(276, 170)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(167, 13)
		Me.Label16.TabIndex = 18
		Me.Label16.Text = "Montant remboursable par l'AMO :"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(286, 146)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(157, 13)
		Me.Label15.TabIndex = 17
		Me.Label15.Text = "Taux applicable à la prestation :"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(316, 126)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(127, 13)
		Me.Label14.TabIndex = 16
		Me.Label14.Text = "Base de remboursement :"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(390, 84)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(53, 13)
		Me.Label13.TabIndex = 15
		Me.Label13.Text = "Quantité :"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(380, 62)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(63, 13)
		Me.Label12.TabIndex = 14
		Me.Label12.Text = "Coefficient :"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(350, 18)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(93, 13)
		Me.Label11.TabIndex = 13
		Me.Label11.Text = "Date d'exécution :"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(356, 40)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(87, 13)
		Me.Label10.TabIndex = 12
		Me.Label10.Text = "Code prestation :"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.AcceptButton = Me.Command1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(552, 271)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.G1610)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(444, 155)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "MtCompManuel"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Définition manuelle des montants complémentaires"
		Me.G1610.ResumeLayout(False)
		Me.G1610.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
