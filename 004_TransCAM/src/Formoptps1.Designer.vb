<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Formoptps1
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
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Combo1 = New System.Windows.Forms.ComboBox()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Check2 = New System.Windows.Forms.CheckBox()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 15)
		Me.Label1.Size = New System.Drawing.Size(150, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Option de coordination :"
		Me.Controls.Add(Me.Label1)
		'
		'Combo1
		'
		Me.Combo1.Location = New System.Drawing.Point(170, 12)
		Me.Combo1.Size = New System.Drawing.Size(210, 21)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Controls.Add(Me.Combo1)
		'
		'Check1
		'
		Me.Check1.Location = New System.Drawing.Point(12, 48)
		Me.Check1.Size = New System.Drawing.Size(270, 18)
		Me.Check1.Name = "Check1"
		Me.Check1.Text = "Généraliste nouvellement installé, depuis le"
		Me.Controls.Add(Me.Check1)
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(290, 46)
		Me.Text1.Size = New System.Drawing.Size(90, 20)
		Me.Text1.Name = "Text1"
		Me.Text1.MaxLength = 10
		Me.Controls.Add(Me.Text1)
		'
		'Check2
		'
		Me.Check2.Location = New System.Drawing.Point(12, 80)
		Me.Check2.Size = New System.Drawing.Size(270, 18)
		Me.Check2.Name = "Check2"
		Me.Check2.Text = "Installé en zone sous-médicalisée, depuis le"
		Me.Controls.Add(Me.Check2)
		'
		'Text2
		'
		Me.Text2.Location = New System.Drawing.Point(290, 78)
		Me.Text2.Size = New System.Drawing.Size(90, 20)
		Me.Text2.Name = "Text2"
		Me.Text2.MaxLength = 10
		Me.Controls.Add(Me.Text2)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(292, 132)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "OK"
		Me.Controls.Add(Me.cmdOK)
		'
		'Formoptps1
		'
		Me.ClientSize = New System.Drawing.Size(392, 170)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "Formoptps1"
		Me.Text = "Options du praticien"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
