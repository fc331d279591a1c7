<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableauDeBord
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableauDeBord))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.listeMessages = New Fisigrille.Fisigrille()
        Me.cPatient = New System.Windows.Forms.TextBox()
        Me.cNoSS = New System.Windows.Forms.TextBox()
        Me.comboPrat = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenunonrapproches = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CbINSNonQual = New System.Windows.Forms.CheckBox()
        Me.CbINSQual = New System.Windows.Forms.CheckBox()
        Me._tdate_1 = New System.Windows.Forms.TextBox()
        Me._tdate_0 = New System.Windows.Forms.TextBox()
        Me._auto_3 = New System.Windows.Forms.Button()
        Me._auto_2 = New System.Windows.Forms.Button()
        Me._auto_1 = New System.Windows.Forms.Button()
        Me._auto_0 = New System.Windows.Forms.Button()
        Me._auto_5 = New System.Windows.Forms.Button()
        Me._auto_4 = New System.Windows.Forms.Button()
        Me._zz_1 = New System.Windows.Forms.Label()
        Me._zz_0 = New System.Windows.Forms.Label()
        Me.CbRecus = New System.Windows.Forms.CheckBox()
        Me.CbEnvoye = New System.Windows.Forms.CheckBox()
        Me.CbEnEchec = New System.Windows.Forms.CheckBox()
        Me.CbMsSantePro = New System.Windows.Forms.CheckBox()
        Me.CbMsSantePatient = New System.Windows.Forms.CheckBox()
        Me.cbDMP = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ContextMenugrille = New System.Windows.Forms.ContextMenu()
        Me.Panel1.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.listeMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 3)
        Me.Panel1.Controls.Add(Me.Picture2)
        Me.Panel1.Controls.Add(Me.Picture1)
        Me.Panel1.Controls.Add(Me.listeMessages)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 132)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Panel1.Name = "PanelCentralListe"
        Me.Panel1.Size = New System.Drawing.Size(667, 310)
        Me.Panel1.TabIndex = 14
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
        'listeMessages
        '
        Me.listeMessages.AllowUserToAddRows = False
        Me.listeMessages.AllowUserToDeleteRows = False
        Me.listeMessages.AllowUserToResizeRows = False
        Me.listeMessages.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.listeMessages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.listeMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listeMessages.Location = New System.Drawing.Point(0, 0)
        Me.listeMessages.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.listeMessages.Name = "listeMessages"
        Me.listeMessages.ReadOnly = True
        Me.listeMessages.RowHeadersVisible = False
        Me.listeMessages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.listeMessages.Size = New System.Drawing.Size(667, 310)
        Me.listeMessages.TabIndex = 12
        '
        'cPatient
        '
        Me.cPatient.AcceptsReturn = True
        Me.cPatient.BackColor = System.Drawing.SystemColors.Window
        Me.cPatient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cPatient.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cPatient.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cPatient.Location = New System.Drawing.Point(303, 41)
        Me.cPatient.MaxLength = 0
        Me.cPatient.Name = "cPatient"
        Me.cPatient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cPatient.Size = New System.Drawing.Size(184, 20)
        Me.cPatient.TabIndex = 3
        '
        'cNoSS
        '
        Me.cNoSS.AcceptsReturn = True
        Me.cNoSS.BackColor = System.Drawing.SystemColors.Window
        Me.cNoSS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNoSS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cNoSS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cNoSS.Location = New System.Drawing.Point(303, 63)
        Me.cNoSS.MaxLength = 0
        Me.cNoSS.Name = "cNoSS"
        Me.cNoSS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cNoSS.Size = New System.Drawing.Size(96, 20)
        Me.cNoSS.TabIndex = 4
        '
        'comboPrat
        '
        Me.comboPrat.BackColor = System.Drawing.SystemColors.Window
        Me.comboPrat.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPrat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPrat.ForeColor = System.Drawing.Color.Black
        Me.comboPrat.Location = New System.Drawing.Point(303, 16)
        Me.comboPrat.Name = "comboPrat"
        Me.comboPrat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPrat.Size = New System.Drawing.Size(184, 21)
        Me.comboPrat.TabIndex = 2
        Me.comboPrat.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'ContextMenunonrapproches
        '
        Me.ContextMenunonrapproches.Name = "ContextMenunonrapproches"
        Me.ContextMenunonrapproches.Size = New System.Drawing.Size(61, 4)
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(127, 479)
        Me.Command5.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(121, 18)
        Me.Command5.TabIndex = 5
        Me.Command5.Text = "Exporter la &Sélection"
        Me.Command5.UseVisualStyleBackColor = True
        '
        'Command2
        '
        Me.Command2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(562, 479)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 2, 10, 0)
        Me.Command2.MinimumSize = New System.Drawing.Size(100, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(100, 18)
        Me.Command2.TabIndex = 7
        Me.Command2.Text = "&Fermer"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(4, 479)
        Me.Command6.Margin = New System.Windows.Forms.Padding(0, 2, 2, 0)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(121, 18)
        Me.Command6.TabIndex = 4
        Me.Command6.Text = "Exporter la &Liste"
        Me.Command6.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Command5, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Command6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox1, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(676, 501)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 3)
        Me.Frame1.Controls.Add(Me.CbINSNonQual)
        Me.Frame1.Controls.Add(Me.CbINSQual)
        Me.Frame1.Controls.Add(Me._tdate_1)
        Me.Frame1.Controls.Add(Me._tdate_0)
        Me.Frame1.Controls.Add(Me._auto_3)
        Me.Frame1.Controls.Add(Me._auto_2)
        Me.Frame1.Controls.Add(Me._auto_1)
        Me.Frame1.Controls.Add(Me._auto_0)
        Me.Frame1.Controls.Add(Me._auto_5)
        Me.Frame1.Controls.Add(Me._auto_4)
        Me.Frame1.Controls.Add(Me._zz_1)
        Me.Frame1.Controls.Add(Me._zz_0)
        Me.Frame1.Controls.Add(Me.CbRecus)
        Me.Frame1.Controls.Add(Me.CbEnvoye)
        Me.Frame1.Controls.Add(Me.CbEnEchec)
        Me.Frame1.Controls.Add(Me.CbMsSantePro)
        Me.Frame1.Controls.Add(Me.CbMsSantePatient)
        Me.Frame1.Controls.Add(Me.cbDMP)
        Me.Frame1.Controls.Add(Me.cPatient)
        Me.Frame1.Controls.Add(Me.cNoSS)
        Me.Frame1.Controls.Add(Me.comboPrat)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(4, 4)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(668, 125)
        Me.Frame1.TabIndex = 15
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sélection des envois"
        '
        'CbINSNonQual
        '
        Me.CbINSNonQual.AutoSize = True
        Me.CbINSNonQual.Checked = True
        Me.CbINSNonQual.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbINSNonQual.Location = New System.Drawing.Point(152, 86)
        Me.CbINSNonQual.Name = "CbINSNonQual"
        Me.CbINSNonQual.Size = New System.Drawing.Size(133, 17)
        Me.CbINSNonQual.TabIndex = 45
        Me.CbINSNonQual.Text = "Avec INS Non Qualifié"
        Me.CbINSNonQual.UseVisualStyleBackColor = True
        '
        'CbINSQual
        '
        Me.CbINSQual.AutoSize = True
        Me.CbINSQual.Checked = True
        Me.CbINSQual.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbINSQual.Location = New System.Drawing.Point(8, 86)
        Me.CbINSQual.Name = "CbINSQual"
        Me.CbINSQual.Size = New System.Drawing.Size(110, 17)
        Me.CbINSQual.TabIndex = 44
        Me.CbINSQual.Text = "Avec INS Qualifié"
        Me.CbINSQual.UseVisualStyleBackColor = True
        '
        '_tdate_1
        '
        Me._tdate_1.AcceptsReturn = True
        Me._tdate_1.BackColor = System.Drawing.SystemColors.Window
        Me._tdate_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._tdate_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._tdate_1.Location = New System.Drawing.Point(571, 36)
        Me._tdate_1.MaxLength = 0
        Me._tdate_1.Name = "_tdate_1"
        Me._tdate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._tdate_1.Size = New System.Drawing.Size(91, 20)
        Me._tdate_1.TabIndex = 35
        Me._tdate_1.Text = "tdate(1)"
        '
        '_tdate_0
        '
        Me._tdate_0.AcceptsReturn = True
        Me._tdate_0.BackColor = System.Drawing.SystemColors.Window
        Me._tdate_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._tdate_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._tdate_0.Location = New System.Drawing.Point(571, 10)
        Me._tdate_0.MaxLength = 0
        Me._tdate_0.Name = "_tdate_0"
        Me._tdate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._tdate_0.Size = New System.Drawing.Size(91, 20)
        Me._tdate_0.TabIndex = 34
        Me._tdate_0.Text = "tdate(0)"
        '
        '_auto_3
        '
        Me._auto_3.BackColor = System.Drawing.SystemColors.Control
        Me._auto_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_3.Location = New System.Drawing.Point(583, 106)
        Me._auto_3.Name = "_auto_3"
        Me._auto_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_3.Size = New System.Drawing.Size(79, 15)
        Me._auto_3.TabIndex = 39
        Me._auto_3.Text = "Année"
        Me._auto_3.UseVisualStyleBackColor = False
        '
        '_auto_2
        '
        Me._auto_2.BackColor = System.Drawing.SystemColors.Control
        Me._auto_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_2.Location = New System.Drawing.Point(495, 106)
        Me._auto_2.Name = "_auto_2"
        Me._auto_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_2.Size = New System.Drawing.Size(79, 15)
        Me._auto_2.TabIndex = 38
        Me._auto_2.Text = "Mois"
        Me._auto_2.UseVisualStyleBackColor = False
        '
        '_auto_1
        '
        Me._auto_1.BackColor = System.Drawing.SystemColors.Control
        Me._auto_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_1.Location = New System.Drawing.Point(583, 84)
        Me._auto_1.Name = "_auto_1"
        Me._auto_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_1.Size = New System.Drawing.Size(79, 15)
        Me._auto_1.TabIndex = 37
        Me._auto_1.Text = "Semaine"
        Me._auto_1.UseVisualStyleBackColor = False
        '
        '_auto_0
        '
        Me._auto_0.BackColor = System.Drawing.SystemColors.Control
        Me._auto_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_0.Location = New System.Drawing.Point(495, 84)
        Me._auto_0.Name = "_auto_0"
        Me._auto_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_0.Size = New System.Drawing.Size(79, 15)
        Me._auto_0.TabIndex = 36
        Me._auto_0.Text = "Aujourd'hui"
        Me._auto_0.UseVisualStyleBackColor = False
        '
        '_auto_5
        '
        Me._auto_5.BackColor = System.Drawing.SystemColors.Control
        Me._auto_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_5.Location = New System.Drawing.Point(627, 61)
        Me._auto_5.Name = "_auto_5"
        Me._auto_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_5.Size = New System.Drawing.Size(15, 15)
        Me._auto_5.TabIndex = 42
        Me._auto_5.Text = "+"
        Me._auto_5.UseVisualStyleBackColor = False
        '
        '_auto_4
        '
        Me._auto_4.BackColor = System.Drawing.SystemColors.Control
        Me._auto_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._auto_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._auto_4.Location = New System.Drawing.Point(603, 61)
        Me._auto_4.Name = "_auto_4"
        Me._auto_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._auto_4.Size = New System.Drawing.Size(15, 15)
        Me._auto_4.TabIndex = 43
        Me._auto_4.Text = "-"
        Me._auto_4.UseVisualStyleBackColor = False
        '
        '_zz_1
        '
        Me._zz_1.AutoSize = True
        Me._zz_1.BackColor = System.Drawing.Color.Transparent
        Me._zz_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._zz_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._zz_1.Location = New System.Drawing.Point(507, 40)
        Me._zz_1.Name = "_zz_1"
        Me._zz_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._zz_1.Size = New System.Drawing.Size(65, 13)
        Me._zz_1.TabIndex = 41
        Me._zz_1.Text = "Date de fin :"
        '
        '_zz_0
        '
        Me._zz_0.AutoSize = True
        Me._zz_0.BackColor = System.Drawing.Color.Transparent
        Me._zz_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._zz_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._zz_0.Location = New System.Drawing.Point(493, 16)
        Me._zz_0.Name = "_zz_0"
        Me._zz_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._zz_0.Size = New System.Drawing.Size(81, 13)
        Me._zz_0.TabIndex = 40
        Me._zz_0.Text = "Date de début :"
        '
        'CbRecus
        '
        Me.CbRecus.AutoSize = True
        Me.CbRecus.Checked = True
        Me.CbRecus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbRecus.Location = New System.Drawing.Point(152, 39)
        Me.CbRecus.Name = "CbRecus"
        Me.CbRecus.Size = New System.Drawing.Size(57, 17)
        Me.CbRecus.TabIndex = 29
        Me.CbRecus.Text = "Reçus"
        Me.CbRecus.UseVisualStyleBackColor = True
        '
        'CbEnvoye
        '
        Me.CbEnvoye.AutoSize = True
        Me.CbEnvoye.Checked = True
        Me.CbEnvoye.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbEnvoye.Location = New System.Drawing.Point(152, 16)
        Me.CbEnvoye.Name = "CbEnvoye"
        Me.CbEnvoye.Size = New System.Drawing.Size(67, 17)
        Me.CbEnvoye.TabIndex = 28
        Me.CbEnvoye.Text = "Envoyés"
        Me.CbEnvoye.UseVisualStyleBackColor = True
        '
        'CbEnEchec
        '
        Me.CbEnEchec.AutoSize = True
        Me.CbEnEchec.Checked = True
        Me.CbEnEchec.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbEnEchec.Location = New System.Drawing.Point(152, 62)
        Me.CbEnEchec.Name = "CbEnEchec"
        Me.CbEnEchec.Size = New System.Drawing.Size(73, 17)
        Me.CbEnEchec.TabIndex = 27
        Me.CbEnEchec.Text = "En Echec"
        Me.CbEnEchec.UseVisualStyleBackColor = True
        '
        'CbMsSantePro
        '
        Me.CbMsSantePro.AutoSize = True
        Me.CbMsSantePro.Checked = True
        Me.CbMsSantePro.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbMsSantePro.Location = New System.Drawing.Point(8, 42)
        Me.CbMsSantePro.Name = "CbMsSantePro"
        Me.CbMsSantePro.Size = New System.Drawing.Size(134, 17)
        Me.CbMsSantePro.TabIndex = 26
        Me.CbMsSantePro.Text = "MsSanté Professionnel"
        Me.CbMsSantePro.UseVisualStyleBackColor = True
        '
        'CbMsSantePatient
        '
        Me.CbMsSantePatient.AutoSize = True
        Me.CbMsSantePatient.Checked = True
        Me.CbMsSantePatient.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbMsSantePatient.Location = New System.Drawing.Point(8, 63)
        Me.CbMsSantePatient.Name = "CbMsSantePatient"
        Me.CbMsSantePatient.Size = New System.Drawing.Size(104, 17)
        Me.CbMsSantePatient.TabIndex = 25
        Me.CbMsSantePatient.Text = "MsSanté Patient"
        Me.CbMsSantePatient.UseVisualStyleBackColor = True
        '
        'cbDMP
        '
        Me.cbDMP.AutoSize = True
        Me.cbDMP.Checked = True
        Me.cbDMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDMP.Location = New System.Drawing.Point(8, 21)
        Me.cbDMP.Name = "cbDMP"
        Me.cbDMP.Size = New System.Drawing.Size(50, 17)
        Me.cbDMP.TabIndex = 24
        Me.cbDMP.Text = "DMP"
        Me.cbDMP.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(242, 66)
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
        Me.Label3.Location = New System.Drawing.Point(242, 43)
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
        Me.Label1.Location = New System.Drawing.Point(242, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Praticien : "
        '
        'TextBox1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.TextBox1, 3)
        Me.TextBox1.Location = New System.Drawing.Point(7, 453)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(650, 20)
        Me.TextBox1.TabIndex = 16
        Me.TextBox1.Text = "Nombre d'éléments affichés : "
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ContextMenugrille
        '
        Me.ContextMenugrille.Name = "ContextMenugrille"
        '
        'TableauDeBord
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 501)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "TableauDeBord"
        Me.Text = "Tableau de Bord des Echanges MsSanté et DMP"
        Me.Panel1.ResumeLayout(False)
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.listeMessages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents listeMessages As Fisigrille.Fisigrille
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cPatient As System.Windows.Forms.TextBox
    Public WithEvents cNoSS As System.Windows.Forms.TextBox
    Public WithEvents comboPrat As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenunonrapproches As System.Windows.Forms.ContextMenuStrip
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenugrille As System.Windows.Forms.ContextMenu
    Friend WithEvents CbMsSantePro As System.Windows.Forms.CheckBox
    Friend WithEvents CbMsSantePatient As System.Windows.Forms.CheckBox
    Friend WithEvents cbDMP As System.Windows.Forms.CheckBox
    Friend WithEvents CbRecus As System.Windows.Forms.CheckBox
    Friend WithEvents CbEnvoye As System.Windows.Forms.CheckBox
    Friend WithEvents CbEnEchec As System.Windows.Forms.CheckBox
    Public WithEvents _tdate_1 As System.Windows.Forms.TextBox
    Public WithEvents _tdate_0 As System.Windows.Forms.TextBox
    Public WithEvents _auto_3 As System.Windows.Forms.Button
    Public WithEvents _auto_2 As System.Windows.Forms.Button
    Public WithEvents _auto_1 As System.Windows.Forms.Button
    Public WithEvents _auto_0 As System.Windows.Forms.Button
    Public WithEvents _auto_5 As System.Windows.Forms.Button
    Public WithEvents _auto_4 As System.Windows.Forms.Button
    Public WithEvents _zz_1 As System.Windows.Forms.Label
    Public WithEvents _zz_0 As System.Windows.Forms.Label
    Friend WithEvents CbINSNonQual As System.Windows.Forms.CheckBox
    Friend WithEvents CbINSQual As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
