<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class choixmodereg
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
	Public WithEvents Comboreglement As System.Windows.Forms.ComboBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Comboreglement = New System.Windows.Forms.ComboBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.Comboreglement.BackColor = System.Drawing.SystemColors.Window
		Me.Comboreglement.Cursor = System.Windows.Forms.Cursors.Default
		Me.Comboreglement.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Comboreglement.Items.AddRange(New Object(){"Sans règlement", "Espèces", "Carte bleue", "Chèque"})
		Me.Comboreglement.Location = New System.Drawing.Point(12, 12)
		Me.Comboreglement.Name = "Comboreglement"
		Me.Comboreglement.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Comboreglement.Size = New System.Drawing.Size(196, 21)
		Me.Comboreglement.TabIndex = 1
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(115, 49)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(92, 25)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "OK"
		Me.Command1.UseVisualStyleBackColor = True
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(219, 86)
		Me.Controls.Add(Me.Comboreglement)
		Me.Controls.Add(Me.Command1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(142, 229)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "choixmodereg"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Choix du mode de règlement"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
