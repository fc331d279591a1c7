<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigOCT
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.octTypeDestinataire = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.octNumeroDuDestinataire = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.octAdresseDeDestination = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Annuler = New System.Windows.Forms.Button()
        Me.octType1 = New System.Windows.Forms.RadioButton()
        Me.octType2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.octApplication = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CertificatCombo = New System.Windows.Forms.ComboBox()
        Me.OpenCertificat = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FseEnrichieCb = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "CRF"
        Me.Label1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(140, 53)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(183, 20)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(140, 41)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(183, 20)
        Me.TextBox2.TabIndex = 3
        Me.TextBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nom du fichier"
        Me.Label2.Visible = False
        '
        'octTypeDestinataire
        '
        Me.octTypeDestinataire.Location = New System.Drawing.Point(140, 79)
        Me.octTypeDestinataire.MaxLength = 2
        Me.octTypeDestinataire.Name = "octTypeDestinataire"
        Me.octTypeDestinataire.Size = New System.Drawing.Size(183, 20)
        Me.octTypeDestinataire.TabIndex = 5
        Me.octTypeDestinataire.Text = "OT"
        Me.octTypeDestinataire.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Type Destinataire"
        '
        'octNumeroDuDestinataire
        '
        Me.octNumeroDuDestinataire.Location = New System.Drawing.Point(140, 120)
        Me.octNumeroDuDestinataire.Name = "octNumeroDuDestinataire"
        Me.octNumeroDuDestinataire.Size = New System.Drawing.Size(183, 20)
        Me.octNumeroDuDestinataire.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Numero du destinataire"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(140, 160)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(183, 20)
        Me.TextBox5.TabIndex = 9
        Me.TextBox5.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 163)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Zone de message"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Type d'OCT"
        '
        'octAdresseDeDestination
        '
        Me.octAdresseDeDestination.Location = New System.Drawing.Point(140, 13)
        Me.octAdresseDeDestination.Name = "octAdresseDeDestination"
        Me.octAdresseDeDestination.Size = New System.Drawing.Size(183, 20)
        Me.octAdresseDeDestination.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Adresse de destination"
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(204, 333)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(68, 23)
        Me.Button_OK.TabIndex = 14
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Annuler
        '
        Me.Button_Annuler.Location = New System.Drawing.Point(111, 333)
        Me.Button_Annuler.Name = "Button_Annuler"
        Me.Button_Annuler.Size = New System.Drawing.Size(66, 23)
        Me.Button_Annuler.TabIndex = 15
        Me.Button_Annuler.Text = "Annuler"
        Me.Button_Annuler.UseVisualStyleBackColor = True
        '
        'octType1
        '
        Me.octType1.AutoSize = True
        Me.octType1.Location = New System.Drawing.Point(142, 8)
        Me.octType1.Name = "octType1"
        Me.octType1.Size = New System.Drawing.Size(133, 17)
        Me.octType1.TabIndex = 16
        Me.octType1.TabStop = True
        Me.octType1.Text = "Eclatement à la source"
        Me.octType1.UseVisualStyleBackColor = True
        '
        'octType2
        '
        Me.octType2.AutoSize = True
        Me.octType2.Location = New System.Drawing.Point(142, 29)
        Me.octType2.Name = "octType2"
        Me.octType2.Size = New System.Drawing.Size(93, 17)
        Me.octType2.TabIndex = 17
        Me.octType2.TabStop = True
        Me.octType2.Text = "Fichier Unique"
        Me.octType2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.octApplication)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.CertificatCombo)
        Me.GroupBox1.Controls.Add(Me.OpenCertificat)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.octAdresseDeDestination)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.octNumeroDuDestinataire)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.octTypeDestinataire)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(37, 91)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(333, 236)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        '
        'octApplication
        '
        Me.octApplication.Location = New System.Drawing.Point(140, 49)
        Me.octApplication.MaxLength = 2
        Me.octApplication.Name = "octApplication"
        Me.octApplication.Size = New System.Drawing.Size(183, 20)
        Me.octApplication.TabIndex = 22
        Me.octApplication.Text = "TO"
        Me.octApplication.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Application"
        '
        'CertificatCombo
        '
        Me.CertificatCombo.FormattingEnabled = True
        Me.CertificatCombo.Location = New System.Drawing.Point(140, 197)
        Me.CertificatCombo.Name = "CertificatCombo"
        Me.CertificatCombo.Size = New System.Drawing.Size(158, 21)
        Me.CertificatCombo.TabIndex = 17
        '
        'OpenCertificat
        '
        Me.OpenCertificat.Location = New System.Drawing.Point(304, 197)
        Me.OpenCertificat.Name = "OpenCertificat"
        Me.OpenCertificat.Size = New System.Drawing.Size(26, 21)
        Me.OpenCertificat.TabIndex = 16
        Me.OpenCertificat.Text = "..."
        Me.OpenCertificat.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 200)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Certificat"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.octType2)
        Me.GroupBox2.Controls.Add(Me.octType1)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(37, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(332, 52)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FseEnrichieCb
        '
        Me.FseEnrichieCb.AutoSize = True
        Me.FseEnrichieCb.Location = New System.Drawing.Point(179, 68)
        Me.FseEnrichieCb.Name = "FseEnrichieCb"
        Me.FseEnrichieCb.Size = New System.Drawing.Size(142, 17)
        Me.FseEnrichieCb.TabIndex = 20
        Me.FseEnrichieCb.Text = "Utiliser les FSE Enrichies"
        Me.FseEnrichieCb.UseVisualStyleBackColor = True
        '
        'frmConfigOCT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(405, 368)
        Me.Controls.Add(Me.FseEnrichieCb)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button_Annuler)
        Me.Controls.Add(Me.Button_OK)
        Me.Name = "frmConfigOCT"
        Me.Text = "Configuration de l'OCT"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents octTypeDestinataire As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents octNumeroDuDestinataire As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents octAdresseDeDestination As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Annuler As System.Windows.Forms.Button
    Public WithEvents octType1 As System.Windows.Forms.RadioButton
    Public WithEvents octType2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OpenCertificat As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents CertificatCombo As System.Windows.Forms.ComboBox
    Public WithEvents FseEnrichieCb As System.Windows.Forms.CheckBox
    Public WithEvents octApplication As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
