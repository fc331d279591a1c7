<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CCAMdetail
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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents btnann As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents phase As System.Windows.Forms.ComboBox
    Public WithEvents activite As System.Windows.Forms.ComboBox
    Public WithEvents actualiser As System.Windows.Forms.Button
    Public WithEvents ref As System.Windows.Forms.TextBox
    Public WithEvents caisse As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents btnmod As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Grid As Fisigrille.Fisigrille
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    'Note: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CCAMdetail))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ref = New System.Windows.Forms.TextBox()
        Me.btnann = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.phase = New System.Windows.Forms.ComboBox()
        Me.activite = New System.Windows.Forms.ComboBox()
        Me.actualiser = New System.Windows.Forms.Button()
        Me.caisse = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnmod = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Grid = New Fisigrille.Fisigrille()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Frame1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ref
        '
        Me.ref.AcceptsReturn = True
        Me.ref.BackColor = System.Drawing.SystemColors.Window
        Me.ref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ref.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ref.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ref.Location = New System.Drawing.Point(537, 21)
        Me.ref.MaxLength = 10
        Me.ref.Name = "ref"
        Me.ref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ref.Size = New System.Drawing.Size(65, 20)
        Me.ref.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.ref, "Date de référence pour l'affichage du détail (au format JJ/MM/AAAA)")
        '
        'btnann
        '
        Me.btnann.BackColor = System.Drawing.SystemColors.Control
        Me.btnann.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnann.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnann.Enabled = False
        Me.btnann.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnann.Location = New System.Drawing.Point(224, 377)
        Me.btnann.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.btnann.Name = "btnann"
        Me.btnann.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnann.Size = New System.Drawing.Size(262, 27)
        Me.btnann.TabIndex = 3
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
        Me.Command4.Location = New System.Drawing.Point(4, 377)
        Me.Command4.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(92, 27)
        Me.Command4.TabIndex = 1
        Me.Command4.Text = "&Version CCAM"
        Me.Command4.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 4)
        Me.Frame1.Controls.Add(Me.phase)
        Me.Frame1.Controls.Add(Me.activite)
        Me.Frame1.Controls.Add(Me.actualiser)
        Me.Frame1.Controls.Add(Me.ref)
        Me.Frame1.Controls.Add(Me.caisse)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(5, 4)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(604, 77)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Spécifications d'affichage du code CCAM"
        '
        'phase
        '
        Me.phase.BackColor = System.Drawing.SystemColors.Window
        Me.phase.Cursor = System.Windows.Forms.Cursors.Default
        Me.phase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.phase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.phase.Location = New System.Drawing.Point(86, 48)
        Me.phase.Name = "phase"
        Me.phase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.phase.Size = New System.Drawing.Size(43, 21)
        Me.phase.TabIndex = 8
        '
        'activite
        '
        Me.activite.BackColor = System.Drawing.SystemColors.Window
        Me.activite.Cursor = System.Windows.Forms.Cursors.Default
        Me.activite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.activite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.activite.Location = New System.Drawing.Point(86, 20)
        Me.activite.Name = "activite"
        Me.activite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.activite.Size = New System.Drawing.Size(169, 21)
        Me.activite.TabIndex = 5
        '
        'actualiser
        '
        Me.actualiser.BackColor = System.Drawing.SystemColors.Control
        Me.actualiser.Cursor = System.Windows.Forms.Cursors.Default
        Me.actualiser.Enabled = False
        Me.actualiser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.actualiser.Location = New System.Drawing.Point(477, 49)
        Me.actualiser.Name = "actualiser"
        Me.actualiser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.actualiser.Size = New System.Drawing.Size(124, 21)
        Me.actualiser.TabIndex = 9
        Me.actualiser.Text = "Actualiser l'affichage"
        Me.actualiser.UseVisualStyleBackColor = True
        '
        'caisse
        '
        Me.caisse.AcceptsReturn = True
        Me.caisse.BackColor = System.Drawing.SystemColors.Window
        Me.caisse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.caisse.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.caisse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.caisse.Location = New System.Drawing.Point(386, 22)
        Me.caisse.MaxLength = 3
        Me.caisse.Name = "caisse"
        Me.caisse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.caisse.Size = New System.Drawing.Size(33, 20)
        Me.caisse.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(349, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(122, 19)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Donnée non disponible"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Green
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(251, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(92, 19)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Donnée modifiée"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(135, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(110, 19)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Donnée modifiable"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(440, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(102, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Date de référence : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(271, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(119, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Caisse de l'exécutant  : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(13, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Code phase : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Code activité : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnmod
        '
        Me.btnmod.BackColor = System.Drawing.SystemColors.Control
        Me.btnmod.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnmod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnmod.Enabled = False
        Me.btnmod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnmod.Location = New System.Drawing.Point(99, 377)
        Me.btnmod.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.btnmod.Name = "btnmod"
        Me.btnmod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnmod.Size = New System.Drawing.Size(122, 27)
        Me.btnmod.TabIndex = 2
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
        Me.Command2.Location = New System.Drawing.Point(510, 377)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 8, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(92, 27)
        Me.Command2.TabIndex = 4
        Me.Command2.Text = "&Fermer"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.Grid, 4)
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Location = New System.Drawing.Point(4, 84)
        Me.Grid.Margin = New System.Windows.Forms.Padding(0)
        Me.Grid.Name = "Grid"
        Me.Grid.ReadOnly = True
        Me.Grid.RowHeadersVisible = False
        Me.Grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Grid.Size = New System.Drawing.Size(606, 290)
        Me.Grid.TabIndex = 11
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 125.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 265.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Command4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Grid, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnann, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnmod, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(614, 408)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'CCAMdetail
        '
        Me.AcceptButton = Me.Command2
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CancelButton = Me.Command2
        Me.ClientSize = New System.Drawing.Size(614, 408)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(208, 241)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(630, 447)
        Me.Name = "CCAMdetail"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Détail de l'acte "
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
