Partial Class Formsoin
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponentPart3()
		Me._saiprescripteur_2.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me._saiprescripteur_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._saiprescripteur_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._saiprescripteur_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._saiprescripteur_2.Location = New System.Drawing.Point(138, 46)
		Me._saiprescripteur_2.MaxLength = 9
		Me._saiprescripteur_2.Name = "_saiprescripteur_2"
		Me._saiprescripteur_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._saiprescripteur_2.Size = New System.Drawing.Size(65, 20)
		Me._saiprescripteur_2.TabIndex = 235
		Me._Labprescripteur_0.AutoSize = True
		Me._Labprescripteur_0.BackColor = System.Drawing.Color.Transparent
		Me._Labprescripteur_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Labprescripteur_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Labprescripteur_0.Location = New System.Drawing.Point(4, 7)
		Me._Labprescripteur_0.Name = "_Labprescripteur_0"
		Me._Labprescripteur_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Labprescripteur_0.Size = New System.Drawing.Size(101, 13)
		Me._Labprescripteur_0.TabIndex = 238
		Me._Labprescripteur_0.Text = "traitement prescrit le"
		Me._Labprescripteur_1.BackColor = System.Drawing.Color.Transparent
		Me._Labprescripteur_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Labprescripteur_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Labprescripteur_1.Location = New System.Drawing.Point(4, 29)
		Me._Labprescripteur_1.Name = "_Labprescripteur_1"
		Me._Labprescripteur_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Labprescripteur_1.Size = New System.Drawing.Size(24, 15)
		Me._Labprescripteur_1.TabIndex = 237
		Me._Labprescripteur_1.Text = "par"
		Me._Labprescripteur_2.AutoSize = True
		Me._Labprescripteur_2.BackColor = System.Drawing.Color.Transparent
		Me._Labprescripteur_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Labprescripteur_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Labprescripteur_2.Location = New System.Drawing.Point(3, 53)
		Me._Labprescripteur_2.Name = "_Labprescripteur_2"
		Me._Labprescripteur_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Labprescripteur_2.Size = New System.Drawing.Size(124, 13)
		Me._Labprescripteur_2.TabIndex = 236
		Me._Labprescripteur_2.Text = "identification prescripteur"
		Me.Panelpresc.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.Panelpresc.Controls.Add(_saiprescripteur_1)
		Me.Panelpresc.Cursor = System.Windows.Forms.Cursors.Default
		Me.Panelpresc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Panelpresc.Location = New System.Drawing.Point(1, 12)
		Me.Panelpresc.Name = "Panelpresc"
		Me.Panelpresc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Panelpresc.Size = New System.Drawing.Size(323, 95)
		Me.Panelpresc.TabIndex = 222
		Me.Panelpresc.Text = "Frame20"
		Me._saiprescripteur_1.AcceptsReturn = True
		Me._saiprescripteur_1.BackColor = System.Drawing.SystemColors.Window
		Me._saiprescripteur_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._saiprescripteur_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._saiprescripteur_1.ForeColor = System.Drawing.SystemColors.WindowText
		saiprescripteur.SetIndex(_saiprescripteur_1, CType(1, Short))
		Me._saiprescripteur_1.Location = New System.Drawing.Point(46, 24)
		Me._saiprescripteur_1.MaxLength = 0
		Me._saiprescripteur_1.Name = "_saiprescripteur_1"
		Me._saiprescripteur_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._saiprescripteur_1.Size = New System.Drawing.Size(99, 20)
		Me._saiprescripteur_1.TabIndex = 225
		Me._Labprescripteur_3.BackColor = System.Drawing.Color.FromARGB(192, 0, 0)
		Me._Labprescripteur_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Labprescripteur_3.ForeColor = System.Drawing.Color.White
		Labprescripteur.SetIndex(_Labprescripteur_3, CType(3, Short))
		Me._Labprescripteur_3.Location = New System.Drawing.Point(0, 0)
		Me._Labprescripteur_3.Name = "_Labprescripteur_3"
		Me._Labprescripteur_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Labprescripteur_3.Size = New System.Drawing.Size(322, 13)
		Me._Labprescripteur_3.TabIndex = 221
		Me._Labprescripteur_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.SSPanel14.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel14.Controls.Add(_t_2)
		Me.SSPanel14.Controls.Add(_t_3)
		Me.SSPanel14.Controls.Add(Label22)
		Me.SSPanel14.Controls.Add(labnomprenom)
		Me.SSPanel14.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel14.Location = New System.Drawing.Point(0, 134)
		Me.SSPanel14.Name = "SSPanel14"
		Me.SSPanel14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel14.Size = New System.Drawing.Size(325, 49)
		Me.SSPanel14.TabIndex = 215
		Me.SSPanel14.Text = "Frame20"
		Me._t_2.AcceptsReturn = True
		Me._t_2.BackColor = System.Drawing.SystemColors.Window
		Me._t_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._t_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._t_2.ForeColor = System.Drawing.SystemColors.WindowText
		t.SetIndex(_t_2, CType(2, Short))
		Me._t_2.Location = New System.Drawing.Point(88, 14)
		Me._t_2.MaxLength = 0
		Me._t_2.Name = "_t_2"
		Me._t_2.ReadOnly = True
		Me._t_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._t_2.Size = New System.Drawing.Size(209, 20)
		Me._t_2.TabIndex = 217
		Me._t_2.TabStop = False
		Me._t_3.AcceptsReturn = True
		Me._t_3.BackColor = System.Drawing.SystemColors.Window
		Me._t_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._t_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._t_3.ForeColor = System.Drawing.SystemColors.WindowText
		t.SetIndex(_t_3, CType(3, Short))
		Me._t_3.Location = New System.Drawing.Point(88, 30)
		Me._t_3.MaxLength = 0
		Me._t_3.Name = "_t_3"
		Me._t_3.ReadOnly = True
		Me._t_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._t_3.Size = New System.Drawing.Size(209, 20)
		Me._t_3.TabIndex = 216
		Me._t_3.TabStop = False
		Me.Label22.BackColor = System.Drawing.Color.FromARGB(192, 64, 0)
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.SystemColors.HighlightText
		Me.Label22.Location = New System.Drawing.Point(0, 0)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(327, 13)
		Me.Label22.TabIndex = 219
		Me.Label22.Text = "Bénéficiaire des soins"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.labnomprenom.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.labnomprenom.Cursor = System.Windows.Forms.Cursors.Default
		Me.labnomprenom.ForeColor = System.Drawing.SystemColors.WindowText
		Me.labnomprenom.Location = New System.Drawing.Point(0, 16)
		Me.labnomprenom.Name = "labnomprenom"
		Me.labnomprenom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labnomprenom.Size = New System.Drawing.Size(323, 18)
		Me.labnomprenom.TabIndex = 218
		Me.labnomprenom.Text = "   nom-prénom"
		Me.labnomprenom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.Label1.Location = New System.Drawing.Point(- 1, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(652, 23)
		Me.Label1.TabIndex = 204
		Me.Label1.Text = "feuille de soins médecin"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.SSPanelrecto.BackColor = System.Drawing.Color.FromARGB(192, 64, 0)
		Me.SSPanelrecto.Controls.Add(SSPanel110)
		Me.SSPanelrecto.Controls.Add(SSPanel111)
		Me.SSPanelrecto.Controls.Add(SSPanel112)
		Me.SSPanelrecto.Controls.Add(SSPanel113)
		Me.SSPanelrecto.Controls.Add(SSPanel114)
		Me.SSPanelrecto.Controls.Add(_Label8_0)
		Me.SSPanelrecto.Controls.Add(_Label8_1)
		Me.SSPanelrecto.Controls.Add(_Label8_2)
		Me.SSPanelrecto.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanelrecto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanelrecto.Location = New System.Drawing.Point(2, 464)
		Me.SSPanelrecto.Name = "SSPanelrecto"
		Me.SSPanelrecto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanelrecto.Size = New System.Drawing.Size(478, 461)
		Me.SSPanelrecto.TabIndex = 127
		Me.SSPanelrecto.Text = "Frame19"
		Me.SSPanelrecto.Visible = False
		Me.SSPanel110.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel110.Controls.Add(_r_0)
		Me.SSPanel110.Controls.Add(_r_1)
		Me.SSPanel110.Controls.Add(_r_2)
		Me.SSPanel110.Controls.Add(_r_3)
		Me.SSPanel110.Controls.Add(_r_4)
		Me.SSPanel110.Controls.Add(_r_5)
		Me.SSPanel110.Controls.Add(_r_6)
		Me.SSPanel110.Controls.Add(_Label9_50)
		Me.SSPanel110.Controls.Add(_Label9_51)
		Me.SSPanel110.Controls.Add(_Label9_52)
		Me.SSPanel110.Controls.Add(_Label9_53)
		Me.SSPanel110.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel110.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel110.Location = New System.Drawing.Point(10, 14)
		Me.SSPanel110.Name = "SSPanel110"
		Me.SSPanel110.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel110.Size = New System.Drawing.Size(457, 89)
		Me.SSPanel110.TabIndex = 191
		Me.SSPanel110.Text = "Frame19"
		Me._r_0.AcceptsReturn = True
		Me._r_0.BackColor = System.Drawing.SystemColors.Window
		Me._r_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._r_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_0.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_0, CType(0, Short))
		Me._r_0.Location = New System.Drawing.Point(194, 2)
		Me._r_0.MaxLength = 0
		Me._r_0.Name = "_r_0"
		Me._r_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_0.Size = New System.Drawing.Size(205, 20)
		Me._r_0.TabIndex = 198
		Me._r_1.AcceptsReturn = True
		Me._r_1.BackColor = System.Drawing.SystemColors.Window
		Me._r_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._r_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_1.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_1, CType(1, Short))
		Me._r_1.Location = New System.Drawing.Point(402, 2)
		Me._r_1.MaxLength = 0
		Me._r_1.Name = "_r_1"
		Me._r_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_1.Size = New System.Drawing.Size(25, 20)
		Me._r_1.TabIndex = 197
		Me._r_2.AcceptsReturn = True
		Me._r_2.BackColor = System.Drawing.SystemColors.Window
		Me._r_2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_2.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_2, CType(2, Short))
		Me._r_2.Location = New System.Drawing.Point(102, 22)
		Me._r_2.MaxLength = 0
		Me._r_2.Name = "_r_2"
		Me._r_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_2.Size = New System.Drawing.Size(325, 13)
		Me._r_2.TabIndex = 196
		Me._r_3.AcceptsReturn = True
		Me._r_3.BackColor = System.Drawing.SystemColors.Window
		Me._r_3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_3.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_3, CType(3, Short))
		Me._r_3.Location = New System.Drawing.Point(102, 38)
		Me._r_3.MaxLength = 0
		Me._r_3.Name = "_r_3"
		Me._r_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_3.Size = New System.Drawing.Size(325, 13)
		Me._r_3.TabIndex = 195
		Me._r_4.AcceptsReturn = True
		Me._r_4.BackColor = System.Drawing.SystemColors.Window
		Me._r_4.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_4.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_4, CType(4, Short))
		Me._r_4.Location = New System.Drawing.Point(102, 54)
		Me._r_4.MaxLength = 0
		Me._r_4.Name = "_r_4"
		Me._r_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_4.Size = New System.Drawing.Size(325, 13)
		Me._r_4.TabIndex = 194
		Me._r_5.AcceptsReturn = True
		Me._r_5.BackColor = System.Drawing.SystemColors.Window
		Me._r_5.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_5.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_5, CType(5, Short))
		Me._r_5.Location = New System.Drawing.Point(102, 70)
		Me._r_5.MaxLength = 0
		Me._r_5.Name = "_r_5"
		Me._r_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_5.Size = New System.Drawing.Size(53, 13)
		Me._r_5.TabIndex = 193
		Me._r_6.AcceptsReturn = True
		Me._r_6.BackColor = System.Drawing.SystemColors.Window
		Me._r_6.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_6.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_6, CType(6, Short))
		Me._r_6.Location = New System.Drawing.Point(158, 70)
		Me._r_6.MaxLength = 0
		Me._r_6.Name = "_r_6"
		Me._r_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_6.Size = New System.Drawing.Size(269, 13)
		Me._r_6.TabIndex = 192
		Me._Label9_50.BackColor = System.Drawing.Color.Transparent
		Me._Label9_50.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_50.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_50, CType(50, Short))
		Me._Label9_50.Location = New System.Drawing.Point(10, 10)
		Me._Label9_50.Name = "_Label9_50"
		Me._Label9_50.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_50.Size = New System.Drawing.Size(237, 13)
		Me._Label9_50.TabIndex = 202
		Me._Label9_50.Text = "NUMÉRO D'IMMATRICULATION"
		Me._Label9_51.BackColor = System.Drawing.Color.Transparent
		Me._Label9_51.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_51.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_51, CType(51, Short))
		Me._Label9_51.Location = New System.Drawing.Point(10, 26)
		Me._Label9_51.Name = "_Label9_51"
		Me._Label9_51.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_51.Size = New System.Drawing.Size(85, 17)
		Me._Label9_51.TabIndex = 201
		Me._Label9_51.Text = "NOM-PRÉNOM"
		Me._Label9_52.BackColor = System.Drawing.Color.Transparent
		Me._Label9_52.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_52.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_52, CType(52, Short))
		Me._Label9_52.Location = New System.Drawing.Point(34, 42)
		Me._Label9_52.Name = "_Label9_52"
		Me._Label9_52.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_52.Size = New System.Drawing.Size(57, 17)
		Me._Label9_52.TabIndex = 200
		Me._Label9_52.Text = "ADRESSE"
		Me._Label9_53.BackColor = System.Drawing.Color.Transparent
		Me._Label9_53.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_53.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_53, CType(53, Short))
		Me._Label9_53.Location = New System.Drawing.Point(14, 74)
		Me._Label9_53.Name = "_Label9_53"
		Me._Label9_53.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_53.Size = New System.Drawing.Size(93, 17)
		Me._Label9_53.TabIndex = 199
		Me._Label9_53.Text = "CP \ VILLE"
		Me.SSPanel111.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel111.Controls.Add(_r_8)
		Me.SSPanel111.Controls.Add(_r_7)
		Me.SSPanel111.Controls.Add(S4)
		Me.SSPanel111.Controls.Add(S3)
		Me.SSPanel111.Controls.Add(S2)
		Me.SSPanel111.Controls.Add(S1)
		Me.SSPanel111.Controls.Add(S0)
		Me.SSPanel111.Controls.Add(_Label9_0)
		Me.SSPanel111.Controls.Add(_Label9_1)
		Me.SSPanel111.Controls.Add(_Label9_2)
		Me.SSPanel111.Controls.Add(_Label9_3)
		Me.SSPanel111.Controls.Add(_Label9_4)
		Me.SSPanel111.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel111.Location = New System.Drawing.Point(10, 104)
		Me.SSPanel111.Name = "SSPanel111"
		Me.SSPanel111.Padding = New System.Windows.Forms.Padding(0)
		Me.SSPanel111.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel111.Size = New System.Drawing.Size(457, 89)
		Me.SSPanel111.TabIndex = 178
		Me.SSPanel111.TabStop = False
		Me.SSPanel111.Text = "SITUATION DE L'ASSURÉ(E) A LA DATE DES SOINS"
		Me._r_8.AcceptsReturn = True
		Me._r_8.BackColor = System.Drawing.SystemColors.Window
		Me._r_8.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_8.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_8, CType(8, Short))
		Me._r_8.Location = New System.Drawing.Point(164, 72)
		Me._r_8.MaxLength = 0
		Me._r_8.Name = "_r_8"
		Me._r_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_8.Size = New System.Drawing.Size(285, 13)
		Me._r_8.TabIndex = 185
		Me._r_7.AcceptsReturn = True
		Me._r_7.BackColor = System.Drawing.SystemColors.Window
		Me._r_7.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_7.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_7, CType(7, Short))
		Me._r_7.Location = New System.Drawing.Point(274, 42)
		Me._r_7.MaxLength = 0
		Me._r_7.Name = "_r_7"
		Me._r_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_7.Size = New System.Drawing.Size(165, 13)
		Me._r_7.TabIndex = 184
		Me.S4.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S4.Cursor = System.Windows.Forms.Cursors.Default
		Me.S4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S4.Location = New System.Drawing.Point(6, 72)
		Me.S4.Name = "S4"
		Me.S4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S4.Size = New System.Drawing.Size(11, 15)
		Me.S4.TabIndex = 183
		Me.S4.Text = "Check8"
		Me.S4.UseVisualStyleBackColor = False
		Me.S3.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S3.Cursor = System.Windows.Forms.Cursors.Default
		Me.S3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S3.Location = New System.Drawing.Point(6, 58)
		Me.S3.Name = "S3"
		Me.S3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S3.Size = New System.Drawing.Size(11, 15)
		Me.S3.TabIndex = 182
		Me.S3.Text = "Check8"
		Me.S3.UseVisualStyleBackColor = False
		Me.S2.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S2.Cursor = System.Windows.Forms.Cursors.Default
		Me.S2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S2.Location = New System.Drawing.Point(6, 42)
		Me.S2.Name = "S2"
		Me.S2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S2.Size = New System.Drawing.Size(11, 15)
		Me.S2.TabIndex = 181
		Me.S2.Text = "Check8"
		Me.S2.UseVisualStyleBackColor = False
		Me.S1.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S1.Cursor = System.Windows.Forms.Cursors.Default
		Me.S1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S1.Location = New System.Drawing.Point(6, 26)
		Me.S1.Name = "S1"
		Me.S1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S1.Size = New System.Drawing.Size(11, 15)
		Me.S1.TabIndex = 180
		Me.S1.Text = "Check8"
		Me.S1.UseVisualStyleBackColor = False
		Me.S0.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S0.Cursor = System.Windows.Forms.Cursors.Default
		Me.S0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S0.Location = New System.Drawing.Point(6, 12)
		Me.S0.Name = "S0"
		Me.S0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S0.Size = New System.Drawing.Size(11, 15)
		Me.S0.TabIndex = 179
		Me.S0.Text = "Check8"
		Me.S0.UseVisualStyleBackColor = False
		Me._Label9_0.BackColor = System.Drawing.Color.Transparent
		Me._Label9_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_0.ForeColor = System.Drawing.Color.Black
		Label9.SetIndex(_Label9_0, CType(0, Short))
		Me._Label9_0.Location = New System.Drawing.Point(26, 10)
		Me._Label9_0.Name = "_Label9_0"
		Me._Label9_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_0.Size = New System.Drawing.Size(201, 13)
		Me._Label9_0.TabIndex = 190
		Me._Label9_0.Text = "ACTIVITÉ SALARIÉE ou arrêt de travail"
		Me._Label9_1.BackColor = System.Drawing.Color.Transparent
		Me._Label9_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_1.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_1, CType(1, Short))
		Me._Label9_1.Location = New System.Drawing.Point(26, 26)
		Me._Label9_1.Name = "_Label9_1"
		Me._Label9_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_1.Size = New System.Drawing.Size(193, 13)
		Me._Label9_1.TabIndex = 189
		Me._Label9_1.Text = "ACTIVITÉ NON SALARIÉE "
		Me._Label9_2.BackColor = System.Drawing.Color.Transparent
		Me._Label9_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_2.ForeColor = System.Drawing.SystemColors.WindowText
		Label9.SetIndex(_Label9_2, CType(2, Short))
		Me._Label9_2.Location = New System.Drawing.Point(26, 42)
		Me._Label9_2.Name = "_Label9_2"
		Me._Label9_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_2.Size = New System.Drawing.Size(241, 13)
		Me._Label9_2.TabIndex = 188
		Me._Label9_2.Text = "SANS EMPLOI   =>  Date de cessation d'activité :"
		Me._Label9_3.BackColor = System.Drawing.Color.Transparent
		Me._Label9_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_3.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_3, CType(3, Short))
		Me._Label9_3.Location = New System.Drawing.Point(26, 58)
		Me._Label9_3.Name = "_Label9_3"
		Me._Label9_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_3.Size = New System.Drawing.Size(101, 17)
		Me._Label9_3.TabIndex = 187
		Me._Label9_3.Text = "PENSIONNÉ(E) "
		Me._Label9_4.BackColor = System.Drawing.Color.Transparent
		Me._Label9_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_4.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_4, CType(4, Short))
		Me._Label9_4.Location = New System.Drawing.Point(26, 74)
		Me._Label9_4.Name = "_Label9_4"
		Me._Label9_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_4.Size = New System.Drawing.Size(121, 13)
		Me._Label9_4.TabIndex = 186
		Me._Label9_4.Text = "AUTRE CAS  =>  lequel :"
		Me.SSPanel112.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel112.Controls.Add(SSPanel16)
		Me.SSPanel112.Controls.Add(SSPanel18)
		Me.SSPanel112.Controls.Add(S7)
		Me.SSPanel112.Controls.Add(S6)
		Me.SSPanel112.Controls.Add(S5)
		Me.SSPanel112.Controls.Add(_r_9)
		Me.SSPanel112.Controls.Add(_Label9_62)
		Me.SSPanel112.Controls.Add(_Label9_6)
		Me.SSPanel112.Controls.Add(_Label9_5)
		Me.SSPanel112.Controls.Add(_Label9_30)
		Me.SSPanel112.Controls.Add(_Label9_7)
		Me.SSPanel112.Controls.Add(_Label9_29)
		Me.SSPanel112.Controls.Add(_Label9_59)
		Me.SSPanel112.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel112.Location = New System.Drawing.Point(10, 204)
		Me.SSPanel112.Name = "SSPanel112"
		Me.SSPanel112.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel112.Size = New System.Drawing.Size(455, 33)
		Me.SSPanel112.TabIndex = 164
		Me.SSPanel112.Text = "Frame19"
		Me.SSPanel16.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel16.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel16.Location = New System.Drawing.Point(410, 20)
		Me.SSPanel16.Name = "SSPanel16"
		Me.SSPanel16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel16.Size = New System.Drawing.Size(13, 13)
		Me.SSPanel16.TabIndex = 170
		Me.SSPanel16.Text = "Frame19"
		Me.SSPanel18.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel18.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel18.Location = New System.Drawing.Point(434, 18)
		Me.SSPanel18.Name = "SSPanel18"
		Me.SSPanel18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel18.Size = New System.Drawing.Size(13, 13)
		Me.SSPanel18.TabIndex = 169
		Me.SSPanel18.Text = "Frame19"
		Me.S7.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S7.Cursor = System.Windows.Forms.Cursors.Default
		Me.S7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S7.Location = New System.Drawing.Point(364, 18)
		Me.S7.Name = "S7"
		Me.S7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S7.Size = New System.Drawing.Size(11, 15)
		Me.S7.TabIndex = 168
		Me.S7.Text = "Check8"
		Me.S7.UseVisualStyleBackColor = False
		Me.S6.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S6.Cursor = System.Windows.Forms.Cursors.Default
		Me.S6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S6.Location = New System.Drawing.Point(214, 2)
		Me.S6.Name = "S6"
		Me.S6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S6.Size = New System.Drawing.Size(11, 15)
		Me.S6.TabIndex = 167
		Me.S6.Text = "Check8"
		Me.S6.UseVisualStyleBackColor = False
		Me.S5.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S5.Cursor = System.Windows.Forms.Cursors.Default
		Me.S5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S5.Location = New System.Drawing.Point(152, 2)
		Me.S5.Name = "S5"
		Me.S5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S5.Size = New System.Drawing.Size(11, 15)
		Me.S5.TabIndex = 166
		Me.S5.Text = "Check8"
		Me.S5.UseVisualStyleBackColor = False
		Me._r_9.AcceptsReturn = True
		Me._r_9.BackColor = System.Drawing.SystemColors.Window
		Me._r_9.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_9.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_9, CType(9, Short))
		Me._r_9.Location = New System.Drawing.Point(360, 4)
		Me._r_9.MaxLength = 0
		Me._r_9.Name = "_r_9"
		Me._r_9.ReadOnly = True
		Me._r_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_9.Size = New System.Drawing.Size(89, 13)
		Me._r_9.TabIndex = 165
		Me._Label9_62.BackColor = System.Drawing.Color.Transparent
		Me._Label9_62.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_62.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_62, CType(62, Short))
		Me._Label9_62.Location = New System.Drawing.Point(230, 2)
		Me._Label9_62.Name = "_Label9_62"
		Me._Label9_62.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_62.Size = New System.Drawing.Size(120, 17)
		Me._Label9_62.TabIndex = 177
		Me._Label9_62.Text = "Date de cet accident"
		Me._Label9_6.BackColor = System.Drawing.Color.Transparent
		Me._Label9_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label9_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_6.ForeColor = System.Drawing.SystemColors.WindowText
		Label9.SetIndex(_Label9_6, CType(6, Short))
		Me._Label9_6.Location = New System.Drawing.Point(180, 0)
		Me._Label9_6.Name = "_Label9_6"
		Me._Label9_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_6.Size = New System.Drawing.Size(50, 17)
		Me._Label9_6.TabIndex = 176
		Me._Label9_6.Text = " NON"
		Me._Label9_5.BackColor = System.Drawing.Color.Transparent
		Me._Label9_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label9_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_5.ForeColor = System.Drawing.SystemColors.WindowText
		Label9.SetIndex(_Label9_5, CType(5, Short))
		Me._Label9_5.Location = New System.Drawing.Point(124, 0)
		Me._Label9_5.Name = "_Label9_5"
		Me._Label9_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_5.Size = New System.Drawing.Size(46, 17)
		Me._Label9_5.TabIndex = 175
		Me._Label9_5.Text = " OUI"
		Me._Label9_30.BackColor = System.Drawing.Color.Transparent
		Me._Label9_30.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_30.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_30.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_30, CType(30, Short))
		Me._Label9_30.Location = New System.Drawing.Point(0, 18)
		Me._Label9_30.Name = "_Label9_30"
		Me._Label9_30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_30.Size = New System.Drawing.Size(9, 13)
		Me._Label9_30.TabIndex = 174
		Me._Label9_30.Text = "h"
		Me._Label9_7.BackColor = System.Drawing.Color.Transparent
		Me._Label9_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_7.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_7, CType(7, Short))
		Me._Label9_7.Location = New System.Drawing.Point(14, 14)
		Me._Label9_7.Name = "_Label9_7"
		Me._Label9_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_7.Size = New System.Drawing.Size(349, 17)
		Me._Label9_7.TabIndex = 173
		Me._Label9_7.Text = "Si le malade est PENSIONNÉ DE GUERRE et si les soins concernent ..."
		Me._Label9_29.BackColor = System.Drawing.Color.Transparent
		Me._Label9_29.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_29.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_29.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_29, CType(29, Short))
		Me._Label9_29.Location = New System.Drawing.Point(0, 4)
		Me._Label9_29.Name = "_Label9_29"
		Me._Label9_29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_29.Size = New System.Drawing.Size(9, 13)
		Me._Label9_29.TabIndex = 172
		Me._Label9_29.Text = "h"
		Me._Label9_59.BackColor = System.Drawing.Color.Transparent
		Me._Label9_59.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_59.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_59, CType(59, Short))
		Me._Label9_59.Location = New System.Drawing.Point(14, 0)
		Me._Label9_59.Name = "_Label9_59"
		Me._Label9_59.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_59.Size = New System.Drawing.Size(109, 17)
		Me._Label9_59.TabIndex = 171
		Me._Label9_59.Text = "S'agit-il d'un accident?"
		Me.SSPanel113.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel113.Controls.Add(SSPanel115)
		Me.SSPanel113.Controls.Add(S13)
		Me.SSPanel113.Controls.Add(S12)
		Me.SSPanel113.Controls.Add(S11)
		Me.SSPanel113.Controls.Add(S10)
		Me.SSPanel113.Controls.Add(S9)
		Me.SSPanel113.Controls.Add(S8)
		Me.SSPanel113.Controls.Add(_r_12)
		Me.SSPanel113.Controls.Add(_r_11)
		Me.SSPanel113.Controls.Add(_r_10)
		Me.SSPanel113.Controls.Add(SSPanel19)
		Me.SSPanel113.Controls.Add(SSpanel116)
		Me.SSPanel113.Controls.Add(SSpanel118)
		Me.SSPanel113.Controls.Add(_Label9_13)
		Me.SSPanel113.Controls.Add(_Label9_12)
		Me.SSPanel113.Controls.Add(_Label9_33)
		Me.SSPanel113.Controls.Add(_Label9_23)
		Me.SSPanel113.Controls.Add(_Label9_8)
		Me.SSPanel113.Controls.Add(_Label9_9)
		Me.SSPanel113.Controls.Add(_Label9_10)
		Me.SSPanel113.Controls.Add(_Label9_11)
		Me.SSPanel113.Controls.Add(_Label9_32)
		Me.SSPanel113.Controls.Add(_Label9_18)
		Me.SSPanel113.Controls.Add(_Label9_17)
		Me.SSPanel113.Controls.Add(_Label9_65)
		Me.SSPanel113.Controls.Add(_Label9_31)
		Me.SSPanel113.Controls.Add(_Label9_16)
		Me.SSPanel113.Controls.Add(_Label9_64)
		Me.SSPanel113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel113.Location = New System.Drawing.Point(10, 236)
		Me.SSPanel113.Name = "SSPanel113"
		Me.SSPanel113.Padding = New System.Windows.Forms.Padding(0)
		Me.SSPanel113.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel113.Size = New System.Drawing.Size(457, 91)
		Me.SSPanel113.TabIndex = 136
		Me.SSPanel113.TabStop = False
		Me.SSPanel113.Text = "SI LE MALADE N'EST PAS L'ASSURÉ(E)"
		Me.SSPanel115.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel115.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel115.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel115.Location = New System.Drawing.Point(442, 10)
		Me.SSPanel115.Name = "SSPanel115"
		Me.SSPanel115.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel115.Size = New System.Drawing.Size(9, 15)
		Me.SSPanel115.TabIndex = 311
		Me.SSPanel115.Text = "Frame19"
		Me.S13.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S13.Cursor = System.Windows.Forms.Cursors.Default
		Me.S13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S13.Location = New System.Drawing.Point(360, 70)
		Me.S13.Name = "S13"
		Me.S13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S13.Size = New System.Drawing.Size(11, 15)
		Me.S13.TabIndex = 148
		Me.S13.Text = "Check8"
		Me.S13.UseVisualStyleBackColor = False
		Me.S12.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S12.Cursor = System.Windows.Forms.Cursors.Default
		Me.S12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S12.Location = New System.Drawing.Point(300, 72)
		Me.S12.Name = "S12"
		Me.S12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S12.Size = New System.Drawing.Size(11, 15)
		Me.S12.TabIndex = 147
		Me.S12.Text = "Check8"
		Me.S12.UseVisualStyleBackColor = False
		Me.S11.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S11.Cursor = System.Windows.Forms.Cursors.Default
		Me.S11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S11.Location = New System.Drawing.Point(320, 48)
		Me.S11.Name = "S11"
		Me.S11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S11.Size = New System.Drawing.Size(11, 15)
		Me.S11.TabIndex = 146
		Me.S11.Text = "Check8"
		Me.S11.UseVisualStyleBackColor = False
		Me.S10.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S10.Cursor = System.Windows.Forms.Cursors.Default
		Me.S10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S10.Location = New System.Drawing.Point(234, 48)
		Me.S10.Name = "S10"
		Me.S10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S10.Size = New System.Drawing.Size(11, 15)
		Me.S10.TabIndex = 145
		Me.S10.Text = "Check8"
		Me.S10.UseVisualStyleBackColor = False
		Me.S9.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S9.Cursor = System.Windows.Forms.Cursors.Default
		Me.S9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S9.Location = New System.Drawing.Point(184, 48)
		Me.S9.Name = "S9"
		Me.S9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S9.Size = New System.Drawing.Size(11, 15)
		Me.S9.TabIndex = 144
		Me.S9.Text = "Check8"
		Me.S9.UseVisualStyleBackColor = False
		Me.S8.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S8.Cursor = System.Windows.Forms.Cursors.Default
		Me.S8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S8.Location = New System.Drawing.Point(124, 48)
		Me.S8.Name = "S8"
		Me.S8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S8.Size = New System.Drawing.Size(11, 15)
		Me.S8.TabIndex = 143
		Me.S8.Text = "Check8"
		Me.S8.UseVisualStyleBackColor = False
		Me._r_12.AcceptsReturn = True
		Me._r_12.BackColor = System.Drawing.SystemColors.Window
		Me._r_12.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_12.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_12, CType(12, Short))
		Me._r_12.Location = New System.Drawing.Point(362, 32)
		Me._r_12.MaxLength = 0
		Me._r_12.Name = "_r_12"
		Me._r_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_12.Size = New System.Drawing.Size(85, 13)
		Me._r_12.TabIndex = 142
		Me._r_11.AcceptsReturn = True
		Me._r_11.BackColor = System.Drawing.SystemColors.Window
		Me._r_11.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_11.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_11, CType(11, Short))
		Me._r_11.Location = New System.Drawing.Point(58, 32)
		Me._r_11.MaxLength = 0
		Me._r_11.Name = "_r_11"
		Me._r_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_11.Size = New System.Drawing.Size(193, 13)
		Me._r_11.TabIndex = 141
		Me._r_10.AcceptsReturn = True
		Me._r_10.BackColor = System.Drawing.SystemColors.Window
		Me._r_10.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._r_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._r_10.ForeColor = System.Drawing.SystemColors.WindowText
		r.SetIndex(_r_10, CType(10, Short))
		Me._r_10.Location = New System.Drawing.Point(58, 16)
		Me._r_10.MaxLength = 0
		Me._r_10.Name = "_r_10"
		Me._r_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._r_10.Size = New System.Drawing.Size(381, 13)
		Me._r_10.TabIndex = 140
		Me.SSPanel19.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel19.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel19.Location = New System.Drawing.Point(442, 10)
		Me.SSPanel19.Name = "SSPanel19"
		Me.SSPanel19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel19.Size = New System.Drawing.Size(11, 7)
		Me.SSPanel19.TabIndex = 139
		Me.SSPanel19.Text = "Frame19"
		Me.SSpanel116.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSpanel116.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSpanel116.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSpanel116.Location = New System.Drawing.Point(432, 72)
		Me.SSpanel116.Name = "SSpanel116"
		Me.SSpanel116.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSpanel116.Size = New System.Drawing.Size(15, 15)
		Me.SSpanel116.TabIndex = 138
		Me.SSpanel116.Text = "Frame19"
		Me.SSpanel118.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSpanel118.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSpanel118.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSpanel118.Location = New System.Drawing.Point(402, 72)
		Me.SSpanel118.Name = "SSpanel118"
		Me.SSpanel118.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSpanel118.Size = New System.Drawing.Size(15, 15)
		Me.SSpanel118.TabIndex = 137
		Me.SSpanel118.Text = "Frame19"
		Me._Label9_13.BackColor = System.Drawing.Color.Transparent
		Me._Label9_13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label9_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_13.ForeColor = System.Drawing.SystemColors.WindowText
		Label9.SetIndex(_Label9_13, CType(13, Short))
		Me._Label9_13.Location = New System.Drawing.Point(328, 70)
		Me._Label9_13.Name = "_Label9_13"
		Me._Label9_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_13.Size = New System.Drawing.Size(50, 17)
		Me._Label9_13.TabIndex = 163
		Me._Label9_13.Text = " NON"
		Me._Label9_12.BackColor = System.Drawing.Color.Transparent
		Me._Label9_12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label9_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_12.ForeColor = System.Drawing.SystemColors.WindowText
		Label9.SetIndex(_Label9_12, CType(12, Short))
		Me._Label9_12.Location = New System.Drawing.Point(270, 70)
		Me._Label9_12.Name = "_Label9_12"
		Me._Label9_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_12.Size = New System.Drawing.Size(46, 17)
		Me._Label9_12.TabIndex = 162
		Me._Label9_12.Text = " OUI"
		Me._Label9_33.BackColor = System.Drawing.Color.Transparent
		Me._Label9_33.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_33.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_33.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_33, CType(33, Short))
		Me._Label9_33.Location = New System.Drawing.Point(6, 68)
		Me._Label9_33.Name = "_Label9_33"
		Me._Label9_33.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_33.Size = New System.Drawing.Size(9, 13)
		Me._Label9_33.TabIndex = 161
		Me._Label9_33.Text = "h"
		Me._Label9_23.BackColor = System.Drawing.Color.Transparent
		Me._Label9_23.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_23.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_23, CType(23, Short))
		Me._Label9_23.Location = New System.Drawing.Point(20, 60)
		Me._Label9_23.Name = "_Label9_23"
		Me._Label9_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_23.Size = New System.Drawing.Size(233, 25)
		Me._Label9_23.TabIndex = 160
		Me._Label9_23.Text = "Exerce-t-il habituellement une activité professionnelle ou est-il titulaire d'une p" & "ension?"
		Me._Label9_8.BackColor = System.Drawing.Color.Transparent
		Me._Label9_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_8.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_8, CType(8, Short))
		Me._Label9_8.Location = New System.Drawing.Point(138, 50)
		Me._Label9_8.Name = "_Label9_8"
		Me._Label9_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_8.Size = New System.Drawing.Size(41, 13)
		Me._Label9_8.TabIndex = 159
		Me._Label9_8.Text = "Conjoint"
		Me._Label9_9.BackColor = System.Drawing.Color.Transparent
		Me._Label9_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_9.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_9, CType(9, Short))
		Me._Label9_9.Location = New System.Drawing.Point(198, 50)
		Me._Label9_9.Name = "_Label9_9"
		Me._Label9_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_9.Size = New System.Drawing.Size(33, 13)
		Me._Label9_9.TabIndex = 158
		Me._Label9_9.Text = "Enfant"
		Me._Label9_10.BackColor = System.Drawing.Color.Transparent
		Me._Label9_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_10.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_10, CType(10, Short))
		Me._Label9_10.Location = New System.Drawing.Point(250, 42)
		Me._Label9_10.Name = "_Label9_10"
		Me._Label9_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_10.Size = New System.Drawing.Size(65, 25)
		Me._Label9_10.TabIndex = 157
		Me._Label9_10.Text = "Autre membre de la famille"
		Me._Label9_11.BackColor = System.Drawing.Color.Transparent
		Me._Label9_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_11.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_11, CType(11, Short))
		Me._Label9_11.Location = New System.Drawing.Point(334, 42)
		Me._Label9_11.Name = "_Label9_11"
		Me._Label9_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_11.Size = New System.Drawing.Size(121, 25)
		Me._Label9_11.TabIndex = 156
		Me._Label9_11.Text = "Personne vivant mari- talement avec l'assuré(e)"
		Me._Label9_32.BackColor = System.Drawing.Color.Transparent
		Me._Label9_32.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_32.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_32.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_32, CType(32, Short))
		Me._Label9_32.Location = New System.Drawing.Point(6, 50)
		Me._Label9_32.Name = "_Label9_32"
		Me._Label9_32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_32.Size = New System.Drawing.Size(9, 13)
		Me._Label9_32.TabIndex = 155
		Me._Label9_32.Text = "h"
		Me._Label9_18.BackColor = System.Drawing.Color.Transparent
		Me._Label9_18.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_18.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_18, CType(18, Short))
		Me._Label9_18.Location = New System.Drawing.Point(18, 46)
		Me._Label9_18.Name = "_Label9_18"
		Me._Label9_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_18.Size = New System.Drawing.Size(101, 17)
		Me._Label9_18.TabIndex = 154
		Me._Label9_18.Text = "Lien avec l'assuré(e):"
		Me._Label9_17.BackColor = System.Drawing.Color.Transparent
		Me._Label9_17.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_17.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_17, CType(17, Short))
		Me._Label9_17.Location = New System.Drawing.Point(256, 30)
		Me._Label9_17.Name = "_Label9_17"
		Me._Label9_17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_17.Size = New System.Drawing.Size(93, 17)
		Me._Label9_17.TabIndex = 153
		Me._Label9_17.Text = "Date de naissance"
		Me._Label9_17.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me._Label9_65.BackColor = System.Drawing.Color.Transparent
		Me._Label9_65.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_65.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_65, CType(65, Short))
		Me._Label9_65.Location = New System.Drawing.Point(18, 32)
		Me._Label9_65.Name = "_Label9_65"
		Me._Label9_65.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_65.Size = New System.Drawing.Size(49, 13)
		Me._Label9_65.TabIndex = 152
		Me._Label9_65.Text = "Prénom"
		Me._Label9_31.BackColor = System.Drawing.Color.Transparent
		Me._Label9_31.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_31.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_31.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_31, CType(31, Short))
		Me._Label9_31.Location = New System.Drawing.Point(6, 36)
		Me._Label9_31.Name = "_Label9_31"
		Me._Label9_31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_31.Size = New System.Drawing.Size(9, 13)
		Me._Label9_31.TabIndex = 151
		Me._Label9_31.Text = "h"
		Me._Label9_16.BackColor = System.Drawing.Color.Transparent
		Me._Label9_16.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_16.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_16, CType(16, Short))
		Me._Label9_16.Location = New System.Drawing.Point(18, 16)
		Me._Label9_16.Name = "_Label9_16"
		Me._Label9_16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_16.Size = New System.Drawing.Size(49, 13)
		Me._Label9_16.TabIndex = 150
		Me._Label9_16.Text = "NOM"
		Me._Label9_64.BackColor = System.Drawing.Color.Transparent
		Me._Label9_64.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_64.Font = New System.Drawing.Font("Marlett", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._Label9_64.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_64, CType(64, Short))
		Me._Label9_64.Location = New System.Drawing.Point(6, 20)
		Me._Label9_64.Name = "_Label9_64"
		Me._Label9_64.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_64.Size = New System.Drawing.Size(9, 13)
		Me._Label9_64.TabIndex = 149
		Me._Label9_64.Text = "h"
		Me.SSPanel114.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.SSPanel114.Controls.Add(S14)
		Me.SSPanel114.Controls.Add(S15)
		Me.SSPanel114.Controls.Add(_Label9_14)
		Me.SSPanel114.Controls.Add(_Label9_15)
		Me.SSPanel114.Cursor = System.Windows.Forms.Cursors.Default
		Me.SSPanel114.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SSPanel114.Location = New System.Drawing.Point(14, 340)
		Me.SSPanel114.Name = "SSPanel114"
		Me.SSPanel114.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SSPanel114.Size = New System.Drawing.Size(453, 31)
		Me.SSPanel114.TabIndex = 131
		Me.SSPanel114.Text = "Frame19"
		Me.S14.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S14.Cursor = System.Windows.Forms.Cursors.Default
		Me.S14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S14.Location = New System.Drawing.Point(6, 0)
		Me.S14.Name = "S14"
		Me.S14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S14.Size = New System.Drawing.Size(11, 15)
		Me.S14.TabIndex = 133
		Me.S14.Text = "Check8"
		Me.S14.UseVisualStyleBackColor = False
		Me.S15.BackColor = System.Drawing.Color.FromARGB(255, 224, 192)
		Me.S15.Cursor = System.Windows.Forms.Cursors.Default
		Me.S15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.S15.Location = New System.Drawing.Point(6, 16)
		Me.S15.Name = "S15"
		Me.S15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S15.Size = New System.Drawing.Size(11, 15)
		Me.S15.TabIndex = 132
		Me.S15.Text = "Check8"
		Me.S15.UseVisualStyleBackColor = False
		Me._Label9_14.BackColor = System.Drawing.Color.Transparent
		Me._Label9_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_14.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_14, CType(14, Short))
		Me._Label9_14.Location = New System.Drawing.Point(24, 2)
		Me._Label9_14.Name = "_Label9_14"
		Me._Label9_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_14.Size = New System.Drawing.Size(389, 17)
		Me._Label9_14.TabIndex = 135
		Me._Label9_14.Text = "VIREMENT, A UN COMPTE POSTAL, BANCAIRE OU DE CAISSE D'ÉPARGNE"
		Me._Label9_15.BackColor = System.Drawing.Color.Transparent
		Me._Label9_15.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label9_15.ForeColor = System.Drawing.SystemColors.ControlText
		Label9.SetIndex(_Label9_15, CType(15, Short))
		Me._Label9_15.Location = New System.Drawing.Point(24, 16)
		Me._Label9_15.Name = "_Label9_15"
		Me._Label9_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label9_15.Size = New System.Drawing.Size(421, 17)
		Me._Label9_15.TabIndex = 134
		Me._Label9_15.Text = "Autre mode de paiement"
		Me._Label8_0.BackColor = System.Drawing.Color.Transparent
		Me._Label8_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label8_0.ForeColor = System.Drawing.Color.White
		Label8.SetIndex(_Label8_0, CType(0, Short))
		Me._Label8_0.Location = New System.Drawing.Point(23, 0)
		Me._Label8_0.Name = "_Label8_0"
		Me._Label8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label8_0.Size = New System.Drawing.Size(445, 13)
		Me._Label8_0.TabIndex = 130
		Me._Label8_0.Text = "RENSEIGNEMENTS CONCERNANT L'ASSURÉ(E)"
		Me._Label8_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label8_1.BackColor = System.Drawing.Color.Transparent
		Me._Label8_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label8_1.ForeColor = System.Drawing.Color.White
		Label8.SetIndex(_Label8_1, CType(1, Short))
		Me._Label8_1.Location = New System.Drawing.Point(14, 192)
		Me._Label8_1.Name = "_Label8_1"
		Me._Label8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label8_1.Size = New System.Drawing.Size(447, 17)
		Me._Label8_1.TabIndex = 129
		Me._Label8_1.Text = "RENSEIGNEMENTS CONCERNANT LE MALADE"
		Me._Label8_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label8_2.BackColor = System.Drawing.Color.Transparent
		Me._Label8_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label8_2.ForeColor = System.Drawing.Color.White
		Label8.SetIndex(_Label8_2, CType(2, Short))
		Me._Label8_2.Location = New System.Drawing.Point(14, 328)
		Me._Label8_2.Name = "_Label8_2"
		Me._Label8_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label8_2.Size = New System.Drawing.Size(445, 17)
		Me._Label8_2.TabIndex = 128
		Me._Label8_2.Text = "MODE DE REMBOURSEMENT"
		Me._Label8_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.sspanelBT.BackColor = System.Drawing.Color.FromARGB(192, 64, 0)
		Me.sspanelBT.Controls.Add(Command2)
		Me.sspanelBT.Controls.Add(Command1)
		Me.sspanelBT.Controls.Add(enregreg)
		Me.sspanelBT.Controls.Add(regpar)
		Me.sspanelBT.Controls.Add(BtnSTS)
		Me.sspanelBT.Controls.Add(Command5)
		Me.sspanelBT.Cursor = System.Windows.Forms.Cursors.Default
		Me.sspanelBT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.sspanelBT.Location = New System.Drawing.Point(0, 432)
		Me.sspanelBT.Name = "sspanelBT"
		Me.sspanelBT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sspanelBT.Size = New System.Drawing.Size(485, 31)
		Me.sspanelBT.TabIndex = 120
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(114, 3)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(103, 25)
		Me.Command2.TabIndex = 126
		Me.Command2.Text = "Imprimer actes"
		Me.Command2.UseVisualStyleBackColor = True
		Me.Command2.Visible = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
#End Region 
End Class
