<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class prolongationAssistanceExpiree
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
	Public WithEvents cmdProlonger As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblmessage = New System.Windows.Forms.Label()
        Me.cmdProlonger = New System.Windows.Forms.Button()
        Me.cmdFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblmessage
        '
        Me.lblmessage.Location = New System.Drawing.Point(12, 12)
        Me.lblmessage.Name = "lblmessage"
        Me.lblmessage.Size = New System.Drawing.Size(356, 50)
        Me.lblmessage.TabIndex = 0
        '
        'cmdProlonger
        '
        Me.cmdProlonger.Location = New System.Drawing.Point(172, 83)
        Me.cmdProlonger.Name = "cmdProlonger"
        Me.cmdProlonger.Size = New System.Drawing.Size(115, 25)
        Me.cmdProlonger.TabIndex = 1
        Me.cmdProlonger.Text = "Prolonger..."
        Me.cmdProlonger.UseVisualStyleBackColor = True
        '
        'cmdFermer
        '
        Me.cmdFermer.Location = New System.Drawing.Point(293, 83)
        Me.cmdFermer.Name = "cmdFermer"
        Me.cmdFermer.Size = New System.Drawing.Size(75, 25)
        Me.cmdFermer.TabIndex = 2
        Me.cmdFermer.Text = "Fermer"
        Me.cmdFermer.UseVisualStyleBackColor = True
        '
        'prolongationAssistanceExpiree
        '
        Me.CancelButton = Me.cmdFermer
        Me.ClientSize = New System.Drawing.Size(380, 120)
        Me.Controls.Add(Me.lblmessage)
        Me.Controls.Add(Me.cmdProlonger)
        Me.Controls.Add(Me.cmdFermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "prolongationAssistanceExpiree"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assistance"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
