<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfosCompPresta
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
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Cmdplus As System.Windows.Forms.Button
	Public WithEvents Cmdmoins As System.Windows.Forms.Button
	Public WithEvents mtplusmoins As System.Windows.Forms.TextBox
	Public WithEvents tbMontantForce As System.Windows.Forms.TextBox
	Public WithEvents cbForcageAMO As System.Windows.Forms.CheckBox
	Public WithEvents lbInfos As System.Windows.Forms.ListBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents lblMontantForce As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInfosCompPresta))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command2 = New System.Windows.Forms.Button
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Cmdplus = New System.Windows.Forms.Button
		Me.Cmdmoins = New System.Windows.Forms.Button
		Me.mtplusmoins = New System.Windows.Forms.TextBox
		Me.tbMontantForce = New System.Windows.Forms.TextBox
		Me.cbForcageAMO = New System.Windows.Forms.CheckBox
		Me.lbInfos = New System.Windows.Forms.ListBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.lblMontantForce = New System.Windows.Forms.Label
		Me.cbTauxAbat = New System.Windows.Forms.ComboBox
		Me.lblTauxAbat = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(329, 282)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(92, 25)
		Me.Command2.TabIndex = 8
		Me.Command2.Text = "Annuler"
		Me.Command2.UseVisualStyleBackColor = True
		Me.Timer1.Interval = 2000
		Me.Cmdplus.BackColor = System.Drawing.SystemColors.Control
		Me.Cmdplus.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmdplus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmdplus.Location = New System.Drawing.Point(408, 35)
		Me.Cmdplus.Name = "Cmdplus"
		Me.Cmdplus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmdplus.Size = New System.Drawing.Size(29, 20)
		Me.Cmdplus.TabIndex = 7
		Me.Cmdplus.Text = "+"
		Me.Cmdplus.UseVisualStyleBackColor = True
		Me.Cmdmoins.BackColor = System.Drawing.SystemColors.Control
		Me.Cmdmoins.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmdmoins.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmdmoins.Location = New System.Drawing.Point(374, 35)
		Me.Cmdmoins.Name = "Cmdmoins"
		Me.Cmdmoins.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmdmoins.Size = New System.Drawing.Size(29, 20)
		Me.Cmdmoins.TabIndex = 6
		Me.Cmdmoins.Text = "-"
		Me.Cmdmoins.UseVisualStyleBackColor = True
		Me.mtplusmoins.AcceptsReturn = True
		Me.mtplusmoins.BackColor = System.Drawing.SystemColors.Window
		Me.mtplusmoins.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.mtplusmoins.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.mtplusmoins.Enabled = False
		Me.mtplusmoins.ForeColor = System.Drawing.SystemColors.WindowText
		Me.mtplusmoins.Location = New System.Drawing.Point(442, 35)
		Me.mtplusmoins.MaxLength = 0
		Me.mtplusmoins.Name = "mtplusmoins"
		Me.mtplusmoins.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.mtplusmoins.Size = New System.Drawing.Size(73, 20)
		Me.mtplusmoins.TabIndex = 5
		Me.tbMontantForce.AcceptsReturn = True
		Me.tbMontantForce.BackColor = System.Drawing.SystemColors.Window
		Me.tbMontantForce.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.tbMontantForce.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.tbMontantForce.Enabled = False
		Me.tbMontantForce.ForeColor = System.Drawing.SystemColors.WindowText
		Me.tbMontantForce.Location = New System.Drawing.Point(442, 64)
		Me.tbMontantForce.MaxLength = 0
		Me.tbMontantForce.Name = "tbMontantForce"
		Me.tbMontantForce.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tbMontantForce.Size = New System.Drawing.Size(73, 20)
		Me.tbMontantForce.TabIndex = 4
		Me.cbForcageAMO.BackColor = System.Drawing.SystemColors.Control
		Me.cbForcageAMO.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbForcageAMO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbForcageAMO.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cbForcageAMO.Location = New System.Drawing.Point(271, 4)
		Me.cbForcageAMO.Name = "cbForcageAMO"
		Me.cbForcageAMO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbForcageAMO.Size = New System.Drawing.Size(257, 25)
		Me.cbForcageAMO.TabIndex = 3
		Me.cbForcageAMO.Text = "Forçage du montant remboursable par l'AMO"
		Me.cbForcageAMO.UseVisualStyleBackColor = False
		Me.lbInfos.BackColor = System.Drawing.SystemColors.Window
		Me.lbInfos.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbInfos.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbInfos.Location = New System.Drawing.Point(4, 4)
		Me.lbInfos.Name = "lbInfos"
		Me.lbInfos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbInfos.Size = New System.Drawing.Size(261, 303)
		Me.lbInfos.TabIndex = 1
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(427, 282)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(92, 25)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "&OK"
		Me.Command1.UseVisualStyleBackColor = True
		Me.lblMontantForce.BackColor = System.Drawing.SystemColors.Control
		Me.lblMontantForce.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMontantForce.Enabled = False
		Me.lblMontantForce.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMontantForce.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMontantForce.Location = New System.Drawing.Point(308, 67)
		Me.lblMontantForce.Name = "lblMontantForce"
		Me.lblMontantForce.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMontantForce.Size = New System.Drawing.Size(128, 17)
		Me.lblMontantForce.TabIndex = 2
		Me.lblMontantForce.Text = "Nouveau montant : "
		Me.cbTauxAbat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbTauxAbat.FormattingEnabled = True
		Me.cbTauxAbat.Items.AddRange(New Object() {"        0%", "       50%", "      100%"})
		Me.cbTauxAbat.Location = New System.Drawing.Point(431, 242)
		Me.cbTauxAbat.Name = "cbTauxAbat"
		Me.cbTauxAbat.Size = New System.Drawing.Size(88, 28)
		Me.cbTauxAbat.TabIndex = 9
		Me.cbTauxAbat.Text = "        0%"
		Me.cbTauxAbat.Visible = False
		Me.lblTauxAbat.AutoSize = True
		Me.lblTauxAbat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTauxAbat.Location = New System.Drawing.Point(296, 248)
		Me.lblTauxAbat.Name = "lblTauxAbat"
		Me.lblTauxAbat.Size = New System.Drawing.Size(129, 16)
		Me.lblTauxAbat.TabIndex = 10
		Me.lblTauxAbat.Text = "Taux d'Abattement : "
		Me.lblTauxAbat.Visible = False
		Me.AcceptButton = Me.Command1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(527, 310)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblTauxAbat)
		Me.Controls.Add(Me.cbTauxAbat)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Cmdplus)
		Me.Controls.Add(Me.Cmdmoins)
		Me.Controls.Add(Me.mtplusmoins)
		Me.Controls.Add(Me.tbMontantForce)
		Me.Controls.Add(Me.cbForcageAMO)
		Me.Controls.Add(Me.lbInfos)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.lblMontantForce)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(118, 351)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmInfosCompPresta"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Informations complémentaires pour la prestation "
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cbTauxAbat As System.Windows.Forms.ComboBox
	Friend WithEvents lblTauxAbat As System.Windows.Forms.Label
#End Region 
End Class
