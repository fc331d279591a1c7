<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class historiquefacturation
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
	Public WithEvents Listefact As System.Windows.Forms.ListBox
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Listefact = New System.Windows.Forms.ListBox()
        Me.cmdFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Listefact
        '
        Me.Listefact.Location = New System.Drawing.Point(12, 12)
        Me.Listefact.Name = "Listefact"
        Me.Listefact.Size = New System.Drawing.Size(496, 240)
        Me.Listefact.TabIndex = 0
        '
        'cmdFermer
        '
        Me.cmdFermer.Location = New System.Drawing.Point(433, 263)
        Me.cmdFermer.Name = "cmdFermer"
        Me.cmdFermer.Size = New System.Drawing.Size(75, 25)
        Me.cmdFermer.TabIndex = 1
        Me.cmdFermer.Text = "Fermer"
        Me.cmdFermer.UseVisualStyleBackColor = True
        '
        'historiquefacturation
        '
        Me.CancelButton = Me.cmdFermer
        Me.ClientSize = New System.Drawing.Size(520, 300)
        Me.Controls.Add(Me.Listefact)
        Me.Controls.Add(Me.cmdFermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "historiquefacturation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Historique de facturation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
