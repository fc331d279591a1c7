<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fapprad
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Listeappareils As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents libelle As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents identification As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents discipline As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Puissance As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents zoneimplantation As System.Windows.Forms.ComboBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents modetraitement As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Dateinstallation As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents numeroordre As System.Windows.Forms.TextBox
	Public WithEvents cmdNouveau As System.Windows.Forms.Button
	Public WithEvents cmdSupprimer As System.Windows.Forms.Button
	Public WithEvents cmdEnregistrer As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Listeappareils = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.libelle = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.identification = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.discipline = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Puissance = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.zoneimplantation = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.modetraitement = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Dateinstallation = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.numeroordre = New System.Windows.Forms.TextBox()
        Me.cmdNouveau = New System.Windows.Forms.Button()
        Me.cmdSupprimer = New System.Windows.Forms.Button()
        Me.cmdEnregistrer = New System.Windows.Forms.Button()
        Me.cmdFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Appareil"
        '
        'Listeappareils
        '
        Me.Listeappareils.Location = New System.Drawing.Point(140, 12)
        Me.Listeappareils.Name = "Listeappareils"
        Me.Listeappareils.Size = New System.Drawing.Size(248, 21)
        Me.Listeappareils.TabIndex = 1
        Me.Listeappareils.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Libellé"
        '
        'libelle
        '
        Me.libelle.Location = New System.Drawing.Point(140, 42)
        Me.libelle.Name = "libelle"
        Me.libelle.Size = New System.Drawing.Size(248, 20)
        Me.libelle.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Identification"
        '
        'identification
        '
        Me.identification.Location = New System.Drawing.Point(140, 68)
        Me.identification.Name = "identification"
        Me.identification.Size = New System.Drawing.Size(248, 20)
        Me.identification.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Discipline"
        '
        'discipline
        '
        Me.discipline.Location = New System.Drawing.Point(140, 94)
        Me.discipline.Name = "discipline"
        Me.discipline.Size = New System.Drawing.Size(80, 21)
        Me.discipline.TabIndex = 7
        Me.discipline.Items.AddRange(New Object() {"", "035", "753"})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Puissance"
        '
        'Puissance
        '
        Me.Puissance.Location = New System.Drawing.Point(140, 120)
        Me.Puissance.Name = "Puissance"
        Me.Puissance.Size = New System.Drawing.Size(80, 20)
        Me.Puissance.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 149)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Zone d'implantation"
        '
        'zoneimplantation
        '
        Me.zoneimplantation.Location = New System.Drawing.Point(140, 146)
        Me.zoneimplantation.Name = "zoneimplantation"
        Me.zoneimplantation.Size = New System.Drawing.Size(120, 21)
        Me.zoneimplantation.TabIndex = 11
        Me.zoneimplantation.Items.AddRange(New Object() {"PARIS", "RP", "PROVINCE"})
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 175)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Mode de traitement"
        '
        'modetraitement
        '
        Me.modetraitement.Location = New System.Drawing.Point(140, 172)
        Me.modetraitement.Name = "modetraitement"
        Me.modetraitement.Size = New System.Drawing.Size(80, 20)
        Me.modetraitement.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 201)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Date d'installation"
        '
        'Dateinstallation
        '
        Me.Dateinstallation.Location = New System.Drawing.Point(140, 198)
        Me.Dateinstallation.Name = "Dateinstallation"
        Me.Dateinstallation.Size = New System.Drawing.Size(100, 20)
        Me.Dateinstallation.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 227)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Numéro d'ordre"
        '
        'numeroordre
        '
        Me.numeroordre.Location = New System.Drawing.Point(140, 224)
        Me.numeroordre.Name = "numeroordre"
        Me.numeroordre.Size = New System.Drawing.Size(80, 20)
        Me.numeroordre.TabIndex = 17
        '
        'cmdNouveau
        '
        Me.cmdNouveau.Location = New System.Drawing.Point(12, 263)
        Me.cmdNouveau.Name = "cmdNouveau"
        Me.cmdNouveau.Size = New System.Drawing.Size(75, 25)
        Me.cmdNouveau.TabIndex = 18
        Me.cmdNouveau.Text = "Nouveau"
        Me.cmdNouveau.UseVisualStyleBackColor = True
        '
        'cmdSupprimer
        '
        Me.cmdSupprimer.Location = New System.Drawing.Point(93, 263)
        Me.cmdSupprimer.Name = "cmdSupprimer"
        Me.cmdSupprimer.Size = New System.Drawing.Size(75, 25)
        Me.cmdSupprimer.TabIndex = 19
        Me.cmdSupprimer.Text = "Supprimer"
        Me.cmdSupprimer.UseVisualStyleBackColor = True
        '
        'cmdEnregistrer
        '
        Me.cmdEnregistrer.Location = New System.Drawing.Point(232, 263)
        Me.cmdEnregistrer.Name = "cmdEnregistrer"
        Me.cmdEnregistrer.Size = New System.Drawing.Size(75, 25)
        Me.cmdEnregistrer.TabIndex = 20
        Me.cmdEnregistrer.Text = "Enregistrer"
        Me.cmdEnregistrer.UseVisualStyleBackColor = True
        '
        'cmdFermer
        '
        Me.cmdFermer.Location = New System.Drawing.Point(313, 263)
        Me.cmdFermer.Name = "cmdFermer"
        Me.cmdFermer.Size = New System.Drawing.Size(75, 25)
        Me.cmdFermer.TabIndex = 21
        Me.cmdFermer.Text = "Fermer"
        Me.cmdFermer.UseVisualStyleBackColor = True
        '
        'fapprad
        '
        Me.CancelButton = Me.cmdFermer
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Listeappareils)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.libelle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.identification)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.discipline)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Puissance)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.zoneimplantation)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.modetraitement)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Dateinstallation)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.numeroordre)
        Me.Controls.Add(Me.cmdNouveau)
        Me.Controls.Add(Me.cmdSupprimer)
        Me.Controls.Add(Me.cmdEnregistrer)
        Me.Controls.Add(Me.cmdFermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fapprad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Appareils"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
