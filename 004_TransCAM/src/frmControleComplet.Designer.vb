<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmControleComplet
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
	Public WithEvents listF As System.Windows.Forms.ListView
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents listNF As System.Windows.Forms.ListView
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.listF = New System.Windows.Forms.ListView()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.listNF = New System.Windows.Forms.ListView()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 10)
		Me.Label1.Size = New System.Drawing.Size(536, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Anomalies que vous pouvez forcer (cochez celles à forcer) :"
		Me.Controls.Add(Me.Label1)
		'
		'listF
		'
		Me.listF.Location = New System.Drawing.Point(12, 28)
		Me.listF.Size = New System.Drawing.Size(536, 150)
		Me.listF.Name = "listF"
		Me.listF.CheckBoxes = True
		Me.listF.View = System.Windows.Forms.View.Details
		Me.listF.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.listF.FullRowSelect = True
		Me.Controls.Add(Me.listF)
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(12, 186)
		Me.Label2.Size = New System.Drawing.Size(536, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Text = "Anomalies à corriger :"
		Me.Controls.Add(Me.Label2)
		'
		'listNF
		'
		Me.listNF.Location = New System.Drawing.Point(12, 204)
		Me.listNF.Size = New System.Drawing.Size(536, 130)
		Me.listNF.Name = "listNF"
		Me.listNF.View = System.Windows.Forms.View.Details
		Me.listNF.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.listNF.FullRowSelect = True
		Me.Controls.Add(Me.listNF)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(460, 342)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "OK"
		Me.Controls.Add(Me.cmdOK)
		'
		'frmControleComplet
		'
		Me.ClientSize = New System.Drawing.Size(560, 380)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "frmControleComplet"
		Me.Text = "Contrôle complet de la facturation CCAM"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
