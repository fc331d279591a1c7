<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CCAMdonnees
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
    Public WithEvents btnann As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents assoc As System.Windows.Forms.ComboBox
    Public WithEvents modif As System.Windows.Forms.ComboBox
    Public WithEvents actualiser As System.Windows.Forms.Button
    Public WithEvents ref As System.Windows.Forms.TextBox
    Public WithEvents caisse As System.Windows.Forms.TextBox
    Public WithEvents lblassoc As System.Windows.Forms.Label
    Public WithEvents lblmodif As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents btnmod As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
#End Region 
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TabControl1 As System.Windows.Forms.TabControl
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CCAMdonnees))
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.assoc = New System.Windows.Forms.ComboBox
        Me.modif = New System.Windows.Forms.ComboBox
        Me.ref = New System.Windows.Forms.TextBox
        Me.caisse = New System.Windows.Forms.TextBox
        Me.btnann = New System.Windows.Forms.Button
        Me.Command4 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.actualiser = New System.Windows.Forms.Button
        Me.lblassoc = New System.Windows.Forms.Label
        Me.lblmodif = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnmod = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.grid = New Fisigrille.Fisigrille
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        TabControl1 = New System.Windows.Forms.TabControl
        TabControl1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        TabControl1.Controls.Add(Me.TabPage1)
        TabControl1.Controls.Add(Me.TabPage2)
        TabControl1.Controls.Add(Me.TabPage3)
        TabControl1.Controls.Add(Me.TabPage4)
        Me.TableLayoutPanel1.SetColumnSpan(TabControl1, 4)
        TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        TabControl1.Location = New System.Drawing.Point(4, 4)
        TabControl1.Margin = New System.Windows.Forms.Padding(0)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New System.Drawing.Size(606, 20)
        TabControl1.TabIndex = 11
        AddHandler TabControl1.SelectedIndexChanged, AddressOf Me.TabControl1_SelectedIndexChanged
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(598, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Données Générales"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(598, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Codes Modificateurs"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(598, 0)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Codes Regroupement"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(598, 0)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Codes Association non prévue"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'assoc
        '
        Me.assoc.BackColor = System.Drawing.SystemColors.Window
        Me.assoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.assoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.assoc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.assoc.Location = New System.Drawing.Point(68, 6)
        Me.assoc.Name = "assoc"
        Me.assoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.assoc.Size = New System.Drawing.Size(515, 21)
        Me.assoc.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.assoc, "Liste des codes association non prévue (TB02-2)")
        Me.assoc.Visible = False
        '
        'modif
        '
        Me.modif.BackColor = System.Drawing.SystemColors.Window
        Me.modif.Cursor = System.Windows.Forms.Cursors.Default
        Me.modif.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modif.ForeColor = System.Drawing.SystemColors.WindowText
        Me.modif.Location = New System.Drawing.Point(76, 18)
        Me.modif.Name = "modif"
        Me.modif.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.modif.Size = New System.Drawing.Size(515, 21)
        Me.modif.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.modif, "Liste des modificateurs autorisés (TB11-3)")
        Me.modif.Visible = False
        '
        'ref
        '
        Me.ref.AcceptsReturn = True
        Me.ref.BackColor = System.Drawing.SystemColors.Window
        Me.ref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ref.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ref.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ref.Location = New System.Drawing.Point(292, 48)
        Me.ref.MaxLength = 10
        Me.ref.Name = "ref"
        Me.ref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ref.Size = New System.Drawing.Size(65, 20)
        Me.ref.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ref, "Date de référence pour l'affichage du détail (au format JJ/MM/AAAA)")
        '
        'caisse
        '
        Me.caisse.AcceptsReturn = True
        Me.caisse.BackColor = System.Drawing.SystemColors.Window
        Me.caisse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.caisse.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.caisse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.caisse.Location = New System.Drawing.Point(433, 48)
        Me.caisse.MaxLength = 3
        Me.caisse.Name = "caisse"
        Me.caisse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.caisse.Size = New System.Drawing.Size(33, 20)
        Me.caisse.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.caisse, "Numéro de caisse de l'exécutant")
        '
        'btnann
        '
        Me.btnann.BackColor = System.Drawing.SystemColors.Control
        Me.btnann.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnann.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnann.Enabled = False
        Me.btnann.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnann.Location = New System.Drawing.Point(216, 387)
        Me.btnann.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.btnann.Name = "btnann"
        Me.btnann.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnann.Size = New System.Drawing.Size(269, 27)
        Me.btnann.TabIndex = 9
        Me.btnann.Text = "&Annuler la modification apportée à cette donnée"
        Me.btnann.UseVisualStyleBackColor = True
        Me.btnann.Visible = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(4, 387)
        Me.Command4.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(87, 27)
        Me.Command4.TabIndex = 7
        Me.Command4.Text = "&Version CCAM"
        Me.Command4.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 4)
        Me.Frame1.Controls.Add(Me.assoc)
        Me.Frame1.Controls.Add(Me.modif)
        Me.Frame1.Controls.Add(Me.actualiser)
        Me.Frame1.Controls.Add(Me.ref)
        Me.Frame1.Controls.Add(Me.caisse)
        Me.Frame1.Controls.Add(Me.lblassoc)
        Me.Frame1.Controls.Add(Me.lblmodif)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(5, 24)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(604, 79)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        '
        'actualiser
        '
        Me.actualiser.BackColor = System.Drawing.SystemColors.Control
        Me.actualiser.Cursor = System.Windows.Forms.Cursors.Default
        Me.actualiser.Enabled = False
        Me.actualiser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.actualiser.Location = New System.Drawing.Point(478, 47)
        Me.actualiser.Name = "actualiser"
        Me.actualiser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.actualiser.Size = New System.Drawing.Size(115, 22)
        Me.actualiser.TabIndex = 4
        Me.actualiser.Text = "Actualiser l'affichage"
        Me.actualiser.UseVisualStyleBackColor = True
        '
        'lblassoc
        '
        Me.lblassoc.BackColor = System.Drawing.SystemColors.Control
        Me.lblassoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblassoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblassoc.Location = New System.Drawing.Point(0, 12)
        Me.lblassoc.Name = "lblassoc"
        Me.lblassoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblassoc.Size = New System.Drawing.Size(67, 15)
        Me.lblassoc.TabIndex = 17
        Me.lblassoc.Text = "Association : "
        Me.lblassoc.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblassoc.Visible = False
        '
        'lblmodif
        '
        Me.lblmodif.BackColor = System.Drawing.SystemColors.Control
        Me.lblmodif.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmodif.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblmodif.Location = New System.Drawing.Point(8, 22)
        Me.lblmodif.Name = "lblmodif"
        Me.lblmodif.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmodif.Size = New System.Drawing.Size(67, 15)
        Me.lblmodif.TabIndex = 16
        Me.lblmodif.Text = "Modificateur : "
        Me.lblmodif.Visible = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(146, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(81, 20)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Non disponible"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Green
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(76, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(64, 20)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Modifié"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(8, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(67, 20)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Modifiable"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(233, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Référence : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(363, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Caisse exéc. : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnmod
        '
        Me.btnmod.BackColor = System.Drawing.SystemColors.Control
        Me.btnmod.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnmod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnmod.Enabled = False
        Me.btnmod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnmod.Location = New System.Drawing.Point(94, 387)
        Me.btnmod.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.btnmod.Name = "btnmod"
        Me.btnmod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnmod.Size = New System.Drawing.Size(119, 27)
        Me.btnmod.TabIndex = 8
        Me.btnmod.Text = "&Modifier cette donnée"
        Me.btnmod.UseVisualStyleBackColor = True
        Me.btnmod.Visible = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(510, 387)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 8, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(92, 27)
        Me.Command2.TabIndex = 0
        Me.Command2.Text = "&Fermer"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'grid
        '
        Me.grid.AllowUserToAddRows = False
        Me.grid.AllowUserToDeleteRows = False
        Me.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.grid, 4)
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(4, 106)
        Me.grid.Margin = New System.Windows.Forms.Padding(0)
        Me.grid.Name = "grid"
        Me.grid.RowHeadersVisible = False
        Me.grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid.Size = New System.Drawing.Size(606, 278)
        Me.grid.TabIndex = 12
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 122.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 272.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.grid, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Command4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnann, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnmod, 1, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(614, 418)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'CCAMdonnees
        '
        Me.AcceptButton = Me.Command2
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CancelButton = Me.Command2
        Me.ClientSize = New System.Drawing.Size(614, 418)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(243, 234)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(630, 447)
        Me.Name = "CCAMdonnees"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Autres Données CCAM"
        TabControl1.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents grid As Fisigrille.Fisigrille
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
