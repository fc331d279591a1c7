<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmchoixssvitale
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
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents Option2 As System.Windows.Forms.RadioButton
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Option1 = New System.Windows.Forms.RadioButton()
		Me.Option2 = New System.Windows.Forms.RadioButton()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.Option1.Checked = True
		Me.Option1.Location = New System.Drawing.Point(12, 12)
		Me.Option1.Name = "Option1"
		Me.Option1.Size = New System.Drawing.Size(300, 20)
		Me.Option1.TabIndex = 0
		Me.Option1.Text = "Feuille de soins électronique sans carte Vitale"
		Me.Option2.Location = New System.Drawing.Point(12, 36)
		Me.Option2.Name = "Option2"
		Me.Option2.Size = New System.Drawing.Size(300, 20)
		Me.Option2.TabIndex = 1
		Me.Option2.Text = "Feuille de soins non validée (papier)"
		Me.Command1.Location = New System.Drawing.Point(156, 68)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(75, 25)
		Me.Command1.TabIndex = 2
		Me.Command1.Text = "OK"
		Me.Command2.Location = New System.Drawing.Point(237, 68)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(75, 25)
		Me.Command2.TabIndex = 3
		Me.Command2.Text = "Annuler"
		Me.AcceptButton = Me.Command1
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(324, 105)
		Me.Controls.Add(Me.Option1)
		Me.Controls.Add(Me.Option2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmchoixssvitale"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Feuille de soins sans carte"
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
