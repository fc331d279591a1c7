Partial Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ftableausuivitierspayants))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        Me.Listefs = New Fisigrille.Fisigrille()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Listereglements = New Fisigrille.Fisigrille()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.RBrapprochees = New System.Windows.Forms.RadioButton()
        Me.RBnonrapprochees = New System.Windows.Forms.RadioButton()
        Me.RBToutes = New System.Windows.Forms.RadioButton()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.cNoFSE = New System.Windows.Forms.TextBox()
        Me.cNoLot = New System.Windows.Forms.TextBox()
        Me.cPatient = New System.Windows.Forms.TextBox()
        Me.cNoSS = New System.Windows.Forms.TextBox()
        Me.cDateFSE = New System.Windows.Forms.TextBox()
        Me.comboPrat = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Listerejets = New Fisigrille.Fisigrille()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Nonaffectes = New Fisigrille.Fisigrille()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.oponstuelles = New Fisigrille.Fisigrille()
        Me.BtnTRT = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenugrille = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenunonrapproches = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RapportsDeReclamation = New Fisigrille.Fisigrille()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Listefs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.Listereglements, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.Listerejets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.Nonaffectes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.oponstuelles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.RapportsDeReclamation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(515, 394)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 2, 10, 0)
        Me.Command2.MinimumSize = New System.Drawing.Size(100, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(100, 20)
        Me.Command2.TabIndex = 7
        Me.Command2.Text = "&Fermer"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(127, 394)
        Me.Command5.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(121, 20)
        Me.Command5.TabIndex = 5
        Me.Command5.Text = "Imprimer la &Sélection"
        Me.Command5.UseVisualStyleBackColor = True
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(4, 394)
        Me.Command6.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(121, 20)
        Me.Command6.TabIndex = 4
        Me.Command6.Text = "Imprimer la &Liste"
        Me.Command6.UseVisualStyleBackColor = True
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Location = New System.Drawing.Point(250, 394)
        Me.Command7.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(121, 20)
        Me.Command7.TabIndex = 3
        Me.Command7.Text = "&Exporter la Liste"
        Me.Command7.UseVisualStyleBackColor = True
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(395, 116)
        Me.Picture1.Margin = New System.Windows.Forms.Padding(0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(49, 25)
        Me.Picture1.TabIndex = 1
        Me.Picture1.TabStop = False
        Me.Picture1.Visible = False
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Image = CType(resources.GetObject("Picture2.Image"), System.Drawing.Image)
        Me.Picture2.Location = New System.Drawing.Point(395, 77)
        Me.Picture2.Margin = New System.Windows.Forms.Padding(0)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(41, 25)
        Me.Picture2.TabIndex = 0
        Me.Picture2.TabStop = False
        Me.Picture2.Visible = False
        '
        'Listefs
        '
        Me.Listefs.AllowUserToAddRows = False
        Me.Listefs.AllowUserToDeleteRows = False
        Me.Listefs.AllowUserToResizeRows = False
        Me.Listefs.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.Listefs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Listefs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listefs.Location = New System.Drawing.Point(0, 0)
        Me.Listefs.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Listefs.Name = "Listefs"
        Me.Listefs.ReadOnly = True
        Me.Listefs.RowHeadersVisible = False
        Me.Listefs.Size = New System.Drawing.Size(620, 149)
        Me.Listefs.TabIndex = 12
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Listereglements, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Command7, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Command5, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Command6, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnTRT, 3, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 94.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(629, 418)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'Listereglements
        '
        Me.Listereglements.AllowUserToAddRows = False
        Me.Listereglements.AllowUserToDeleteRows = False
        Me.Listereglements.AllowUserToResizeRows = False
        Me.Listereglements.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Listereglements.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Listereglements.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.Listereglements, 5)
        Me.Listereglements.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listereglements.Location = New System.Drawing.Point(9, 267)
        Me.Listereglements.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Listereglements.Name = "Listereglements"
        Me.Listereglements.ReadOnly = True
        Me.Listereglements.RowHeadersVisible = False
        Me.Listereglements.Size = New System.Drawing.Size(611, 49)
        Me.Listereglements.TabIndex = 16
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 5)
        Me.Frame1.Controls.Add(Me.RBrapprochees)
        Me.Frame1.Controls.Add(Me.RBnonrapprochees)
        Me.Frame1.Controls.Add(Me.RBToutes)
        Me.Frame1.Controls.Add(Me.Text1)
        Me.Frame1.Controls.Add(Me.cNoFSE)
        Me.Frame1.Controls.Add(Me.cNoLot)
        Me.Frame1.Controls.Add(Me.cPatient)
        Me.Frame1.Controls.Add(Me.cNoSS)
        Me.Frame1.Controls.Add(Me.cDateFSE)
        Me.Frame1.Controls.Add(Me.comboPrat)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(4, 4)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(621, 91)
        Me.Frame1.TabIndex = 15
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sélection des factures"
        '
        'RBrapprochees
        '
        Me.RBrapprochees.AutoSize = True
        Me.RBrapprochees.Location = New System.Drawing.Point(8, 60)
        Me.RBrapprochees.Name = "RBrapprochees"
        Me.RBrapprochees.Size = New System.Drawing.Size(89, 17)
        Me.RBrapprochees.TabIndex = 26
        Me.RBrapprochees.Text = "Rapprochées"
        Me.RBrapprochees.UseVisualStyleBackColor = True
        '
        'RBnonrapprochees
        '
        Me.RBnonrapprochees.AutoSize = True
        Me.RBnonrapprochees.Checked = True
        Me.RBnonrapprochees.Location = New System.Drawing.Point(8, 39)
        Me.RBnonrapprochees.Name = "RBnonrapprochees"
        Me.RBnonrapprochees.Size = New System.Drawing.Size(107, 17)
        Me.RBnonrapprochees.TabIndex = 25
        Me.RBnonrapprochees.TabStop = True
        Me.RBnonrapprochees.Text = "Non rapprochées"
        Me.RBnonrapprochees.UseVisualStyleBackColor = True
        '
        'RBToutes
        '
        Me.RBToutes.AutoSize = True
        Me.RBToutes.Location = New System.Drawing.Point(8, 18)
        Me.RBToutes.Name = "RBToutes"
        Me.RBToutes.Size = New System.Drawing.Size(58, 17)
        Me.RBToutes.TabIndex = 24
        Me.RBToutes.Text = "Toutes"
        Me.RBToutes.UseVisualStyleBackColor = True
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(508, 61)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(69, 20)
        Me.Text1.TabIndex = 8
        '
        'cNoFSE
        '
        Me.cNoFSE.AcceptsReturn = True
        Me.cNoFSE.BackColor = System.Drawing.SystemColors.Window
        Me.cNoFSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoFSE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoFSE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoFSE.Location = New System.Drawing.Point(508, 37)
        Me.cNoFSE.MaxLength = 0
        Me.cNoFSE.Name = "cNoFSE"
        Me.cNoFSE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoFSE.Size = New System.Drawing.Size(69, 20)
        Me.cNoFSE.TabIndex = 6
        '
        'cNoLot
        '
        Me.cNoLot.AcceptsReturn = True
        Me.cNoLot.BackColor = System.Drawing.SystemColors.Window
        Me.cNoLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoLot.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoLot.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoLot.Location = New System.Drawing.Point(508, 13)
        Me.cNoLot.MaxLength = 0
        Me.cNoLot.Name = "cNoLot"
        Me.cNoLot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoLot.Size = New System.Drawing.Size(69, 20)
        Me.cNoLot.TabIndex = 5
        '
        'cPatient
        '
        Me.cPatient.AcceptsReturn = True
        Me.cPatient.BackColor = System.Drawing.SystemColors.Window
        Me.cPatient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cPatient.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cPatient.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cPatient.Location = New System.Drawing.Point(230, 39)
        Me.cPatient.MaxLength = 0
        Me.cPatient.Name = "cPatient"
        Me.cPatient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cPatient.Size = New System.Drawing.Size(205, 20)
        Me.cPatient.TabIndex = 3
        '
        'cNoSS
        '
        Me.cNoSS.AcceptsReturn = True
        Me.cNoSS.BackColor = System.Drawing.SystemColors.Window
        Me.cNoSS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoSS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoSS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoSS.Location = New System.Drawing.Point(230, 61)
        Me.cNoSS.MaxLength = 0
        Me.cNoSS.Name = "cNoSS"
        Me.cNoSS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoSS.Size = New System.Drawing.Size(96, 20)
        Me.cNoSS.TabIndex = 4
        '
        'cDateFSE
        '
        Me.cDateFSE.AcceptsReturn = True
        Me.cDateFSE.BackColor = System.Drawing.SystemColors.Window
        Me.cDateFSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cDateFSE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cDateFSE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cDateFSE.Location = New System.Drawing.Point(409, 61)
        Me.cDateFSE.MaxLength = 0
        Me.cDateFSE.Name = "cDateFSE"
        Me.cDateFSE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cDateFSE.Size = New System.Drawing.Size(69, 20)
        Me.cDateFSE.TabIndex = 7
        '
        'comboPrat
        '
        Me.comboPrat.BackColor = System.Drawing.SystemColors.Window
        Me.comboPrat.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPrat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPrat.ForeColor = System.Drawing.Color.Black
        Me.comboPrat.Location = New System.Drawing.Point(230, 14)
        Me.comboPrat.Name = "comboPrat"
        Me.comboPrat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPrat.Size = New System.Drawing.Size(184, 21)
        Me.comboPrat.TabIndex = 2
        Me.comboPrat.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(483, 65)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(19, 16)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "au"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(169, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "N° Sécu. : "
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(169, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(55, 16)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Patient : "
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(169, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Praticien : "
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(444, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(58, 16)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "N° FSE : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(425, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(77, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "N° lot interne : "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(341, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(73, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "FSE du : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 5)
        Me.Panel1.Controls.Add(Me.Listefs)
        Me.Panel1.Controls.Add(Me.Picture2)
        Me.Panel1.Controls.Add(Me.Picture1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 98)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(620, 149)
        Me.Panel1.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label8, 4)
        Me.Label8.Location = New System.Drawing.Point(7, 247)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(107, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Règlements associés"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControl1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.TabControl1, 5)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(4, 316)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TableLayoutPanel1.SetRowSpan(Me.TabControl1, 2)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(621, 76)
        Me.TabControl1.TabIndex = 19
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Listerejets)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(613, 50)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Erreurs/rejets"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Listerejets
        '
        Me.Listerejets.AllowUserToAddRows = False
        Me.Listerejets.AllowUserToDeleteRows = False
        Me.Listerejets.AllowUserToResizeRows = False
        Me.Listerejets.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.Listerejets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Listerejets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listerejets.Location = New System.Drawing.Point(3, 3)
        Me.Listerejets.Margin = New System.Windows.Forms.Padding(0)
        Me.Listerejets.Name = "Listerejets"
        Me.Listerejets.ReadOnly = True
        Me.Listerejets.RowHeadersVisible = False
        Me.Listerejets.Size = New System.Drawing.Size(607, 44)
        Me.Listerejets.TabIndex = 20
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Nonaffectes)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(613, 50)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "RSP non rapprochés"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Nonaffectes
        '
        Me.Nonaffectes.AllowUserToAddRows = False
        Me.Nonaffectes.AllowUserToDeleteRows = False
        Me.Nonaffectes.AllowUserToResizeRows = False
        Me.Nonaffectes.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.Nonaffectes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Nonaffectes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Nonaffectes.Location = New System.Drawing.Point(3, 3)
        Me.Nonaffectes.Margin = New System.Windows.Forms.Padding(0)
        Me.Nonaffectes.Name = "Nonaffectes"
        Me.Nonaffectes.ReadOnly = True
        Me.Nonaffectes.RowHeadersVisible = False
        Me.Nonaffectes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Nonaffectes.Size = New System.Drawing.Size(607, 44)
        Me.Nonaffectes.TabIndex = 19
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.oponstuelles)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(613, 50)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Opérations ponctuelles"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'oponstuelles
        '
        Me.oponstuelles.AllowUserToAddRows = False
        Me.oponstuelles.AllowUserToDeleteRows = False
        Me.oponstuelles.AllowUserToResizeRows = False
        Me.oponstuelles.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.oponstuelles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.oponstuelles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oponstuelles.Location = New System.Drawing.Point(0, 0)
        Me.oponstuelles.Margin = New System.Windows.Forms.Padding(0)
        Me.oponstuelles.Name = "oponstuelles"
        Me.oponstuelles.ReadOnly = True
        Me.oponstuelles.RowHeadersVisible = False
        Me.oponstuelles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.oponstuelles.Size = New System.Drawing.Size(613, 50)
        Me.oponstuelles.TabIndex = 20
        '
        'BtnTRT
        '
        Me.BtnTRT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnTRT.Location = New System.Drawing.Point(373, 394)
        Me.BtnTRT.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.BtnTRT.Name = "BtnTRT"
        Me.BtnTRT.Size = New System.Drawing.Size(118, 20)
        Me.BtnTRT.TabIndex = 20
        Me.BtnTRT.Text = "TRT"
        Me.BtnTRT.UseVisualStyleBackColor = True
        Me.BtnTRT.Visible = False
        '
        'ContextMenugrille
        '
        Me.ContextMenugrille.Name = "ContextMenugrille"
        Me.ContextMenugrille.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenunonrapproches
        '
        Me.ContextMenunonrapproches.Name = "ContextMenunonrapproches"
        Me.ContextMenunonrapproches.Size = New System.Drawing.Size(61, 4)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RapportsDeReclamation)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(613, 50)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Rapport de Réclamation"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'RapportsDeReclamation
        '
        Me.RapportsDeReclamation.AllowUserToAddRows = False
        Me.RapportsDeReclamation.AllowUserToDeleteRows = False
        Me.RapportsDeReclamation.AllowUserToResizeRows = False
        Me.RapportsDeReclamation.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.RapportsDeReclamation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RapportsDeReclamation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RapportsDeReclamation.Location = New System.Drawing.Point(3, 3)
        Me.RapportsDeReclamation.Margin = New System.Windows.Forms.Padding(0)
        Me.RapportsDeReclamation.Name = "RapportsDeReclamation"
        Me.RapportsDeReclamation.ReadOnly = True
        Me.RapportsDeReclamation.RowHeadersVisible = False
        Me.RapportsDeReclamation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.RapportsDeReclamation.Size = New System.Drawing.Size(607, 44)
        Me.RapportsDeReclamation.TabIndex = 21
        '
        'ftableausuivitierspayants
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CancelButton = Me.Command2
        Me.ClientSize = New System.Drawing.Size(629, 418)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(77, 197)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(537, 353)
        Me.Name = "ftableausuivitierspayants"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Suivi des facturations en tiers payants"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Listefs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.Listereglements, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.Listerejets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.Nonaffectes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.oponstuelles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.RapportsDeReclamation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
