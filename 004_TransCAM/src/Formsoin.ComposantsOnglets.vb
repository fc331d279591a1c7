Option Strict Off
Option Explicit On

Imports LordeRia
Imports System.Drawing.Color
Imports System.Drawing.SystemColors
Partial Friend Class Formsoin
    Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Me.Command1.ForeColor = SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(2, 3)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(103, 25)
        Me.Command1.TabIndex = 125
        Me.Command1.Text = "Imprimer feuille"
        Me.Command1.UseVisualStyleBackColor = True
        Me.enregreg.BackColor = SystemColors.Control
        Me.enregreg.Cursor = System.Windows.Forms.Cursors.Default
        Me.enregreg.ForeColor = SystemColors.ControlText
        Me.enregreg.Location = New System.Drawing.Point(302, 3)
        Me.enregreg.Name = "enregreg"
        Me.enregreg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.enregreg.Size = New System.Drawing.Size(63, 25)
        Me.enregreg.TabIndex = 252
        Me.enregreg.Text = "En&registrer"
        Me.enregreg.UseVisualStyleBackColor = True
        Me.regpar.BackColor = SystemColors.Control
        Me.regpar.Cursor = System.Windows.Forms.Cursors.Default
        Me.regpar.ForeColor = SystemColors.ControlText
        Me.regpar.Location = New System.Drawing.Point(368, 3)
        Me.regpar.Name = "regpar"
        Me.regpar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.regpar.Size = New System.Drawing.Size(111, 25)
        Me.regpar.TabIndex = 122
        Me.regpar.Text = "Règlement partiel"
        Me.regpar.UseVisualStyleBackColor = True
        Me.Command5.BackColor = SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(233, 3)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(63, 25)
        Me.Command5.TabIndex = 124
        Me.Command5.Text = "&Brouillon"
        Me.Command5.UseVisualStyleBackColor = True
        Me.Command5.Visible = False
        Me.Timercurseur.Interval = 500
        Me.rtf1.Location = New System.Drawing.Point(552, 501)
        Me.rtf1.Name = "rtf1"
        Me.rtf1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtf1.Size = New System.Drawing.Size(45, 33)
        Me.rtf1.TabIndex = 1
        Me.rtf1.Text = "RichTextBox1"
        Me.rtf1.Visible = False
        Me.List1.BackColor = SystemColors.Window
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.ForeColor = SystemColors.WindowText
        Me.List1.IntegralHeight = False
        Me.List1.Location = New System.Drawing.Point(476, 466)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(140, 21)
        Me.List1.TabIndex = 0
        Me.List1.TabStop = False
        Me.List1.Visible = False
        Me.btverso.BackColor = SystemColors.Control
        Me.btverso.Cursor = System.Windows.Forms.Cursors.Default
        Me.btverso.Enabled = False
        Me.btverso.ForeColor = SystemColors.ControlText
        Me.btverso.Location = New System.Drawing.Point(491, 437)
        Me.btverso.Name = "btverso"
        Me.btverso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btverso.Size = New System.Drawing.Size(143, 25)
        Me.btverso.TabIndex = 3
        Me.btverso.Text = "Afficher actes"
        Me.btverso.UseVisualStyleBackColor = True
        Me.btverso.Visible = False
        Me.btrecto.BackColor = SystemColors.Control
        Me.btrecto.Cursor = System.Windows.Forms.Cursors.Default
        Me.btrecto.Enabled = False
        Me.btrecto.ForeColor = SystemColors.ControlText
        Me.btrecto.Location = New System.Drawing.Point(492, 438)
        Me.btrecto.Name = "btrecto"
        Me.btrecto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btrecto.Size = New System.Drawing.Size(143, 25)
        Me.btrecto.TabIndex = 2
        Me.btrecto.Text = "Afficher assuré(e)"
        Me.btrecto.UseVisualStyleBackColor = True
        Me.optfds.Controls.Add(_optfds_TabPage0)
        Me.optfds.Controls.Add(_optfds_TabPage1)
        Me.optfds.Controls.Add(_optfds_TabPage2)
        Me.optfds.Controls.Add(_optfds_TabPage3)
        Me.optfds.Controls.Add(_optfds_TabPage4)
        Me.optfds.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.optfds.ItemSize = New System.Drawing.Size(42, 17)
        Me.optfds.Location = New System.Drawing.Point(656, 0)
        Me.optfds.Margin = New System.Windows.Forms.Padding(0)
        Me.optfds.MinimumSize = New System.Drawing.Size(146, 0)
        Me.optfds.Multiline = True
        Me.optfds.Name = "optfds"
        Me.optfds.Padding = New System.Drawing.Point(6, 0)
        Me.optfds.SelectedIndex = 0
        Me.optfds.Size = New System.Drawing.Size(150, 567)
        Me.optfds.TabIndex = 6
        Me.optfds.TabStop = False
        Me._optfds_TabPage0.BackColor = Color.White
        Me._optfds_TabPage0.Controls.Add(Me.Button1)
        Me._optfds_TabPage0.Controls.Add(Me.SMGMT)
        Me._optfds_TabPage0.Controls.Add(Me.Frame9)
        Me._optfds_TabPage0.Controls.Add(Me.Label30)
        Me._optfds_TabPage0.Controls.Add(Me.CheckSMG)
        Me._optfds_TabPage0.Controls.Add(Me.carnetmed)
        Me._optfds_TabPage0.Controls.Add(Me.decavf)
        Me._optfds_TabPage0.Controls.Add(Me.Check2)
        Me._optfds_TabPage0.Controls.Add(Me.Check4)
        Me._optfds_TabPage0.Controls.Add(Me.Frame1)
        Me._optfds_TabPage0.Location = New System.Drawing.Point(4, 38)
        Me._optfds_TabPage0.Margin = New System.Windows.Forms.Padding(0)
        Me._optfds_TabPage0.Name = "_optfds_TabPage0"
        Me._optfds_TabPage0.Size = New System.Drawing.Size(142, 525)
        Me._optfds_TabPage0.TabIndex = 0
        Me._optfds_TabPage0.Text = "Divers"
        Me.Button1.Location = New System.Drawing.Point(52, 402)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 20)
        Me.Button1.TabIndex = 110
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        Me.SMGMT.AcceptsReturn = True
        Me.SMGMT.BackColor = SystemColors.Window
        Me.SMGMT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SMGMT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SMGMT.ForeColor = SystemColors.WindowText
        Me.SMGMT.Location = New System.Drawing.Point(76, 300)
        Me.SMGMT.MaxLength = 0
        Me.SMGMT.Name = "SMGMT"
        Me.SMGMT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SMGMT.Size = New System.Drawing.Size(60, 20)
        Me.SMGMT.TabIndex = 9
        Me.SMGMT.Visible = False
        Me.Frame9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame9.BackColor = Color.Transparent
        Me.Frame9.Controls.Add(Me.mater)
        Me.Frame9.Controls.Add(Me.datmat)
        Me.Frame9.Controls.Add(Me.labdatmat)
        Me.Frame9.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.Frame9.Location = New System.Drawing.Point(0, 182)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(140, 82)
        Me.Frame9.TabIndex = 87
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "Maternité"
        Me.mater.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mater.BackColor = Color.Transparent
        Me.mater.Cursor = System.Windows.Forms.Cursors.Default
        Me.mater.ForeColor = SystemColors.ControlText
        Me.mater.Location = New System.Drawing.Point(5, 15)
        Me.mater.Name = "mater"
        Me.mater.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mater.Size = New System.Drawing.Size(133, 17)
        Me.mater.TabIndex = 89
        Me.mater.Text = "Maternité"
        Me.mater.UseVisualStyleBackColor = False
        Me.labdatmat.BackColor = Color.Transparent
        Me.labdatmat.Cursor = System.Windows.Forms.Cursors.Default
        Me.labdatmat.ForeColor = SystemColors.ControlText
        Me.labdatmat.Location = New System.Drawing.Point(2, 31)
        Me.labdatmat.Name = "labdatmat"
        Me.labdatmat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labdatmat.Size = New System.Drawing.Size(121, 44)
        Me.labdatmat.TabIndex = 90
        Me.labdatmat.Text = "Date début grossesse ou accouchement ou adoption"
        Me.labdatmat.Visible = False
        Me.Label30.BackColor = Color.Transparent
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(2, 295)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(85, 29)
        Me.Label30.TabIndex = 109
        Me.Label30.Text = "Montant  prise   en charge"
        Me.Label30.Visible = False
        Me.Frame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = Color.Transparent
        Me.Frame1.Controls.Add(Me.cleacc)
        Me.Frame1.Controls.Add(Me.noacc)
        Me.Frame1.Controls.Add(Me.dateacc)
        Me.Frame1.Controls.Add(Me.caisseacc)
        Me.Frame1.Controls.Add(Me.regacc)
        Me.Frame1.Controls.Add(Me.centacc)
        Me.Frame1.Controls.Add(Me.Command3)
        Me.Frame1.Controls.Add(Me.prems)
        Me.Frame1.Controls.Add(Me._Check1_1)
        Me.Frame1.Controls.Add(Me._Check1_0)
        Me.Frame1.Controls.Add(Me.Labcleacc)
        Me.Frame1.Controls.Add(Me.Labnoacc)
        Me.Frame1.Controls.Add(Me.Labdacc)
        Me.Frame1.Controls.Add(Me.Label27)
        Me.Frame1.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(0, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(140, 178)
        Me.Frame1.TabIndex = 73
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Accident"
        Me.cleacc.AcceptsReturn = True
        Me.cleacc.BackColor = SystemColors.Window
        Me.cleacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cleacc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cleacc.ForeColor = SystemColors.WindowText
        Me.cleacc.Location = New System.Drawing.Point(106, 109)
        Me.cleacc.MaxLength = 1
        Me.cleacc.Name = "cleacc"
        Me.cleacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cleacc.Size = New System.Drawing.Size(30, 20)
        Me.cleacc.TabIndex = 82
        Me.cleacc.Visible = False
        Me.noacc.AcceptsReturn = True
        Me.noacc.BackColor = SystemColors.Window
        Me.noacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.noacc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.noacc.ForeColor = SystemColors.WindowText
        Me.noacc.Location = New System.Drawing.Point(5, 109)
        Me.noacc.MaxLength = 8
        Me.noacc.Name = "noacc"
        Me.noacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.noacc.Size = New System.Drawing.Size(96, 20)
        Me.noacc.TabIndex = 81
        Me.noacc.Visible = False
        Me.caisseacc.AcceptsReturn = True
        Me.caisseacc.BackColor = SystemColors.Window
        Me.caisseacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.caisseacc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.caisseacc.ForeColor = SystemColors.WindowText
        Me.caisseacc.Location = New System.Drawing.Point(33, 150)
        Me.caisseacc.Margin = New System.Windows.Forms.Padding(0)
        Me.caisseacc.MaxLength = 3
        Me.caisseacc.Name = "caisseacc"
        Me.caisseacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.caisseacc.Size = New System.Drawing.Size(27, 20)
        Me.caisseacc.TabIndex = 79
        Me.caisseacc.Text = "000"
        Me.caisseacc.Visible = False
        Me.regacc.AcceptsReturn = True
        Me.regacc.BackColor = SystemColors.Window
        Me.regacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.regacc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.regacc.ForeColor = SystemColors.WindowText
        Me.regacc.Location = New System.Drawing.Point(5, 150)
        Me.regacc.Margin = New System.Windows.Forms.Padding(0)
        Me.regacc.MaxLength = 2
        Me.regacc.Name = "regacc"
        Me.regacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.regacc.Size = New System.Drawing.Size(20, 20)
        Me.regacc.TabIndex = 78
        Me.regacc.Text = "00"
        Me.regacc.Visible = False
        Me.centacc.AcceptsReturn = True
        Me.centacc.BackColor = SystemColors.Window
        Me.centacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.centacc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.centacc.ForeColor = SystemColors.WindowText
        Me.centacc.Location = New System.Drawing.Point(67, 150)
        Me.centacc.Margin = New System.Windows.Forms.Padding(0)
        Me.centacc.MaxLength = 4
        Me.centacc.Name = "centacc"
        Me.centacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.centacc.Size = New System.Drawing.Size(31, 20)
        Me.centacc.TabIndex = 77
        Me.centacc.Text = "0000"
        Me.centacc.Visible = False
        Me.prems.AutoSize = True
        Me.prems.BackColor = Color.Transparent
        Me.prems.Cursor = System.Windows.Forms.Cursors.Default
        Me.prems.ForeColor = SystemColors.ControlText
        Me.prems.Location = New System.Drawing.Point(5, 49)
        Me.prems.Margin = New System.Windows.Forms.Padding(0)
        Me.prems.Name = "prems"
        Me.prems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prems.Size = New System.Drawing.Size(93, 17)
        Me.prems.TabIndex = 76
        Me.prems.Text = "Premiers soins"
        Me.prems.UseVisualStyleBackColor = False
        Me.prems.Visible = False
        Me.Labcleacc.BackColor = Color.Transparent
        Me.Labcleacc.Cursor = System.Windows.Forms.Cursors.Default
        Me.Labcleacc.ForeColor = SystemColors.ControlText
        Me.Labcleacc.Location = New System.Drawing.Point(108, 97)
        Me.Labcleacc.Name = "Labcleacc"
        Me.Labcleacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labcleacc.Size = New System.Drawing.Size(28, 13)
        Me.Labcleacc.TabIndex = 86
        Me.Labcleacc.Text = "Clé"
        Me.Labcleacc.Visible = False
        Me.Labnoacc.BackColor = Color.Transparent
        Me.Labnoacc.Cursor = System.Windows.Forms.Cursors.Default
        Me.Labnoacc.ForeColor = SystemColors.ControlText
        Me.Labnoacc.Location = New System.Drawing.Point(5, 95)
        Me.Labnoacc.Name = "Labnoacc"
        Me.Labnoacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labnoacc.Size = New System.Drawing.Size(81, 13)
        Me.Labnoacc.TabIndex = 85
        Me.Labnoacc.Text = "N° accident"
        Me.Labnoacc.Visible = False
        Me.Labdacc.BackColor = Color.Transparent
        Me.Labdacc.Cursor = System.Windows.Forms.Cursors.Default
        Me.Labdacc.ForeColor = SystemColors.ControlText
        Me.Labdacc.Location = New System.Drawing.Point(2, 67)
        Me.Labdacc.Name = "Labdacc"
        Me.Labdacc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labdacc.Size = New System.Drawing.Size(69, 29)
        Me.Labdacc.TabIndex = 84
        Me.Labdacc.Text = "Date accident"
        Me.Labdacc.Visible = False
        Me.Label27.BackColor = Color.Transparent
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(5, 132)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(115, 13)
        Me.Label27.TabIndex = 83
        Me.Label27.Text = "Caisse feuillet AT"
        Me.Label27.Visible = False
        Me._optfds_TabPage1.BackColor = Color.White
        Me._optfds_TabPage1.Controls.Add(Me.checkPrevention)
        Me._optfds_TabPage1.Controls.Add(Me.Frame5)
        Me._optfds_TabPage1.Controls.Add(Me.frame11)
        Me._optfds_TabPage1.Controls.Add(Me.Frame4)
        Me._optfds_TabPage1.Controls.Add(Me.Frame10)
        Me._optfds_TabPage1.Controls.Add(Me.Frame12)
        Me._optfds_TabPage1.Controls.Add(Me.Frame15)
        Me._optfds_TabPage1.Controls.Add(Me.Frame16)
        Me._optfds_TabPage1.Controls.Add(Me.Frame17)
        Me._optfds_TabPage1.Controls.Add(Me.Frame18)
        Me._optfds_TabPage1.Controls.Add(Me.checkActeExonerant)
        Me._optfds_TabPage1.Location = New System.Drawing.Point(4, 38)
        Me._optfds_TabPage1.Margin = New System.Windows.Forms.Padding(0)
        Me._optfds_TabPage1.Name = "_optfds_TabPage1"
        Me._optfds_TabPage1.Size = New System.Drawing.Size(142, 525)
        Me._optfds_TabPage1.TabIndex = 1
        Me._optfds_TabPage1.Text = "FDS"
        Me.Frame5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame5.BackColor = Color.Transparent
        Me.Frame5.Controls.Add(Me.Option2)
        Me.Frame5.Controls.Add(Me.Option1)
        Me.Frame5.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame5.Location = New System.Drawing.Point(2, 108)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(138, 40)
        Me.Frame5.TabIndex = 97
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Lieu execution"
        Me.frame11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frame11.BackColor = Color.Transparent
        Me.frame11.Controls.Add(Me.fsessvitale)
        Me.frame11.Controls.Add(Me.fsevalid)
        Me.frame11.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.frame11.Location = New System.Drawing.Point(2, 194)
        Me.frame11.Name = "frame11"
        Me.frame11.Padding = New System.Windows.Forms.Padding(0)
        Me.frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame11.Size = New System.Drawing.Size(138, 60)
        Me.frame11.TabIndex = 70
        Me.frame11.TabStop = False
        Me.frame11.Text = "F.S.E."
        Me.fsessvitale.AutoSize = True
        Me.fsessvitale.BackColor = Color.Transparent
        Me.fsessvitale.Cursor = System.Windows.Forms.Cursors.Default
        Me.fsessvitale.ForeColor = SystemColors.ControlText
        Me.fsessvitale.Location = New System.Drawing.Point(6, 17)
        Me.fsessvitale.Name = "fsessvitale"
        Me.fsessvitale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fsessvitale.Size = New System.Drawing.Size(111, 17)
        Me.fsessvitale.TabIndex = 72
        Me.fsessvitale.Text = "FSE sans VITALE"
        Me.fsessvitale.UseVisualStyleBackColor = False
        Me.fsessvitale.Visible = False
        Me.Frame4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame4.BackColor = Color.Transparent
        Me.Frame4.Controls.Add(Me.CASAME)
        Me.Frame4.Controls.Add(Me.tpcomp)
        Me.Frame4.Controls.Add(Me.CMU)
        Me.Frame4.Controls.Add(Me.tpamo)
        Me.Frame4.Controls.Add(Me.TopM)
        Me.Frame4.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame4.Location = New System.Drawing.Point(2, 41)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(138, 63)
        Me.Frame4.TabIndex = 45
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Tiers payant"
        Me.Frame10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame10.BackColor = Color.Transparent
        Me.Frame10.Controls.Add(Me.datefds)
        Me.Frame10.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame10.Location = New System.Drawing.Point(2, 0)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame10.Size = New System.Drawing.Size(81, 38)
        Me.Frame10.TabIndex = 43
        Me.Frame10.TabStop = False
        Me.Frame10.Text = "Date FDS"
        Me.Frame12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame12.BackColor = Color.Transparent
        Me.Frame12.Controls.Add(Me.actserie)
        Me.Frame12.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame12.Location = New System.Drawing.Point(86, 0)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame12.Size = New System.Drawing.Size(52, 38)
        Me.Frame12.TabIndex = 41
        Me.Frame12.TabStop = False
        Me.Frame12.Text = "Série"
        Me.Frame15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame15.BackColor = Color.Transparent
        Me.Frame15.Controls.Add(Me.signerfse)
        Me.Frame15.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame15.Location = New System.Drawing.Point(2, 336)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(138, 46)
        Me.Frame15.TabIndex = 38
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "Signature"
        Me.Frame16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame16.BackColor = Color.Transparent
        Me.Frame16.Controls.Add(Me.origpj)
        Me.Frame16.Controls.Add(Me.datepj)
        Me.Frame16.Controls.Add(Me.Combonpj)
        Me.Frame16.Controls.Add(Me._Label15_2)
        Me.Frame16.Controls.Add(Me._Label15_1)
        Me.Frame16.Controls.Add(Me.Label21)
        Me.Frame16.Controls.Add(Me._Label15_0)
        Me.Frame16.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame16.Location = New System.Drawing.Point(2, 262)
        Me.Frame16.Name = "Frame16"
        Me.Frame16.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame16.Size = New System.Drawing.Size(138, 74)
        Me.Frame16.TabIndex = 30
        Me.Frame16.TabStop = False
        Me.Frame16.Text = "Pièce justificative AMO"
        Me._Label15_2.BackColor = Color.Transparent
        Me._Label15_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_2.ForeColor = SystemColors.ControlText
        Me.Label15.SetIndex(Me._Label15_2, CType(2, Short))
        Me._Label15_2.Location = New System.Drawing.Point(10, 39)
        Me._Label15_2.Name = "_Label15_2"
        Me._Label15_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_2.Size = New System.Drawing.Size(51, 13)
        Me._Label15_2.TabIndex = 37
        Me._Label15_2.Text = "Validité"
        Me._Label15_1.BackColor = Color.Transparent
        Me._Label15_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_1.ForeColor = SystemColors.ControlText
        Me.Label15.SetIndex(Me._Label15_1, CType(1, Short))
        Me._Label15_1.Location = New System.Drawing.Point(10, 19)
        Me._Label15_1.Name = "_Label15_1"
        Me._Label15_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_1.Size = New System.Drawing.Size(39, 13)
        Me._Label15_1.TabIndex = 36
        Me._Label15_1.Text = "Nature"
        Me._Label15_0.AutoSize = True
        Me._Label15_0.BackColor = Color.Transparent
        Me._Label15_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_0.ForeColor = SystemColors.ControlText
        Me.Label15.SetIndex(Me._Label15_0, CType(0, Short))
        Me._Label15_0.Location = New System.Drawing.Point(84, 39)
        Me._Label15_0.Name = "_Label15_0"
        Me._Label15_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_0.Size = New System.Drawing.Size(40, 13)
        Me._Label15_0.TabIndex = 34
        Me._Label15_0.Text = "Origine"
        Me.Frame17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame17.BackColor = Color.Transparent
        Me.Frame17.Controls.Add(Me._signature140_1)
        Me.Frame17.Controls.Add(Me._signature140_0)
        Me.Frame17.Controls.Add(Me._signature140_2)
        Me.Frame17.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame17.Location = New System.Drawing.Point(2, 379)
        Me.Frame17.Name = "Frame17"
        Me.Frame17.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame17.Size = New System.Drawing.Size(138, 46)
        Me.Frame17.TabIndex = 26
        Me.Frame17.TabStop = False
        Me.Frame17.Text = "Mode"
        Me._signature140_1.AutoSize = True
        Me._signature140_1.BackColor = Color.Transparent
        Me._signature140_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._signature140_1.ForeColor = SystemColors.ControlText
        Me.signature140.SetIndex(Me._signature140_1, CType(1, Short))
        Me._signature140_1.Location = New System.Drawing.Point(2, 12)
        Me._signature140_1.Name = "_signature140_1"
        Me._signature140_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._signature140_1.Size = New System.Drawing.Size(58, 17)
        Me._signature140_1.TabIndex = 29
        Me._signature140_1.TabStop = True
        Me._signature140_1.Text = "Normal"
        Me._signature140_1.UseVisualStyleBackColor = False
        Me._signature140_0.AutoSize = True
        Me._signature140_0.BackColor = Color.Transparent
        Me._signature140_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._signature140_0.ForeColor = SystemColors.ControlText
        Me.signature140.SetIndex(Me._signature140_0, CType(0, Short))
        Me._signature140_0.Location = New System.Drawing.Point(60, 13)
        Me._signature140_0.Name = "_signature140_0"
        Me._signature140_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._signature140_0.Size = New System.Drawing.Size(79, 17)
        Me._signature140_0.TabIndex = 28
        Me._signature140_0.TabStop = True
        Me._signature140_0.Text = "Non signée"
        Me._signature140_0.UseVisualStyleBackColor = False
        Me._signature140_0.Visible = False
        Me._signature140_2.AutoSize = True
        Me._signature140_2.BackColor = Color.Transparent
        Me._signature140_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._signature140_2.ForeColor = SystemColors.ControlText
        Me.signature140.SetIndex(Me._signature140_2, CType(2, Short))
        Me._signature140_2.Location = New System.Drawing.Point(2, 28)
        Me._signature140_2.Name = "_signature140_2"
        Me._signature140_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._signature140_2.Size = New System.Drawing.Size(95, 17)
        Me._signature140_2.TabIndex = 27
        Me._signature140_2.TabStop = True
        Me._signature140_2.Text = "Désynchronisé"
        Me._signature140_2.UseVisualStyleBackColor = False
        Me._signature140_2.Visible = False
        Me.Frame18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame18.BackColor = Color.Transparent
        Me.Frame18.Controls.Add(Me._mdfse_0)
        Me.Frame18.Controls.Add(Me._mdfse_1)
        Me.Frame18.Controls.Add(Me._mdfse_3)
        Me.Frame18.Controls.Add(Me._mdfse_4)
        Me.Frame18.Controls.Add(Me.DRE)
        Me.Frame18.Controls.Add(Me._mdfse_5)
        Me.Frame18.Controls.Add(Me.dressfse)
        Me.Frame18.Controls.Add(Me._mdfse_2)
        Me.Frame18.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame18.Location = New System.Drawing.Point(2, 426)
        Me.Frame18.Name = "Frame18"
        Me.Frame18.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame18.Size = New System.Drawing.Size(138, 68)
        Me.Frame18.TabIndex = 17
        Me.Frame18.TabStop = False
        Me.Frame18.Text = "Facture"
        Me._mdfse_0.BackColor = Color.Transparent
        Me._mdfse_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_0.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_0, CType(0, Short))
        Me._mdfse_0.Location = New System.Drawing.Point(50, 7)
        Me._mdfse_0.Margin = New System.Windows.Forms.Padding(0)
        Me._mdfse_0.Name = "_mdfse_0"
        Me._mdfse_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_0.Size = New System.Drawing.Size(74, 15)
        Me._mdfse_0.TabIndex = 19
        Me._mdfse_0.Text = "Sécurisée"
        Me._mdfse_0.UseVisualStyleBackColor = False
        Me._mdfse_1.BackColor = Color.Transparent
        Me._mdfse_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_1.Enabled = False
        Me._mdfse_1.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_1, CType(1, Short))
        Me._mdfse_1.Location = New System.Drawing.Point(50, 21)
        Me._mdfse_1.Margin = New System.Windows.Forms.Padding(0)
        Me._mdfse_1.Name = "_mdfse_1"
        Me._mdfse_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_1.Size = New System.Drawing.Size(80, 15)
        Me._mdfse_1.TabIndex = 25
        Me._mdfse_1.Text = "Sans Vitale"
        Me._mdfse_1.UseVisualStyleBackColor = False
        Me._mdfse_3.AutoSize = True
        Me._mdfse_3.BackColor = Color.Transparent
        Me._mdfse_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_3.Enabled = False
        Me._mdfse_3.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_3, CType(3, Short))
        Me._mdfse_3.Location = New System.Drawing.Point(4, 32)
        Me._mdfse_3.Name = "_mdfse_3"
        Me._mdfse_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_3.Size = New System.Drawing.Size(93, 17)
        Me._mdfse_3.TabIndex = 24
        Me._mdfse_3.Text = "Non sécurisée"
        Me._mdfse_3.UseVisualStyleBackColor = False
        Me._mdfse_3.Visible = False
        Me._mdfse_4.AutoSize = True
        Me._mdfse_4.BackColor = Color.Transparent
        Me._mdfse_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_4.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_4, CType(4, Short))
        Me._mdfse_4.Location = New System.Drawing.Point(4, 17)
        Me._mdfse_4.Name = "_mdfse_4"
        Me._mdfse_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_4.Size = New System.Drawing.Size(45, 17)
        Me._mdfse_4.TabIndex = 23
        Me._mdfse_4.Text = "TLA"
        Me._mdfse_4.UseVisualStyleBackColor = False
        Me._mdfse_5.AutoSize = True
        Me._mdfse_5.BackColor = Color.Transparent
        Me._mdfse_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_5.Enabled = False
        Me._mdfse_5.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_5, CType(5, Short))
        Me._mdfse_5.Location = New System.Drawing.Point(50, 58)
        Me._mdfse_5.Margin = New System.Windows.Forms.Padding(0)
        Me._mdfse_5.Name = "_mdfse_5"
        Me._mdfse_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_5.Size = New System.Drawing.Size(72, 17)
        Me._mdfse_5.TabIndex = 21
        Me._mdfse_5.Text = "Sans FSE"
        Me._mdfse_5.UseVisualStyleBackColor = False
        Me._mdfse_5.Visible = False
        Me._mdfse_2.BackColor = Color.Transparent
        Me._mdfse_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._mdfse_2.ForeColor = SystemColors.ControlText
        Me.mdfse.SetIndex(Me._mdfse_2, CType(2, Short))
        Me._mdfse_2.Location = New System.Drawing.Point(50, 21)
        Me._mdfse_2.Margin = New System.Windows.Forms.Padding(0)
        Me._mdfse_2.Name = "_mdfse_2"
        Me._mdfse_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mdfse_2.Size = New System.Drawing.Size(85, 32)
        Me._mdfse_2.TabIndex = 18
        Me._mdfse_2.Text = "Dégradée / Ss Vitale"
        Me._mdfse_2.UseVisualStyleBackColor = False
        Me._optfds_TabPage2.BackColor = Color.White
        Me._optfds_TabPage2.Controls.Add(Me.Specialite)
        Me._optfds_TabPage2.Controls.Add(Me.Frame6)
        Me._optfds_TabPage2.Controls.Add(Me.Frame7)
        Me._optfds_TabPage2.Controls.Add(Me.Frame14)
        Me._optfds_TabPage2.Controls.Add(Me._nomps_1)
        Me._optfds_TabPage2.Controls.Add(Me.identps)
        Me._optfds_TabPage2.Controls.Add(Me._nomps_0)
        Me._optfds_TabPage2.Controls.Add(Me._nomps_2)
        Me._optfds_TabPage2.Location = New System.Drawing.Point(4, 38)
        Me._optfds_TabPage2.Margin = New System.Windows.Forms.Padding(0)
        Me._optfds_TabPage2.Name = "_optfds_TabPage2"
        Me._optfds_TabPage2.Size = New System.Drawing.Size(142, 525)
        Me._optfds_TabPage2.TabIndex = 2
        Me._optfds_TabPage2.Text = "P.S."
        Me.Specialite.BackColor = Color.Transparent
        Me.Specialite.Controls.Add(Me.spec)
        Me.Specialite.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Specialite.Location = New System.Drawing.Point(1, 103)
        Me.Specialite.Name = "Specialite"
        Me.Specialite.Padding = New System.Windows.Forms.Padding(0)
        Me.Specialite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Specialite.Size = New System.Drawing.Size(138, 49)
        Me.Specialite.TabIndex = 95
        Me.Specialite.TabStop = False
        Me.Specialite.Text = "Specialite"
        Me.spec.BackColor = Color.Transparent
        Me.spec.Cursor = System.Windows.Forms.Cursors.Default
        Me.spec.ForeColor = SystemColors.ControlText
        Me.spec.Location = New System.Drawing.Point(4, 20)
        Me.spec.Name = "spec"
        Me.spec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spec.Size = New System.Drawing.Size(125, 17)
        Me.spec.TabIndex = 96
        Me.spec.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Frame6.BackColor = Color.Transparent
        Me.Frame6.Controls.Add(Me.zik)
        Me.Frame6.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame6.Location = New System.Drawing.Point(1, 156)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(138, 49)
        Me.Frame6.TabIndex = 93
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Zone IK"
        Me.zik.BackColor = Color.Transparent
        Me.zik.Cursor = System.Windows.Forms.Cursors.Default
        Me.zik.ForeColor = SystemColors.ControlText
        Me.zik.Location = New System.Drawing.Point(4, 20)
        Me.zik.Name = "zik"
        Me.zik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.zik.Size = New System.Drawing.Size(125, 17)
        Me.zik.TabIndex = 94
        Me.zik.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Frame7.BackColor = Color.Transparent
        Me.Frame7.Controls.Add(Me.ztarif)
        Me.Frame7.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame7.Location = New System.Drawing.Point(1, 210)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(138, 49)
        Me.Frame7.TabIndex = 91
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Zone tarifaire"
        Me.ztarif.BackColor = Color.White
        Me.ztarif.Cursor = System.Windows.Forms.Cursors.Default
        Me.ztarif.ForeColor = SystemColors.ControlText
        Me.ztarif.Location = New System.Drawing.Point(4, 20)
        Me.ztarif.Name = "ztarif"
        Me.ztarif.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ztarif.Size = New System.Drawing.Size(125, 17)
        Me.ztarif.TabIndex = 92
        Me.ztarif.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Frame14.BackColor = Color.Transparent
        Me.Frame14.Controls.Add(Me.convps)
        Me.Frame14.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame14.Location = New System.Drawing.Point(1, 262)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame14.Size = New System.Drawing.Size(138, 49)
        Me.Frame14.TabIndex = 52
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "Convention"
        Me.convps.BackColor = Color.Transparent
        Me.convps.Cursor = System.Windows.Forms.Cursors.Default
        Me.convps.ForeColor = SystemColors.ControlText
        Me.convps.Location = New System.Drawing.Point(4, 18)
        Me.convps.Name = "convps"
        Me.convps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.convps.Size = New System.Drawing.Size(126, 17)
        Me.convps.TabIndex = 53
        Me.convps.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._nomps_1.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._nomps_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._nomps_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._nomps_1.ForeColor = SystemColors.ControlText
        Me.nomps.SetIndex(Me._nomps_1, CType(1, Short))
        Me._nomps_1.Location = New System.Drawing.Point(1, 52)
        Me._nomps_1.Name = "_nomps_1"
        Me._nomps_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._nomps_1.Size = New System.Drawing.Size(138, 21)
        Me._nomps_1.TabIndex = 118
        Me._nomps_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.identps.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.identps.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.identps.Cursor = System.Windows.Forms.Cursors.Default
        Me.identps.ForeColor = SystemColors.ControlText
        Me.identps.Location = New System.Drawing.Point(1, 4)
        Me.identps.Name = "identps"
        Me.identps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.identps.Size = New System.Drawing.Size(138, 21)
        Me.identps.TabIndex = 116
        Me.identps.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._nomps_0.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._nomps_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._nomps_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._nomps_0.ForeColor = SystemColors.ControlText
        Me.nomps.SetIndex(Me._nomps_0, CType(0, Short))
        Me._nomps_0.Location = New System.Drawing.Point(1, 28)
        Me._nomps_0.Name = "_nomps_0"
        Me._nomps_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._nomps_0.Size = New System.Drawing.Size(138, 21)
        Me._nomps_0.TabIndex = 115
        Me._nomps_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._nomps_2.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._nomps_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._nomps_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._nomps_2.ForeColor = SystemColors.ControlText
        Me.nomps.SetIndex(Me._nomps_2, CType(2, Short))
        Me._nomps_2.Location = New System.Drawing.Point(1, 76)
        Me._nomps_2.Name = "_nomps_2"
        Me._nomps_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._nomps_2.Size = New System.Drawing.Size(138, 21)
        Me._nomps_2.TabIndex = 114
        Me._nomps_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._optfds_TabPage3.BackColor = Color.White
        Me._optfds_TabPage3.Controls.Add(Me.Infopatient)
        Me._optfds_TabPage3.Controls.Add(Me.Command4)
        Me._optfds_TabPage3.Controls.Add(Me.Frame2)
        Me._optfds_TabPage3.Controls.Add(Me.Frame3)
        Me._optfds_TabPage3.Controls.Add(Me.Frame13)
        Me._optfds_TabPage3.Controls.Add(Me.conventionreferentnew)
        Me._optfds_TabPage3.Controls.Add(Me.alsacemosnew)
        Me._optfds_TabPage3.Controls.Add(Me.nompat)
        Me._optfds_TabPage3.Controls.Add(Me.prenompat)
        Me._optfds_TabPage3.Controls.Add(Me.Labdnaiss)
        Me._optfds_TabPage3.Controls.Add(Me.Label29)
        Me._optfds_TabPage3.Location = New System.Drawing.Point(4, 38)
        Me._optfds_TabPage3.Margin = New System.Windows.Forms.Padding(0)
        Me._optfds_TabPage3.Name = "_optfds_TabPage3"
        Me._optfds_TabPage3.Size = New System.Drawing.Size(142, 525)
        Me._optfds_TabPage3.TabIndex = 3
        Me._optfds_TabPage3.Text = "Patient"
        Me.Infopatient.BackColor = Color.Transparent
        Me.Infopatient.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Infopatient.Location = New System.Drawing.Point(3, 4)
        Me.Infopatient.Name = "Infopatient"
        Me.Infopatient.Size = New System.Drawing.Size(128, 76)
        Me.Infopatient.TabIndex = 118
        Me.Command4.BackColor = SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(109, 189)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(29, 22)
        Me.Command4.TabIndex = 108
        Me.Command4.Text = "..."
        Me.Command4.UseVisualStyleBackColor = True
        Me.Command4.Visible = False
        Me.Frame2.BackColor = Color.Transparent
        Me.Frame2.Controls.Add(Me.regime)
        Me.Frame2.Controls.Add(Me.codecouverture)
        Me.Frame2.Controls.Add(Me.caisse)
        Me.Frame2.Controls.Add(Me.centre)
        Me.Frame2.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(0, 211)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(139, 34)
        Me.Frame2.TabIndex = 103
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Situation"
        Me.Frame3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame3.BackColor = Color.Transparent
        Me.Frame3.Controls.Add(Me.nomass)
        Me.Frame3.Controls.Add(Me.prenomass)
        Me.Frame3.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(0, 145)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(142, 43)
        Me.Frame3.TabIndex = 100
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Assuré"
        Me.nomass.BackColor = Color.Transparent
        Me.nomass.Cursor = System.Windows.Forms.Cursors.Default
        Me.nomass.ForeColor = SystemColors.ControlText
        Me.nomass.Location = New System.Drawing.Point(4, 10)
        Me.nomass.Name = "nomass"
        Me.nomass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nomass.Size = New System.Drawing.Size(124, 13)
        Me.nomass.TabIndex = 102
        Me.nomass.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.prenomass.BackColor = Color.Transparent
        Me.prenomass.Cursor = System.Windows.Forms.Cursors.Default
        Me.prenomass.ForeColor = SystemColors.ControlText
        Me.prenomass.Location = New System.Drawing.Point(4, 26)
        Me.prenomass.Name = "prenomass"
        Me.prenomass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prenomass.Size = New System.Drawing.Size(124, 13)
        Me.prenomass.TabIndex = 101
        Me.prenomass.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Frame13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame13.BackColor = Color.Transparent
        Me.Frame13.Controls.Add(Me.noadh)
        Me.Frame13.Controls.Add(Me.Label16)
        Me.Frame13.Controls.Add(Me.drmutuelle)
        Me.Frame13.Controls.Add(Me.idmut)
        Me.Frame13.Controls.Add(Me.garanties)
        Me.Frame13.Controls.Add(Me.topcmu)
        Me.Frame13.Controls.Add(Me.modegestion)
        Me.Frame13.Controls.Add(Me.indictrt)
        Me.Frame13.Controls.Add(Me.forcagesamo)
        Me.Frame13.Controls.Add(Me.forcagescomp)
        Me.Frame13.ForeColor = Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame13.Location = New System.Drawing.Point(0, 246)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(142, 137)
        Me.Frame13.TabIndex = 58
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "Mutuelle  /           Complémentaire"
        Me.noadh.AcceptsReturn = True
        Me.noadh.BackColor = SystemColors.Window
        Me.noadh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.noadh.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.noadh.ForeColor = SystemColors.WindowText
        Me.noadh.Location = New System.Drawing.Point(0, 111)
        Me.noadh.MaxLength = 8
        Me.noadh.Name = "noadh"
        Me.noadh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.noadh.Size = New System.Drawing.Size(139, 20)
        Me.noadh.TabIndex = 59
        Me.noadh.TabStop = False
        Me.Label16.BackColor = Color.Transparent
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(4, 97)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(88, 16)
        Me.Label16.TabIndex = 68
        Me.Label16.Text = "Numéro adhérent"
        Me.drmutuelle.BackColor = Color.Transparent
        Me.drmutuelle.Cursor = System.Windows.Forms.Cursors.Default
        Me.drmutuelle.ForeColor = SystemColors.ControlText
        Me.drmutuelle.Location = New System.Drawing.Point(2, 54)
        Me.drmutuelle.Name = "drmutuelle"
        Me.drmutuelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.drmutuelle.Size = New System.Drawing.Size(127, 15)
        Me.drmutuelle.TabIndex = 67
        Me.drmutuelle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.idmut.BackColor = Color.Transparent
        Me.idmut.Cursor = System.Windows.Forms.Cursors.Default
        Me.idmut.ForeColor = SystemColors.ControlText
        Me.idmut.Location = New System.Drawing.Point(2, 27)
        Me.idmut.Name = "idmut"
        Me.idmut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.idmut.Size = New System.Drawing.Size(125, 15)
        Me.idmut.TabIndex = 66
        Me.idmut.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.garanties.BackColor = Color.Transparent
        Me.garanties.Cursor = System.Windows.Forms.Cursors.Default
        Me.garanties.ForeColor = SystemColors.ControlText
        Me.garanties.Location = New System.Drawing.Point(4, 42)
        Me.garanties.Name = "garanties"
        Me.garanties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.garanties.Size = New System.Drawing.Size(126, 12)
        Me.garanties.TabIndex = 65
        Me.garanties.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.topcmu.BackColor = Color.Transparent
        Me.topcmu.Cursor = System.Windows.Forms.Cursors.Default
        Me.topcmu.ForeColor = SystemColors.ControlText
        Me.topcmu.Location = New System.Drawing.Point(5, 84)
        Me.topcmu.Name = "topcmu"
        Me.topcmu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.topcmu.Size = New System.Drawing.Size(45, 13)
        Me.topcmu.TabIndex = 64
        Me.topcmu.Text = "TOPCMU"
        Me.topcmu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.modegestion.BackColor = Color.Transparent
        Me.modegestion.Cursor = System.Windows.Forms.Cursors.Default
        Me.modegestion.ForeColor = SystemColors.ControlText
        Me.modegestion.Location = New System.Drawing.Point(53, 84)
        Me.modegestion.Name = "modegestion"
        Me.modegestion.RightToLeft = System.Windows.Forms.RightToLeft.No
    End Sub
End Class
