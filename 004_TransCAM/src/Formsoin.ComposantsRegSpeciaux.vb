Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Formsoin
    Inherits System.Windows.Forms.Form
#Region "Code généré par le Concepteur Windows Form "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formsoin))
        Me.modegestion.Size = New System.Drawing.Size(13, 13)
        Me.modegestion.TabIndex = 63
        Me.modegestion.Text = "G"
        Me.modegestion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.indictrt.BackColor = System.Drawing.Color.Transparent
        Me.indictrt.Cursor = System.Windows.Forms.Cursors.Default
        Me.indictrt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.indictrt.Location = New System.Drawing.Point(67, 84)
        Me.indictrt.Name = "indictrt"
        Me.indictrt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.indictrt.Size = New System.Drawing.Size(17, 13)
        Me.indictrt.TabIndex = 62
        Me.indictrt.Text = "00"
        Me.indictrt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.forcagesamo.BackColor = System.Drawing.Color.Transparent
        Me.forcagesamo.Cursor = System.Windows.Forms.Cursors.Default
        Me.forcagesamo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.forcagesamo.Location = New System.Drawing.Point(20, 69)
        Me.forcagesamo.Name = "forcagesamo"
        Me.forcagesamo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.forcagesamo.Size = New System.Drawing.Size(27, 13)
        Me.forcagesamo.TabIndex = 61
        Me.forcagesamo.Text = "0000"
        Me.forcagesamo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.forcagescomp.BackColor = System.Drawing.Color.Transparent
        Me.forcagescomp.Cursor = System.Windows.Forms.Cursors.Default
        Me.forcagescomp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.forcagescomp.Location = New System.Drawing.Point(53, 69)
        Me.forcagescomp.Name = "forcagescomp"
        Me.forcagescomp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.forcagescomp.Size = New System.Drawing.Size(27, 13)
        Me.forcagescomp.TabIndex = 60
        Me.forcagescomp.Text = "0000"
        Me.forcagescomp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.conventionreferentnew.BackColor = System.Drawing.Color.Transparent
        Me.conventionreferentnew.Cursor = System.Windows.Forms.Cursors.Default
        Me.conventionreferentnew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.conventionreferentnew.Location = New System.Drawing.Point(0, 383)
        Me.conventionreferentnew.Name = "conventionreferentnew"
        Me.conventionreferentnew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.conventionreferentnew.Size = New System.Drawing.Size(145, 19)
        Me.conventionreferentnew.TabIndex = 8
        Me.conventionreferentnew.Text = "Convention référent"
        Me.conventionreferentnew.UseVisualStyleBackColor = False
        Me.alsacemosnew.BackColor = System.Drawing.Color.Transparent
        Me.alsacemosnew.Cursor = System.Windows.Forms.Cursors.Default
        Me.alsacemosnew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.alsacemosnew.Location = New System.Drawing.Point(0, 194)
        Me.alsacemosnew.Name = "alsacemosnew"
        Me.alsacemosnew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.alsacemosnew.Size = New System.Drawing.Size(119, 15)
        Me.alsacemosnew.TabIndex = 7
        Me.alsacemosnew.Text = "Alsace-Moselle"
        Me.alsacemosnew.UseVisualStyleBackColor = False
        Me.nompat.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.nompat.Cursor = System.Windows.Forms.Cursors.Default
        Me.nompat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.nompat.Location = New System.Drawing.Point(2, 80)
        Me.nompat.Name = "nompat"
        Me.nompat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nompat.Size = New System.Drawing.Size(140, 21)
        Me.nompat.TabIndex = 117
        Me.nompat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.prenompat.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.prenompat.Cursor = System.Windows.Forms.Cursors.Default
        Me.prenompat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.prenompat.Location = New System.Drawing.Point(2, 102)
        Me.prenompat.Name = "prenompat"
        Me.prenompat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prenompat.Size = New System.Drawing.Size(140, 21)
        Me.prenompat.TabIndex = 113
        Me.prenompat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Labdnaiss.BackColor = System.Drawing.Color.Transparent
        Me.Labdnaiss.Cursor = System.Windows.Forms.Cursors.Default
        Me.Labdnaiss.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Labdnaiss.Location = New System.Drawing.Point(49, 128)
        Me.Labdnaiss.Name = "Labdnaiss"
        Me.Labdnaiss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labdnaiss.Size = New System.Drawing.Size(75, 17)
        Me.Labdnaiss.TabIndex = 111
        Me.Labdnaiss.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label29.AutoEllipsis = True
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label29.Location = New System.Drawing.Point(2, 128)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(44, 13)
        Me.Label29.TabIndex = 110
        Me.Label29.Text = "Né(e) le"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optfds_TabPage4.BackColor = System.Drawing.Color.White
        Me._optfds_TabPage4.Controls.Add(Me.Check3)
        Me._optfds_TabPage4.Controls.Add(Me.Check5)
        Me._optfds_TabPage4.Controls.Add(Me.speciaprescrip)
        Me._optfds_TabPage4.Controls.Add(Me.agreeratpx)
        Me._optfds_TabPage4.Controls.Add(Me.opagmines)
        Me._optfds_TabPage4.Controls.Add(Me.Label17)
        Me._optfds_TabPage4.Location = New System.Drawing.Point(4, 38)
        Me._optfds_TabPage4.Name = "_optfds_TabPage4"
        Me._optfds_TabPage4.Size = New System.Drawing.Size(142, 525)
        Me._optfds_TabPage4.TabIndex = 4
        Me._optfds_TabPage4.Text = "Rég.Spéciaux"
        Me.speciaprescrip.BackColor = System.Drawing.SystemColors.Window
        Me.speciaprescrip.Cursor = System.Windows.Forms.Cursors.Default
        Me.speciaprescrip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.speciaprescrip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.speciaprescrip.Location = New System.Drawing.Point(3, 159)
        Me.speciaprescrip.Name = "speciaprescrip"
        Me.speciaprescrip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.speciaprescrip.Size = New System.Drawing.Size(136, 21)
        Me.speciaprescrip.Sorted = True
        Me.speciaprescrip.TabIndex = 55
        Me.opagmines.BackColor = System.Drawing.Color.Transparent
        Me.opagmines.Cursor = System.Windows.Forms.Cursors.Default
        Me.opagmines.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opagmines.Location = New System.Drawing.Point(3, 191)
        Me.opagmines.Name = "opagmines"
        Me.opagmines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opagmines.Size = New System.Drawing.Size(139, 57)
        Me.opagmines.TabIndex = 40
        Me.opagmines.Text = "Médecin partenaire régime des mines"
        Me.opagmines.UseVisualStyleBackColor = False
        Me.opagmines.Visible = False
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(1, 141)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(128, 15)
        Me.Label17.TabIndex = 112
        Me.Label17.Text = "Spécialité prescripteur"
        Me.Panelblanc.BackColor = System.Drawing.Color.White
        Me.Panelblanc.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panelblanc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panelblanc.Location = New System.Drawing.Point(336, 6)
        Me.Panelblanc.Name = "Panelblanc"
        Me.Panelblanc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panelblanc.Size = New System.Drawing.Size(57, 51)
        Me.Panelblanc.TabIndex = 119
        Me.Label18x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label18x.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18x.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18x.Location = New System.Drawing.Point(508, 804)
        Me.Label18x.Name = "Label18x"
        Me.Label18x.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18x.Size = New System.Drawing.Size(53, 37)
        Me.Label18x.TabIndex = 5
        Me.Label18x.Text = "tiers  payant"
        Me.Label18x.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpProvider1.HelpNamespace = "aide_transcam.chm"

        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(883, 896)
        Me.ControlBox = False
        Me.Controls.Add(Me.optfds)
        Me.Controls.Add(Me.SSPanelverso)
        Me.Controls.Add(Me.sspanelBT)
        Me.Controls.Add(Me.SSPanelrecto)
        Me.Controls.Add(Me.rtf1)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.btverso)
        Me.Controls.Add(Me.btrecto)
        Me.Controls.Add(Me.Panelblanc)
        Me.Controls.Add(Me.Label18x)
        Me.Controls.Add(Me.Label10x)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(167, 159)
        Me.MinimumSize = New System.Drawing.Size(700, 500)
        Me.Name = "Formsoin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.SSPanelverso.ResumeLayout(False)
        Me.SSPanel10.ResumeLayout(False)
        Me._t1_0.ResumeLayout(False)
        Me.SSPanel13.ResumeLayout(False)
        Me.Panelpai0.ResumeLayout(False)
        Me.Panelpai0.PerformLayout()
        Me.Frame8.ResumeLayout(False)
        Me.Frame8.PerformLayout()
        Me.SSPanel15.ResumeLayout(False)
        Me.SSPanel15.PerformLayout()
        Me.Panelparcours.ResumeLayout(False)
        Me.Panelparcours.PerformLayout()
        Me.SSPanel12.ResumeLayout(False)
        Me.SSPanel12.PerformLayout()
        Me.SSPanel11.ResumeLayout(False)
        Me.Panelpresc2.ResumeLayout(False)
        Me.Panelpresc2.PerformLayout()
        Me.Panelpresc.ResumeLayout(False)
        Me.Panelpresc.PerformLayout()
        Me.SSPanel14.ResumeLayout(False)
        Me.SSPanel14.PerformLayout()
        Me.SSPanelrecto.ResumeLayout(False)
        Me.SSPanel110.ResumeLayout(False)
        Me.SSPanel110.PerformLayout()
        Me.SSPanel111.ResumeLayout(False)
        Me.SSPanel111.PerformLayout()
        Me.SSPanel112.ResumeLayout(False)
        Me.SSPanel112.PerformLayout()
        Me.SSPanel113.ResumeLayout(False)
        Me.SSPanel113.PerformLayout()
        Me.SSPanel114.ResumeLayout(False)
        Me.sspanelBT.ResumeLayout(False)
        Me.optfds.ResumeLayout(False)
        Me._optfds_TabPage0.ResumeLayout(False)
        Me._optfds_TabPage0.PerformLayout()
        Me.Frame9.ResumeLayout(False)
        Me.Frame9.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me._optfds_TabPage1.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.frame11.ResumeLayout(False)
        Me.frame11.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame10.PerformLayout()
        Me.Frame12.ResumeLayout(False)
        Me.Frame15.ResumeLayout(False)
        Me.Frame16.ResumeLayout(False)
        Me.Frame16.PerformLayout()
        Me.Frame17.ResumeLayout(False)
        Me.Frame17.PerformLayout()
        Me.Frame18.ResumeLayout(False)
        Me.Frame18.PerformLayout()
        Me._optfds_TabPage2.ResumeLayout(False)
        Me.Specialite.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame14.ResumeLayout(False)
        Me._optfds_TabPage3.ResumeLayout(False)
        Me._optfds_TabPage3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame13.ResumeLayout(False)
        Me.Frame13.PerformLayout()
        Me._optfds_TabPage4.ResumeLayout(False)
        CType(Me.BTA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Check1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Labpres, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Labprescripteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.de, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mdfse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nomps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ordo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picnomps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prescs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.r, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.saiprescripteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.signature140, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sigpres, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.t, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.t1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
