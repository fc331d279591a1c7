<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmMajDispo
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
	Public WithEvents lblmessage As System.Windows.Forms.Label
	Public WithEvents cmdOui As System.Windows.Forms.Button
	Public WithEvents cmdNon As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblmessage = New System.Windows.Forms.Label()
        Me.cmdOui = New System.Windows.Forms.Button()
        Me.cmdNon = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblmessage
        '
        Me.lblmessage.Location = New System.Drawing.Point(12, 12)
        Me.lblmessage.Name = "lblmessage"
        Me.lblmessage.Size = New System.Drawing.Size(356, 50)
        Me.lblmessage.TabIndex = 0
        '
        'cmdOui
        '
        Me.cmdOui.Location = New System.Drawing.Point(212, 83)
        Me.cmdOui.Name = "cmdOui"
        Me.cmdOui.Size = New System.Drawing.Size(75, 25)
        Me.cmdOui.TabIndex = 1
        Me.cmdOui.Text = "Oui"
        Me.cmdOui.UseVisualStyleBackColor = True
        '
        'cmdNon
        '
        Me.cmdNon.Location = New System.Drawing.Point(293, 83)
        Me.cmdNon.Name = "cmdNon"
        Me.cmdNon.Size = New System.Drawing.Size(75, 25)
        Me.cmdNon.TabIndex = 2
        Me.cmdNon.Text = "Non"
        Me.cmdNon.UseVisualStyleBackColor = True
        '
        'FrmMajDispo
        '
        Me.AcceptButton = Me.cmdOui
        Me.CancelButton = Me.cmdNon
        Me.ClientSize = New System.Drawing.Size(380, 120)
        Me.Controls.Add(Me.lblmessage)
        Me.Controls.Add(Me.cmdOui)
        Me.Controls.Add(Me.cmdNon)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMajDispo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mises à jour disponibles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
