<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Friend Partial Class Formcreateacte
	Inherits System.Windows.Forms.Form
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Check6 As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Text5 As System.Windows.Forms.TextBox
    Public WithEvents Text4 As System.Windows.Forms.TextBox
    Public WithEvents Check13 As System.Windows.Forms.CheckBox
    Public WithEvents Check14 As System.Windows.Forms.CheckBox
    Public WithEvents Check15 As System.Windows.Forms.CheckBox
    Public WithEvents Check16 As System.Windows.Forms.CheckBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Check8 As System.Windows.Forms.CheckBox
    Friend WithEvents Check26 As System.Windows.Forms.CheckBox
    Friend WithEvents Frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Check27 As System.Windows.Forms.CheckBox
    Friend WithEvents Checksmg As System.Windows.Forms.CheckBox
    Friend WithEvents _SSTab1_TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents SSTab1 As System.Windows.Forms.TabControl
    Friend WithEvents Text3 As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Text6 = New System.Windows.Forms.TextBox()
        Me.CheckEXCLUPS = New System.Windows.Forms.CheckBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Text5 = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check6 = New System.Windows.Forms.CheckBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Check13 = New System.Windows.Forms.CheckBox()
        Me.Check14 = New System.Windows.Forms.CheckBox()
        Me.Check15 = New System.Windows.Forms.CheckBox()
        Me.Check16 = New System.Windows.Forms.CheckBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Check11 = New System.Windows.Forms.CheckBox()
        Me.Check8 = New System.Windows.Forms.CheckBox()
        Me.Check7 = New System.Windows.Forms.CheckBox()
        Me.Check12 = New System.Windows.Forms.CheckBox()
        Me.Check17 = New System.Windows.Forms.CheckBox()
        Me.Check9 = New System.Windows.Forms.CheckBox()
        Me.Check18 = New System.Windows.Forms.CheckBox()
        Me.Check10 = New System.Windows.Forms.CheckBox()
        Me.Check19 = New System.Windows.Forms.CheckBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Text11 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Text12 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Text13 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Text14 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text9 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Text10 = New System.Windows.Forms.TextBox()
        Me.Check20 = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Text15 = New System.Windows.Forms.TextBox()
        Me.Check5 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Text7 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Text8 = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.Option3 = New System.Windows.Forms.RadioButton()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.Option5 = New System.Windows.Forms.RadioButton()
        Me.Option6 = New System.Windows.Forms.RadioButton()
        Me.Framecategorie = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Combonomenc = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Combogfg = New System.Windows.Forms.ComboBox()
        Me.Combogfd = New System.Windows.Forms.ComboBox()
        Me.Check28 = New System.Windows.Forms.CheckBox()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.Check21 = New System.Windows.Forms.CheckBox()
        Me.Check22 = New System.Windows.Forms.CheckBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Check23 = New System.Windows.Forms.CheckBox()
        Me.Check24 = New System.Windows.Forms.CheckBox()
        Me.Check25 = New System.Windows.Forms.CheckBox()
        Me.Check26 = New System.Windows.Forms.CheckBox()
        Me.Check27 = New System.Windows.Forms.CheckBox()
        Me.Checksmg = New System.Windows.Forms.CheckBox()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        Me._SSTab1_TabPage5.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Framecategorie.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Size = New System.Drawing.Size(130, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Code de l'acte"
        Me.Text1.Location = New System.Drawing.Point(150, 9)
        Me.Text1.Size = New System.Drawing.Size(90, 20)
        Me.Text1.Name = "Text1"
        Me.Text1.TabIndex = 1
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Size = New System.Drawing.Size(130, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Libellé"
        Me.Text2.Location = New System.Drawing.Point(150, 37)
        Me.Text2.Size = New System.Drawing.Size(380, 20)
        Me.Text2.Name = "Text2"
        Me.Text2.TabIndex = 3
        Me.Label3.Location = New System.Drawing.Point(12, 68)
        Me.Label3.Size = New System.Drawing.Size(130, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Prix"
        Me.Text3.Location = New System.Drawing.Point(150, 65)
        Me.Text3.Size = New System.Drawing.Size(90, 20)
        Me.Text3.Name = "Text3"
        Me.Text3.TabIndex = 5
        Me.Label6.Location = New System.Drawing.Point(270, 68)
        Me.Label6.Size = New System.Drawing.Size(110, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Date de début"
        Me.Text6.Location = New System.Drawing.Point(390, 65)
        Me.Text6.Size = New System.Drawing.Size(90, 20)
        Me.Text6.Name = "Text6"
        Me.Text6.TabIndex = 7
        Me.CheckEXCLUPS.Location = New System.Drawing.Point(12, 94)
        Me.CheckEXCLUPS.Size = New System.Drawing.Size(380, 20)
        Me.CheckEXCLUPS.Name = "CheckEXCLUPS"
        Me.CheckEXCLUPS.TabIndex = 8
        Me.CheckEXCLUPS.Text = "Acte exclu du parcours de soins"
        Me.Command3.Location = New System.Drawing.Point(12, 122)
        Me.Command3.Size = New System.Drawing.Size(220, 26)
        Me.Command3.Name = "Command3"
        Me.Command3.TabIndex = 9
        Me.Command3.Text = "Configuration avancée..."
        Me.SSTab1.Controls.AddRange(New System.Windows.Forms.Control() {Me._SSTab1_TabPage0, Me._SSTab1_TabPage1, Me._SSTab1_TabPage2, Me._SSTab1_TabPage3, Me._SSTab1_TabPage4, Me._SSTab1_TabPage5})
        Me.SSTab1.Location = New System.Drawing.Point(12, 158)
        Me.SSTab1.Size = New System.Drawing.Size(530, 300)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.TabIndex = 10
        Me.Command1.Location = New System.Drawing.Point(340, 466)
        Me.Command1.Size = New System.Drawing.Size(95, 26)
        Me.Command1.Name = "Command1"
        Me.Command1.TabIndex = 11
        Me.Command1.Text = "&OK"
        Me.Command2.Location = New System.Drawing.Point(445, 466)
        Me.Command2.Size = New System.Drawing.Size(95, 26)
        Me.Command2.Name = "Command2"
        Me.Command2.TabIndex = 12
        Me.Command2.Text = "&Annuler"
        Me._SSTab1_TabPage0.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Text4, Me.Label5, Me.Text5, Me.Frame1, Me.Frame4})
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Général"
        Me._SSTab1_TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Frame3, Me.Frame6})
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Bénéficiaires"
        Me._SSTab1_TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label7, Me.Text9, Me.Label10, Me.Text10, Me.Check20, Me.Label15, Me.Text15})
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Remboursement"
        Me._SSTab1_TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check5, Me.Label8, Me.Text7, Me.Label9, Me.Text8, Me.Frame2, Me.Frame8, Me.Framecategorie})
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "Codage"
        Me._SSTab1_TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Frame7, Me.Frame5})
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "Parcours"
        Me._SSTab1_TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check27, Me.Checksmg})
        Me._SSTab1_TabPage5.Name = "_SSTab1_TabPage5"
        Me._SSTab1_TabPage5.TabIndex = 5
        Me._SSTab1_TabPage5.Text = "SMG"
        Me.Label4.Location = New System.Drawing.Point(8, 12)
        Me.Label4.Size = New System.Drawing.Size(170, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Majoration dimanche et férié"
        Me.Text4.Location = New System.Drawing.Point(180, 9)
        Me.Text4.Size = New System.Drawing.Size(70, 20)
        Me.Text4.Name = "Text4"
        Me.Text4.TabIndex = 1
        Me.Label5.Location = New System.Drawing.Point(8, 40)
        Me.Label5.Size = New System.Drawing.Size(170, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Majoration de nuit"
        Me.Text5.Location = New System.Drawing.Point(180, 37)
        Me.Text5.Size = New System.Drawing.Size(70, 20)
        Me.Text5.Name = "Text5"
        Me.Text5.TabIndex = 3
        Me.Frame1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check2, Me.Check3, Me.Check4, Me.Check1, Me.Check6})
        Me.Frame1.Location = New System.Drawing.Point(8, 68)
        Me.Frame1.Size = New System.Drawing.Size(250, 150)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabIndex = 4
        Me.Frame1.Text = "Nature d'assurance"
        Me.Check2.Location = New System.Drawing.Point(10, 20)
        Me.Check2.Size = New System.Drawing.Size(230, 20)
        Me.Check2.Name = "Check2"
        Me.Check2.TabIndex = 0
        Me.Check2.Text = "Maladie"
        Me.Check3.Location = New System.Drawing.Point(10, 44)
        Me.Check3.Size = New System.Drawing.Size(230, 20)
        Me.Check3.Name = "Check3"
        Me.Check3.TabIndex = 1
        Me.Check3.Text = "Maternité"
        Me.Check4.Location = New System.Drawing.Point(10, 68)
        Me.Check4.Size = New System.Drawing.Size(230, 20)
        Me.Check4.Name = "Check4"
        Me.Check4.TabIndex = 2
        Me.Check4.Text = "Accident du travail"
        Me.Check1.Location = New System.Drawing.Point(10, 92)
        Me.Check1.Size = New System.Drawing.Size(230, 20)
        Me.Check1.Name = "Check1"
        Me.Check1.TabIndex = 3
        Me.Check1.Text = "Indemnité de déplacement"
        Me.Check6.Location = New System.Drawing.Point(10, 116)
        Me.Check6.Size = New System.Drawing.Size(230, 20)
        Me.Check6.Name = "Check6"
        Me.Check6.TabIndex = 4
        Me.Check6.Text = "Majoration de nuit"
        Me.Frame4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check13, Me.Check14, Me.Check15, Me.Check16})
        Me.Frame4.Location = New System.Drawing.Point(266, 68)
        Me.Frame4.Size = New System.Drawing.Size(250, 150)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.TabIndex = 5
        Me.Frame4.Text = "Conditions"
        Me.Check13.Location = New System.Drawing.Point(10, 20)
        Me.Check13.Size = New System.Drawing.Size(230, 20)
        Me.Check13.Name = "Check13"
        Me.Check13.TabIndex = 0
        Me.Check13.Text = "Non remboursable"
        Me.Check14.Location = New System.Drawing.Point(10, 44)
        Me.Check14.Size = New System.Drawing.Size(230, 20)
        Me.Check14.Name = "Check14"
        Me.Check14.TabIndex = 1
        Me.Check14.Text = "Entente préalable"
        Me.Check15.Location = New System.Drawing.Point(10, 68)
        Me.Check15.Size = New System.Drawing.Size(230, 20)
        Me.Check15.Name = "Check15"
        Me.Check15.TabIndex = 2
        Me.Check15.Text = "Dépassement pour exigence"
        Me.Check16.Location = New System.Drawing.Point(10, 92)
        Me.Check16.Size = New System.Drawing.Size(230, 20)
        Me.Check16.Name = "Check16"
        Me.Check16.TabIndex = 3
        Me.Check16.Text = "Déplacement non prescrit"
        Me.Frame3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check11, Me.Check8, Me.Check7, Me.Check12, Me.Check17, Me.Check9, Me.Check18, Me.Check10, Me.Check19})
        Me.Frame3.Location = New System.Drawing.Point(8, 8)
        Me.Frame3.Size = New System.Drawing.Size(300, 250)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.TabIndex = 0
        Me.Frame3.Text = "Qualité du bénéficiaire"
        Me.Check11.Location = New System.Drawing.Point(10, 20)
        Me.Check11.Size = New System.Drawing.Size(280, 20)
        Me.Check11.Name = "Check11"
        Me.Check11.TabIndex = 0
        Me.Check11.Text = "Assuré"
        Me.Check8.Location = New System.Drawing.Point(10, 44)
        Me.Check8.Size = New System.Drawing.Size(280, 20)
        Me.Check8.Name = "Check8"
        Me.Check8.TabIndex = 1
        Me.Check8.Text = "Conjoint"
        Me.Check7.Location = New System.Drawing.Point(10, 68)
        Me.Check7.Size = New System.Drawing.Size(280, 20)
        Me.Check7.Name = "Check7"
        Me.Check7.TabIndex = 2
        Me.Check7.Text = "Conjoint divorcé"
        Me.Check12.Location = New System.Drawing.Point(10, 92)
        Me.Check12.Size = New System.Drawing.Size(280, 20)
        Me.Check12.Name = "Check12"
        Me.Check12.TabIndex = 3
        Me.Check12.Text = "Conjoint séparé"
        Me.Check17.Location = New System.Drawing.Point(10, 116)
        Me.Check17.Size = New System.Drawing.Size(280, 20)
        Me.Check17.Name = "Check17"
        Me.Check17.TabIndex = 4
        Me.Check17.Text = "Conjoint veuf"
        Me.Check9.Location = New System.Drawing.Point(10, 140)
        Me.Check9.Size = New System.Drawing.Size(280, 20)
        Me.Check9.Name = "Check9"
        Me.Check9.TabIndex = 5
        Me.Check9.Text = "Concubin"
        Me.Check18.Location = New System.Drawing.Point(10, 164)
        Me.Check18.Size = New System.Drawing.Size(280, 20)
        Me.Check18.Name = "Check18"
        Me.Check18.TabIndex = 6
        Me.Check18.Text = "Enfant"
        Me.Check10.Location = New System.Drawing.Point(10, 188)
        Me.Check10.Size = New System.Drawing.Size(280, 20)
        Me.Check10.Name = "Check10"
        Me.Check10.TabIndex = 7
        Me.Check10.Text = "Collatéral"
        Me.Check19.Location = New System.Drawing.Point(10, 212)
        Me.Check19.Size = New System.Drawing.Size(280, 20)
        Me.Check19.Name = "Check19"
        Me.Check19.TabIndex = 8
        Me.Check19.Text = "Autre ayant droit"
        Me.Frame6.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label11, Me.Text11, Me.Label12, Me.Text12, Me.Label13, Me.Text13, Me.Label14, Me.Text14})
        Me.Frame6.Location = New System.Drawing.Point(316, 8)
        Me.Frame6.Size = New System.Drawing.Size(200, 140)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.TabIndex = 1
        Me.Frame6.Text = "Âge"
        Me.Label11.Location = New System.Drawing.Point(10, 23)
        Me.Label11.Size = New System.Drawing.Size(110, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Minimum (mois)"
        Me.Text11.Location = New System.Drawing.Point(125, 20)
        Me.Text11.Size = New System.Drawing.Size(60, 20)
        Me.Text11.Name = "Text11"
        Me.Text11.TabIndex = 1
        Me.Label12.Location = New System.Drawing.Point(10, 51)
        Me.Label12.Size = New System.Drawing.Size(110, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Minimum (ans)"
        Me.Text12.Location = New System.Drawing.Point(125, 48)
        Me.Text12.Size = New System.Drawing.Size(60, 20)
        Me.Text12.Name = "Text12"
        Me.Text12.TabIndex = 3
        Me.Label13.Location = New System.Drawing.Point(10, 79)
        Me.Label13.Size = New System.Drawing.Size(110, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Maximum (mois)"
        Me.Text13.Location = New System.Drawing.Point(125, 76)
        Me.Text13.Size = New System.Drawing.Size(60, 20)
        Me.Text13.Name = "Text13"
        Me.Text13.TabIndex = 5
        Me.Label14.Location = New System.Drawing.Point(10, 107)
        Me.Label14.Size = New System.Drawing.Size(110, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "Maximum (ans)"
        Me.Text14.Location = New System.Drawing.Point(125, 104)
        Me.Text14.Size = New System.Drawing.Size(60, 20)
        Me.Text14.Name = "Text14"
        Me.Text14.TabIndex = 7
        Me.Label7.Location = New System.Drawing.Point(8, 12)
        Me.Label7.Size = New System.Drawing.Size(170, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Taux de remboursement"
        Me.Text9.Location = New System.Drawing.Point(180, 9)
        Me.Text9.Size = New System.Drawing.Size(70, 20)
        Me.Text9.Name = "Text9"
        Me.Text9.TabIndex = 1
        Me.Label10.Location = New System.Drawing.Point(8, 40)
        Me.Label10.Size = New System.Drawing.Size(170, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Taux CRPCEN"
        Me.Text10.Location = New System.Drawing.Point(180, 37)
        Me.Text10.Size = New System.Drawing.Size(70, 20)
        Me.Text10.Name = "Text10"
        Me.Text10.TabIndex = 3
        Me.Check20.Location = New System.Drawing.Point(8, 68)
        Me.Check20.Size = New System.Drawing.Size(250, 20)
        Me.Check20.Name = "Check20"
        Me.Check20.TabIndex = 4
        Me.Check20.Text = "Remboursé à 100 %"
        Me.Label15.Location = New System.Drawing.Point(8, 100)
        Me.Label15.Size = New System.Drawing.Size(170, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Observations"
        Me.Text15.Location = New System.Drawing.Point(180, 97)
        Me.Text15.Size = New System.Drawing.Size(330, 20)
        Me.Text15.Name = "Text15"
        Me.Text15.TabIndex = 6
        Me.Check5.Location = New System.Drawing.Point(8, 10)
        Me.Check5.Size = New System.Drawing.Size(120, 20)
        Me.Check5.Name = "Check5"
        Me.Check5.TabIndex = 0
        Me.Check5.Text = "Coefficient"
        Me.Label8.Location = New System.Drawing.Point(140, 12)
        Me.Label8.Size = New System.Drawing.Size(60, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "minimum"
        Me.Text7.Location = New System.Drawing.Point(200, 9)
        Me.Text7.Size = New System.Drawing.Size(60, 20)
        Me.Text7.Name = "Text7"
        Me.Text7.TabIndex = 2
        Me.Label9.Location = New System.Drawing.Point(270, 12)
        Me.Label9.Size = New System.Drawing.Size(60, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "maximum"
        Me.Text8.Location = New System.Drawing.Point(330, 9)
        Me.Text8.Size = New System.Drawing.Size(60, 20)
        Me.Text8.Name = "Text8"
        Me.Text8.TabIndex = 4
        Me.Frame2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Option1, Me.Option2})
        Me.Frame2.Location = New System.Drawing.Point(8, 40)
        Me.Frame2.Size = New System.Drawing.Size(200, 70)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.TabIndex = 5
        Me.Frame2.Text = "Prescription"
        Me.Option1.Location = New System.Drawing.Point(10, 18)
        Me.Option1.Size = New System.Drawing.Size(180, 20)
        Me.Option1.Name = "Option1"
        Me.Option1.TabIndex = 0
        Me.Option1.Text = "Obligatoire"
        Me.Option2.Location = New System.Drawing.Point(10, 42)
        Me.Option2.Size = New System.Drawing.Size(180, 20)
        Me.Option2.Name = "Option2"
        Me.Option2.TabIndex = 1
        Me.Option2.Text = "Non obligatoire"
        Me.Frame8.Controls.AddRange(New System.Windows.Forms.Control() {Me.Option3, Me.Option4, Me.Option5, Me.Option6})
        Me.Frame8.Location = New System.Drawing.Point(216, 40)
        Me.Frame8.Size = New System.Drawing.Size(300, 70)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.TabIndex = 6
        Me.Frame8.Text = "Type d'acte"
        Me.Option3.Location = New System.Drawing.Point(10, 18)
        Me.Option3.Size = New System.Drawing.Size(135, 20)
        Me.Option3.Name = "Option3"
        Me.Option3.TabIndex = 0
        Me.Option3.Text = "Acte support"
        Me.Option4.Location = New System.Drawing.Point(155, 18)
        Me.Option4.Size = New System.Drawing.Size(135, 20)
        Me.Option4.Name = "Option4"
        Me.Option4.TabIndex = 1
        Me.Option4.Text = "Supplément"
        Me.Option5.Location = New System.Drawing.Point(10, 42)
        Me.Option5.Size = New System.Drawing.Size(135, 20)
        Me.Option5.Name = "Option5"
        Me.Option5.TabIndex = 2
        Me.Option5.Text = "Déplacement"
        Me.Option6.Location = New System.Drawing.Point(155, 42)
        Me.Option6.Size = New System.Drawing.Size(135, 20)
        Me.Option6.Name = "Option6"
        Me.Option6.TabIndex = 3
        Me.Option6.Text = "Complément"
        Me.Framecategorie.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label16, Me.Combonomenc, Me.Label17, Me.Combogfg, Me.Combogfd, Me.Check28})
        Me.Framecategorie.Location = New System.Drawing.Point(8, 116)
        Me.Framecategorie.Size = New System.Drawing.Size(508, 120)
        Me.Framecategorie.Name = "Framecategorie"
        Me.Framecategorie.TabIndex = 7
        Me.Framecategorie.Text = "Catégorie"
        Me.Label16.Location = New System.Drawing.Point(10, 23)
        Me.Label16.Size = New System.Drawing.Size(130, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Nomenclature"
        Me.Combonomenc.Location = New System.Drawing.Point(145, 20)
        Me.Combonomenc.Size = New System.Drawing.Size(120, 21)
        Me.Combonomenc.Name = "Combonomenc"
        Me.Combonomenc.TabIndex = 1
        Me.Label17.Location = New System.Drawing.Point(10, 51)
        Me.Label17.Size = New System.Drawing.Size(130, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Groupe fonctionnel"
        Me.Combogfg.Location = New System.Drawing.Point(145, 48)
        Me.Combogfg.Size = New System.Drawing.Size(120, 21)
        Me.Combogfg.Name = "Combogfg"
        Me.Combogfg.TabIndex = 3
        Me.Combogfd.Location = New System.Drawing.Point(275, 48)
        Me.Combogfd.Size = New System.Drawing.Size(120, 21)
        Me.Combogfd.Name = "Combogfd"
        Me.Combogfd.TabIndex = 4
        Me.Check28.Location = New System.Drawing.Point(10, 80)
        Me.Check28.Size = New System.Drawing.Size(250, 20)
        Me.Check28.Name = "Check28"
        Me.Check28.TabIndex = 5
        Me.Check28.Text = "Codage affiné"
        Me.Frame7.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check21, Me.Check22})
        Me.Frame7.Location = New System.Drawing.Point(8, 8)
        Me.Frame7.Size = New System.Drawing.Size(508, 80)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.TabIndex = 0
        Me.Frame7.Text = "Médecin traitant"
        Me.Check21.Location = New System.Drawing.Point(10, 20)
        Me.Check21.Size = New System.Drawing.Size(480, 20)
        Me.Check21.Name = "Check21"
        Me.Check21.TabIndex = 0
        Me.Check21.Text = "Acte soumis au parcours de soins"
        Me.Check22.Location = New System.Drawing.Point(10, 44)
        Me.Check22.Size = New System.Drawing.Size(480, 20)
        Me.Check22.Name = "Check22"
        Me.Check22.TabIndex = 1
        Me.Check22.Text = "Acte non soumis à la majoration du médecin traitant"
        Me.Frame5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check23, Me.Check24, Me.Check25, Me.Check26})
        Me.Frame5.Location = New System.Drawing.Point(8, 96)
        Me.Frame5.Size = New System.Drawing.Size(508, 70)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.TabIndex = 1
        Me.Frame5.Text = "Dépassements"
        Me.Check23.Location = New System.Drawing.Point(10, 28)
        Me.Check23.Size = New System.Drawing.Size(110, 20)
        Me.Check23.Name = "Check23"
        Me.Check23.TabIndex = 0
        Me.Check23.Text = "DA"
        Me.Check24.Location = New System.Drawing.Point(130, 28)
        Me.Check24.Size = New System.Drawing.Size(110, 20)
        Me.Check24.Name = "Check24"
        Me.Check24.TabIndex = 1
        Me.Check24.Text = "DM"
        Me.Check25.Location = New System.Drawing.Point(250, 28)
        Me.Check25.Size = New System.Drawing.Size(110, 20)
        Me.Check25.Name = "Check25"
        Me.Check25.TabIndex = 2
        Me.Check25.Text = "DA ED"
        Me.Check26.Location = New System.Drawing.Point(370, 28)
        Me.Check26.Size = New System.Drawing.Size(110, 20)
        Me.Check26.Name = "Check26"
        Me.Check26.TabIndex = 3
        Me.Check26.Text = "DM DE"
        Me.Check27.Location = New System.Drawing.Point(8, 12)
        Me.Check27.Size = New System.Drawing.Size(400, 20)
        Me.Check27.Name = "Check27"
        Me.Check27.TabIndex = 0
        Me.Check27.Text = "Sécurité défense (SMG)"
        Me.Checksmg.Location = New System.Drawing.Point(8, 36)
        Me.Checksmg.Size = New System.Drawing.Size(400, 20)
        Me.Checksmg.Name = "Checksmg"
        Me.Checksmg.TabIndex = 1
        Me.Checksmg.Text = "Tarif réduit SMG"
        '
        'Formcreateacte
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 500)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Text1, Me.Label2, Me.Text2, Me.Label3, Me.Text3, Me.Label6, Me.Text6, Me.CheckEXCLUPS, Me.Command3, Me.SSTab1, Me.Command1, Me.Command2})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Formcreateacte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mise à jour express d'un acte NGAP"
        Me.Frame5.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Framecategorie.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me._SSTab1_TabPage5.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

#End Region
	Private rspd As DAO.Recordset
	Private rspe As DAO.Recordset
	Private rsts As DAO.Recordset
	Private rspr As DAO.Recordset
	Private rspq As DAO.Recordset
	Private rsps As DAO.Recordset
	Private enquite As Boolean
	Private enchargement As Boolean
	Private modifie As Boolean
	Private modifiet As Boolean
	Private modifien As Boolean
	Private modifiec As Boolean
	Private modifiez As Boolean
End Class
