<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AutoPurg
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cPurgeAuto As System.Windows.Forms.CheckBox
	Public WithEvents cDuree As System.Windows.Forms.ComboBox
	Public WithEvents CheckCompact As System.Windows.Forms.CheckBox
	Public WithEvents tDuree As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents comptec As System.Windows.Forms.Label
	Public WithEvents traitec As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents bPurger As System.Windows.Forms.Button
	Public WithEvents cItem As System.Windows.Forms.ComboBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoPurg))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.cPurgeAuto = New System.Windows.Forms.CheckBox()
		Me.cDuree = New System.Windows.Forms.ComboBox()
		Me.CheckCompact = New System.Windows.Forms.CheckBox()
		Me.tDuree = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.comptec = New System.Windows.Forms.Label()
		Me.traitec = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.bPurger = New System.Windows.Forms.Button()
		Me.cItem = New System.Windows.Forms.ComboBox()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.Color.White
		Me.Frame2.Controls.Add(Me.cPurgeAuto)
		Me.Frame2.Controls.Add(Me.cDuree)
		Me.Frame2.Controls.Add(Me.CheckCompact)
		Me.Frame2.Controls.Add(Me.tDuree)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(6, 30)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(291, 127)
		Me.Frame2.TabIndex = 9
		Me.Frame2.TabStop = False
		'
		'cPurgeAuto
		'
		Me.cPurgeAuto.AutoSize = True
		Me.cPurgeAuto.BackColor = System.Drawing.Color.Transparent
		Me.cPurgeAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.cPurgeAuto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cPurgeAuto.Location = New System.Drawing.Point(10, 11)
		Me.cPurgeAuto.Name = "cPurgeAuto"
		Me.cPurgeAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cPurgeAuto.Size = New System.Drawing.Size(190, 17)
		Me.cPurgeAuto.TabIndex = 12
		Me.cPurgeAuto.Text = "Activation de la purge automatique"
		Me.cPurgeAuto.UseVisualStyleBackColor = False
		Me.cPurgeAuto.Visible = False
		'
		'cDuree
		'
		Me.cDuree.BackColor = System.Drawing.SystemColors.Window
		Me.cDuree.Cursor = System.Windows.Forms.Cursors.Default
		Me.cDuree.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cDuree.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cDuree.Items.AddRange(New Object() {"90 jours", "6 mois", "1 an", "18 mois", "2 ans", "3 ans", "4 ans", "5 ans"})
		Me.cDuree.Location = New System.Drawing.Point(168, 34)
		Me.cDuree.Name = "cDuree"
		Me.cDuree.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cDuree.Size = New System.Drawing.Size(116, 21)
		Me.cDuree.TabIndex = 11
		'
		'CheckCompact
		'
		Me.CheckCompact.BackColor = System.Drawing.Color.Transparent
		Me.CheckCompact.Checked = True
		Me.CheckCompact.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckCompact.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCompact.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCompact.Location = New System.Drawing.Point(8, 61)
		Me.CheckCompact.Name = "CheckCompact"
		Me.CheckCompact.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCompact.Size = New System.Drawing.Size(276, 63)
		Me.CheckCompact.TabIndex = 10
		Me.CheckCompact.Text = "Compacter la base de données de télétransmission après la purge (Recommandé, mais " &
    "ce traitement peut être très long sur les machines peu performantes)"
		Me.CheckCompact.UseVisualStyleBackColor = False
		'
		'tDuree
		'
		Me.tDuree.AutoSize = True
		Me.tDuree.BackColor = System.Drawing.Color.Transparent
		Me.tDuree.Cursor = System.Windows.Forms.Cursors.Default
		Me.tDuree.ForeColor = System.Drawing.SystemColors.ControlText
		Me.tDuree.Location = New System.Drawing.Point(6, 42)
		Me.tDuree.Name = "tDuree"
		Me.tDuree.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tDuree.Size = New System.Drawing.Size(164, 13)
		Me.tDuree.TabIndex = 13
		Me.tDuree.Text = "Durée minimale de conservation :"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.comptec)
		Me.Frame1.Controls.Add(Me.traitec)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(6, 190)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(291, 205)
		Me.Frame1.TabIndex = 3
		Me.Frame1.TabStop = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.Red
		Me.Label2.Location = New System.Drawing.Point(4, 33)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(284, 25)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "Une Purge est en cours ..."
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'comptec
		'
		Me.comptec.BackColor = System.Drawing.SystemColors.Control
		Me.comptec.Cursor = System.Windows.Forms.Cursors.Default
		Me.comptec.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comptec.Location = New System.Drawing.Point(5, 165)
		Me.comptec.Name = "comptec"
		Me.comptec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comptec.Size = New System.Drawing.Size(281, 30)
		Me.comptec.TabIndex = 7
		Me.comptec.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'traitec
		'
		Me.traitec.BackColor = System.Drawing.SystemColors.Control
		Me.traitec.Cursor = System.Windows.Forms.Cursors.Default
		Me.traitec.ForeColor = System.Drawing.SystemColors.ControlText
		Me.traitec.Location = New System.Drawing.Point(7, 116)
		Me.traitec.Name = "traitec"
		Me.traitec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.traitec.Size = New System.Drawing.Size(277, 43)
		Me.traitec.TabIndex = 6
		Me.traitec.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(4, 67)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(284, 73)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Ce traitement ne doit pas être interrompu. Le fait d'éteindre votre ordinateur pe" &
    "ndant ce traitement peut provoquer des erreurs très graves dans votre base de do" &
    "nnées TransCAM."
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.Red
		Me.Label1.Location = New System.Drawing.Point(4, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(284, 25)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "ATTENTION,"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(225, 164)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(73, 25)
		Me.Command2.TabIndex = 2
		Me.Command2.Text = "&Fermer"
		Me.Command2.UseVisualStyleBackColor = True
		'
		'bPurger
		'
		Me.bPurger.BackColor = System.Drawing.SystemColors.Control
		Me.bPurger.Cursor = System.Windows.Forms.Cursors.Default
		Me.bPurger.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bPurger.Location = New System.Drawing.Point(6, 164)
		Me.bPurger.Name = "bPurger"
		Me.bPurger.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bPurger.Size = New System.Drawing.Size(124, 25)
		Me.bPurger.TabIndex = 1
		Me.bPurger.Text = "&Purger maintenant"
		Me.bPurger.UseVisualStyleBackColor = True
		'
		'cItem
		'
		Me.cItem.BackColor = System.Drawing.SystemColors.Window
		Me.cItem.Cursor = System.Windows.Forms.Cursors.Default
		Me.cItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cItem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cItem.Items.AddRange(New Object() {"Factures sécurisées  et dégradées acceptées", "Feuilles de Soins IRIS acceptées", "Factures sans Vitale", "Lots, FSE et ARL acceptés ou traités", "Factures annulées", "Factures non signées", "Accusés de Réception non rapprochés", "Rejets/Signalement/Paiements", "Erreurs de traitement corrigées", "ANR, Messages de Service et Entetes SMTP", "Retours NOEMIE traités", "Retours NOEMIE traités ou non", "Paiements reçus  et Tiers payants à recevoir", "Actes pour les statistiques"})
		Me.cItem.Location = New System.Drawing.Point(7, 7)
		Me.cItem.Name = "cItem"
		Me.cItem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cItem.Size = New System.Drawing.Size(290, 21)
		Me.cItem.TabIndex = 0
		'
		'AutoPurg
		'
		Me.AcceptButton = Me.Command2
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(302, 401)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.bPurger)
		Me.Controls.Add(Me.cItem)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(307, 296)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "AutoPurg"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Paramètres de purge"
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
