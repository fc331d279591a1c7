<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fjourferie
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
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'List1
		'
		Me.List1.Location = New System.Drawing.Point(12, 12)
		Me.List1.Size = New System.Drawing.Size(208, 212)
		Me.List1.Name = "List1"
		Me.Controls.Add(Me.List1)
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(132, 232)
		Me.Command1.Size = New System.Drawing.Size(88, 26)
		Me.Command1.Name = "Command1"
		Me.Command1.Text = "Fermer"
		Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Controls.Add(Me.Command1)
		'
		'fjourferie
		'
		Me.ClientSize = New System.Drawing.Size(232, 268)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "fjourferie"
		Me.Text = "Jours fériés"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
