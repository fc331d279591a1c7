<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fremiseenbanque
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
	Public WithEvents Labelbanque As System.Windows.Forms.Label
	Public WithEvents cmdPrecedente As System.Windows.Forms.Button
	Public WithEvents cmdSuivante As System.Windows.Forms.Button
	Public WithEvents Gridreb As Fisigrille.Fisigrille
	Public WithEvents cmdRemettre As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Labelbanque = New System.Windows.Forms.Label()
		Me.cmdPrecedente = New System.Windows.Forms.Button()
		Me.cmdSuivante = New System.Windows.Forms.Button()
		Me.Gridreb = New Fisigrille.Fisigrille()
		Me.cmdRemettre = New System.Windows.Forms.Button()
		Me.cmdFermer = New System.Windows.Forms.Button()
		CType(Me.Gridreb, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 15)
		Me.Label1.Size = New System.Drawing.Size(60, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Banque :"
		Me.Controls.Add(Me.Label1)
		'
		'Labelbanque
		'
		Me.Labelbanque.Location = New System.Drawing.Point(76, 15)
		Me.Labelbanque.Size = New System.Drawing.Size(300, 16)
		Me.Labelbanque.Name = "Labelbanque"
		Me.Controls.Add(Me.Labelbanque)
		'
		'cmdPrecedente
		'
		Me.cmdPrecedente.Location = New System.Drawing.Point(420, 10)
		Me.cmdPrecedente.Size = New System.Drawing.Size(32, 24)
		Me.cmdPrecedente.Name = "cmdPrecedente"
		Me.cmdPrecedente.Text = "<"
		Me.Controls.Add(Me.cmdPrecedente)
		'
		'cmdSuivante
		'
		Me.cmdSuivante.Location = New System.Drawing.Point(456, 10)
		Me.cmdSuivante.Size = New System.Drawing.Size(32, 24)
		Me.cmdSuivante.Name = "cmdSuivante"
		Me.cmdSuivante.Text = ">"
		Me.Controls.Add(Me.cmdSuivante)
		'
		'Gridreb
		'
		Me.Gridreb.AllowUserToAddRows = False
		Me.Gridreb.AllowUserToDeleteRows = False
		Me.Gridreb.ReadOnly = True
		Me.Gridreb.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.Gridreb.MultiSelect = True
		Me.Gridreb.RowHeadersVisible = False
		Me.Gridreb.Location = New System.Drawing.Point(12, 42)
		Me.Gridreb.Size = New System.Drawing.Size(476, 300)
		Me.Gridreb.Name = "Gridreb"
		Me.Controls.Add(Me.Gridreb)
		'
		'cmdRemettre
		'
		Me.cmdRemettre.Location = New System.Drawing.Point(252, 352)
		Me.cmdRemettre.Size = New System.Drawing.Size(140, 26)
		Me.cmdRemettre.Name = "cmdRemettre"
		Me.cmdRemettre.Text = "Remettre en banque"
		Me.Controls.Add(Me.cmdRemettre)
		'
		'cmdFermer
		'
		Me.cmdFermer.Location = New System.Drawing.Point(400, 352)
		Me.cmdFermer.Size = New System.Drawing.Size(88, 26)
		Me.cmdFermer.Name = "cmdFermer"
		Me.cmdFermer.Text = "Fermer"
		Me.Controls.Add(Me.cmdFermer)
		'
		'fremiseenbanque
		'
		Me.ClientSize = New System.Drawing.Size(500, 388)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "fremiseenbanque"
		Me.Text = "Remise en banque"
		CType(Me.Gridreb, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
