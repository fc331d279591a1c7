Partial Class Formsoin
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
Me._saiprescripteur_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._saiprescripteur_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._saiprescripteur_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._saiprescripteur_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._saiprescripteur_0.Location = New System.Drawing.Point(138, 2)
Me._saiprescripteur_0.MaxLength = 10
Me._saiprescripteur_0.Name = "_saiprescripteur_0"
Me._saiprescripteur_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._saiprescripteur_0.Size = New System.Drawing.Size(65, 20)
Me._saiprescripteur_0.TabIndex = 233
Me.ToolTip1.SetToolTip(Me._saiprescripteur_0, "Double-click pour date du jour, + pour ajouter 1 jour, - pour enlever un jour")
' 
' origpj
' 
Me.origpj.AcceptsReturn = True
Me.origpj.BackColor = System.Drawing.SystemColors.Window
Me.origpj.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.origpj.Cursor = System.Windows.Forms.Cursors.IBeam
Me.origpj.ForeColor = System.Drawing.SystemColors.WindowText
Me.origpj.Location = New System.Drawing.Point(80, 52)
Me.origpj.MaxLength = 0
Me.origpj.Name = "origpj"
Me.origpj.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.origpj.Size = New System.Drawing.Size(49, 20)
Me.origpj.TabIndex = 33
Me.ToolTip1.SetToolTip(Me.origpj, "N° de caisse origine de la pièce justificative")
' 
' datepj
' 
Me.datepj.AcceptsReturn = True
Me.datepj.BackColor = System.Drawing.SystemColors.Window
Me.datepj.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.datepj.Cursor = System.Windows.Forms.Cursors.IBeam
Me.datepj.ForeColor = System.Drawing.SystemColors.WindowText
Me.datepj.Location = New System.Drawing.Point(3, 52)
Me.datepj.MaxLength = 0
Me.datepj.Name = "datepj"
Me.datepj.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.datepj.Size = New System.Drawing.Size(71, 20)
Me.datepj.TabIndex = 32
Me.datepj.Text = "12/01/2003"
Me.ToolTip1.SetToolTip(Me.datepj, "Date de validité de la pièce justificative")
' 
' Combonpj
' 
Me.Combonpj.BackColor = System.Drawing.SystemColors.Window
Me.Combonpj.Cursor = System.Windows.Forms.Cursors.Default
Me.Combonpj.ForeColor = System.Drawing.SystemColors.WindowText
Me.Combonpj.Items.AddRange(New Object() {"Aucune", "AttCMU,BS", "Carte assuré"})
Me.Combonpj.Location = New System.Drawing.Point(48, 15)
Me.Combonpj.Name = "Combonpj"
Me.Combonpj.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Combonpj.Size = New System.Drawing.Size(81, 21)
Me.Combonpj.TabIndex = 31
Me.ToolTip1.SetToolTip(Me.Combonpj, "Nature de la pièce justificative AMO")
' 
' SSPanelverso
' 
Me.SSPanelverso.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.SSPanelverso.Controls.Add(Me.SSPanel10)
Me.SSPanelverso.Controls.Add(Me.Panelpai0)
Me.SSPanelverso.Controls.Add(Me.SSPanel15)
Me.SSPanelverso.Controls.Add(Me.Panelparcours)
Me.SSPanelverso.Controls.Add(Me.SSPanel12)
Me.SSPanelverso.Controls.Add(Me.SSPanel11)
Me.SSPanelverso.Controls.Add(Me.SSPanel14)
Me.SSPanelverso.Controls.Add(Me.Label1)
Me.SSPanelverso.Cursor = System.Windows.Forms.Cursors.Default
Me.SSPanelverso.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanelverso.Location = New System.Drawing.Point(1, 0)
Me.SSPanelverso.Name = "SSPanelverso"
Me.SSPanelverso.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanelverso.Size = New System.Drawing.Size(653, 433)
Me.SSPanelverso.TabIndex = 203
Me.SSPanelverso.Text = "Frame20"
' 
' SSPanel10
' 
Me.SSPanel10.BackColor = System.Drawing.Color.White
Me.SSPanel10.Controls.Add(Me._t1_0)
Me.SSPanel10.Controls.Add(Me._picnomps_4)
Me.SSPanel10.Cursor = System.Windows.Forms.Cursors.Default
Me.SSPanel10.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanel10.Location = New System.Drawing.Point(1, 14)
Me.SSPanel10.Name = "SSPanel10"
Me.SSPanel10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanel10.Size = New System.Drawing.Size(325, 85)
Me.SSPanel10.TabIndex = 205
Me.SSPanel10.Text = "Frame21"
' 
' _t1_0
' 
Me._t1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._t1_0.Controls.Add(Me._picnomps_3)
Me._t1_0.Controls.Add(Me._picnomps_2)
Me._t1_0.Controls.Add(Me._picnomps_1)
Me._t1_0.Controls.Add(Me._picnomps_0)
Me._t1_0.Controls.Add(Me.SSPanel13)
Me._t1_0.Cursor = System.Windows.Forms.Cursors.Default
Me._t1_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.t1.SetIndex(Me._t1_0, CType(0, Short))
Me._t1_0.Location = New System.Drawing.Point(0, 14)
Me._t1_0.Name = "_t1_0"
Me._t1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._t1_0.Size = New System.Drawing.Size(329, 73)
Me._t1_0.TabIndex = 206
' 
' _picnomps_3
' 
Me._picnomps_3.BackColor = System.Drawing.Color.Transparent
Me._picnomps_3.Cursor = System.Windows.Forms.Cursors.Default
Me._picnomps_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.picnomps.SetIndex(Me._picnomps_3, CType(3, Short))
Me._picnomps_3.Location = New System.Drawing.Point(1, 36)
Me._picnomps_3.Name = "_picnomps_3"
Me._picnomps_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picnomps_3.Size = New System.Drawing.Size(334, 17)
Me._picnomps_3.TabIndex = 210
' 
' _picnomps_2
' 
Me._picnomps_2.BackColor = System.Drawing.Color.Transparent
Me._picnomps_2.Cursor = System.Windows.Forms.Cursors.Default
Me._picnomps_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.picnomps.SetIndex(Me._picnomps_2, CType(2, Short))
Me._picnomps_2.Location = New System.Drawing.Point(2, 28)
Me._picnomps_2.Name = "_picnomps_2"
Me._picnomps_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picnomps_2.Size = New System.Drawing.Size(326, 17)
Me._picnomps_2.TabIndex = 209
' 
' _picnomps_1
' 
Me._picnomps_1.BackColor = System.Drawing.Color.Transparent
Me._picnomps_1.Cursor = System.Windows.Forms.Cursors.Default
Me._picnomps_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picnomps_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.picnomps.SetIndex(Me._picnomps_1, CType(1, Short))
Me._picnomps_1.Location = New System.Drawing.Point(1, 16)
Me._picnomps_1.Name = "_picnomps_1"
Me._picnomps_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picnomps_1.Size = New System.Drawing.Size(334, 17)
Me._picnomps_1.TabIndex = 208
' 
' _picnomps_0
' 
Me._picnomps_0.BackColor = System.Drawing.Color.Transparent
Me._picnomps_0.Cursor = System.Windows.Forms.Cursors.Default
Me._picnomps_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picnomps_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.picnomps.SetIndex(Me._picnomps_0, CType(0, Short))
Me._picnomps_0.Location = New System.Drawing.Point(1, 2)
Me._picnomps_0.Name = "_picnomps_0"
Me._picnomps_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picnomps_0.Size = New System.Drawing.Size(334, 17)
Me._picnomps_0.TabIndex = 207
' 
' SSPanel13
' 
Me.SSPanel13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.SSPanel13.Controls.Add(Me.radionobs)
Me.SSPanel13.Controls.Add(Me.Label2)
Me.SSPanel13.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanel13.Location = New System.Drawing.Point(32, 72)
Me.SSPanel13.Name = "SSPanel13"
Me.SSPanel13.Padding = New System.Windows.Forms.Padding(0)
Me.SSPanel13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanel13.Size = New System.Drawing.Size(325, 37)
Me.SSPanel13.TabIndex = 212
Me.SSPanel13.TabStop = False
Me.SSPanel13.Text = " RADIATIONS IONISANTES"
' 
' radionobs
' 
Me.radionobs.BackColor = System.Drawing.SystemColors.Window
Me.radionobs.Cursor = System.Windows.Forms.Cursors.Default
Me.radionobs.ForeColor = System.Drawing.SystemColors.WindowText
Me.radionobs.Location = New System.Drawing.Point(168, 10)
Me.radionobs.Name = "radionobs"
Me.radionobs.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.radionobs.Size = New System.Drawing.Size(81, 21)
Me.radionobs.TabIndex = 213
Me.radionobs.TabStop = False
' 
' Label2
' 
Me.Label2.BackColor = System.Drawing.Color.Transparent
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(12, 12)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(153, 21)
Me.Label2.TabIndex = 214
Me.Label2.Text = "NUMÉRO D'AGRÉMENT de l'appareil   ou de l'installation effectivement utilisé N°"
' 
' _picnomps_4
' 
Me._picnomps_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me._picnomps_4.Cursor = System.Windows.Forms.Cursors.Default
Me._picnomps_4.ForeColor = System.Drawing.SystemColors.HighlightText
Me.picnomps.SetIndex(Me._picnomps_4, CType(4, Short))
Me._picnomps_4.Location = New System.Drawing.Point(0, 0)
Me._picnomps_4.Name = "_picnomps_4"
Me._picnomps_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picnomps_4.Size = New System.Drawing.Size(335, 13)
Me._picnomps_4.TabIndex = 211
Me._picnomps_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Panelpai0
' 
Me.Panelpai0.BackColor = System.Drawing.Color.White
Me.Panelpai0.Controls.Add(Me._Label6_8)
Me.Panelpai0.Controls.Add(Me.Label18)
Me.Panelpai0.Controls.Add(Me.Label10)
Me.Panelpai0.Controls.Add(Me._c_5)
Me.Panelpai0.Controls.Add(Me._de_0)
Me.Panelpai0.Controls.Add(Me._c_7)
Me.Panelpai0.Controls.Add(Me._c_8)
Me.Panelpai0.Controls.Add(Me._c_9)
Me.Panelpai0.Controls.Add(Me._c_10)
Me.Panelpai0.Controls.Add(Me._c_19)
Me.Panelpai0.Controls.Add(Me._c_20)
Me.Panelpai0.Controls.Add(Me._c_21)
Me.Panelpai0.Controls.Add(Me._c_22)
Me.Panelpai0.Controls.Add(Me.Frame8)
Me.Panelpai0.Controls.Add(Me._Label6_4)
Me.Panelpai0.Controls.Add(Me._Label6_3)
Me.Panelpai0.Controls.Add(Me._Label6_5)
Me.Panelpai0.Controls.Add(Me._Label6_7)
Me.Panelpai0.Controls.Add(Me._Label6_6)
Me.Panelpai0.Controls.Add(Me._Label6_2)
Me.Panelpai0.Controls.Add(Me._Label6_0)
Me.Panelpai0.Controls.Add(Me.Label25)
Me.Panelpai0.Controls.Add(Me.tierspay)
Me.Panelpai0.Controls.Add(Me.mtpaye)
Me.Panelpai0.Controls.Add(Me._Label6_1)
Me.Panelpai0.Controls.Add(Me._Label7_9)
Me.Panelpai0.Controls.Add(Me._Label7_8)
Me.Panelpai0.Controls.Add(Me._Label7_7)
Me.Panelpai0.Cursor = System.Windows.Forms.Cursors.Default
Me.Panelpai0.ForeColor = System.Drawing.SystemColors.ControlText
Me.Panelpai0.Location = New System.Drawing.Point(326, 194)
Me.Panelpai0.Name = "Panelpai0"
Me.Panelpai0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Panelpai0.Size = New System.Drawing.Size(325, 231)
Me.Panelpai0.TabIndex = 265
Me.Panelpai0.Text = "PAIEMENT DES ACTES"
' 
' _Label6_8
' 
Me._Label6_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me._Label6_8.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_8.ForeColor = System.Drawing.SystemColors.Window
Me.Label6.SetIndex(Me._Label6_8, CType(8, Short))
Me._Label6_8.Location = New System.Drawing.Point(0, 0)
Me._Label6_8.Name = "_Label6_8"
Me._Label6_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_8.Size = New System.Drawing.Size(323, 13)
Me._Label6_8.TabIndex = 302
Me._Label6_8.Text = "reglement"
Me._Label6_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label18
' 
Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label18.Location = New System.Drawing.Point(1, 74)
Me.Label18.Name = "Label18"
Me.Label18.Size = New System.Drawing.Size(54, 46)
Me.Label18.TabIndex = 311
Me.Label18.Text = "Tiers payant"
Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
' 
' Label10
' 
Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label10.Location = New System.Drawing.Point(1, 138)
Me.Label10.Name = "Label10"
Me.Label10.Size = New System.Drawing.Size(52, 38)
Me.Label10.TabIndex = 295
Me.Label10.Text = "solde à payer"
Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
' 
' _c_5
' 
Me._c_5.AcceptsReturn = True
Me._c_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._c_5.BorderStyle = System.Windows.Forms.BorderStyle.None
Me._c_5.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._c_5.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_5, CType(5, Short))
Me._c_5.Location = New System.Drawing.Point(1, 60)
Me._c_5.MaxLength = 0
Me._c_5.Name = "_c_5"
Me._c_5.ReadOnly = True
Me._c_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_5.Size = New System.Drawing.Size(53, 13)
Me._c_5.TabIndex = 293
Me._c_5.TabStop = False
Me._c_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
' 
' _de_0
' 
Me._de_0.AcceptsReturn = True
Me._de_0.BackColor = System.Drawing.SystemColors.Window
Me._de_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._de_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._de_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.de.SetIndex(Me._de_0, CType(0, Short))
Me._de_0.Location = New System.Drawing.Point(52, 64)
Me._de_0.MaxLength = 0
Me._de_0.Name = "_de_0"
Me._de_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._de_0.Size = New System.Drawing.Size(37, 20)
Me._de_0.TabIndex = 292
Me._de_0.Visible = False
' 
' _c_7
' 
Me._c_7.AcceptsReturn = True
Me._c_7.BackColor = System.Drawing.SystemColors.Window
Me._c_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_7.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_7.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_7, CType(7, Short))
Me._c_7.Location = New System.Drawing.Point(88, 64)
Me._c_7.MaxLength = 0
Me._c_7.Name = "_c_7"
Me._c_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_7.Size = New System.Drawing.Size(45, 20)
Me._c_7.TabIndex = 291
Me._c_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_7.Visible = False
' 
' _c_8
' 
Me._c_8.AcceptsReturn = True
Me._c_8.BackColor = System.Drawing.SystemColors.Window
Me._c_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_8.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_8.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_8, CType(8, Short))
Me._c_8.Location = New System.Drawing.Point(132, 64)
Me._c_8.MaxLength = 0
Me._c_8.Name = "_c_8"
Me._c_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_8.Size = New System.Drawing.Size(33, 20)
Me._c_8.TabIndex = 290
Me._c_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_8.Visible = False
' 
' _c_9
' 
Me._c_9.AcceptsReturn = True
Me._c_9.BackColor = System.Drawing.SystemColors.Window
Me._c_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_9.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_9.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_9, CType(9, Short))
Me._c_9.Location = New System.Drawing.Point(164, 64)
Me._c_9.MaxLength = 0
Me._c_9.Name = "_c_9"
Me._c_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_9.Size = New System.Drawing.Size(53, 20)
Me._c_9.TabIndex = 289
Me._c_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_9.Visible = False
' 
' _c_10
' 
Me._c_10.AcceptsReturn = True
Me._c_10.BackColor = System.Drawing.SystemColors.Window
Me._c_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_10.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_10.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_10, CType(10, Short))
Me._c_10.Location = New System.Drawing.Point(216, 64)
Me._c_10.MaxLength = 0
Me._c_10.Name = "_c_10"
Me._c_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_10.Size = New System.Drawing.Size(53, 20)
Me._c_10.TabIndex = 288
Me._c_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_10.Visible = False
' 
' _c_19
' 
Me._c_19.AcceptsReturn = True
Me._c_19.BackColor = System.Drawing.SystemColors.Window
Me._c_19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_19.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_19.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_19, CType(19, Short))
Me._c_19.Location = New System.Drawing.Point(88, 84)
Me._c_19.MaxLength = 0
Me._c_19.Name = "_c_19"
Me._c_19.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_19.Size = New System.Drawing.Size(45, 20)
Me._c_19.TabIndex = 287
Me._c_19.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_19.Visible = False
' 
' _c_20
' 
Me._c_20.AcceptsReturn = True
Me._c_20.BackColor = System.Drawing.SystemColors.Window
Me._c_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_20.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_20.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_20, CType(20, Short))
Me._c_20.Location = New System.Drawing.Point(132, 84)
Me._c_20.MaxLength = 0
Me._c_20.Name = "_c_20"
Me._c_20.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_20.Size = New System.Drawing.Size(33, 20)
Me._c_20.TabIndex = 286
Me._c_20.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_20.Visible = False
' 
' _c_21
' 
Me._c_21.AcceptsReturn = True
Me._c_21.BackColor = System.Drawing.SystemColors.Window
Me._c_21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_21.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_21.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_21, CType(21, Short))
Me._c_21.Location = New System.Drawing.Point(164, 84)
Me._c_21.MaxLength = 0
Me._c_21.Name = "_c_21"
Me._c_21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_21.Size = New System.Drawing.Size(53, 20)
Me._c_21.TabIndex = 285
Me._c_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_21.Visible = False
' 
' _c_22
' 
Me._c_22.AcceptsReturn = True
Me._c_22.BackColor = System.Drawing.SystemColors.Window
Me._c_22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me._c_22.Cursor = System.Windows.Forms.Cursors.IBeam
Me._c_22.ForeColor = System.Drawing.SystemColors.WindowText
Me.c.SetIndex(Me._c_22, CType(22, Short))
Me._c_22.Location = New System.Drawing.Point(216, 84)
Me._c_22.MaxLength = 0
Me._c_22.Name = "_c_22"
Me._c_22.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._c_22.Size = New System.Drawing.Size(53, 20)
Me._c_22.TabIndex = 284
Me._c_22.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me._c_22.Visible = False
' 
' Frame8
' 
Me.Frame8.BackColor = System.Drawing.Color.Transparent
Me.Frame8.Controls.Add(Me.SScheckHP)
Me.Frame8.Controls.Add(Me.Combobanque)
Me.Frame8.Controls.Add(Me.Montantregle)
Me.Frame8.Controls.Add(Me.Comboreglement)
Me.Frame8.Controls.Add(Me.Combotiers)
Me.Frame8.Controls.Add(Me.Text1)
Me.Frame8.Controls.Add(Me.CheckAg2035)
Me.Frame8.Controls.Add(Me.datenc)
Me.Frame8.Controls.Add(Me.lblHP)
Me.Frame8.Controls.Add(Me.Labreg3)
Me.Frame8.Controls.Add(Me.Label14)
Me.Frame8.Controls.Add(Me.Label13)
Me.Frame8.Controls.Add(Me.Label12)
Me.Frame8.Controls.Add(Me.Label11)
Me.Frame8.Controls.Add(Me.Label19)
Me.Frame8.Controls.Add(Me.Label28)
Me.Frame8.Controls.Add(Me.Labeleuro)
Me.Frame8.Cursor = System.Windows.Forms.Cursors.Default
Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
Me.Frame8.Location = New System.Drawing.Point(132, 26)
Me.Frame8.Name = "Frame8"
Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Frame8.Size = New System.Drawing.Size(183, 199)
Me.Frame8.TabIndex = 266
' 
' SScheckHP
' 
Me.SScheckHP.AutoSize = True
Me.SScheckHP.Location = New System.Drawing.Point(145, 132)
Me.SScheckHP.Name = "SScheckHP"
Me.SScheckHP.Size = New System.Drawing.Size(15, 14)
Me.SScheckHP.TabIndex = 284
Me.SScheckHP.UseVisualStyleBackColor = True
Me.SScheckHP.Visible = False
' 
' Combobanque
' 
Me.Combobanque.BackColor = System.Drawing.SystemColors.Window
Me.Combobanque.Cursor = System.Windows.Forms.Cursors.Default
Me.Combobanque.ForeColor = System.Drawing.SystemColors.WindowText
Me.Combobanque.Location = New System.Drawing.Point(7, 146)
Me.Combobanque.Name = "Combobanque"
Me.Combobanque.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Combobanque.Size = New System.Drawing.Size(151, 21)
Me.Combobanque.TabIndex = 273
' 
' Montantregle
' 
Me.Montantregle.AcceptsReturn = True
Me.Montantregle.BackColor = System.Drawing.SystemColors.Window
Me.Montantregle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.Montantregle.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Montantregle.ForeColor = System.Drawing.SystemColors.WindowText
Me.Montantregle.Location = New System.Drawing.Point(75, 168)
Me.Montantregle.MaxLength = 0
Me.Montantregle.Name = "Montantregle"
Me.Montantregle.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Montantregle.Size = New System.Drawing.Size(71, 20)
Me.Montantregle.TabIndex = 272
Me.Montantregle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
' 
' Comboreglement
' 
Me.Comboreglement.BackColor = System.Drawing.SystemColors.Window
Me.Comboreglement.Cursor = System.Windows.Forms.Cursors.Default
Me.Comboreglement.ForeColor = System.Drawing.SystemColors.WindowText
Me.Comboreglement.Items.AddRange(New Object() {"Sans règlement", "Espèces", "Carte bleue", "Chèque"})
Me.Comboreglement.Location = New System.Drawing.Point(7, 110)
Me.Comboreglement.Name = "Comboreglement"
Me.Comboreglement.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Comboreglement.Size = New System.Drawing.Size(84, 21)
Me.Comboreglement.TabIndex = 271
' 
' Text1
' 
Me.Text1.AcceptsReturn = True
Me.Text1.BackColor = System.Drawing.SystemColors.Window
Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
Me.Text1.Location = New System.Drawing.Point(7, 45)
Me.Text1.MaxLength = 0
Me.Text1.Name = "Text1"
Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Text1.Size = New System.Drawing.Size(151, 20)
Me.Text1.TabIndex = 269
' 
' datenc
' 
Me.datenc.AcceptsReturn = True
Me.datenc.BackColor = System.Drawing.SystemColors.Window
Me.datenc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.datenc.Cursor = System.Windows.Forms.Cursors.IBeam
Me.datenc.ForeColor = System.Drawing.SystemColors.WindowText
Me.datenc.Location = New System.Drawing.Point(93, 110)
Me.datenc.MaxLength = 0
Me.datenc.Name = "datenc"
Me.datenc.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.datenc.Size = New System.Drawing.Size(65, 20)
Me.datenc.TabIndex = 267
Me.datenc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
Me.datenc.Visible = False
' 
' lblHP
' 
Me.lblHP.BackColor = System.Drawing.Color.Transparent
Me.lblHP.Cursor = System.Windows.Forms.Cursors.Default
Me.lblHP.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblHP.Location = New System.Drawing.Point(104, 133)
Me.lblHP.Name = "lblHP"
Me.lblHP.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblHP.Size = New System.Drawing.Size(31, 11)
Me.lblHP.TabIndex = 283
Me.lblHP.Text = "HP"
Me.lblHP.Visible = False
' 
' Labreg3
' 
Me.Labreg3.BackColor = System.Drawing.Color.Transparent
Me.Labreg3.Cursor = System.Windows.Forms.Cursors.Default
Me.Labreg3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Labreg3.Location = New System.Drawing.Point(4, 8)
Me.Labreg3.Name = "Labreg3"
Me.Labreg3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Labreg3.Size = New System.Drawing.Size(159, 15)
Me.Labreg3.TabIndex = 282
Me.Labreg3.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label14
' 
Me.Label14.BackColor = System.Drawing.Color.Transparent
Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label14.Location = New System.Drawing.Point(17, 173)
Me.Label14.Name = "Label14"
Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label14.Size = New System.Drawing.Size(59, 15)
Me.Label14.TabIndex = 281
Me.Label14.Text = "montant"
Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label13
' 
Me.Label13.BackColor = System.Drawing.Color.Transparent
Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label13.Location = New System.Drawing.Point(7, 132)
Me.Label13.Name = "Label13"
Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label13.Size = New System.Drawing.Size(151, 13)
Me.Label13.TabIndex = 280
Me.Label13.Text = "banque émettrice   "
' 
' Label12
' 
Me.Label12.BackColor = System.Drawing.Color.Transparent
Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label12.Location = New System.Drawing.Point(7, 98)
Me.Label12.Name = "Label12"
Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label12.Size = New System.Drawing.Size(87, 13)
Me.Label12.TabIndex = 279
Me.Label12.Text = "mode de reglement"
' 
' Label11
' 
Me.Label11.BackColor = System.Drawing.Color.Transparent
Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label11.Location = New System.Drawing.Point(7, 62)
Me.Label11.Name = "Label11"
Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label11.Size = New System.Drawing.Size(151, 13)
Me.Label11.TabIndex = 278
Me.Label11.Text = "payé par"
Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label19
' 
Me.Label19.BackColor = System.Drawing.Color.Transparent
Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label19.Location = New System.Drawing.Point(8, 33)
Me.Label19.Name = "Label19"
Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label19.Size = New System.Drawing.Size(151, 13)
Me.Label19.TabIndex = 277
Me.Label19.Text = "payeur"
Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label28
' 
Me.Label28.BackColor = System.Drawing.Color.Transparent
Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label28.Location = New System.Drawing.Point(87, 98)
Me.Label28.Name = "Label28"
Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label28.Size = New System.Drawing.Size(55, 13)
Me.Label28.TabIndex = 276
Me.Label28.Text = "date enc."
' 
' Labeleuro
' 
Me.Labeleuro.BackColor = System.Drawing.Color.Transparent
Me.Labeleuro.Cursor = System.Windows.Forms.Cursors.Default
Me.Labeleuro.ForeColor = System.Drawing.SystemColors.ControlText
Me.Labeleuro.Location = New System.Drawing.Point(145, 170)
Me.Labeleuro.Name = "Labeleuro"
Me.Labeleuro.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Labeleuro.Size = New System.Drawing.Size(13, 19)
Me.Labeleuro.TabIndex = 275
Me.Labeleuro.Text = "€"
Me.Labeleuro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
' 
' _Label6_4
' 
Me._Label6_4.BackColor = System.Drawing.Color.Transparent
Me._Label6_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._Label6_4.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_4, CType(4, Short))
Me._Label6_4.Location = New System.Drawing.Point(165, 50)
Me._Label6_4.Name = "_Label6_4"
Me._Label6_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_4.Size = New System.Drawing.Size(53, 17)
Me._Label6_4.TabIndex = 310
Me._Label6_4.Text = "Montant"
Me._Label6_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Label6_3
' 
Me._Label6_3.BackColor = System.Drawing.Color.Transparent
Me._Label6_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._Label6_3.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_3, CType(3, Short))
Me._Label6_3.Location = New System.Drawing.Point(133, 50)
Me._Label6_3.Name = "_Label6_3"
Me._Label6_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_3.Size = New System.Drawing.Size(33, 17)
Me._Label6_3.TabIndex = 309
Me._Label6_3.Text = "Nombre"
Me._Label6_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Label6_5
' 
Me._Label6_5.BackColor = System.Drawing.Color.Transparent
Me._Label6_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._Label6_5.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_5, CType(5, Short))
Me._Label6_5.Location = New System.Drawing.Point(133, 31)
Me._Label6_5.Name = "_Label6_5"
Me._Label6_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_5.Size = New System.Drawing.Size(85, 17)
Me._Label6_5.TabIndex = 308
Me._Label6_5.Text = "I.K."
Me._Label6_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me._Label6_5.Visible = False
' 
' _Label6_7
' 
Me._Label6_7.BackColor = System.Drawing.Color.Transparent
Me._Label6_7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._Label6_7.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_7.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_7, CType(7, Short))
Me._Label6_7.Location = New System.Drawing.Point(218, 32)
Me._Label6_7.Name = "_Label6_7"
Me._Label6_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_7.Size = New System.Drawing.Size(53, 49)
Me._Label6_7.TabIndex = 307
Me._Label6_7.Text = "    TOTAL             DU           (6+8+10)"
Me._Label6_7.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me._Label6_7.Visible = False
' 
' _Label6_6
' 
Me._Label6_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Label6_6.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_6.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_6, CType(6, Short))
Me._Label6_6.Location = New System.Drawing.Point(78, 25)
Me._Label6_6.Name = "_Label6_6"
Me._Label6_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_6.Size = New System.Drawing.Size(44, 34)
Me._Label6_6.TabIndex = 306
Me._Label6_6.Text = "Frais de déplacement perçus"
Me._Label6_6.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me._Label6_6.Visible = False
' 
' _Label6_2
' 
Me._Label6_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Label6_2.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_2, CType(2, Short))
Me._Label6_2.Location = New System.Drawing.Point(64, 17)
Me._Label6_2.Name = "_Label6_2"
Me._Label6_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_2.Size = New System.Drawing.Size(45, 33)
Me._Label6_2.TabIndex = 305
Me._Label6_2.Text = "I.D."
Me._Label6_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me._Label6_2.Visible = False
' 
' _Label6_0
' 
Me._Label6_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Label6_0.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_0, CType(0, Short))
Me._Label6_0.Location = New System.Drawing.Point(1, 17)
Me._Label6_0.Name = "_Label6_0"
Me._Label6_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_0.Size = New System.Drawing.Size(53, 41)
Me._Label6_0.TabIndex = 304
Me._Label6_0.Text = "montant total"
Me._Label6_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
' 
' Label25
' 
Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label25.Location = New System.Drawing.Point(1, 197)
Me.Label25.Name = "Label25"
Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label25.Size = New System.Drawing.Size(53, 31)
Me.Label25.TabIndex = 303
Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' tierspay
' 
Me.tierspay.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.tierspay.Cursor = System.Windows.Forms.Cursors.Default
Me.tierspay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.tierspay.ForeColor = System.Drawing.SystemColors.WindowText
Me.tierspay.Location = New System.Drawing.Point(1, 120)
Me.tierspay.Name = "tierspay"
Me.tierspay.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.tierspay.Size = New System.Drawing.Size(53, 15)
Me.tierspay.TabIndex = 301
Me.tierspay.TextAlign = System.Drawing.ContentAlignment.TopRight
' 
' mtpaye
' 
Me.mtpaye.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.mtpaye.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.mtpaye.Cursor = System.Windows.Forms.Cursors.Default
Me.mtpaye.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.mtpaye.ForeColor = System.Drawing.SystemColors.WindowText
Me.mtpaye.Location = New System.Drawing.Point(1, 178)
Me.mtpaye.Name = "mtpaye"
Me.mtpaye.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.mtpaye.Size = New System.Drawing.Size(53, 16)
Me.mtpaye.TabIndex = 300
Me.mtpaye.TextAlign = System.Drawing.ContentAlignment.TopRight
' 
' _Label6_1
' 
Me._Label6_1.BackColor = System.Drawing.Color.Transparent
Me._Label6_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._Label6_1.Cursor = System.Windows.Forms.Cursors.Default
Me._Label6_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.SetIndex(Me._Label6_1, CType(1, Short))
Me._Label6_1.Location = New System.Drawing.Point(148, 152)
Me._Label6_1.Name = "_Label6_1"
Me._Label6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label6_1.Size = New System.Drawing.Size(21, 49)
Me._Label6_1.TabIndex = 299
Me._Label6_1.Text = "   Dép.    (MOTIF  - DE)"
Me._Label6_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me._Label6_1.Visible = False
' 
' _Label7_9
' 
Me._Label7_9.BackColor = System.Drawing.Color.Transparent
Me._Label7_9.Cursor = System.Windows.Forms.Cursors.Default
Me._Label7_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label7.SetIndex(Me._Label7_9, CType(9, Short))
Me._Label7_9.Location = New System.Drawing.Point(217, 56)
Me._Label7_9.Name = "_Label7_9"
Me._Label7_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label7_9.Size = New System.Drawing.Size(13, 9)
Me._Label7_9.TabIndex = 298
Me._Label7_9.Text = "10"
Me._Label7_9.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Label7_8
' 
Me._Label7_8.BackColor = System.Drawing.Color.Transparent
Me._Label7_8.Cursor = System.Windows.Forms.Cursors.Default
Me._Label7_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label7.SetIndex(Me._Label7_8, CType(8, Short))
Me._Label7_8.Location = New System.Drawing.Point(176, 55)
Me._Label7_8.Name = "_Label7_8"
Me._Label7_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label7_8.Size = New System.Drawing.Size(17, 9)
Me._Label7_8.TabIndex = 297
Me._Label7_8.Text = "9"
Me._Label7_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Label7_7
' 
Me._Label7_7.BackColor = System.Drawing.Color.Transparent
Me._Label7_7.Cursor = System.Windows.Forms.Cursors.Default
Me._Label7_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label7.SetIndex(Me._Label7_7, CType(7, Short))
Me._Label7_7.Location = New System.Drawing.Point(138, 54)
Me._Label7_7.Name = "_Label7_7"
Me._Label7_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label7_7.Size = New System.Drawing.Size(13, 9)
Me._Label7_7.TabIndex = 296
Me._Label7_7.Text = "8"
Me._Label7_7.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' SSPanel15
' 
Me.SSPanel15.BackColor = System.Drawing.Color.White
Me.SSPanel15.Controls.Add(Me._BTA_0)
Me.SSPanel15.Controls.Add(Me._datact_0)
Me.SSPanel15.Controls.Add(Me._sigpres_0)
Me.SSPanel15.Controls.Add(Me._prescs_0)
Me.SSPanel15.Controls.Add(Me._ordo_0)
Me.SSPanel15.Controls.Add(Me.Label26)
Me.SSPanel15.Controls.Add(Me._Labpres_5)
Me.SSPanel15.Controls.Add(Me._Labpres_0)
Me.SSPanel15.Controls.Add(Me._Labpres_1)
Me.SSPanel15.Controls.Add(Me._Labpres_2)
Me.SSPanel15.Controls.Add(Me._Labpres_3)
Me.SSPanel15.Controls.Add(Me._Labpres_4)
Me.SSPanel15.Cursor = System.Windows.Forms.Cursors.Default
Me.SSPanel15.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanel15.Location = New System.Drawing.Point(0, 194)
Me.SSPanel15.Name = "SSPanel15"
Me.SSPanel15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanel15.Size = New System.Drawing.Size(325, 231)
Me.SSPanel15.TabIndex = 251
' 
' _sigpres_0
' 
Me._sigpres_0.AcceptsReturn = True
Me._sigpres_0.BackColor = System.Drawing.SystemColors.Window
Me._sigpres_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._sigpres_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.sigpres.SetIndex(Me._sigpres_0, CType(0, Short))
Me._sigpres_0.Location = New System.Drawing.Point(270, 65)
Me._sigpres_0.MaxLength = 0
Me._sigpres_0.Name = "_sigpres_0"
Me._sigpres_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._sigpres_0.Size = New System.Drawing.Size(51, 20)
Me._sigpres_0.TabIndex = 256
Me._sigpres_0.TabStop = False
Me._sigpres_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
' 
' Label26
' 
Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label26.Location = New System.Drawing.Point(0, 158)
Me.Label26.Name = "Label26"
Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label26.Size = New System.Drawing.Size(319, 69)
Me.Label26.TabIndex = 264
Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_5
' 
Me._Labpres_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me._Labpres_5.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_5.ForeColor = System.Drawing.SystemColors.Window
Me.Labpres.SetIndex(Me._Labpres_5, CType(5, Short))
Me._Labpres_5.Location = New System.Drawing.Point(0, 0)
Me._Labpres_5.Name = "_Labpres_5"
Me._Labpres_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_5.Size = New System.Drawing.Size(327, 13)
Me._Labpres_5.TabIndex = 263
Me._Labpres_5.Text = "PRESTATION DES ACTES"
Me._Labpres_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_0
' 
Me._Labpres_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Labpres_0.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.Labpres.SetIndex(Me._Labpres_0, CType(0, Short))
Me._Labpres_0.Location = New System.Drawing.Point(4, 16)
Me._Labpres_0.Name = "_Labpres_0"
Me._Labpres_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_0.Size = New System.Drawing.Size(63, 37)
Me._Labpres_0.TabIndex = 262
Me._Labpres_0.Text = "date des actes"
Me._Labpres_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_1
' 
Me._Labpres_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Labpres_1.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_1.ForeColor = System.Drawing.SystemColors.WindowText
Me.Labpres.SetIndex(Me._Labpres_1, CType(1, Short))
Me._Labpres_1.Location = New System.Drawing.Point(68, 16)
Me._Labpres_1.Name = "_Labpres_1"
Me._Labpres_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_1.Size = New System.Drawing.Size(141, 37)
Me._Labpres_1.TabIndex = 261
Me._Labpres_1.Text = "codes des actes"
Me._Labpres_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_2
' 
Me._Labpres_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Labpres_2.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_2.ForeColor = System.Drawing.SystemColors.WindowText
Me.Labpres.SetIndex(Me._Labpres_2, CType(2, Short))
Me._Labpres_2.Location = New System.Drawing.Point(210, 16)
Me._Labpres_2.Name = "_Labpres_2"
Me._Labpres_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_2.Size = New System.Drawing.Size(29, 37)
Me._Labpres_2.TabIndex = 260
Me._Labpres_2.Text = "  "
Me._Labpres_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_3
' 
Me._Labpres_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Labpres_3.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_3.ForeColor = System.Drawing.SystemColors.WindowText
Me.Labpres.SetIndex(Me._Labpres_3, CType(3, Short))
Me._Labpres_3.Location = New System.Drawing.Point(240, 16)
Me._Labpres_3.Name = "_Labpres_3"
Me._Labpres_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_3.Size = New System.Drawing.Size(29, 37)
Me._Labpres_3.TabIndex = 259
Me._Labpres_3.Text = "  "
Me._Labpres_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' _Labpres_4
' 
Me._Labpres_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._Labpres_4.Cursor = System.Windows.Forms.Cursors.Default
Me._Labpres_4.ForeColor = System.Drawing.SystemColors.WindowText
Me.Labpres.SetIndex(Me._Labpres_4, CType(4, Short))
Me._Labpres_4.Location = New System.Drawing.Point(270, 16)
Me._Labpres_4.Name = "_Labpres_4"
Me._Labpres_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Labpres_4.Size = New System.Drawing.Size(53, 37)
Me._Labpres_4.TabIndex = 258
Me._Labpres_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Panelparcours
' 
Me.Panelparcours.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Panelparcours.Controls.Add(Me.btnIMT)
Me.Panelparcours.Controls.Add(Me.prenomoriente)
Me.Panelparcours.Controls.Add(Me.nomoriente)
Me.Panelparcours.Controls.Add(Me.Checkpasmt)
Me.Panelparcours.Controls.Add(Me.Checkjemt)
Me.Panelparcours.Controls.Add(Me.listmt)
Me.Panelparcours.Controls.Add(Me.Checkdeclmt)
Me.Panelparcours.Controls.Add(Me.nomorientebis)
Me.Panelparcours.Controls.Add(Me.titreparcours)
Me.Panelparcours.Controls.Add(Me.labparsoin)
Me.Panelparcours.Controls.Add(Me.Labnommed)
Me.Panelparcours.Cursor = System.Windows.Forms.Cursors.Default
Me.Panelparcours.ForeColor = System.Drawing.SystemColors.ControlText
Me.Panelparcours.Location = New System.Drawing.Point(326, 108)
Me.Panelparcours.Name = "Panelparcours"
Me.Panelparcours.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Panelparcours.Size = New System.Drawing.Size(325, 76)
Me.Panelparcours.TabIndex = 240
' 
' btnIMT
' 
Me.btnIMT.BackColor = System.Drawing.Color.Transparent
Me.btnIMT.BackgroundImage = My.Resources.Resources.IMTi_gris
Me.btnIMT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
Me.btnIMT.Enabled = False
Me.btnIMT.FlatAppearance.BorderSize = 0
Me.btnIMT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.btnIMT.ForeColor = System.Drawing.Color.MediumPurple
Me.btnIMT.Location = New System.Drawing.Point(284, 30)
Me.btnIMT.Name = "btnIMT"
Me.btnIMT.Size = New System.Drawing.Size(31, 30)
Me.btnIMT.TabIndex = 252
Me.btnIMT.UseVisualStyleBackColor = False
Me.btnIMT.Visible = False
' 
' listmt
' 
Me.listmt.BackColor = System.Drawing.SystemColors.Window
Me.listmt.Cursor = System.Windows.Forms.Cursors.Default
Me.listmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.listmt.ForeColor = System.Drawing.SystemColors.WindowText
Me.listmt.Location = New System.Drawing.Point(68, 52)
Me.listmt.Name = "listmt"
Me.listmt.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.listmt.Size = New System.Drawing.Size(165, 21)
Me.listmt.TabIndex = 251
' 
' nomorientebis
' 
Me.nomorientebis.AcceptsReturn = True
Me.nomorientebis.BackColor = System.Drawing.SystemColors.Window
Me.nomorientebis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.nomorientebis.Cursor = System.Windows.Forms.Cursors.IBeam
Me.nomorientebis.ForeColor = System.Drawing.SystemColors.WindowText
Me.nomorientebis.Location = New System.Drawing.Point(97, 31)
Me.nomorientebis.MaxLength = 25
Me.nomorientebis.Name = "nomorientebis"
Me.nomorientebis.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.nomorientebis.Size = New System.Drawing.Size(158, 20)
Me.nomorientebis.TabIndex = 243
Me.nomorientebis.TabStop = False
Me.nomorientebis.Visible = False
' 
' titreparcours
' 
Me.titreparcours.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.titreparcours.Cursor = System.Windows.Forms.Cursors.Default
Me.titreparcours.ForeColor = System.Drawing.SystemColors.Window
Me.titreparcours.Location = New System.Drawing.Point(0, 0)
Me.titreparcours.Name = "titreparcours"
Me.titreparcours.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.titreparcours.Size = New System.Drawing.Size(271, 13)
Me.titreparcours.TabIndex = 250
Me.titreparcours.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' labparsoin
' 
Me.labparsoin.BackColor = System.Drawing.Color.Transparent
Me.labparsoin.Cursor = System.Windows.Forms.Cursors.Default
Me.labparsoin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.labparsoin.ForeColor = System.Drawing.SystemColors.ControlText
Me.labparsoin.Location = New System.Drawing.Point(1, 56)
Me.labparsoin.Name = "labparsoin"
Me.labparsoin.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.labparsoin.Size = New System.Drawing.Size(65, 17)
Me.labparsoin.TabIndex = 249
Me.labparsoin.Text = "parcours"
Me.labparsoin.TextAlign = System.Drawing.ContentAlignment.TopRight
' 
' Labnommed
' 
Me.Labnommed.BackColor = System.Drawing.Color.Transparent
Me.Labnommed.Cursor = System.Windows.Forms.Cursors.Default
Me.Labnommed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Labnommed.ForeColor = System.Drawing.SystemColors.ControlText
Me.Labnommed.Location = New System.Drawing.Point(1, 34)
Me.Labnommed.Name = "Labnommed"
Me.Labnommed.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Labnommed.Size = New System.Drawing.Size(90, 15)
Me.Labnommed.TabIndex = 248
Me.Labnommed.Text = "nom médecin"
Me.Labnommed.TextAlign = System.Drawing.ContentAlignment.TopRight
' 
' SSPanel12
' 
Me.SSPanel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.SSPanel12.Controls.Add(Me._t_4)
Me.SSPanel12.Controls.Add(Me._t_5)
Me.SSPanel12.Controls.Add(Me.Label23)
Me.SSPanel12.Controls.Add(Me.Label3)
Me.SSPanel12.Controls.Add(Me.Label4)
Me.SSPanel12.Controls.Add(Me.Label5)
Me.SSPanel12.Controls.Add(Me.Label24)
Me.SSPanel12.Cursor = System.Windows.Forms.Cursors.Default
Me.SSPanel12.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanel12.Location = New System.Drawing.Point(326, 104)
Me.SSPanel12.Name = "SSPanel12"
Me.SSPanel12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanel12.Size = New System.Drawing.Size(325, 90)
Me.SSPanel12.TabIndex = 232
Me.SSPanel12.Text = "ARRÊT DE TRAVAIL"
' 
' Label23
' 
Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
Me.Label23.ForeColor = System.Drawing.SystemColors.HighlightText
Me.Label23.Location = New System.Drawing.Point(0, 0)
Me.Label23.Name = "Label23"
Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label23.Size = New System.Drawing.Size(325, 13)
Me.Label23.TabIndex = 239
Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label3
' 
Me.Label3.BackColor = System.Drawing.Color.Transparent
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Location = New System.Drawing.Point(2, 28)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(44, 34)
Me.Label3.TabIndex = 238
Me.Label3.Text = "nombre de jours"
Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label4
' 
Me.Label4.BackColor = System.Drawing.Color.Transparent
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label4.Location = New System.Drawing.Point(80, 34)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(45, 17)
Me.Label4.TabIndex = 237
Me.Label4.Text = "jusqu'au"
Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label5
' 
Me.Label5.BackColor = System.Drawing.Color.Transparent
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label5.Location = New System.Drawing.Point(204, 36)
Me.Label5.Name = "Label5"
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.Size = New System.Drawing.Size(29, 13)
Me.Label5.TabIndex = 236
Me.Label5.Text = "inclus"
Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' Label24
' 
Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label24.Location = New System.Drawing.Point(2, 64)
Me.Label24.Name = "Label24"
Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label24.Size = New System.Drawing.Size(323, 67)
Me.Label24.TabIndex = 235
Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopCenter
' 
' SSPanel11
' 
Me.SSPanel11.BackColor = System.Drawing.Color.White
Me.SSPanel11.Controls.Add(Me.Panelpresc2)
Me.SSPanel11.Controls.Add(Me.Panelpresc)
Me.SSPanel11.Controls.Add(Me._Labprescripteur_3)
Me.SSPanel11.Cursor = System.Windows.Forms.Cursors.Default
Me.SSPanel11.ForeColor = System.Drawing.SystemColors.ControlText
Me.SSPanel11.Location = New System.Drawing.Point(326, 14)
Me.SSPanel11.Name = "SSPanel11"
Me.SSPanel11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SSPanel11.Size = New System.Drawing.Size(323, 86)
Me.SSPanel11.TabIndex = 220
Me.SSPanel11.Text = "Frame20"
' 
' Panelpresc2
' 
Me.Panelpresc2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Panelpresc2.Controls.Add(Me.Check6)
Me.Panelpresc2.Controls.Add(Me._combosaiprescripteur_1)
Me.Panelpresc2.Controls.Add(Me._saiprescripteur_0)
Me.Panelpresc2.Controls.Add(Me._saiprescripteur_2)
Me.Panelpresc2.Controls.Add(Me._Labprescripteur_0)
Me.Panelpresc2.Controls.Add(Me._Labprescripteur_1)
Me.Panelpresc2.Controls.Add(Me._Labprescripteur_2)
Me.Panelpresc2.Cursor = System.Windows.Forms.Cursors.Default
Me.Panelpresc2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Panelpresc2.Location = New System.Drawing.Point(0, 12)
Me.Panelpresc2.Margin = New System.Windows.Forms.Padding(0)
Me.Panelpresc2.Name = "Panelpresc2"
Me.Panelpresc2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Panelpresc2.Size = New System.Drawing.Size(326, 78)
Me.Panelpresc2.TabIndex = 225
Me.Panelpresc2.Text = "Frame20"
' 
' Check6
' 
Me.Check6.BackColor = System.Drawing.Color.Transparent
Me.Check6.Cursor = System.Windows.Forms.Cursors.Default
Me.Check6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
Me.Check6.ForeColor = System.Drawing.SystemColors.ControlText
Me.Check6.Location = New System.Drawing.Point(215, 23)
Me.Check6.Name = "Check6"
Me.Check6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Check6.Size = New System.Drawing.Size(72, 60)
Me.Check6.TabIndex = 236
Me.Check6.Text = "RPPS / salarié /  bénévole"
Me.Check6.UseVisualStyleBackColor = False
Me.Check6.Visible = False
' 
' _combosaiprescripteur_1
' 
Me._combosaiprescripteur_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
Me._combosaiprescripteur_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
Me._combosaiprescripteur_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
Me._combosaiprescripteur_1.Cursor = System.Windows.Forms.Cursors.Default
Me._combosaiprescripteur_1.ForeColor = System.Drawing.SystemColors.WindowText
Me._combosaiprescripteur_1.Location = New System.Drawing.Point(32, 23)
Me._combosaiprescripteur_1.Name = "_combosaiprescripteur_1"
Me._combosaiprescripteur_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._combosaiprescripteur_1.Size = New System.Drawing.Size(171, 21)
Me._combosaiprescripteur_1.TabIndex = 234
' 
' _saiprescripteur_2
' 
Me._saiprescripteur_2.AcceptsReturn = True
    End Sub

End Class
