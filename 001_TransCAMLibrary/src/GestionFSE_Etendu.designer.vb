<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GestionFSE_Etendu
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
        Me.ReservePsCb = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NirAssureTb = New System.Windows.Forms.TextBox()
        Me.DateNaissanceTb = New System.Windows.Forms.TextBox()
        Me.RangNaissanceTb = New System.Windows.Forms.TextBox()
        Me.RegimeTb = New System.Windows.Forms.TextBox()
        Me.CaisseTb = New System.Windows.Forms.TextBox()
        Me.CentreTb = New System.Windows.Forms.TextBox()
        Me.DateSoinsDebutTb = New System.Windows.Forms.TextBox()
        Me.DateSoinsFinTb = New System.Windows.Forms.TextBox()
        Me.CodePrestationSaisiTb = New System.Windows.Forms.TextBox()
        Me.CodePrestationTransmisTb = New System.Windows.Forms.TextBox()
        Me.NirBenefTb = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ReservePsCb
        '
        Me.ReservePsCb.AutoSize = True
        Me.ReservePsCb.ForeColor = System.Drawing.Color.Black
        Me.ReservePsCb.Location = New System.Drawing.Point(46, 26)
        Me.ReservePsCb.Name = "ReservePsCb"
        Me.ReservePsCb.Size = New System.Drawing.Size(143, 17)
        Me.ReservePsCb.TabIndex = 34
        Me.ReservePsCb.Text = "Uniquement Reservé PS"
        Me.ReservePsCb.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Nir De l'Assuré"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 121)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Date de Naissance Bénéficiaire"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(159, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Rang de Naissance Bénéficiaire"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Régime"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(170, 194)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Caisse"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 228)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Centre"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 264)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 13)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Date de Soins Entre"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 296)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(107, 13)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "Code Prestation Saisi"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(25, 330)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(127, 13)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "Code Prestation Transmis"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(191, 260)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 13)
        Me.Label10.TabIndex = 44
        Me.Label10.Text = "Et"
        '
        'NirAssureTb
        '
        Me.NirAssureTb.Location = New System.Drawing.Point(110, 55)
        Me.NirAssureTb.Name = "NirAssureTb"
        Me.NirAssureTb.Size = New System.Drawing.Size(98, 20)
        Me.NirAssureTb.TabIndex = 45
        '
        'DateNaissanceTb
        '
        Me.DateNaissanceTb.Location = New System.Drawing.Point(187, 118)
        Me.DateNaissanceTb.Name = "DateNaissanceTb"
        Me.DateNaissanceTb.Size = New System.Drawing.Size(59, 20)
        Me.DateNaissanceTb.TabIndex = 46
        '
        'RangNaissanceTb
        '
        Me.RangNaissanceTb.Location = New System.Drawing.Point(187, 149)
        Me.RangNaissanceTb.Name = "RangNaissanceTb"
        Me.RangNaissanceTb.Size = New System.Drawing.Size(59, 20)
        Me.RangNaissanceTb.TabIndex = 47
        '
        'RegimeTb
        '
        Me.RegimeTb.Location = New System.Drawing.Point(93, 191)
        Me.RegimeTb.Name = "RegimeTb"
        Me.RegimeTb.Size = New System.Drawing.Size(59, 20)
        Me.RegimeTb.TabIndex = 48
        '
        'CaisseTb
        '
        Me.CaisseTb.Location = New System.Drawing.Point(214, 191)
        Me.CaisseTb.Name = "CaisseTb"
        Me.CaisseTb.Size = New System.Drawing.Size(59, 20)
        Me.CaisseTb.TabIndex = 49
        '
        'CentreTb
        '
        Me.CentreTb.Location = New System.Drawing.Point(93, 221)
        Me.CentreTb.Name = "CentreTb"
        Me.CentreTb.Size = New System.Drawing.Size(59, 20)
        Me.CentreTb.TabIndex = 50
        '
        'DateSoinsDebutTb
        '
        Me.DateSoinsDebutTb.Location = New System.Drawing.Point(133, 257)
        Me.DateSoinsDebutTb.Name = "DateSoinsDebutTb"
        Me.DateSoinsDebutTb.Size = New System.Drawing.Size(56, 20)
        Me.DateSoinsDebutTb.TabIndex = 51
        '
        'DateSoinsFinTb
        '
        Me.DateSoinsFinTb.Location = New System.Drawing.Point(214, 257)
        Me.DateSoinsFinTb.Name = "DateSoinsFinTb"
        Me.DateSoinsFinTb.Size = New System.Drawing.Size(55, 20)
        Me.DateSoinsFinTb.TabIndex = 52
        '
        'CodePrestationSaisiTb
        '
        Me.CodePrestationSaisiTb.Location = New System.Drawing.Point(158, 293)
        Me.CodePrestationSaisiTb.Name = "CodePrestationSaisiTb"
        Me.CodePrestationSaisiTb.Size = New System.Drawing.Size(59, 20)
        Me.CodePrestationSaisiTb.TabIndex = 53
        '
        'CodePrestationTransmisTb
        '
        Me.CodePrestationTransmisTb.Location = New System.Drawing.Point(158, 327)
        Me.CodePrestationTransmisTb.Name = "CodePrestationTransmisTb"
        Me.CodePrestationTransmisTb.Size = New System.Drawing.Size(59, 20)
        Me.CodePrestationTransmisTb.TabIndex = 54
        '
        'NirBenefTb
        '
        Me.NirBenefTb.Location = New System.Drawing.Point(148, 81)
        Me.NirBenefTb.Name = "NirBenefTb"
        Me.NirBenefTb.Size = New System.Drawing.Size(98, 20)
        Me.NirBenefTb.TabIndex = 56
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(25, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 13)
        Me.Label11.TabIndex = 55
        Me.Label11.Text = "Nir Du Bénéficiaire"
        '
        'GestionFSE_Etendu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 359)
        Me.Controls.Add(Me.NirBenefTb)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.CodePrestationTransmisTb)
        Me.Controls.Add(Me.CodePrestationSaisiTb)
        Me.Controls.Add(Me.DateSoinsFinTb)
        Me.Controls.Add(Me.DateSoinsDebutTb)
        Me.Controls.Add(Me.CentreTb)
        Me.Controls.Add(Me.CaisseTb)
        Me.Controls.Add(Me.RegimeTb)
        Me.Controls.Add(Me.RangNaissanceTb)
        Me.Controls.Add(Me.DateNaissanceTb)
        Me.Controls.Add(Me.NirAssureTb)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ReservePsCb)
        Me.Name = "GestionFSE_Etendu"
        Me.Text = "Recherche Avancée"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReservePsCb As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NirAssureTb As System.Windows.Forms.TextBox
    Friend WithEvents DateNaissanceTb As System.Windows.Forms.TextBox
    Friend WithEvents RangNaissanceTb As System.Windows.Forms.TextBox
    Friend WithEvents RegimeTb As System.Windows.Forms.TextBox
    Friend WithEvents CaisseTb As System.Windows.Forms.TextBox
    Friend WithEvents CentreTb As System.Windows.Forms.TextBox
    Friend WithEvents DateSoinsDebutTb As System.Windows.Forms.TextBox
    Friend WithEvents DateSoinsFinTb As System.Windows.Forms.TextBox
    Friend WithEvents CodePrestationSaisiTb As System.Windows.Forms.TextBox
    Friend WithEvents CodePrestationTransmisTb As System.Windows.Forms.TextBox
    Friend WithEvents NirBenefTb As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
