<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fmajcomp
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
	Public WithEvents Text3 As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Text4 As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Text5 As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Text6 As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Text7 As System.Windows.Forms.TextBox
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
		Me.Text3 = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Text4 = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Text5 = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Text6 = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Text7 = New System.Windows.Forms.TextBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 15)
		Me.Label1.Size = New System.Drawing.Size(140, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "N° de contrat :"
		Me.Controls.Add(Me.Label1)
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(160, 12)
		Me.Text1.Size = New System.Drawing.Size(220, 20)
		Me.Text1.Name = "Text1"
		Me.Text1.MaxLength = 10
		Me.Controls.Add(Me.Text1)
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(12, 43)
		Me.Label2.Size = New System.Drawing.Size(140, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Text = "Organisme :"
		Me.Controls.Add(Me.Label2)
		'
		'Text2
		'
		Me.Text2.Location = New System.Drawing.Point(160, 40)
		Me.Text2.Size = New System.Drawing.Size(220, 20)
		Me.Text2.Name = "Text2"
		Me.Controls.Add(Me.Text2)
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(12, 71)
		Me.Label3.Size = New System.Drawing.Size(140, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Text = "Routage :"
		Me.Controls.Add(Me.Label3)
		'
		'Text3
		'
		Me.Text3.Location = New System.Drawing.Point(160, 68)
		Me.Text3.Size = New System.Drawing.Size(220, 20)
		Me.Text3.Name = "Text3"
		Me.Controls.Add(Me.Text3)
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(12, 99)
		Me.Label4.Size = New System.Drawing.Size(140, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.Text = "Hôte :"
		Me.Controls.Add(Me.Label4)
		'
		'Text4
		'
		Me.Text4.Location = New System.Drawing.Point(160, 96)
		Me.Text4.Size = New System.Drawing.Size(220, 20)
		Me.Text4.Name = "Text4"
		Me.Controls.Add(Me.Text4)
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(12, 127)
		Me.Label5.Size = New System.Drawing.Size(140, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.Text = "Domaine :"
		Me.Controls.Add(Me.Label5)
		'
		'Text5
		'
		Me.Text5.Location = New System.Drawing.Point(160, 124)
		Me.Text5.Size = New System.Drawing.Size(220, 20)
		Me.Text5.Name = "Text5"
		Me.Controls.Add(Me.Text5)
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(12, 155)
		Me.Label6.Size = New System.Drawing.Size(140, 16)
		Me.Label6.Name = "Label6"
		Me.Label6.Text = "Type de convention :"
		Me.Controls.Add(Me.Label6)
		'
		'Text6
		'
		Me.Text6.Location = New System.Drawing.Point(160, 152)
		Me.Text6.Size = New System.Drawing.Size(220, 20)
		Me.Text6.Name = "Text6"
		Me.Controls.Add(Me.Text6)
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(12, 183)
		Me.Label7.Size = New System.Drawing.Size(140, 16)
		Me.Label7.Name = "Label7"
		Me.Label7.Text = "Critère secondaire :"
		Me.Controls.Add(Me.Label7)
		'
		'Text7
		'
		Me.Text7.Location = New System.Drawing.Point(160, 180)
		Me.Text7.Size = New System.Drawing.Size(220, 20)
		Me.Text7.Name = "Text7"
		Me.Controls.Add(Me.Text7)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(196, 214)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "OK"
		Me.Controls.Add(Me.cmdOK)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(292, 214)
		Me.cmdCancel.Size = New System.Drawing.Size(88, 26)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Text = "Annuler"
		Me.Controls.Add(Me.cmdCancel)
		'
		'fmajcomp
		'
		Me.ClientSize = New System.Drawing.Size(392, 250)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "fmajcomp"
		Me.Text = "Convention avec une complémentaire"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
