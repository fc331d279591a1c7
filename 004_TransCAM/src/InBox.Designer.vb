<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InBox
#Region "Code généré par le Concepteur Windows Form "
	
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Cet appel est requis par le Concepteur Windows Form.
		InitializeComponent()
	End Sub
	'La procédure substitue Dispose à la méthode Dispose du formulaire pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InBox))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bDetail = New System.Windows.Forms.Button()
        Me.btok = New System.Windows.Forms.Button()
        Me.bRecevoir = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cklot2 = New System.Windows.Forms.CheckBox()
        Me.cklot1 = New System.Windows.Forms.CheckBox()
        Me.cNoLot = New System.Windows.Forms.TextBox()
        Me.cPrat = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.bPurge = New System.Windows.Forms.Button()
        Me.bParamètres = New System.Windows.Forms.Button()
        Me.listeLot = New Fisigrille.Fisigrille()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Frame1.SuspendLayout()
        CType(Me.listeLot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bDetail
        '
        Me.bDetail.BackColor = System.Drawing.SystemColors.Control
        Me.bDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.bDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bDetail.Location = New System.Drawing.Point(456, 333)
        Me.bDetail.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bDetail.Name = "bDetail"
        Me.bDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bDetail.Size = New System.Drawing.Size(105, 24)
        Me.bDetail.TabIndex = 10
        Me.bDetail.Text = "Détail du lot"
        Me.bDetail.UseVisualStyleBackColor = True
        '
        'btok
        '
        Me.btok.BackColor = System.Drawing.SystemColors.Control
        Me.btok.Cursor = System.Windows.Forms.Cursors.Default
        Me.btok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btok.Dock = System.Windows.Forms.DockStyle.Right
        Me.btok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btok.Location = New System.Drawing.Point(564, 333)
        Me.btok.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.btok.Name = "btok"
        Me.btok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btok.Size = New System.Drawing.Size(66, 24)
        Me.btok.TabIndex = 9
        Me.btok.Text = "&Fermer"
        Me.btok.UseVisualStyleBackColor = True
        '
        'bRecevoir
        '
        Me.bRecevoir.BackColor = System.Drawing.SystemColors.Control
        Me.bRecevoir.Cursor = System.Windows.Forms.Cursors.Default
        Me.bRecevoir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bRecevoir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bRecevoir.Location = New System.Drawing.Point(4, 333)
        Me.bRecevoir.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bRecevoir.Name = "bRecevoir"
        Me.bRecevoir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bRecevoir.Size = New System.Drawing.Size(137, 24)
        Me.bRecevoir.TabIndex = 6
        Me.bRecevoir.Text = "Transmettre maintenant"
        Me.bRecevoir.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 5)
        Me.Frame1.Controls.Add(Me.cklot2)
        Me.Frame1.Controls.Add(Me.cklot1)
        Me.Frame1.Controls.Add(Me.cNoLot)
        Me.Frame1.Controls.Add(Me.cPrat)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(4, 4)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(636, 47)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sélection des accusés de réception"
        '
        'cklot2
        '
        Me.cklot2.AutoSize = True
        Me.cklot2.BackColor = System.Drawing.Color.Transparent
        Me.cklot2.Checked = True
        Me.cklot2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cklot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cklot2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cklot2.Location = New System.Drawing.Point(135, 25)
        Me.cklot2.Name = "cklot2"
        Me.cklot2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cklot2.Size = New System.Drawing.Size(120, 17)
        Me.cklot2.TabIndex = 12
        Me.cklot2.Text = "Refusés par la CAM"
        Me.cklot2.UseVisualStyleBackColor = False
        '
        'cklot1
        '
        Me.cklot1.AutoSize = True
        Me.cklot1.BackColor = System.Drawing.Color.Transparent
        Me.cklot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cklot1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cklot1.Location = New System.Drawing.Point(3, 25)
        Me.cklot1.Name = "cklot1"
        Me.cklot1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cklot1.Size = New System.Drawing.Size(126, 17)
        Me.cklot1.TabIndex = 11
        Me.cklot1.Text = "Acceptés par la CAM"
        Me.cklot1.UseVisualStyleBackColor = False
        '
        'cNoLot
        '
        Me.cNoLot.AcceptsReturn = True
        Me.cNoLot.BackColor = System.Drawing.SystemColors.Window
        Me.cNoLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoLot.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoLot.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoLot.Location = New System.Drawing.Point(535, 16)
        Me.cNoLot.MaxLength = 0
        Me.cNoLot.Name = "cNoLot"
        Me.cNoLot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoLot.Size = New System.Drawing.Size(76, 20)
        Me.cNoLot.TabIndex = 2
        '
        'cPrat
        '
        Me.cPrat.AcceptsReturn = True
        Me.cPrat.BackColor = System.Drawing.SystemColors.Window
        Me.cPrat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cPrat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cPrat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cPrat.Location = New System.Drawing.Point(333, 17)
        Me.cPrat.MaxLength = 0
        Me.cPrat.Name = "cPrat"
        Me.cPrat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cPrat.Size = New System.Drawing.Size(144, 20)
        Me.cPrat.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(279, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Praticien : "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(483, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "N° de lot : "
        '
        'bPurge
        '
        Me.bPurge.BackColor = System.Drawing.SystemColors.Control
        Me.bPurge.Cursor = System.Windows.Forms.Cursors.Default
        Me.bPurge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bPurge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bPurge.Location = New System.Drawing.Point(326, 333)
        Me.bPurge.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bPurge.Name = "bPurge"
        Me.bPurge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bPurge.Size = New System.Drawing.Size(127, 24)
        Me.bPurge.TabIndex = 8
        Me.bPurge.Text = "Paramètres de purge..."
        Me.bPurge.UseVisualStyleBackColor = True
        Me.bPurge.Visible = False
        '
        'bParamètres
        '
        Me.bParamètres.BackColor = System.Drawing.SystemColors.Control
        Me.bParamètres.Cursor = System.Windows.Forms.Cursors.Default
        Me.bParamètres.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bParamètres.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bParamètres.Location = New System.Drawing.Point(144, 333)
        Me.bParamètres.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bParamètres.Name = "bParamètres"
        Me.bParamètres.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bParamètres.Size = New System.Drawing.Size(179, 24)
        Me.bParamètres.TabIndex = 7
        Me.bParamètres.Text = "Paramètres de transmission..."
        Me.bParamètres.UseVisualStyleBackColor = True
        '
        'listeLot
        '
        Me.listeLot.AllowUserToAddRows = False
        Me.listeLot.AllowUserToDeleteRows = False
        Me.listeLot.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.listeLot.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.listeLot, 5)
        Me.listeLot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listeLot.Location = New System.Drawing.Point(4, 51)
        Me.listeLot.Margin = New System.Windows.Forms.Padding(0)
        Me.listeLot.Name = "listeLot"
        Me.listeLot.ReadOnly = True
        Me.listeLot.RowHeadersVisible = False
        Me.listeLot.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.listeLot.Size = New System.Drawing.Size(636, 279)
        Me.listeLot.TabIndex = 11
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 182.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btok, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.listeLot, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.bDetail, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bRecevoir, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bPurge, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bParamètres, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(644, 361)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'InBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CancelButton = Me.btok
        Me.ClientSize = New System.Drawing.Size(644, 361)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(52, 384)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(660, 400)
        Me.Name = "InBox"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Corbeille arrivée"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.listeLot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
    Public WithEvents bDetail As System.Windows.Forms.Button
	Public WithEvents btok As System.Windows.Forms.Button
	Public WithEvents bRecevoir As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cklot2 As System.Windows.Forms.CheckBox
    Public WithEvents cklot1 As System.Windows.Forms.CheckBox
    Public WithEvents cNoLot As System.Windows.Forms.TextBox
    Public WithEvents cPrat As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents bPurge As System.Windows.Forms.Button
    Public WithEvents bParamètres As System.Windows.Forms.Button
    Friend WithEvents listeLot As Fisigrille.Fisigrille
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
#End Region 
End Class
