<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAdvSMTP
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
	Public WithEvents CheckEHLO As System.Windows.Forms.CheckBox
	Public WithEvents CheckNOTIFY As System.Windows.Forms.CheckBox
	Public WithEvents CheckENVID As System.Windows.Forms.CheckBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CheckEHLO = New System.Windows.Forms.CheckBox
		Me.CheckNOTIFY = New System.Windows.Forms.CheckBox
		Me.CheckENVID = New System.Windows.Forms.CheckBox
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'CheckEHLO
		'
		Me.CheckEHLO.BackColor = System.Drawing.SystemColors.Control
		Me.CheckEHLO.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckEHLO.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckEHLO.Location = New System.Drawing.Point(10, 50)
		Me.CheckEHLO.Name = "CheckEHLO"
		Me.CheckEHLO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckEHLO.Size = New System.Drawing.Size(140, 21)
		Me.CheckEHLO.TabIndex = 4
		Me.CheckEHLO.Text = "Activer EHLO"
		Me.CheckEHLO.UseVisualStyleBackColor = False
		'
		'CheckNOTIFY
		'
		Me.CheckNOTIFY.BackColor = System.Drawing.SystemColors.Control
		Me.CheckNOTIFY.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckNOTIFY.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckNOTIFY.Location = New System.Drawing.Point(10, 29)
		Me.CheckNOTIFY.Name = "CheckNOTIFY"
		Me.CheckNOTIFY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckNOTIFY.Size = New System.Drawing.Size(140, 21)
		Me.CheckNOTIFY.TabIndex = 3
		Me.CheckNOTIFY.Text = "Activer NOTIFY"
		Me.CheckNOTIFY.UseVisualStyleBackColor = False
		'
		'CheckENVID
		'
		Me.CheckENVID.BackColor = System.Drawing.SystemColors.Control
		Me.CheckENVID.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckENVID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckENVID.Location = New System.Drawing.Point(10, 8)
		Me.CheckENVID.Name = "CheckENVID"
		Me.CheckENVID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckENVID.Size = New System.Drawing.Size(140, 21)
		Me.CheckENVID.TabIndex = 2
		Me.CheckENVID.Text = "Activer ENVID"
		Me.CheckENVID.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(162, 47)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(92, 25)
		Me.Command2.TabIndex = 1
		Me.Command2.Text = "&Annuler"
		Me.Command2.UseVisualStyleBackColor = True
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(162, 12)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(92, 25)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "&Enregistrer"
		Me.Command1.UseVisualStyleBackColor = True
		'
		'FrmAdvSMTP
		'
		Me.AcceptButton = Me.Command1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(266, 84)
		Me.ControlBox = False
		Me.Controls.Add(Me.CheckEHLO)
		Me.Controls.Add(Me.CheckNOTIFY)
		Me.Controls.Add(Me.CheckENVID)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "FrmAdvSMTP"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Paramètres avancés SMTP"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
