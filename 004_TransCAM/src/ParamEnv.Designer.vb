<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ParamEnv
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
	Public WithEvents posteenvoi As System.Windows.Forms.CheckBox
	Public WithEvents situationcourante As System.Windows.Forms.CheckBox
	Public WithEvents pasdelecturecps As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.posteenvoi = New System.Windows.Forms.CheckBox()
        Me.situationcourante = New System.Windows.Forms.CheckBox()
        Me.pasdelecturecps = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'posteenvoi
        '
        Me.posteenvoi.Location = New System.Drawing.Point(12, 12)
        Me.posteenvoi.Name = "posteenvoi"
        Me.posteenvoi.Size = New System.Drawing.Size(356, 20)
        Me.posteenvoi.TabIndex = 0
        Me.posteenvoi.Text = "Ce poste transmet les lots"
        '
        'situationcourante
        '
        Me.situationcourante.Location = New System.Drawing.Point(12, 38)
        Me.situationcourante.Name = "situationcourante"
        Me.situationcourante.Size = New System.Drawing.Size(356, 20)
        Me.situationcourante.TabIndex = 1
        Me.situationcourante.Text = "Utiliser la situation courante de la carte CPS"
        '
        'pasdelecturecps
        '
        Me.pasdelecturecps.Location = New System.Drawing.Point(12, 64)
        Me.pasdelecturecps.Name = "pasdelecturecps"
        Me.pasdelecturecps.Size = New System.Drawing.Size(356, 20)
        Me.pasdelecturecps.TabIndex = 2
        Me.pasdelecturecps.Text = "Ne pas lire la carte CPS à l'envoi"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(212, 113)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(293, 113)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ParamEnv
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(380, 150)
        Me.Controls.Add(Me.posteenvoi)
        Me.Controls.Add(Me.situationcourante)
        Me.Controls.Add(Me.pasdelecturecps)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParamEnv"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Paramètres d'envoi"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
