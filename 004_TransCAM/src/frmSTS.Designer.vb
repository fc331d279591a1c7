<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSTS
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
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 10)
		Me.Label1.Size = New System.Drawing.Size(576, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Erreurs :"
		Me.Controls.Add(Me.Label1)
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(12, 28)
		Me.Text1.Size = New System.Drawing.Size(576, 60)
		Me.Text1.Name = "Text1"
		Me.Text1.Multiline = True
		Me.Text1.ReadOnly = True
		Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.Controls.Add(Me.Text1)
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(12, 96)
		Me.Label2.Size = New System.Drawing.Size(576, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Text = "Avertissements :"
		Me.Controls.Add(Me.Label2)
		'
		'Text2
		'
		Me.Text2.Location = New System.Drawing.Point(12, 114)
		Me.Text2.Size = New System.Drawing.Size(576, 60)
		Me.Text2.Name = "Text2"
		Me.Text2.Multiline = True
		Me.Text2.ReadOnly = True
		Me.Text2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.Controls.Add(Me.Text2)
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(12, 182)
		Me.Label3.Size = New System.Drawing.Size(576, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Text = "Résultats (groupe : champs) :"
		Me.Controls.Add(Me.Label3)
		'
		'List1
		'
		Me.List1.Location = New System.Drawing.Point(12, 200)
		Me.List1.Size = New System.Drawing.Size(576, 186)
		Me.List1.Name = "List1"
		Me.List1.HorizontalScrollbar = True
		Me.Controls.Add(Me.List1)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(404, 394)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "Valider"
		Me.Controls.Add(Me.cmdOK)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(500, 394)
		Me.cmdCancel.Size = New System.Drawing.Size(88, 26)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Text = "Annuler"
		Me.Controls.Add(Me.cmdCancel)
		'
		'frmSTS
		'
		Me.ClientSize = New System.Drawing.Size(600, 430)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "frmSTS"
		Me.Text = "Assistance à la tarification complémentaire (STS)"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
