<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fstatactes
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
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents cmdCalculer As System.Windows.Forms.Button
	Public WithEvents Gridreb As Fisigrille.Fisigrille
	Public WithEvents cmdImprimer As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.cmdCalculer = New System.Windows.Forms.Button()
		Me.Gridreb = New Fisigrille.Fisigrille()
		Me.cmdImprimer = New System.Windows.Forms.Button()
		Me.cmdFermer = New System.Windows.Forms.Button()
		CType(Me.Gridreb, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 15)
		Me.Label1.Size = New System.Drawing.Size(24, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Du"
		Me.Controls.Add(Me.Label1)
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(40, 12)
		Me.Text1.Size = New System.Drawing.Size(80, 20)
		Me.Text1.Name = "Text1"
		Me.Controls.Add(Me.Text1)
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(130, 15)
		Me.Label2.Size = New System.Drawing.Size(24, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Text = "au"
		Me.Controls.Add(Me.Label2)
		'
		'Text2
		'
		Me.Text2.Location = New System.Drawing.Point(158, 12)
		Me.Text2.Size = New System.Drawing.Size(80, 20)
		Me.Text2.Name = "Text2"
		Me.Controls.Add(Me.Text2)
		'
		'cmdCalculer
		'
		Me.cmdCalculer.Location = New System.Drawing.Point(250, 10)
		Me.cmdCalculer.Size = New System.Drawing.Size(88, 24)
		Me.cmdCalculer.Name = "cmdCalculer"
		Me.cmdCalculer.Text = "Calculer"
		Me.Controls.Add(Me.cmdCalculer)
		'
		'Gridreb
		'
		Me.Gridreb.AllowUserToAddRows = False
		Me.Gridreb.AllowUserToDeleteRows = False
		Me.Gridreb.ReadOnly = True
		Me.Gridreb.RowHeadersVisible = False
		Me.Gridreb.Location = New System.Drawing.Point(12, 42)
		Me.Gridreb.Size = New System.Drawing.Size(376, 300)
		Me.Gridreb.Name = "Gridreb"
		Me.Controls.Add(Me.Gridreb)
		'
		'cmdImprimer
		'
		Me.cmdImprimer.Location = New System.Drawing.Point(204, 352)
		Me.cmdImprimer.Size = New System.Drawing.Size(88, 26)
		Me.cmdImprimer.Name = "cmdImprimer"
		Me.cmdImprimer.Text = "Imprimer"
		Me.Controls.Add(Me.cmdImprimer)
		'
		'cmdFermer
		'
		Me.cmdFermer.Location = New System.Drawing.Point(300, 352)
		Me.cmdFermer.Size = New System.Drawing.Size(88, 26)
		Me.cmdFermer.Name = "cmdFermer"
		Me.cmdFermer.Text = "Fermer"
		Me.Controls.Add(Me.cmdFermer)
		'
		'fstatactes
		'
		Me.ClientSize = New System.Drawing.Size(400, 388)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "fstatactes"
		Me.Text = "Statistiques actes médicaux"
		CType(Me.Gridreb, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
