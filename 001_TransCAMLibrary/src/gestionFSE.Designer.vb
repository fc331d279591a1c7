<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class gestionFSE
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
  Public WithEvents Command2 As System.Windows.Forms.Button
  Public WithEvents bTOUT As System.Windows.Forms.Button
  Public WithEvents Command1 As System.Windows.Forms.Button
  Public WithEvents bimprimerliste As System.Windows.Forms.Button
  Public WithEvents bimprimerfse As System.Windows.Forms.Button
  Public WithEvents btok As System.Windows.Forms.Button
  Public WithEvents Ckfs1 As System.Windows.Forms.CheckBox
  Public WithEvents ckFS5 As System.Windows.Forms.CheckBox
  Public WithEvents Ckfs6 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS2 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS3 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS4 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS7 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS8 As System.Windows.Forms.CheckBox
  Public WithEvents CkFS9 As System.Windows.Forms.CheckBox
  Public WithEvents Text1 As System.Windows.Forms.TextBox
  Public WithEvents cNoFSE As System.Windows.Forms.TextBox
  Public WithEvents cNoLot As System.Windows.Forms.TextBox
  Public WithEvents cPatient As System.Windows.Forms.TextBox
  Public WithEvents cNoSS As System.Windows.Forms.TextBox
  Public WithEvents cDateFSE As System.Windows.Forms.TextBox
  Public WithEvents comboPrat As System.Windows.Forms.ComboBox
  Public WithEvents Label7 As System.Windows.Forms.Label
  Public WithEvents Label5 As System.Windows.Forms.Label
  Public WithEvents Label3 As System.Windows.Forms.Label
  Public WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents Label6 As System.Windows.Forms.Label
  Public WithEvents Label4 As System.Windows.Forms.Label
  Public WithEvents Frame1 As System.Windows.Forms.GroupBox
  Public WithEvents Timer1 As System.Windows.Forms.Timer
  Public WithEvents bARL As System.Windows.Forms.Button
  Public WithEvents bRien As System.Windows.Forms.Button
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(gestionFSE))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command2 = New System.Windows.Forms.Button()
		Me.bTOUT = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.bimprimerliste = New System.Windows.Forms.Button()
		Me.bimprimerfse = New System.Windows.Forms.Button()
		Me.btok = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.FenetreEtendueBt = New System.Windows.Forms.Button()
		Me.CkFS8 = New System.Windows.Forms.CheckBox()
		Me.Ckfs1 = New System.Windows.Forms.CheckBox()
		Me.ckFS5 = New System.Windows.Forms.CheckBox()
		Me.Ckfs6 = New System.Windows.Forms.CheckBox()
		Me.CkFS2 = New System.Windows.Forms.CheckBox()
		Me.CkFS3 = New System.Windows.Forms.CheckBox()
		Me.CkFS4 = New System.Windows.Forms.CheckBox()
		Me.CkFS7 = New System.Windows.Forms.CheckBox()
		Me.CkFS9 = New System.Windows.Forms.CheckBox()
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
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.bARL = New System.Windows.Forms.Button()
		Me.bRien = New System.Windows.Forms.Button()
		Me.Listefs = New Fisigrille.Fisigrille()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.PrintDialogfisigrille = New System.Windows.Forms.PrintDialog()
		Me.ContextMenugrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.Frame1.SuspendLayout
		CType(Me.Listefs,System.ComponentModel.ISupportInitialize).BeginInit
		Me.TableLayoutPanel1.SuspendLayout
		Me.SuspendLayout
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.Dock = System.Windows.Forms.DockStyle.Left
		Me.Command2.Enabled = false
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(502, 307)
		Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(165, 25)
		Me.Command2.TabIndex = 15
		Me.Command2.Text = "Exporter la Ligne vers Ag2035"
		Me.Command2.UseVisualStyleBackColor = true
		Me.Command2.Visible = false
		'
		'bTOUT
		'
		Me.bTOUT.BackColor = System.Drawing.SystemColors.Control
		Me.bTOUT.Cursor = System.Windows.Forms.Cursors.Default
		Me.bTOUT.Dock = System.Windows.Forms.DockStyle.Fill
		Me.bTOUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bTOUT.Location = New System.Drawing.Point(4, 307)
		Me.bTOUT.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.bTOUT.Name = "bTOUT"
		Me.bTOUT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bTOUT.Size = New System.Drawing.Size(127, 25)
		Me.bTOUT.TabIndex = 9
		Me.bTOUT.Text = "&Sélectionner Tout"
		Me.bTOUT.UseVisualStyleBackColor = true
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(302, 307)
		Me.Command1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(197, 25)
		Me.Command1.TabIndex = 13
		Me.Command1.Text = "Imprimer le &Bordereau IRIS"
		Me.Command1.UseVisualStyleBackColor = true
		'
		'bimprimerliste
		'
		Me.bimprimerliste.BackColor = System.Drawing.SystemColors.Control
		Me.bimprimerliste.Cursor = System.Windows.Forms.Cursors.Default
		Me.bimprimerliste.Dock = System.Windows.Forms.DockStyle.Fill
		Me.bimprimerliste.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bimprimerliste.Location = New System.Drawing.Point(134, 335)
		Me.bimprimerliste.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.bimprimerliste.Name = "bimprimerliste"
		Me.bimprimerliste.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bimprimerliste.Size = New System.Drawing.Size(165, 25)
		Me.bimprimerliste.TabIndex = 12
		Me.bimprimerliste.Text = "&Imprimer la &Liste"
		Me.bimprimerliste.UseVisualStyleBackColor = true
		'
		'bimprimerfse
		'
		Me.bimprimerfse.BackColor = System.Drawing.SystemColors.Control
		Me.bimprimerfse.Cursor = System.Windows.Forms.Cursors.Default
		Me.bimprimerfse.Dock = System.Windows.Forms.DockStyle.Fill
		Me.bimprimerfse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bimprimerfse.Location = New System.Drawing.Point(134, 307)
		Me.bimprimerfse.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.bimprimerfse.Name = "bimprimerfse"
		Me.bimprimerfse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bimprimerfse.Size = New System.Drawing.Size(165, 25)
		Me.bimprimerfse.TabIndex = 11
		Me.bimprimerfse.Text = "&Imprimer la &Feuille de soins"
		Me.bimprimerfse.UseVisualStyleBackColor = true
		'
		'btok
		'
		Me.btok.BackColor = System.Drawing.SystemColors.Control
		Me.btok.Cursor = System.Windows.Forms.Cursors.Default
		Me.btok.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btok.Dock = System.Windows.Forms.DockStyle.Right
		Me.btok.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btok.Location = New System.Drawing.Point(542, 335)
		Me.btok.Margin = New System.Windows.Forms.Padding(0, 3, 12, 0)
		Me.btok.Name = "btok"
		Me.btok.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btok.Size = New System.Drawing.Size(113, 25)
		Me.btok.TabIndex = 16
		Me.btok.Text = "&Fermer"
		Me.btok.UseVisualStyleBackColor = true
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 4)
		Me.Frame1.Controls.Add(Me.FenetreEtendueBt)
		Me.Frame1.Controls.Add(Me.CkFS8)
		Me.Frame1.Controls.Add(Me.Ckfs1)
		Me.Frame1.Controls.Add(Me.ckFS5)
		Me.Frame1.Controls.Add(Me.Ckfs6)
		Me.Frame1.Controls.Add(Me.CkFS2)
		Me.Frame1.Controls.Add(Me.CkFS3)
		Me.Frame1.Controls.Add(Me.CkFS4)
		Me.Frame1.Controls.Add(Me.CkFS7)
		Me.Frame1.Controls.Add(Me.CkFS9)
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
		Me.Frame1.Size = New System.Drawing.Size(663, 107)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = false
		Me.Frame1.Text = "Sélection des feuilles de soins"
		'
		'FenetreEtendueBt
		'
		Me.FenetreEtendueBt.Location = New System.Drawing.Point(623, 79)
		Me.FenetreEtendueBt.Name = "FenetreEtendueBt"
		Me.FenetreEtendueBt.Size = New System.Drawing.Size(28, 21)
		Me.FenetreEtendueBt.TabIndex = 94
		Me.FenetreEtendueBt.Text = "..."
		Me.FenetreEtendueBt.UseVisualStyleBackColor = true
		Me.FenetreEtendueBt.Visible = false
		'
		'CkFS8
		'
		Me.CkFS8.AutoSize = true
		Me.CkFS8.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS8.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS8.Location = New System.Drawing.Point(120, 68)
		Me.CkFS8.Name = "CkFS8"
		Me.CkFS8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS8.Size = New System.Drawing.Size(128, 17)
		Me.CkFS8.TabIndex = 25
		Me.CkFS8.Text = "Transmises / Traitées"
		Me.CkFS8.UseVisualStyleBackColor = false
		'
		'Ckfs1
		'
		Me.Ckfs1.BackColor = System.Drawing.SystemColors.Control
		Me.Ckfs1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Ckfs1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Ckfs1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Ckfs1.Location = New System.Drawing.Point(4, 18)
		Me.Ckfs1.Name = "Ckfs1"
		Me.Ckfs1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ckfs1.Size = New System.Drawing.Size(99, 15)
		Me.Ckfs1.TabIndex = 32
		Me.Ckfs1.Text = "Toutes"
		Me.Ckfs1.UseVisualStyleBackColor = false
		'
		'ckFS5
		'
		Me.ckFS5.AutoSize = true
		Me.ckFS5.BackColor = System.Drawing.SystemColors.Control
		Me.ckFS5.Checked = true
		Me.ckFS5.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ckFS5.Cursor = System.Windows.Forms.Cursors.Default
		Me.ckFS5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ckFS5.Location = New System.Drawing.Point(120, 17)
		Me.ckFS5.Name = "ckFS5"
		Me.ckFS5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ckFS5.Size = New System.Drawing.Size(85, 17)
		Me.ckFS5.TabIndex = 31
		Me.ckFS5.Text = "Non signées"
		Me.ckFS5.UseVisualStyleBackColor = false
		'
		'Ckfs6
		'
		Me.Ckfs6.AutoSize = true
		Me.Ckfs6.BackColor = System.Drawing.SystemColors.Control
		Me.Ckfs6.Checked = true
		Me.Ckfs6.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Ckfs6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Ckfs6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Ckfs6.Location = New System.Drawing.Point(120, 34)
		Me.Ckfs6.Margin = New System.Windows.Forms.Padding(0)
		Me.Ckfs6.Name = "Ckfs6"
		Me.Ckfs6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ckfs6.Size = New System.Drawing.Size(64, 17)
		Me.Ckfs6.TabIndex = 30
		Me.Ckfs6.Text = "Signées"
		Me.Ckfs6.UseVisualStyleBackColor = false
		'
		'CkFS2
		'
		Me.CkFS2.AutoSize = true
		Me.CkFS2.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS2.Checked = true
		Me.CkFS2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CkFS2.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS2.Location = New System.Drawing.Point(4, 52)
		Me.CkFS2.Name = "CkFS2"
		Me.CkFS2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS2.Size = New System.Drawing.Size(102, 17)
		Me.CkFS2.TabIndex = 29
		Me.CkFS2.Text = "Sécurisé/Ss Vit."
		Me.CkFS2.UseVisualStyleBackColor = false
		'
		'CkFS3
		'
		Me.CkFS3.AutoSize = true
		Me.CkFS3.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS3.Checked = true
		Me.CkFS3.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CkFS3.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS3.Location = New System.Drawing.Point(4, 68)
		Me.CkFS3.Name = "CkFS3"
		Me.CkFS3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS3.Size = New System.Drawing.Size(117, 17)
		Me.CkFS3.TabIndex = 28
		Me.CkFS3.Text = "Non Sec./Dégradé"
		Me.CkFS3.UseVisualStyleBackColor = false
		'
		'CkFS4
		'
		Me.CkFS4.AutoSize = true
		Me.CkFS4.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS4.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS4.Location = New System.Drawing.Point(4, 84)
		Me.CkFS4.Name = "CkFS4"
		Me.CkFS4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS4.Size = New System.Drawing.Size(96, 17)
		Me.CkFS4.TabIndex = 27
		Me.CkFS4.Text = "Désynchronisé"
		Me.CkFS4.UseVisualStyleBackColor = false
		'
		'CkFS7
		'
		Me.CkFS7.AutoSize = true
		Me.CkFS7.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS7.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS7.Location = New System.Drawing.Point(120, 51)
		Me.CkFS7.Name = "CkFS7"
		Me.CkFS7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS7.Size = New System.Drawing.Size(100, 17)
		Me.CkFS7.TabIndex = 26
		Me.CkFS7.Text = "Trans. en cours"
		Me.CkFS7.UseVisualStyleBackColor = false
		'
		'CkFS9
		'
		Me.CkFS9.AutoSize = true
		Me.CkFS9.BackColor = System.Drawing.SystemColors.Control
		Me.CkFS9.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkFS9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkFS9.Location = New System.Drawing.Point(120, 85)
		Me.CkFS9.Name = "CkFS9"
		Me.CkFS9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkFS9.Size = New System.Drawing.Size(118, 17)
		Me.CkFS9.TabIndex = 24
		Me.CkFS9.Text = "Refusées / A traiter"
		Me.CkFS9.UseVisualStyleBackColor = false
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = true
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(544, 80)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(69, 20)
		Me.Text1.TabIndex = 8
		'
		'cNoFSE
		'
		Me.cNoFSE.AcceptsReturn = true
		Me.cNoFSE.BackColor = System.Drawing.SystemColors.Window
		Me.cNoFSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.cNoFSE.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.cNoFSE.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cNoFSE.Location = New System.Drawing.Point(544, 49)
		Me.cNoFSE.MaxLength = 0
		Me.cNoFSE.Name = "cNoFSE"
		Me.cNoFSE.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cNoFSE.Size = New System.Drawing.Size(69, 20)
		Me.cNoFSE.TabIndex = 6
		'
		'cNoLot
		'
		Me.cNoLot.AcceptsReturn = true
		Me.cNoLot.BackColor = System.Drawing.SystemColors.Window
		Me.cNoLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.cNoLot.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.cNoLot.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cNoLot.Location = New System.Drawing.Point(544, 17)
		Me.cNoLot.MaxLength = 0
		Me.cNoLot.Name = "cNoLot"
		Me.cNoLot.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cNoLot.Size = New System.Drawing.Size(69, 20)
		Me.cNoLot.TabIndex = 5
		'
		'cPatient
		'
		Me.cPatient.AcceptsReturn = true
		Me.cPatient.BackColor = System.Drawing.SystemColors.Window
		Me.cPatient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.cPatient.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.cPatient.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cPatient.Location = New System.Drawing.Point(290, 48)
		Me.cPatient.MaxLength = 0
		Me.cPatient.Name = "cPatient"
		Me.cPatient.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cPatient.Size = New System.Drawing.Size(205, 20)
		Me.cPatient.TabIndex = 3
		'
		'cNoSS
		'
		Me.cNoSS.AcceptsReturn = true
		Me.cNoSS.BackColor = System.Drawing.SystemColors.Window
		Me.cNoSS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.cNoSS.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.cNoSS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cNoSS.Location = New System.Drawing.Point(290, 80)
		Me.cNoSS.MaxLength = 0
		Me.cNoSS.Name = "cNoSS"
		Me.cNoSS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cNoSS.Size = New System.Drawing.Size(96, 20)
		Me.cNoSS.TabIndex = 4
		'
		'cDateFSE
		'
		Me.cDateFSE.AcceptsReturn = true
		Me.cDateFSE.BackColor = System.Drawing.SystemColors.Window
		Me.cDateFSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.cDateFSE.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.cDateFSE.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cDateFSE.Location = New System.Drawing.Point(452, 80)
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
		Me.comboPrat.Location = New System.Drawing.Point(290, 15)
		Me.comboPrat.Name = "comboPrat"
		Me.comboPrat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboPrat.Size = New System.Drawing.Size(184, 21)
		Me.comboPrat.TabIndex = 2
		Me.comboPrat.TabStop = false
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(524, 84)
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
		Me.Label5.AutoSize = true
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(237, 86)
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
		Me.Label3.Location = New System.Drawing.Point(247, 50)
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
		Me.Label1.Location = New System.Drawing.Point(238, 19)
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
		Me.Label2.Location = New System.Drawing.Point(492, 52)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(58, 16)
		Me.Label2.TabIndex = 19
		Me.Label2.Text = "N° FSE : "
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label6
		'
		Me.Label6.AutoSize = true
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(473, 20)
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
		Me.Label4.Location = New System.Drawing.Point(376, 83)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(73, 16)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "FSE du : "
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Timer1
		'
		Me.Timer1.Interval = 1000
		'
		'bARL
		'
		Me.bARL.BackColor = System.Drawing.SystemColors.Control
		Me.bARL.Cursor = System.Windows.Forms.Cursors.Default
		Me.bARL.Dock = System.Windows.Forms.DockStyle.Fill
		Me.bARL.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bARL.Location = New System.Drawing.Point(302, 335)
		Me.bARL.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.bARL.Name = "bARL"
		Me.bARL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bARL.Size = New System.Drawing.Size(197, 25)
		Me.bARL.TabIndex = 14
		Me.bARL.Text = "&Visualiser l'accusé de réception"
		Me.bARL.UseVisualStyleBackColor = true
		'
		'bRien
		'
		Me.bRien.BackColor = System.Drawing.SystemColors.Control
		Me.bRien.Cursor = System.Windows.Forms.Cursors.Default
		Me.bRien.Dock = System.Windows.Forms.DockStyle.Fill
		Me.bRien.ForeColor = System.Drawing.SystemColors.ControlText
		Me.bRien.Location = New System.Drawing.Point(4, 335)
		Me.bRien.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.bRien.Name = "bRien"
		Me.bRien.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bRien.Size = New System.Drawing.Size(127, 25)
		Me.bRien.TabIndex = 10
		Me.bRien.Text = "&Désélectionner Tout"
		Me.bRien.UseVisualStyleBackColor = true
		'
		'Listefs
		'
		Me.Listefs.AllowUserToAddRows = false
		Me.Listefs.AllowUserToDeleteRows = false
		Me.Listefs.AllowUserToResizeRows = false
		Me.Listefs.BackgroundColor = System.Drawing.SystemColors.ScrollBar
		Me.Listefs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.TableLayoutPanel1.SetColumnSpan(Me.Listefs, 4)
		Me.Listefs.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Listefs.Location = New System.Drawing.Point(4, 114)
		Me.Listefs.Margin = New System.Windows.Forms.Padding(0)
		Me.Listefs.MultiSelect = false
		Me.Listefs.Name = "Listefs"
		Me.Listefs.ReadOnly = true
		Me.Listefs.RowHeadersVisible = false
		Me.Listefs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.Listefs.Size = New System.Drawing.Size(663, 190)
		Me.Listefs.TabIndex = 17
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
		Me.TableLayoutPanel1.ColumnCount = 4
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 168!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
		Me.TableLayoutPanel1.Controls.Add(Me.Listefs, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Command2, 3, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.bTOUT, 0, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.btok, 3, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.Command1, 2, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.bRien, 0, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.bimprimerfse, 1, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.bimprimerliste, 1, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.bARL, 2, 3)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
		Me.TableLayoutPanel1.RowCount = 4
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(671, 364)
		Me.TableLayoutPanel1.TabIndex = 18
		'
		'PrintDialogfisigrille
		'
		Me.PrintDialogfisigrille.UseEXDialog = true
		'
		'ContextMenugrid
		'
		Me.ContextMenugrid.Name = "ContextMenugrid"
		Me.ContextMenugrid.Size = New System.Drawing.Size(61, 4)
		'
		'gestionFSE
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(192,Byte),Integer))
		Me.CancelButton = Me.btok
		Me.ClientSize = New System.Drawing.Size(671, 364)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(427, 115)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.MinimumSize = New System.Drawing.Size(647, 300)
		Me.Name = "gestionFSE"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Gestion des feuilles de soins"
		Me.Frame1.ResumeLayout(false)
		Me.Frame1.PerformLayout
		CType(Me.Listefs,System.ComponentModel.ISupportInitialize).EndInit
		Me.TableLayoutPanel1.ResumeLayout(false)
		Me.ResumeLayout(false)

End Sub
	Friend WithEvents Listefs As Fisigrille.Fisigrille
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents PrintDialogfisigrille As System.Windows.Forms.PrintDialog
	Friend WithEvents ContextMenugrid As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents FenetreEtendueBt As System.Windows.Forms.Button
#End Region
End Class
