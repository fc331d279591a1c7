<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDifferencesAdr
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDifferencesAdr))
        Me.ToutesDifferencesBt = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.AmoButton = New System.Windows.Forms.Button
        Me.GeneralesLbl = New System.Windows.Forms.Label
        Me.AMLbl = New System.Windows.Forms.Label
        Me.CouvertureLbl = New System.Windows.Forms.Label
        Me.ATLbl = New System.Windows.Forms.Label
        Me.AmcButton = New System.Windows.Forms.Button
        Me.MutuelleLbl = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AMO_CB = New System.Windows.Forms.CheckBox
        Me.AMO_TB = New System.Windows.Forms.TextBox
        Me.Mutuelle_CB = New System.Windows.Forms.CheckBox
        Me.Mutuelle_TB = New System.Windows.Forms.TextBox
        Me.Utiliser_B = New System.Windows.Forms.Button
        Me.AMO_P = New System.Windows.Forms.Panel
        Me.differencesCb = New System.Windows.Forms.CheckBox
        Me.xmlBt = New System.Windows.Forms.Button
        Me.Mutuelle_P = New System.Windows.Forms.Panel
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AMO_P.SuspendLayout()
        Me.Mutuelle_P.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToutesDifferencesBt
        '
        Me.ToutesDifferencesBt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ToutesDifferencesBt.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ToutesDifferencesBt.FlatAppearance.BorderSize = 2
        Me.ToutesDifferencesBt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToutesDifferencesBt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ToutesDifferencesBt.Location = New System.Drawing.Point(266, 7)
        Me.ToutesDifferencesBt.Name = "ToutesDifferencesBt"
        Me.ToutesDifferencesBt.Size = New System.Drawing.Size(196, 28)
        Me.ToutesDifferencesBt.TabIndex = 2
        Me.ToutesDifferencesBt.Text = "<< Prendre Toutes les Différences"
        Me.ToutesDifferencesBt.UseVisualStyleBackColor = False
        Me.ToutesDifferencesBt.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(254, -6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(220, 418)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'AmoButton
        '
        Me.AmoButton.BackColor = System.Drawing.Color.LightGray
        Me.AmoButton.Location = New System.Drawing.Point(266, 43)
        Me.AmoButton.Name = "AmoButton"
        Me.AmoButton.Size = New System.Drawing.Size(184, 262)
        Me.AmoButton.TabIndex = 8
        Me.AmoButton.Text = "<<"
        Me.AmoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AmoButton.UseVisualStyleBackColor = True
        '
        'GeneralesLbl
        '
        Me.GeneralesLbl.BackColor = System.Drawing.Color.Silver
        Me.GeneralesLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GeneralesLbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GeneralesLbl.Location = New System.Drawing.Point(293, 55)
        Me.GeneralesLbl.Name = "GeneralesLbl"
        Me.GeneralesLbl.Size = New System.Drawing.Size(128, 42)
        Me.GeneralesLbl.TabIndex = 9
        Me.GeneralesLbl.Text = "Generales"
        Me.GeneralesLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AMLbl
        '
        Me.AMLbl.BackColor = System.Drawing.Color.Silver
        Me.AMLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AMLbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AMLbl.Location = New System.Drawing.Point(293, 114)
        Me.AMLbl.Name = "AMLbl"
        Me.AMLbl.Size = New System.Drawing.Size(128, 42)
        Me.AMLbl.TabIndex = 10
        Me.AMLbl.Text = "Assurance Maladie"
        Me.AMLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CouvertureLbl
        '
        Me.CouvertureLbl.BackColor = System.Drawing.Color.Silver
        Me.CouvertureLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CouvertureLbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CouvertureLbl.Location = New System.Drawing.Point(293, 174)
        Me.CouvertureLbl.Name = "CouvertureLbl"
        Me.CouvertureLbl.Size = New System.Drawing.Size(128, 42)
        Me.CouvertureLbl.TabIndex = 11
        Me.CouvertureLbl.Text = "Couverture"
        Me.CouvertureLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ATLbl
        '
        Me.ATLbl.BackColor = System.Drawing.Color.Silver
        Me.ATLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ATLbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ATLbl.Location = New System.Drawing.Point(293, 235)
        Me.ATLbl.Name = "ATLbl"
        Me.ATLbl.Size = New System.Drawing.Size(128, 42)
        Me.ATLbl.TabIndex = 12
        Me.ATLbl.Text = "Arrêts de Travail"
        Me.ATLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AmcButton
        '
        Me.AmcButton.Location = New System.Drawing.Point(254, 41)
        Me.AmcButton.Name = "AmcButton"
        Me.AmcButton.Size = New System.Drawing.Size(220, 361)
        Me.AmcButton.TabIndex = 13
        Me.AmcButton.Text = "<<"
        Me.AmcButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AmcButton.UseVisualStyleBackColor = True
        Me.AmcButton.Visible = False
        '
        'MutuelleLbl
        '
        Me.MutuelleLbl.BackColor = System.Drawing.Color.Silver
        Me.MutuelleLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MutuelleLbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MutuelleLbl.Location = New System.Drawing.Point(293, 325)
        Me.MutuelleLbl.Name = "MutuelleLbl"
        Me.MutuelleLbl.Size = New System.Drawing.Size(128, 42)
        Me.MutuelleLbl.TabIndex = 14
        Me.MutuelleLbl.Text = "Mutuelle"
        Me.MutuelleLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AMO_CB
        '
        Me.AMO_CB.AutoSize = True
        Me.AMO_CB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AMO_CB.ForeColor = System.Drawing.Color.Green
        Me.AMO_CB.Location = New System.Drawing.Point(6, 5)
        Me.AMO_CB.Margin = New System.Windows.Forms.Padding(0)
        Me.AMO_CB.Name = "AMO_CB"
        Me.AMO_CB.Size = New System.Drawing.Size(60, 20)
        Me.AMO_CB.TabIndex = 1
        Me.AMO_CB.Text = "AMO"
        Me.ToolTip1.SetToolTip(Me.AMO_CB, "assurance maladie obligatoire")
        Me.AMO_CB.UseVisualStyleBackColor = True
        '
        'AMO_TB
        '
        Me.AMO_TB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AMO_TB.BackColor = System.Drawing.Color.Beige
        Me.AMO_TB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AMO_TB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AMO_TB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AMO_TB.Location = New System.Drawing.Point(5, 26)
        Me.AMO_TB.Margin = New System.Windows.Forms.Padding(0)
        Me.AMO_TB.Multiline = True
        Me.AMO_TB.Name = "AMO_TB"
        Me.AMO_TB.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AMO_TB.Size = New System.Drawing.Size(201, 273)
        Me.AMO_TB.TabIndex = 0
        '
        'Mutuelle_CB
        '
        Me.Mutuelle_CB.AutoSize = True
        Me.Mutuelle_CB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mutuelle_CB.ForeColor = System.Drawing.Color.Green
        Me.Mutuelle_CB.Location = New System.Drawing.Point(6, 5)
        Me.Mutuelle_CB.Margin = New System.Windows.Forms.Padding(0)
        Me.Mutuelle_CB.Name = "Mutuelle_CB"
        Me.Mutuelle_CB.Size = New System.Drawing.Size(85, 20)
        Me.Mutuelle_CB.TabIndex = 2
        Me.Mutuelle_CB.Text = "Mutuelle"
        Me.Mutuelle_CB.UseVisualStyleBackColor = True
        '
        'Mutuelle_TB
        '
        Me.Mutuelle_TB.BackColor = System.Drawing.Color.Beige
        Me.Mutuelle_TB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Mutuelle_TB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mutuelle_TB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Mutuelle_TB.Location = New System.Drawing.Point(5, 26)
        Me.Mutuelle_TB.Margin = New System.Windows.Forms.Padding(0)
        Me.Mutuelle_TB.Multiline = True
        Me.Mutuelle_TB.Name = "Mutuelle_TB"
        Me.Mutuelle_TB.Size = New System.Drawing.Size(201, 58)
        Me.Mutuelle_TB.TabIndex = 1
        '
        'Utiliser_B
        '
        Me.Utiliser_B.Location = New System.Drawing.Point(477, 309)
        Me.Utiliser_B.Margin = New System.Windows.Forms.Padding(0)
        Me.Utiliser_B.Name = "Utiliser_B"
        Me.Utiliser_B.Size = New System.Drawing.Size(211, 30)
        Me.Utiliser_B.TabIndex = 17
        Me.Utiliser_B.Text = "<<  Utiliser ces Droits pour la FSE"
        Me.Utiliser_B.UseCompatibleTextRendering = True
        Me.Utiliser_B.UseVisualStyleBackColor = True
        '
        'AMO_P
        '
        Me.AMO_P.BackColor = System.Drawing.Color.White
        Me.AMO_P.Controls.Add(Me.differencesCb)
        Me.AMO_P.Controls.Add(Me.xmlBt)
        Me.AMO_P.Controls.Add(Me.AMO_CB)
        Me.AMO_P.Controls.Add(Me.AMO_TB)
        Me.AMO_P.Location = New System.Drawing.Point(3, 5)
        Me.AMO_P.Margin = New System.Windows.Forms.Padding(0)
        Me.AMO_P.Name = "AMO_P"
        Me.AMO_P.Size = New System.Drawing.Size(211, 305)
        Me.AMO_P.TabIndex = 18
        '
        'differencesCb
        '
        Me.differencesCb.AutoSize = True
        Me.differencesCb.Location = New System.Drawing.Point(82, 7)
        Me.differencesCb.Name = "differencesCb"
        Me.differencesCb.Size = New System.Drawing.Size(80, 17)
        Me.differencesCb.TabIndex = 3
        Me.differencesCb.Text = "Differences"
        Me.differencesCb.UseVisualStyleBackColor = True
        '
        'xmlBt
        '
        Me.xmlBt.Location = New System.Drawing.Point(168, 3)
        Me.xmlBt.Name = "xmlBt"
        Me.xmlBt.Size = New System.Drawing.Size(37, 21)
        Me.xmlBt.TabIndex = 2
        Me.xmlBt.Text = "XML"
        Me.xmlBt.UseVisualStyleBackColor = True
        '
        'Mutuelle_P
        '
        Me.Mutuelle_P.BackColor = System.Drawing.Color.White
        Me.Mutuelle_P.Controls.Add(Me.Mutuelle_CB)
        Me.Mutuelle_P.Controls.Add(Me.Mutuelle_TB)
        Me.Mutuelle_P.Location = New System.Drawing.Point(3, 315)
        Me.Mutuelle_P.Margin = New System.Windows.Forms.Padding(0)
        Me.Mutuelle_P.Name = "Mutuelle_P"
        Me.Mutuelle_P.Size = New System.Drawing.Size(211, 94)
        Me.Mutuelle_P.TabIndex = 19
        '
        'frmDifferencesAdr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PaleGreen
        Me.ClientSize = New System.Drawing.Size(217, 412)
        Me.ControlBox = False
        Me.Controls.Add(Me.Mutuelle_P)
        Me.Controls.Add(Me.AMO_P)
        Me.Controls.Add(Me.Utiliser_B)
        Me.Controls.Add(Me.MutuelleLbl)
        Me.Controls.Add(Me.ATLbl)
        Me.Controls.Add(Me.CouvertureLbl)
        Me.Controls.Add(Me.AMLbl)
        Me.Controls.Add(Me.GeneralesLbl)
        Me.Controls.Add(Me.ToutesDifferencesBt)
        Me.Controls.Add(Me.AmoButton)
        Me.Controls.Add(Me.AmcButton)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDifferencesAdr"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "    Acquisition des Droits Intégrée"
        Me.ToolTip1.SetToolTip(Me, "ADRI permet d'acquérir les droits à jour en lignes")
        Me.TransparencyKey = System.Drawing.Color.Maroon
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AMO_P.ResumeLayout(False)
        Me.AMO_P.PerformLayout()
        Me.Mutuelle_P.ResumeLayout(False)
        Me.Mutuelle_P.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToutesDifferencesBt As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents AmoButton As System.Windows.Forms.Button
    Friend WithEvents GeneralesLbl As System.Windows.Forms.Label
    Friend WithEvents AMLbl As System.Windows.Forms.Label
    Friend WithEvents CouvertureLbl As System.Windows.Forms.Label
    Friend WithEvents ATLbl As System.Windows.Forms.Label
    Friend WithEvents AmcButton As System.Windows.Forms.Button
    Friend WithEvents MutuelleLbl As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents AMO_CB As System.Windows.Forms.CheckBox
    Friend WithEvents AMO_TB As System.Windows.Forms.TextBox
    Friend WithEvents Mutuelle_CB As System.Windows.Forms.CheckBox
    Friend WithEvents Mutuelle_TB As System.Windows.Forms.TextBox
    Friend WithEvents Utiliser_B As System.Windows.Forms.Button
    Friend WithEvents AMO_P As System.Windows.Forms.Panel
    Friend WithEvents Mutuelle_P As System.Windows.Forms.Panel
    Friend WithEvents xmlBt As System.Windows.Forms.Button
    Friend WithEvents differencesCb As System.Windows.Forms.CheckBox
End Class
