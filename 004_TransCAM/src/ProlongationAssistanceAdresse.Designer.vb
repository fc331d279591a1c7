<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class prolongationAssistanceAdresse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(prolongationAssistanceAdresse))
        Me.btPayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbPrenom = New System.Windows.Forms.TextBox()
        Me.tbNom = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbRue = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbComplement = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbCp = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbVille = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbTel = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblMontant = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btPayer
        '
        Me.btPayer.Location = New System.Drawing.Point(140, 316)
        Me.btPayer.Name = "btPayer"
        Me.btPayer.Size = New System.Drawing.Size(139, 45)
        Me.btPayer.TabIndex = 9
        Me.btPayer.Text = "Payer"
        Me.btPayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(155, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Prénom"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Nom"
        '
        'tbPrenom
        '
        Me.tbPrenom.Location = New System.Drawing.Point(158, 62)
        Me.tbPrenom.Name = "tbPrenom"
        Me.tbPrenom.Size = New System.Drawing.Size(69, 20)
        Me.tbPrenom.TabIndex = 6
        '
        'tbNom
        '
        Me.tbNom.Location = New System.Drawing.Point(21, 62)
        Me.tbNom.Name = "tbNom"
        Me.tbNom.Size = New System.Drawing.Size(64, 20)
        Me.tbNom.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Numéro et nom de rue"
        '
        'tbRue
        '
        Me.tbRue.Location = New System.Drawing.Point(21, 131)
        Me.tbRue.Name = "tbRue"
        Me.tbRue.Size = New System.Drawing.Size(64, 20)
        Me.tbRue.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(161, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Complement d'adresse"
        '
        'tbComplement
        '
        Me.tbComplement.Location = New System.Drawing.Point(158, 131)
        Me.tbComplement.Name = "tbComplement"
        Me.tbComplement.Size = New System.Drawing.Size(64, 20)
        Me.tbComplement.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 165)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Code Postal"
        '
        'tbCp
        '
        Me.tbCp.Location = New System.Drawing.Point(21, 194)
        Me.tbCp.Name = "tbCp"
        Me.tbCp.Size = New System.Drawing.Size(64, 20)
        Me.tbCp.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(155, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Ville"
        '
        'tbVille
        '
        Me.tbVille.Location = New System.Drawing.Point(158, 194)
        Me.tbVille.Name = "tbVille"
        Me.tbVille.Size = New System.Drawing.Size(64, 20)
        Me.tbVille.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 13)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Téléphone"
        '
        'tbTel
        '
        Me.tbTel.Location = New System.Drawing.Point(21, 251)
        Me.tbTel.Name = "tbTel"
        Me.tbTel.Size = New System.Drawing.Size(64, 20)
        Me.tbTel.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.tbTel)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.tbVille)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.tbCp)
        Me.GroupBox2.Controls.Add(Me.tbComplement)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.tbRue)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.tbPrenom)
        Me.GroupBox2.Controls.Add(Me.tbNom)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(265, 285)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Informations de facturation"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(155, 101)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 13)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Complement"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(11, 308)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(124, 13)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Montant de l'assistance :"
        '
        'lblMontant
        '
        Me.lblMontant.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMontant.Location = New System.Drawing.Point(19, 327)
        Me.lblMontant.Name = "lblMontant"
        Me.lblMontant.Size = New System.Drawing.Size(85, 34)
        Me.lblMontant.TabIndex = 31
        Me.lblMontant.Text = "150€"
        '
        'prolongationAssistanceAdresse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 372)
        Me.Controls.Add(Me.lblMontant)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btPayer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "prolongationAssistanceAdresse"
        Me.Text = "Prolongation Assistance Adresse"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btPayer As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents tbPrenom As TextBox
    Friend WithEvents tbNom As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tbRue As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents tbComplement As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents tbCp As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents tbVille As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents tbTel As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lblMontant As Label
End Class
