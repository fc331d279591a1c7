<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SignaturePatient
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
	Public WithEvents Signature1 As TransCAM_Library.UserControlSignature
	Public WithEvents cmdEffacer As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Signature1 = New TransCAM_Library.UserControlSignature()
		Me.cmdEffacer = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 10)
		Me.Label1.Size = New System.Drawing.Size(408, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Signature du patient :"
		Me.Controls.Add(Me.Label1)
		'
		'Signature1
		'
		Me.Signature1.Location = New System.Drawing.Point(12, 30)
		Me.Signature1.Size = New System.Drawing.Size(408, 160)
		Me.Signature1.Name = "Signature1"
		Me.Signature1.BackColor = System.Drawing.Color.White
		Me.Signature1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Controls.Add(Me.Signature1)
		'
		'cmdEffacer
		'
		Me.cmdEffacer.Location = New System.Drawing.Point(12, 200)
		Me.cmdEffacer.Size = New System.Drawing.Size(88, 26)
		Me.cmdEffacer.Name = "cmdEffacer"
		Me.cmdEffacer.Text = "Effacer"
		Me.Controls.Add(Me.cmdEffacer)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(236, 200)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "Valider"
		Me.Controls.Add(Me.cmdOK)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(332, 200)
		Me.cmdCancel.Size = New System.Drawing.Size(88, 26)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Text = "Annuler"
		Me.Controls.Add(Me.cmdCancel)
		'
		'SignaturePatient
		'
		Me.ClientSize = New System.Drawing.Size(432, 236)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "SignaturePatient"
		Me.Text = "Signature du patient"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
