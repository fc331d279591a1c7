<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNouveauPatientAdr
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNouveauPatientAdr))
        Me.NumAssureTextBox = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.DateNaissanceTextBox = New System.Windows.Forms.TextBox
        Me.Sans_Adr_Button = New System.Windows.Forms.Button
        Me.Adr_Button = New System.Windows.Forms.Button
        Me.rangGemTextBox = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cleTextBox = New System.Windows.Forms.TextBox
        Me._Label18_2 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RegimeTextBox = New System.Windows.Forms.TextBox
        Me.FenetreEtendueBt = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.NirCertifieTextBox = New System.Windows.Forms.TextBox
        Me.CleNirCertifieTextBox = New System.Windows.Forms.TextBox
        Me.CodeCaisseTextBox = New System.Windows.Forms.TextBox
        Me.CodeCentreTextBox = New System.Windows.Forms.TextBox
        Me.OK_bt = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'NumAssureTextBox
        '
        Me.NumAssureTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NumAssureTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NumAssureTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumAssureTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumAssureTextBox.Location = New System.Drawing.Point(108, 7)
        Me.NumAssureTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.NumAssureTextBox.MaxLength = 0
        Me.NumAssureTextBox.Name = "NumAssureTextBox"
        Me.NumAssureTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumAssureTextBox.Size = New System.Drawing.Size(100, 13)
        Me.NumAssureTextBox.TabIndex = 80
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label17.Location = New System.Drawing.Point(29, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(76, 13)
        Me.Label17.TabIndex = 82
        Me.Label17.Text = "N° d' assuré(e)"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label10.Location = New System.Drawing.Point(9, 39)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(96, 13)
        Me.Label10.TabIndex = 81
        Me.Label10.Text = "Date de naissance"
        '
        'DateNaissanceTextBox
        '
        Me.DateNaissanceTextBox.AcceptsReturn = True
        Me.DateNaissanceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DateNaissanceTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DateNaissanceTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DateNaissanceTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DateNaissanceTextBox.Location = New System.Drawing.Point(108, 36)
        Me.DateNaissanceTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.DateNaissanceTextBox.MaxLength = 0
        Me.DateNaissanceTextBox.Name = "DateNaissanceTextBox"
        Me.DateNaissanceTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateNaissanceTextBox.Size = New System.Drawing.Size(63, 13)
        Me.DateNaissanceTextBox.TabIndex = 82
        '
        'Sans_Adr_Button
        '
        Me.Sans_Adr_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Sans_Adr_Button.Image = CType(resources.GetObject("Sans_Adr_Button.Image"), System.Drawing.Image)
        Me.Sans_Adr_Button.Location = New System.Drawing.Point(156, 116)
        Me.Sans_Adr_Button.Name = "Sans_Adr_Button"
        Me.Sans_Adr_Button.Size = New System.Drawing.Size(66, 64)
        Me.Sans_Adr_Button.TabIndex = 85
        Me.Sans_Adr_Button.UseVisualStyleBackColor = True
        Me.Sans_Adr_Button.Visible = False
        '
        'Adr_Button
        '
        Me.Adr_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Adr_Button.Image = CType(resources.GetObject("Adr_Button.Image"), System.Drawing.Image)
        Me.Adr_Button.Location = New System.Drawing.Point(63, 118)
        Me.Adr_Button.Name = "Adr_Button"
        Me.Adr_Button.Size = New System.Drawing.Size(66, 62)
        Me.Adr_Button.TabIndex = 84
        Me.Adr_Button.UseVisualStyleBackColor = True
        Me.Adr_Button.Visible = False
        '
        'rangGemTextBox
        '
        Me.rangGemTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.rangGemTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rangGemTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.rangGemTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rangGemTextBox.Location = New System.Drawing.Point(108, 67)
        Me.rangGemTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.rangGemTextBox.MaxLength = 1
        Me.rangGemTextBox.Name = "rangGemTextBox"
        Me.rangGemTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rangGemTextBox.Size = New System.Drawing.Size(17, 13)
        Me.rangGemTextBox.TabIndex = 87
        Me.rangGemTextBox.Text = "1"
        Me.rangGemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(20, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 13)
        Me.Label12.TabIndex = 87
        Me.Label12.Text = "Rang Gémellaire"
        '
        'cleTextBox
        '
        Me.cleTextBox.AcceptsReturn = True
        Me.cleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.cleTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cleTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cleTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cleTextBox.Location = New System.Drawing.Point(235, 7)
        Me.cleTextBox.MaxLength = 2
        Me.cleTextBox.Name = "cleTextBox"
        Me.cleTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cleTextBox.Size = New System.Drawing.Size(21, 13)
        Me.cleTextBox.TabIndex = 81
        '
        '_Label18_2
        '
        Me._Label18_2.BackColor = System.Drawing.Color.Transparent
        Me._Label18_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label18_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label18_2.Location = New System.Drawing.Point(211, 5)
        Me._Label18_2.Name = "_Label18_2"
        Me._Label18_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label18_2.Size = New System.Drawing.Size(23, 17)
        Me._Label18_2.TabIndex = 89
        Me._Label18_2.Text = "Clé"
        Me._Label18_2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(2, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 92
        Me.Label2.Text = "Code Grand Régime"
        '
        'RegimeTextBox
        '
        Me.RegimeTextBox.AcceptsReturn = True
        Me.RegimeTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.RegimeTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RegimeTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RegimeTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RegimeTextBox.Location = New System.Drawing.Point(108, 97)
        Me.RegimeTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.RegimeTextBox.MaxLength = 2
        Me.RegimeTextBox.Name = "RegimeTextBox"
        Me.RegimeTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RegimeTextBox.Size = New System.Drawing.Size(21, 13)
        Me.RegimeTextBox.TabIndex = 89
        Me.RegimeTextBox.Text = "01"
        Me.RegimeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FenetreEtendueBt
        '
        Me.FenetreEtendueBt.Location = New System.Drawing.Point(228, 95)
        Me.FenetreEtendueBt.Name = "FenetreEtendueBt"
        Me.FenetreEtendueBt.Size = New System.Drawing.Size(28, 21)
        Me.FenetreEtendueBt.TabIndex = 93
        Me.FenetreEtendueBt.Text = "..."
        Me.FenetreEtendueBt.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(268, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 94
        Me.Label3.Text = "Code caisse"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(268, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 95
        Me.Label4.Text = "Code centre"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(279, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 96
        Me.Label5.Text = "Nir certifié"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(263, 38)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 97
        Me.Label6.Text = "Clé nir certifié"
        '
        'NirCertifieTextBox
        '
        Me.NirCertifieTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NirCertifieTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NirCertifieTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NirCertifieTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NirCertifieTextBox.Location = New System.Drawing.Point(336, 6)
        Me.NirCertifieTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.NirCertifieTextBox.MaxLength = 0
        Me.NirCertifieTextBox.Name = "NirCertifieTextBox"
        Me.NirCertifieTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NirCertifieTextBox.Size = New System.Drawing.Size(100, 13)
        Me.NirCertifieTextBox.TabIndex = 98
        '
        'CleNirCertifieTextBox
        '
        Me.CleNirCertifieTextBox.AcceptsReturn = True
        Me.CleNirCertifieTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CleNirCertifieTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CleNirCertifieTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CleNirCertifieTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CleNirCertifieTextBox.Location = New System.Drawing.Point(336, 37)
        Me.CleNirCertifieTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.CleNirCertifieTextBox.MaxLength = 2
        Me.CleNirCertifieTextBox.Name = "CleNirCertifieTextBox"
        Me.CleNirCertifieTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CleNirCertifieTextBox.Size = New System.Drawing.Size(21, 13)
        Me.CleNirCertifieTextBox.TabIndex = 99
        '
        'CodeCaisseTextBox
        '
        Me.CodeCaisseTextBox.AcceptsReturn = True
        Me.CodeCaisseTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CodeCaisseTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CodeCaisseTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CodeCaisseTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CodeCaisseTextBox.Location = New System.Drawing.Point(336, 67)
        Me.CodeCaisseTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.CodeCaisseTextBox.MaxLength = 3
        Me.CodeCaisseTextBox.Name = "CodeCaisseTextBox"
        Me.CodeCaisseTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CodeCaisseTextBox.Size = New System.Drawing.Size(24, 13)
        Me.CodeCaisseTextBox.TabIndex = 100
        Me.CodeCaisseTextBox.Text = "000"
        Me.CodeCaisseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CodeCentreTextBox
        '
        Me.CodeCentreTextBox.AcceptsReturn = True
        Me.CodeCentreTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CodeCentreTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CodeCentreTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CodeCentreTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CodeCentreTextBox.Location = New System.Drawing.Point(336, 95)
        Me.CodeCentreTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.CodeCentreTextBox.MaxLength = 4
        Me.CodeCentreTextBox.Name = "CodeCentreTextBox"
        Me.CodeCentreTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CodeCentreTextBox.Size = New System.Drawing.Size(28, 13)
        Me.CodeCentreTextBox.TabIndex = 101
        Me.CodeCentreTextBox.Text = "0000"
        Me.CodeCentreTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'OK_bt
        '
        Me.OK_bt.Location = New System.Drawing.Point(91, 134)
        Me.OK_bt.Name = "OK_bt"
        Me.OK_bt.Size = New System.Drawing.Size(90, 28)
        Me.OK_bt.TabIndex = 84
        Me.OK_bt.Text = "OK"
        Me.OK_bt.UseVisualStyleBackColor = True
        '
        'FrmNouveauPatientAdr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(261, 182)
        Me.Controls.Add(Me.OK_bt)
        Me.Controls.Add(Me.CodeCentreTextBox)
        Me.Controls.Add(Me.CodeCaisseTextBox)
        Me.Controls.Add(Me.CleNirCertifieTextBox)
        Me.Controls.Add(Me.NirCertifieTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.FenetreEtendueBt)
        Me.Controls.Add(Me.RegimeTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cleTextBox)
        Me.Controls.Add(Me._Label18_2)
        Me.Controls.Add(Me.rangGemTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Adr_Button)
        Me.Controls.Add(Me.Sans_Adr_Button)
        Me.Controls.Add(Me.DateNaissanceTextBox)
        Me.Controls.Add(Me.NumAssureTextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label10)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmNouveauPatientAdr"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Nouveau Patient"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents NumAssureTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents DateNaissanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Sans_Adr_Button As System.Windows.Forms.Button
    Friend WithEvents Adr_Button As System.Windows.Forms.Button
    Public WithEvents rangGemTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents cleTextBox As System.Windows.Forms.TextBox
    Public WithEvents _Label18_2 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents RegimeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FenetreEtendueBt As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents NirCertifieTextBox As System.Windows.Forms.TextBox
    Public WithEvents CleNirCertifieTextBox As System.Windows.Forms.TextBox
    Public WithEvents CodeCaisseTextBox As System.Windows.Forms.TextBox
    Public WithEvents CodeCentreTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OK_bt As System.Windows.Forms.Button
End Class
