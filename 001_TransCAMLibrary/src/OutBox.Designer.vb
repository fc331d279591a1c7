<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutBox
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents BtnTraite As System.Windows.Forms.Button
	Public WithEvents bVisuErreur As System.Windows.Forms.Button
	Public WithEvents bDetail As System.Windows.Forms.Button
	Public WithEvents btok As System.Windows.Forms.Button
	Public WithEvents bEnvoyer As System.Windows.Forms.Button
	Public WithEvents bRetFichier As System.Windows.Forms.Button
	Public WithEvents btnRefuser As System.Windows.Forms.Button
	Public WithEvents BtnAccepter As System.Windows.Forms.Button
	Public WithEvents bParamètres As System.Windows.Forms.Button
	Public WithEvents bPurge As System.Windows.Forms.Button
	Public WithEvents bRetransmettre As System.Windows.Forms.Button
	Public WithEvents bSupprimer As System.Windows.Forms.Button
	Public WithEvents bDifférer As System.Windows.Forms.Button
    Public WithEvents ckLot5 As System.Windows.Forms.CheckBox
    Public WithEvents ckLot4 As System.Windows.Forms.CheckBox
    Public WithEvents ckLot3 As System.Windows.Forms.CheckBox
    Public WithEvents ckLot2 As System.Windows.Forms.CheckBox
    Public WithEvents CkLot1 As System.Windows.Forms.CheckBox
    Public WithEvents Timerconnexion As System.Windows.Forms.Timer
    Public WithEvents cPrat As System.Windows.Forms.TextBox
    Public WithEvents cNoLot As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutBox))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnTraite = New System.Windows.Forms.Button()
        Me.bVisuErreur = New System.Windows.Forms.Button()
        Me.bDetail = New System.Windows.Forms.Button()
        Me.btok = New System.Windows.Forms.Button()
        Me.bEnvoyer = New System.Windows.Forms.Button()
        Me.bRetFichier = New System.Windows.Forms.Button()
        Me.btnRefuser = New System.Windows.Forms.Button()
        Me.BtnAccepter = New System.Windows.Forms.Button()
        Me.bParamètres = New System.Windows.Forms.Button()
        Me.bPurge = New System.Windows.Forms.Button()
        Me.bRetransmettre = New System.Windows.Forms.Button()
        Me.bSupprimer = New System.Windows.Forms.Button()
        Me.bDifférer = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ckLot5 = New System.Windows.Forms.CheckBox()
        Me.ckLot4 = New System.Windows.Forms.CheckBox()
        Me.ckLot3 = New System.Windows.Forms.CheckBox()
        Me.ckLot2 = New System.Windows.Forms.CheckBox()
        Me.CkLot1 = New System.Windows.Forms.CheckBox()
        Me.cPrat = New System.Windows.Forms.TextBox()
        Me.cNoLot = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timerconnexion = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Listelot = New Fisigrille.Fisigrille()
        Me.Frame1.SuspendLayout()
        CType(Me.Listelot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnTraite
        '
        Me.BtnTraite.BackColor = System.Drawing.SystemColors.Control
        Me.BtnTraite.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnTraite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnTraite.Location = New System.Drawing.Point(135, 414)
        Me.BtnTraite.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnTraite.Name = "BtnTraite"
        Me.BtnTraite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnTraite.Size = New System.Drawing.Size(167, 25)
        Me.BtnTraite.TabIndex = 18
        Me.BtnTraite.Text = "Traitement manuel du lot"
        Me.BtnTraite.UseVisualStyleBackColor = True
        '
        'bVisuErreur
        '
        Me.bVisuErreur.BackColor = System.Drawing.SystemColors.Control
        Me.bVisuErreur.Cursor = System.Windows.Forms.Cursors.Default
        Me.bVisuErreur.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bVisuErreur.Location = New System.Drawing.Point(135, 389)
        Me.bVisuErreur.Margin = New System.Windows.Forms.Padding(0)
        Me.bVisuErreur.Name = "bVisuErreur"
        Me.bVisuErreur.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bVisuErreur.Size = New System.Drawing.Size(167, 25)
        Me.bVisuErreur.TabIndex = 17
        Me.bVisuErreur.Text = "Erreurs de traitement"
        Me.bVisuErreur.UseVisualStyleBackColor = True
        '
        'bDetail
        '
        Me.bDetail.BackColor = System.Drawing.SystemColors.Control
        Me.bDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.bDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bDetail.Location = New System.Drawing.Point(454, 339)
        Me.bDetail.Margin = New System.Windows.Forms.Padding(0)
        Me.bDetail.Name = "bDetail"
        Me.bDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bDetail.Size = New System.Drawing.Size(109, 25)
        Me.bDetail.TabIndex = 15
        Me.bDetail.Text = "Détail du lot"
        Me.bDetail.UseVisualStyleBackColor = True
        '
        'btok
        '
        Me.btok.BackColor = System.Drawing.SystemColors.Control
        Me.btok.Cursor = System.Windows.Forms.Cursors.Default
        Me.btok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btok.Location = New System.Drawing.Point(563, 339)
        Me.btok.Margin = New System.Windows.Forms.Padding(0)
        Me.btok.Name = "btok"
        Me.btok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btok.Size = New System.Drawing.Size(73, 25)
        Me.btok.TabIndex = 16
        Me.btok.Text = "&Fermer"
        Me.btok.UseVisualStyleBackColor = True
        '
        'bEnvoyer
        '
        Me.bEnvoyer.BackColor = System.Drawing.SystemColors.Control
        Me.bEnvoyer.Cursor = System.Windows.Forms.Cursors.Default
        Me.bEnvoyer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bEnvoyer.Location = New System.Drawing.Point(3, 314)
        Me.bEnvoyer.Margin = New System.Windows.Forms.Padding(0)
        Me.bEnvoyer.Name = "bEnvoyer"
        Me.bEnvoyer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bEnvoyer.Size = New System.Drawing.Size(132, 25)
        Me.bEnvoyer.TabIndex = 4
        Me.bEnvoyer.Text = "Transmettre maintenant"
        Me.bEnvoyer.UseVisualStyleBackColor = True
        '
        'bRetFichier
        '
        Me.bRetFichier.BackColor = System.Drawing.SystemColors.Control
        Me.bRetFichier.Cursor = System.Windows.Forms.Cursors.Default
        Me.bRetFichier.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bRetFichier.Location = New System.Drawing.Point(135, 314)
        Me.bRetFichier.Margin = New System.Windows.Forms.Padding(0)
        Me.bRetFichier.Name = "bRetFichier"
        Me.bRetFichier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bRetFichier.Size = New System.Drawing.Size(167, 25)
        Me.bRetFichier.TabIndex = 14
        Me.bRetFichier.Text = "Retransmettre le fichier de lots"
        Me.bRetFichier.UseVisualStyleBackColor = True
        Me.bRetFichier.Visible = False
        '
        'btnRefuser
        '
        Me.btnRefuser.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefuser.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRefuser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRefuser.Location = New System.Drawing.Point(302, 389)
        Me.btnRefuser.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRefuser.Name = "btnRefuser"
        Me.btnRefuser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnRefuser.Size = New System.Drawing.Size(152, 25)
        Me.btnRefuser.TabIndex = 10
        Me.btnRefuser.Text = "Refuser manuellement"
        Me.btnRefuser.UseVisualStyleBackColor = True
        Me.btnRefuser.Visible = False
        '
        'BtnAccepter
        '
        Me.BtnAccepter.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAccepter.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnAccepter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnAccepter.Location = New System.Drawing.Point(302, 314)
        Me.BtnAccepter.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnAccepter.Name = "BtnAccepter"
        Me.BtnAccepter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnAccepter.Size = New System.Drawing.Size(152, 25)
        Me.BtnAccepter.TabIndex = 6
        Me.BtnAccepter.Text = "Accepter manuellement"
        Me.BtnAccepter.UseVisualStyleBackColor = True
        '
        'bParamètres
        '
        Me.bParamètres.BackColor = System.Drawing.SystemColors.Control
        Me.bParamètres.Cursor = System.Windows.Forms.Cursors.Default
        Me.bParamètres.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bParamètres.Location = New System.Drawing.Point(454, 314)
        Me.bParamètres.Margin = New System.Windows.Forms.Padding(0)
        Me.bParamètres.Name = "bParamètres"
        Me.bParamètres.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bParamètres.Size = New System.Drawing.Size(182, 25)
        Me.bParamètres.TabIndex = 5
        Me.bParamètres.Text = "Paramètres de transmission"
        Me.bParamètres.UseVisualStyleBackColor = True
        '
        'bPurge
        '
        Me.bPurge.BackColor = System.Drawing.SystemColors.Control
        Me.bPurge.Cursor = System.Windows.Forms.Cursors.Default
        Me.bPurge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bPurge.Location = New System.Drawing.Point(454, 389)
        Me.bPurge.Margin = New System.Windows.Forms.Padding(0)
        Me.bPurge.Name = "bPurge"
        Me.bPurge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bPurge.Size = New System.Drawing.Size(182, 25)
        Me.bPurge.TabIndex = 7
        Me.bPurge.Text = "Paramètres de purge..."
        Me.bPurge.UseVisualStyleBackColor = True
        Me.bPurge.Visible = False
        '
        'bRetransmettre
        '
        Me.bRetransmettre.BackColor = System.Drawing.SystemColors.Control
        Me.bRetransmettre.Cursor = System.Windows.Forms.Cursors.Default
        Me.bRetransmettre.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bRetransmettre.Location = New System.Drawing.Point(135, 339)
        Me.bRetransmettre.Margin = New System.Windows.Forms.Padding(0)
        Me.bRetransmettre.Name = "bRetransmettre"
        Me.bRetransmettre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bRetransmettre.Size = New System.Drawing.Size(167, 25)
        Me.bRetransmettre.TabIndex = 9
        Me.bRetransmettre.Text = "Retransmettre ce lot uniquement"
        Me.bRetransmettre.UseVisualStyleBackColor = True
        Me.bRetransmettre.Visible = False
        '
        'bSupprimer
        '
        Me.bSupprimer.BackColor = System.Drawing.SystemColors.Control
        Me.bSupprimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.bSupprimer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bSupprimer.Location = New System.Drawing.Point(302, 339)
        Me.bSupprimer.Margin = New System.Windows.Forms.Padding(0)
        Me.bSupprimer.Name = "bSupprimer"
        Me.bSupprimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bSupprimer.Size = New System.Drawing.Size(152, 25)
        Me.bSupprimer.TabIndex = 11
        Me.bSupprimer.Text = "Supprimer le lot"
        Me.bSupprimer.UseVisualStyleBackColor = True
        '
        'bDifférer
        '
        Me.bDifférer.BackColor = System.Drawing.SystemColors.Control
        Me.bDifférer.Cursor = System.Windows.Forms.Cursors.Default
        Me.bDifférer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bDifférer.Location = New System.Drawing.Point(3, 339)
        Me.bDifférer.Margin = New System.Windows.Forms.Padding(0)
        Me.bDifférer.Name = "bDifférer"
        Me.bDifférer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bDifférer.Size = New System.Drawing.Size(132, 25)
        Me.bDifférer.TabIndex = 8
        Me.bDifférer.Text = "Différer l'envoi du lot"
        Me.bDifférer.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Frame1.Controls.Add(Me.ckLot5)
        Me.Frame1.Controls.Add(Me.ckLot4)
        Me.Frame1.Controls.Add(Me.ckLot3)
        Me.Frame1.Controls.Add(Me.ckLot2)
        Me.Frame1.Controls.Add(Me.CkLot1)
        Me.Frame1.Controls.Add(Me.cPrat)
        Me.Frame1.Controls.Add(Me.cNoLot)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(2, 5)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(633, 62)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sélection des lots"
        '
        'ckLot5
        '
        Me.ckLot5.BackColor = System.Drawing.Color.Transparent
        Me.ckLot5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckLot5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckLot5.Location = New System.Drawing.Point(200, 36)
        Me.ckLot5.Name = "ckLot5"
        Me.ckLot5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckLot5.Size = New System.Drawing.Size(125, 19)
        Me.ckLot5.TabIndex = 23
        Me.ckLot5.Text = "Refusés / A traiter"
        Me.ckLot5.UseVisualStyleBackColor = False
        '
        'ckLot4
        '
        Me.ckLot4.BackColor = System.Drawing.Color.Transparent
        Me.ckLot4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckLot4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckLot4.Location = New System.Drawing.Point(200, 16)
        Me.ckLot4.Name = "ckLot4"
        Me.ckLot4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckLot4.Size = New System.Drawing.Size(125, 16)
        Me.ckLot4.TabIndex = 22
        Me.ckLot4.Text = "Acceptés / Traités"
        Me.ckLot4.UseVisualStyleBackColor = False
        '
        'ckLot3
        '
        Me.ckLot3.BackColor = System.Drawing.Color.Transparent
        Me.ckLot3.Checked = True
        Me.ckLot3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckLot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckLot3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckLot3.Location = New System.Drawing.Point(16, 36)
        Me.ckLot3.Name = "ckLot3"
        Me.ckLot3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckLot3.Size = New System.Drawing.Size(161, 19)
        Me.ckLot3.TabIndex = 21
        Me.ckLot3.Text = "Envoyés (ou à réenvoyer)"
        Me.ckLot3.UseVisualStyleBackColor = False
        '
        'ckLot2
        '
        Me.ckLot2.BackColor = System.Drawing.Color.Transparent
        Me.ckLot2.Checked = True
        Me.ckLot2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckLot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckLot2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckLot2.Location = New System.Drawing.Point(110, 16)
        Me.ckLot2.Name = "ckLot2"
        Me.ckLot2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckLot2.Size = New System.Drawing.Size(75, 17)
        Me.ckLot2.TabIndex = 20
        Me.ckLot2.Text = "Différés"
        Me.ckLot2.UseVisualStyleBackColor = False
        '
        'CkLot1
        '
        Me.CkLot1.BackColor = System.Drawing.Color.Transparent
        Me.CkLot1.Checked = True
        Me.CkLot1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkLot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CkLot1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CkLot1.Location = New System.Drawing.Point(16, 16)
        Me.CkLot1.Name = "CkLot1"
        Me.CkLot1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CkLot1.Size = New System.Drawing.Size(75, 17)
        Me.CkLot1.TabIndex = 19
        Me.CkLot1.Text = "A envoyer"
        Me.CkLot1.UseVisualStyleBackColor = False
        '
        'cPrat
        '
        Me.cPrat.AcceptsReturn = True
        Me.cPrat.BackColor = System.Drawing.SystemColors.Window
        Me.cPrat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cPrat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cPrat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cPrat.Location = New System.Drawing.Point(423, 12)
        Me.cPrat.MaxLength = 0
        Me.cPrat.Name = "cPrat"
        Me.cPrat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cPrat.Size = New System.Drawing.Size(170, 20)
        Me.cPrat.TabIndex = 0
        '
        'cNoLot
        '
        Me.cNoLot.AcceptsReturn = True
        Me.cNoLot.BackColor = System.Drawing.SystemColors.Window
        Me.cNoLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoLot.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoLot.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoLot.Location = New System.Drawing.Point(423, 35)
        Me.cNoLot.MaxLength = 0
        Me.cNoLot.Name = "cNoLot"
        Me.cNoLot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoLot.Size = New System.Drawing.Size(80, 20)
        Me.cNoLot.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(346, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(74, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "N° de lot : "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(363, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Praticien : "
        '
        'Timerconnexion
        '
        Me.Timerconnexion.Interval = 1000
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Listelot
        '
        Me.Listelot.AllowUserToAddRows = False
        Me.Listelot.AllowUserToDeleteRows = False
        Me.Listelot.AllowUserToResizeRows = False
        Me.Listelot.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.Listelot.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Listelot.Location = New System.Drawing.Point(2, 67)
        Me.Listelot.Margin = New System.Windows.Forms.Padding(0)
        Me.Listelot.Name = "Listelot"
        Me.Listelot.ReadOnly = True
        Me.Listelot.RowHeadersVisible = False
        Me.Listelot.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Listelot.Size = New System.Drawing.Size(633, 247)
        Me.Listelot.TabIndex = 19
        '
        'OutBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CancelButton = Me.btok
        Me.ClientSize = New System.Drawing.Size(742, 504)
        Me.Controls.Add(Me.Listelot)
        Me.Controls.Add(Me.BtnTraite)
        Me.Controls.Add(Me.bVisuErreur)
        Me.Controls.Add(Me.bDetail)
        Me.Controls.Add(Me.bEnvoyer)
        Me.Controls.Add(Me.btok)
        Me.Controls.Add(Me.bRetFichier)
        Me.Controls.Add(Me.btnRefuser)
        Me.Controls.Add(Me.BtnAccepter)
        Me.Controls.Add(Me.bParamètres)
        Me.Controls.Add(Me.bPurge)
        Me.Controls.Add(Me.bRetransmettre)
        Me.Controls.Add(Me.bSupprimer)
        Me.Controls.Add(Me.bDifférer)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(68, 534)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(660, 400)
        Me.Name = "OutBox"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Corbeille départ"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Listelot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Listelot As Fisigrille.Fisigrille
#End Region 
End Class
