<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmcmu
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
	Public WithEvents Option3 As System.Windows.Forms.RadioButton
	Public WithEvents Option4 As System.Windows.Forms.RadioButton
	Public WithEvents Option5 As System.Windows.Forms.RadioButton
	Public WithEvents Option6 As System.Windows.Forms.RadioButton
	Public WithEvents Option7 As System.Windows.Forms.RadioButton
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Option1 = New System.Windows.Forms.RadioButton()
		Me.Option2 = New System.Windows.Forms.RadioButton()
		Me.Option3 = New System.Windows.Forms.RadioButton()
		Me.Option4 = New System.Windows.Forms.RadioButton()
		Me.Option5 = New System.Windows.Forms.RadioButton()
		Me.Option6 = New System.Windows.Forms.RadioButton()
		Me.Option7 = New System.Windows.Forms.RadioButton()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Check2 = New System.Windows.Forms.CheckBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Option1
		'
		Me.Option1.Location = New System.Drawing.Point(12, 12)
		Me.Option1.Size = New System.Drawing.Size(368, 18)
		Me.Option1.Name = "Option1"
		Me.Option1.Text = "CMU complémentaire gérée par la caisse"
		Me.Controls.Add(Me.Option1)
		'
		'Option2
		'
		Me.Option2.Location = New System.Drawing.Point(12, 34)
		Me.Option2.Size = New System.Drawing.Size(368, 18)
		Me.Option2.Name = "Option2"
		Me.Option2.Text = "CMU complémentaire gérée par un organisme complémentaire"
		Me.Controls.Add(Me.Option2)
		'
		'Option3
		'
		Me.Option3.Location = New System.Drawing.Point(12, 56)
		Me.Option3.Size = New System.Drawing.Size(368, 18)
		Me.Option3.Name = "Option3"
		Me.Option3.Text = "Tiers payant coordonné selon les données de la complémentaire"
		Me.Controls.Add(Me.Option3)
		'
		'Option4
		'
		Me.Option4.Location = New System.Drawing.Point(12, 78)
		Me.Option4.Size = New System.Drawing.Size(368, 18)
		Me.Option4.Name = "Option4"
		Me.Option4.Text = "Sortant de la CMU"
		Me.Controls.Add(Me.Option4)
		'
		'Option5
		'
		Me.Option5.Location = New System.Drawing.Point(12, 110)
		Me.Option5.Size = New System.Drawing.Size(368, 18)
		Me.Option5.Name = "Option5"
		Me.Option5.Text = "ACS : contrat A"
		Me.Controls.Add(Me.Option5)
		'
		'Option6
		'
		Me.Option6.Location = New System.Drawing.Point(12, 132)
		Me.Option6.Size = New System.Drawing.Size(368, 18)
		Me.Option6.Name = "Option6"
		Me.Option6.Text = "ACS : contrat B"
		Me.Controls.Add(Me.Option6)
		'
		'Option7
		'
		Me.Option7.Location = New System.Drawing.Point(12, 154)
		Me.Option7.Size = New System.Drawing.Size(368, 18)
		Me.Option7.Name = "Option7"
		Me.Option7.Text = "ACS : contrat C"
		Me.Controls.Add(Me.Option7)
		'
		'Check1
		'
		Me.Check1.Location = New System.Drawing.Point(30, 178)
		Me.Check1.Size = New System.Drawing.Size(350, 18)
		Me.Check1.Name = "Check1"
		Me.Check1.Text = "Avec le TOP M"
		Me.Controls.Add(Me.Check1)
		'
		'Check2
		'
		Me.Check2.Location = New System.Drawing.Point(12, 210)
		Me.Check2.Size = New System.Drawing.Size(368, 18)
		Me.Check2.Name = "Check2"
		Me.Check2.Text = "Envoi direct à la complémentaire"
		Me.Controls.Add(Me.Check2)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(196, 262)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "OK"
		Me.Controls.Add(Me.cmdOK)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(292, 262)
		Me.cmdCancel.Size = New System.Drawing.Size(88, 26)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Text = "Annuler"
		Me.Controls.Add(Me.cmdCancel)
		'
		'frmcmu
		'
		Me.ClientSize = New System.Drawing.Size(392, 300)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "frmcmu"
		Me.Text = "Complémentaire CMU / ACS"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
