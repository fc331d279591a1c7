<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CCAMsaisieRegroupement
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
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents effet As System.Windows.Forms.TextBox
	Public WithEvents enreg As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents libelle As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.effet = New System.Windows.Forms.TextBox()
        Me.enreg = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.libelle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(170, 40)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(269, 21)
        Me.Combo1.TabIndex = 0
        '
        'effet
        '
        Me.effet.AcceptsReturn = True
        Me.effet.BackColor = System.Drawing.SystemColors.Window
        Me.effet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.effet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.effet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.effet.Location = New System.Drawing.Point(230, 8)
        Me.effet.MaxLength = 10
        Me.effet.Name = "effet"
        Me.effet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.effet.Size = New System.Drawing.Size(73, 20)
        Me.effet.TabIndex = 3
        '
        'enreg
        '
        Me.enreg.BackColor = System.Drawing.SystemColors.Control
        Me.enreg.Cursor = System.Windows.Forms.Cursors.Default
        Me.enreg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.enreg.Location = New System.Drawing.Point(243, 80)
        Me.enreg.Name = "enreg"
        Me.enreg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.enreg.Size = New System.Drawing.Size(92, 25)
        Me.enreg.TabIndex = 1
        Me.enreg.Text = "&Enregistrer"
        Me.enreg.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(350, 80)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(92, 25)
        Me.Command1.TabIndex = 2
        Me.Command1.Text = "&Annuler"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(212, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Date d'effet de la modification : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'libelle
        '
        Me.libelle.BackColor = System.Drawing.Color.Transparent
        Me.libelle.Cursor = System.Windows.Forms.Cursors.Default
        Me.libelle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.libelle.Location = New System.Drawing.Point(12, 43)
        Me.libelle.Name = "libelle"
        Me.libelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.libelle.Size = New System.Drawing.Size(157, 21)
        Me.libelle.TabIndex = 4
        Me.libelle.Text = "Code regroupement : "
        Me.libelle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CCAMsaisieRegroupement
        '
        Me.AcceptButton = Me.enreg
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(454, 117)
        Me.ControlBox = False
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.effet)
        Me.Controls.Add(Me.enreg)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.libelle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "CCAMsaisieRegroupement"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modification d'une donnée CCAM de type 'Code regroupement'"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
