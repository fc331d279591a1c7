<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmps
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
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents nomps As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents prenomps As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents codecivilite As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents noidentfac As System.Windows.Forms.TextBox
	Public WithEvents cleidentfac As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents codconvention As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents specialite As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents zonetarifaire As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents zoneik As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents agrement1 As System.Windows.Forms.TextBox
	Public WithEvents agrement2 As System.Windows.Forms.TextBox
	Public WithEvents agrement3 As System.Windows.Forms.TextBox
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents motpass As System.Windows.Forms.TextBox
	Public WithEvents depcmu As System.Windows.Forms.CheckBox
	Public WithEvents referent As System.Windows.Forms.CheckBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Check3 As System.Windows.Forms.CheckBox
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents _Optiontarif_0 As System.Windows.Forms.RadioButton
	Public WithEvents _Optiontarif_1 As System.Windows.Forms.RadioButton
	Public WithEvents Optiontarif As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents listom As System.Windows.Forms.ListBox
	Public WithEvents Checkdesactive As System.Windows.Forms.CheckBox
	Public WithEvents cmdNouveau As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.nomps = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.prenomps = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.codecivilite = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.noidentfac = New System.Windows.Forms.TextBox()
		Me.cleidentfac = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.codconvention = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.specialite = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.zonetarifaire = New System.Windows.Forms.TextBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.zoneik = New System.Windows.Forms.TextBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.agrement1 = New System.Windows.Forms.TextBox()
		Me.agrement2 = New System.Windows.Forms.TextBox()
		Me.agrement3 = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.motpass = New System.Windows.Forms.TextBox()
		Me.depcmu = New System.Windows.Forms.CheckBox()
		Me.referent = New System.Windows.Forms.CheckBox()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Check2 = New System.Windows.Forms.CheckBox()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Check3 = New System.Windows.Forms.CheckBox()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me._Optiontarif_0 = New System.Windows.Forms.RadioButton()
		Me._Optiontarif_1 = New System.Windows.Forms.RadioButton()
		Me.Optiontarif = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.listom = New System.Windows.Forms.ListBox()
		Me.Checkdesactive = New System.Windows.Forms.CheckBox()
		Me.cmdNouveau = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdFermer = New System.Windows.Forms.Button()
		CType(Me.Optiontarif, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'List1
		'
		Me.List1.Location = New System.Drawing.Point(12, 12)
		Me.List1.Size = New System.Drawing.Size(220, 400)
		Me.List1.Name = "List1"
		Me.Controls.Add(Me.List1)
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(244, 15)
		Me.Label1.Size = New System.Drawing.Size(130, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = "Nom :"
		Me.Controls.Add(Me.Label1)
		'
		'nomps
		'
		Me.nomps.Location = New System.Drawing.Point(380, 12)
		Me.nomps.Size = New System.Drawing.Size(248, 20)
		Me.nomps.Name = "nomps"
		Me.Controls.Add(Me.nomps)
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(244, 41)
		Me.Label2.Size = New System.Drawing.Size(130, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Text = "Prénom :"
		Me.Controls.Add(Me.Label2)
		'
		'prenomps
		'
		Me.prenomps.Location = New System.Drawing.Point(380, 38)
		Me.prenomps.Size = New System.Drawing.Size(248, 20)
		Me.prenomps.Name = "prenomps"
		Me.Controls.Add(Me.prenomps)
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(244, 67)
		Me.Label3.Size = New System.Drawing.Size(130, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Text = "Code civilité :"
		Me.Controls.Add(Me.Label3)
		'
		'codecivilite
		'
		Me.codecivilite.Location = New System.Drawing.Point(380, 64)
		Me.codecivilite.Size = New System.Drawing.Size(60, 20)
		Me.codecivilite.Name = "codecivilite"
		Me.Controls.Add(Me.codecivilite)
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(244, 93)
		Me.Label4.Size = New System.Drawing.Size(130, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.Text = "N° d'identification :"
		Me.Controls.Add(Me.Label4)
		'
		'noidentfac
		'
		Me.noidentfac.Location = New System.Drawing.Point(380, 90)
		Me.noidentfac.Size = New System.Drawing.Size(120, 20)
		Me.noidentfac.Name = "noidentfac"
		Me.noidentfac.MaxLength = 8
		Me.Controls.Add(Me.noidentfac)
		'
		'cleidentfac
		'
		Me.cleidentfac.Location = New System.Drawing.Point(508, 90)
		Me.cleidentfac.Size = New System.Drawing.Size(30, 20)
		Me.cleidentfac.Name = "cleidentfac"
		Me.cleidentfac.MaxLength = 1
		Me.Controls.Add(Me.cleidentfac)
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(244, 119)
		Me.Label5.Size = New System.Drawing.Size(130, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.Text = "Code convention :"
		Me.Controls.Add(Me.Label5)
		'
		'codconvention
		'
		Me.codconvention.Location = New System.Drawing.Point(380, 116)
		Me.codconvention.Size = New System.Drawing.Size(30, 20)
		Me.codconvention.Name = "codconvention"
		Me.codconvention.MaxLength = 1
		Me.Controls.Add(Me.codconvention)
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(244, 145)
		Me.Label6.Size = New System.Drawing.Size(130, 16)
		Me.Label6.Name = "Label6"
		Me.Label6.Text = "Spécialité :"
		Me.Controls.Add(Me.Label6)
		'
		'specialite
		'
		Me.specialite.Location = New System.Drawing.Point(380, 142)
		Me.specialite.Size = New System.Drawing.Size(40, 20)
		Me.specialite.Name = "specialite"
		Me.specialite.MaxLength = 2
		Me.Controls.Add(Me.specialite)
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(244, 171)
		Me.Label7.Size = New System.Drawing.Size(130, 16)
		Me.Label7.Name = "Label7"
		Me.Label7.Text = "Zone tarifaire :"
		Me.Controls.Add(Me.Label7)
		'
		'zonetarifaire
		'
		Me.zonetarifaire.Location = New System.Drawing.Point(380, 168)
		Me.zonetarifaire.Size = New System.Drawing.Size(40, 20)
		Me.zonetarifaire.Name = "zonetarifaire"
		Me.zonetarifaire.MaxLength = 2
		Me.Controls.Add(Me.zonetarifaire)
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(430, 171)
		Me.Label8.Size = New System.Drawing.Size(80, 16)
		Me.Label8.Name = "Label8"
		Me.Label8.Text = "Zone IK :"
		Me.Controls.Add(Me.Label8)
		'
		'zoneik
		'
		Me.zoneik.Location = New System.Drawing.Point(516, 168)
		Me.zoneik.Size = New System.Drawing.Size(40, 20)
		Me.zoneik.Name = "zoneik"
		Me.zoneik.MaxLength = 2
		Me.Controls.Add(Me.zoneik)
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(244, 197)
		Me.Label9.Size = New System.Drawing.Size(130, 16)
		Me.Label9.Name = "Label9"
		Me.Label9.Text = "Agréments :"
		Me.Controls.Add(Me.Label9)
		'
		'agrement1
		'
		Me.agrement1.Location = New System.Drawing.Point(380, 194)
		Me.agrement1.Size = New System.Drawing.Size(30, 20)
		Me.agrement1.Name = "agrement1"
		Me.agrement1.MaxLength = 1
		Me.Controls.Add(Me.agrement1)
		'
		'agrement2
		'
		Me.agrement2.Location = New System.Drawing.Point(416, 194)
		Me.agrement2.Size = New System.Drawing.Size(30, 20)
		Me.agrement2.Name = "agrement2"
		Me.agrement2.MaxLength = 1
		Me.Controls.Add(Me.agrement2)
		'
		'agrement3
		'
		Me.agrement3.Location = New System.Drawing.Point(452, 194)
		Me.agrement3.Size = New System.Drawing.Size(30, 20)
		Me.agrement3.Name = "agrement3"
		Me.agrement3.MaxLength = 1
		Me.Controls.Add(Me.agrement3)
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(244, 223)
		Me.Label10.Size = New System.Drawing.Size(130, 16)
		Me.Label10.Name = "Label10"
		Me.Label10.Text = "Mot de passe :"
		Me.Controls.Add(Me.Label10)
		'
		'motpass
		'
		Me.motpass.Location = New System.Drawing.Point(380, 220)
		Me.motpass.Size = New System.Drawing.Size(120, 20)
		Me.motpass.Name = "motpass"
		Me.motpass.PasswordChar = "*"c
		Me.Controls.Add(Me.motpass)
		'
		'depcmu
		'
		Me.depcmu.Location = New System.Drawing.Point(244, 248)
		Me.depcmu.Size = New System.Drawing.Size(384, 18)
		Me.depcmu.Name = "depcmu"
		Me.depcmu.Text = "Dépassements autorisés pour les patients CMU"
		Me.Controls.Add(Me.depcmu)
		'
		'referent
		'
		Me.referent.Location = New System.Drawing.Point(244, 270)
		Me.referent.Size = New System.Drawing.Size(384, 18)
		Me.referent.Name = "referent"
		Me.referent.Text = "Médecin référent"
		Me.Controls.Add(Me.referent)
		'
		'Check1
		'
		Me.Check1.Location = New System.Drawing.Point(244, 292)
		Me.Check1.Size = New System.Drawing.Size(384, 18)
		Me.Check1.Name = "Check1"
		Me.Check1.Text = "Option de coordination (OPTAM)"
		Me.Controls.Add(Me.Check1)
		'
		'Check2
		'
		Me.Check2.Location = New System.Drawing.Point(244, 314)
		Me.Check2.Size = New System.Drawing.Size(250, 18)
		Me.Check2.Name = "Check2"
		Me.Check2.Text = "Installé pour la première fois le"
		Me.Controls.Add(Me.Check2)
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(508, 312)
		Me.Text1.Size = New System.Drawing.Size(90, 20)
		Me.Text1.Name = "Text1"
		Me.Text1.MaxLength = 10
		Me.Controls.Add(Me.Text1)
		'
		'Check3
		'
		Me.Check3.Location = New System.Drawing.Point(244, 336)
		Me.Check3.Size = New System.Drawing.Size(250, 18)
		Me.Check3.Name = "Check3"
		Me.Check3.Text = "Installé en zone sous-médicalisée le"
		Me.Controls.Add(Me.Check3)
		'
		'Text2
		'
		Me.Text2.Location = New System.Drawing.Point(508, 334)
		Me.Text2.Size = New System.Drawing.Size(90, 20)
		Me.Text2.Name = "Text2"
		Me.Text2.MaxLength = 10
		Me.Controls.Add(Me.Text2)
		'
		'_Optiontarif_0
		'
		Me._Optiontarif_0.Location = New System.Drawing.Point(244, 362)
		Me._Optiontarif_0.Size = New System.Drawing.Size(120, 18)
		Me._Optiontarif_0.Name = "_Optiontarif_0"
		Me._Optiontarif_0.Text = "Tarif métropole"
		Me.Optiontarif.SetIndex(Me._Optiontarif_0, CType(0, Short))
		Me.Controls.Add(Me._Optiontarif_0)
		'
		'_Optiontarif_1
		'
		Me._Optiontarif_1.Location = New System.Drawing.Point(370, 362)
		Me._Optiontarif_1.Size = New System.Drawing.Size(110, 18)
		Me._Optiontarif_1.Name = "_Optiontarif_1"
		Me._Optiontarif_1.Text = "Tarif outre-mer :"
		Me.Optiontarif.SetIndex(Me._Optiontarif_1, CType(1, Short))
		Me.Controls.Add(Me._Optiontarif_1)
		'
		'listom
		'
		Me.listom.Location = New System.Drawing.Point(484, 360)
		Me.listom.Size = New System.Drawing.Size(144, 44)
		Me.listom.Name = "listom"
		Me.Controls.Add(Me.listom)
		'
		'Checkdesactive
		'
		Me.Checkdesactive.Location = New System.Drawing.Point(244, 410)
		Me.Checkdesactive.Size = New System.Drawing.Size(384, 18)
		Me.Checkdesactive.Name = "Checkdesactive"
		Me.Checkdesactive.Text = "Praticien désactivé sur ce poste"
		Me.Controls.Add(Me.Checkdesactive)
		'
		'cmdNouveau
		'
		Me.cmdNouveau.Location = New System.Drawing.Point(12, 432)
		Me.cmdNouveau.Size = New System.Drawing.Size(88, 26)
		Me.cmdNouveau.Name = "cmdNouveau"
		Me.cmdNouveau.Text = "Nouveau"
		Me.Controls.Add(Me.cmdNouveau)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(444, 432)
		Me.cmdOK.Size = New System.Drawing.Size(88, 26)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "Enregistrer"
		Me.Controls.Add(Me.cmdOK)
		'
		'cmdFermer
		'
		Me.cmdFermer.Location = New System.Drawing.Point(540, 432)
		Me.cmdFermer.Size = New System.Drawing.Size(88, 26)
		Me.cmdFermer.Name = "cmdFermer"
		Me.cmdFermer.Text = "Fermer"
		Me.Controls.Add(Me.cmdFermer)
		'
		'frmps
		'
		Me.ClientSize = New System.Drawing.Size(640, 470)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Name = "frmps"
		Me.Text = "Praticiens"
		CType(Me.Optiontarif, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
