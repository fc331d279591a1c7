Partial Class Formsoin
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formsoin))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Combotiers = New System.Windows.Forms.ComboBox
		Me.CheckAg2035 = New System.Windows.Forms.CheckBox
		Me._datact_0 = New System.Windows.Forms.TextBox
		Me._prescs_0 = New System.Windows.Forms.TextBox
		Me._ordo_0 = New System.Windows.Forms.TextBox
		Me._BTA_0 = New System.Windows.Forms.Button
		Me.Checkpasmt = New System.Windows.Forms.CheckBox
		Me.Checkjemt = New System.Windows.Forms.CheckBox
		Me.Checkdeclmt = New System.Windows.Forms.CheckBox
		Me.nomoriente = New System.Windows.Forms.ComboBox
		Me.prenomoriente = New System.Windows.Forms.TextBox
		Me._t_4 = New System.Windows.Forms.TextBox
		Me._t_5 = New System.Windows.Forms.TextBox
		Me.BtnSTS = New System.Windows.Forms.Button
		Me.CheckSMG = New System.Windows.Forms.CheckBox
		Me.carnetmed = New System.Windows.Forms.CheckBox
		Me.decavf = New System.Windows.Forms.CheckBox
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.Command3 = New System.Windows.Forms.Button
		Me.Check4 = New System.Windows.Forms.CheckBox
		Me.dateacc = New System.Windows.Forms.TextBox
		Me._Check1_1 = New System.Windows.Forms.CheckBox
		Me._Check1_0 = New System.Windows.Forms.CheckBox
		Me.datmat = New System.Windows.Forms.TextBox
		Me.Option2 = New System.Windows.Forms.RadioButton
		Me.Option1 = New System.Windows.Forms.RadioButton
		Me.fsevalid = New System.Windows.Forms.CheckBox
		Me.tpamo = New System.Windows.Forms.CheckBox
		Me.tpcomp = New System.Windows.Forms.CheckBox
		Me.TopM = New System.Windows.Forms.CheckBox
		Me.CMU = New System.Windows.Forms.CheckBox
		Me.CASAME = New System.Windows.Forms.CheckBox
		Me.datefds = New System.Windows.Forms.TextBox
		Me.actserie = New System.Windows.Forms.CheckBox
		Me.signerfse = New System.Windows.Forms.CheckBox
		Me.Label21 = New System.Windows.Forms.Label
		Me.DRE = New System.Windows.Forms.CheckBox
		Me.dressfse = New System.Windows.Forms.CheckBox
		Me.checkActeExonerant = New System.Windows.Forms.CheckBox
		Me.checkPrevention = New System.Windows.Forms.CheckBox
		Me.regime = New System.Windows.Forms.Label
		Me.codecouverture = New System.Windows.Forms.Label
		Me.caisse = New System.Windows.Forms.Label
		Me.centre = New System.Windows.Forms.Label
		Me.Check3 = New System.Windows.Forms.CheckBox
		Me.Check5 = New System.Windows.Forms.CheckBox
		Me.agreeratpx = New System.Windows.Forms.CheckBox
		Me.Label10x = New System.Windows.Forms.Label
		Me._saiprescripteur_0 = New System.Windows.Forms.TextBox
		Me.origpj = New System.Windows.Forms.TextBox
		Me.datepj = New System.Windows.Forms.TextBox
		Me.Combonpj = New System.Windows.Forms.ComboBox
		Me.SSPanelverso = New System.Windows.Forms.Panel
		Me.SSPanel10 = New System.Windows.Forms.Panel
		Me._t1_0 = New System.Windows.Forms.Panel
		Me._picnomps_3 = New System.Windows.Forms.Label
		Me._picnomps_2 = New System.Windows.Forms.Label
		Me._picnomps_1 = New System.Windows.Forms.Label
		Me._picnomps_0 = New System.Windows.Forms.Label
		Me.SSPanel13 = New System.Windows.Forms.GroupBox
		Me.radionobs = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me._picnomps_4 = New System.Windows.Forms.Label
		Me.Panelpai0 = New System.Windows.Forms.Panel
		Me._Label6_8 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me._c_5 = New System.Windows.Forms.TextBox
		Me._de_0 = New System.Windows.Forms.TextBox
		Me._c_7 = New System.Windows.Forms.TextBox
		Me._c_8 = New System.Windows.Forms.TextBox
		Me._c_9 = New System.Windows.Forms.TextBox
		Me._c_10 = New System.Windows.Forms.TextBox
		Me._c_19 = New System.Windows.Forms.TextBox
		Me._c_20 = New System.Windows.Forms.TextBox
		Me._c_21 = New System.Windows.Forms.TextBox
		Me._c_22 = New System.Windows.Forms.TextBox
		Me.Frame8 = New System.Windows.Forms.Panel
		Me.SScheckHP = New System.Windows.Forms.CheckBox
		Me.Combobanque = New System.Windows.Forms.ComboBox
		Me.Montantregle = New System.Windows.Forms.TextBox
		Me.Comboreglement = New System.Windows.Forms.ComboBox
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.datenc = New System.Windows.Forms.TextBox
		Me.lblHP = New System.Windows.Forms.Label
		Me.Labreg3 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label28 = New System.Windows.Forms.Label
		Me.Labeleuro = New System.Windows.Forms.Label
		Me._Label6_4 = New System.Windows.Forms.Label
		Me._Label6_3 = New System.Windows.Forms.Label
		Me._Label6_5 = New System.Windows.Forms.Label
		Me._Label6_7 = New System.Windows.Forms.Label
		Me._Label6_6 = New System.Windows.Forms.Label
		Me._Label6_2 = New System.Windows.Forms.Label
		Me._Label6_0 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.tierspay = New System.Windows.Forms.Label
		Me.mtpaye = New System.Windows.Forms.Label
		Me._Label6_1 = New System.Windows.Forms.Label
		Me._Label7_9 = New System.Windows.Forms.Label
		Me._Label7_8 = New System.Windows.Forms.Label
		Me._Label7_7 = New System.Windows.Forms.Label
		Me.SSPanel15 = New System.Windows.Forms.Panel
		Me._sigpres_0 = New System.Windows.Forms.TextBox
		Me.Label26 = New System.Windows.Forms.Label
		Me._Labpres_5 = New System.Windows.Forms.Label
		Me._Labpres_0 = New System.Windows.Forms.Label
		Me._Labpres_1 = New System.Windows.Forms.Label
		Me._Labpres_2 = New System.Windows.Forms.Label
		Me._Labpres_3 = New System.Windows.Forms.Label
		Me._Labpres_4 = New System.Windows.Forms.Label
		Me.Panelparcours = New System.Windows.Forms.Panel
		Me.btnIMT = New System.Windows.Forms.Button
		Me.listmt = New System.Windows.Forms.ComboBox
		Me.nomorientebis = New System.Windows.Forms.TextBox
		Me.titreparcours = New System.Windows.Forms.Label
		Me.labparsoin = New System.Windows.Forms.Label
		Me.Labnommed = New System.Windows.Forms.Label
		Me.SSPanel12 = New System.Windows.Forms.Panel
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.SSPanel11 = New System.Windows.Forms.Panel
		Me.Panelpresc2 = New System.Windows.Forms.Panel
		Me.Check6 = New System.Windows.Forms.CheckBox
		Me._combosaiprescripteur_1 = New System.Windows.Forms.ComboBox
		Me._saiprescripteur_2 = New System.Windows.Forms.TextBox
		Me._Labprescripteur_0 = New System.Windows.Forms.Label
		Me._Labprescripteur_1 = New System.Windows.Forms.Label
		Me._Labprescripteur_2 = New System.Windows.Forms.Label
		Me.Panelpresc = New System.Windows.Forms.Panel
		Me._saiprescripteur_1 = New System.Windows.Forms.TextBox
		Me._Labprescripteur_3 = New System.Windows.Forms.Label
		Me.SSPanel14 = New System.Windows.Forms.Panel
		Me._t_2 = New System.Windows.Forms.TextBox
		Me._t_3 = New System.Windows.Forms.TextBox
		Me.Label22 = New System.Windows.Forms.Label
		Me.labnomprenom = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SSPanelrecto = New System.Windows.Forms.Panel
		Me.SSPanel110 = New System.Windows.Forms.Panel
		Me._r_0 = New System.Windows.Forms.TextBox
		Me._r_1 = New System.Windows.Forms.TextBox
		Me._r_2 = New System.Windows.Forms.TextBox
		Me._r_3 = New System.Windows.Forms.TextBox
		Me._r_4 = New System.Windows.Forms.TextBox
		Me._r_5 = New System.Windows.Forms.TextBox
		Me._r_6 = New System.Windows.Forms.TextBox
		Me._Label9_50 = New System.Windows.Forms.Label
		Me._Label9_51 = New System.Windows.Forms.Label
		Me._Label9_52 = New System.Windows.Forms.Label
		Me._Label9_53 = New System.Windows.Forms.Label
		Me.SSPanel111 = New System.Windows.Forms.GroupBox
		Me._r_8 = New System.Windows.Forms.TextBox
		Me._r_7 = New System.Windows.Forms.TextBox
		Me.S4 = New System.Windows.Forms.CheckBox
		Me.S3 = New System.Windows.Forms.CheckBox
		Me.S2 = New System.Windows.Forms.CheckBox
		Me.S1 = New System.Windows.Forms.CheckBox
		Me.S0 = New System.Windows.Forms.CheckBox
		Me._Label9_0 = New System.Windows.Forms.Label
		Me._Label9_1 = New System.Windows.Forms.Label
		Me._Label9_2 = New System.Windows.Forms.Label
		Me._Label9_3 = New System.Windows.Forms.Label
		Me._Label9_4 = New System.Windows.Forms.Label
		Me.SSPanel112 = New System.Windows.Forms.Panel
		Me.SSPanel16 = New System.Windows.Forms.Panel
		Me.SSPanel18 = New System.Windows.Forms.Panel
		Me.S7 = New System.Windows.Forms.CheckBox
		Me.S6 = New System.Windows.Forms.CheckBox
		Me.S5 = New System.Windows.Forms.CheckBox
		Me._r_9 = New System.Windows.Forms.TextBox
		Me._Label9_62 = New System.Windows.Forms.Label
		Me._Label9_6 = New System.Windows.Forms.Label
		Me._Label9_5 = New System.Windows.Forms.Label
		Me._Label9_30 = New System.Windows.Forms.Label
		Me._Label9_7 = New System.Windows.Forms.Label
		Me._Label9_29 = New System.Windows.Forms.Label
		Me._Label9_59 = New System.Windows.Forms.Label
		Me.SSPanel113 = New System.Windows.Forms.GroupBox
		Me.SSPanel115 = New System.Windows.Forms.Panel
		Me.S13 = New System.Windows.Forms.CheckBox
		Me.S12 = New System.Windows.Forms.CheckBox
		Me.S11 = New System.Windows.Forms.CheckBox
		Me.S10 = New System.Windows.Forms.CheckBox
		Me.S9 = New System.Windows.Forms.CheckBox
		Me.S8 = New System.Windows.Forms.CheckBox
		Me._r_12 = New System.Windows.Forms.TextBox
		Me._r_11 = New System.Windows.Forms.TextBox
		Me._r_10 = New System.Windows.Forms.TextBox
		Me.SSPanel19 = New System.Windows.Forms.Panel
		Me.SSpanel116 = New System.Windows.Forms.Panel
		Me.SSpanel118 = New System.Windows.Forms.Panel
		Me._Label9_13 = New System.Windows.Forms.Label
		Me._Label9_12 = New System.Windows.Forms.Label
		Me._Label9_33 = New System.Windows.Forms.Label
		Me._Label9_23 = New System.Windows.Forms.Label
		Me._Label9_8 = New System.Windows.Forms.Label
		Me._Label9_9 = New System.Windows.Forms.Label
		Me._Label9_10 = New System.Windows.Forms.Label
		Me._Label9_11 = New System.Windows.Forms.Label
		Me._Label9_32 = New System.Windows.Forms.Label
		Me._Label9_18 = New System.Windows.Forms.Label
		Me._Label9_17 = New System.Windows.Forms.Label
		Me._Label9_65 = New System.Windows.Forms.Label
		Me._Label9_31 = New System.Windows.Forms.Label
		Me._Label9_16 = New System.Windows.Forms.Label
		Me._Label9_64 = New System.Windows.Forms.Label
		Me.SSPanel114 = New System.Windows.Forms.Panel
		Me.S14 = New System.Windows.Forms.CheckBox
		Me.S15 = New System.Windows.Forms.CheckBox
		Me._Label9_14 = New System.Windows.Forms.Label
		Me._Label9_15 = New System.Windows.Forms.Label
		Me._Label8_0 = New System.Windows.Forms.Label
		Me._Label8_1 = New System.Windows.Forms.Label
		Me._Label8_2 = New System.Windows.Forms.Label
		Me.sspanelBT = New System.Windows.Forms.Panel
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.enregreg = New System.Windows.Forms.Button
		Me.regpar = New System.Windows.Forms.Button
		Me.Command5 = New System.Windows.Forms.Button
		Me.Timercurseur = New System.Windows.Forms.Timer(Me.components)
		Me.rtf1 = New System.Windows.Forms.RichTextBox
		Me.List1 = New System.Windows.Forms.ListBox
		Me.btverso = New System.Windows.Forms.Button
		Me.btrecto = New System.Windows.Forms.Button
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
		Me.optfds = New System.Windows.Forms.TabControl
		Me._optfds_TabPage0 = New System.Windows.Forms.TabPage
		Me.Button1 = New System.Windows.Forms.Button
		Me.SMGMT = New System.Windows.Forms.TextBox
		Me.Frame9 = New System.Windows.Forms.GroupBox
		Me.mater = New System.Windows.Forms.CheckBox
		Me.labdatmat = New System.Windows.Forms.Label
		Me.Label30 = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.cleacc = New System.Windows.Forms.TextBox
		Me.noacc = New System.Windows.Forms.TextBox
		Me.caisseacc = New System.Windows.Forms.TextBox
		Me.regacc = New System.Windows.Forms.TextBox
		Me.centacc = New System.Windows.Forms.TextBox
		Me.prems = New System.Windows.Forms.CheckBox
		Me.Labcleacc = New System.Windows.Forms.Label
		Me.Labnoacc = New System.Windows.Forms.Label
		Me.Labdacc = New System.Windows.Forms.Label
		Me.Label27 = New System.Windows.Forms.Label
		Me._optfds_TabPage1 = New System.Windows.Forms.TabPage
		Me.Frame5 = New System.Windows.Forms.GroupBox
		Me.frame11 = New System.Windows.Forms.GroupBox
		Me.fsessvitale = New System.Windows.Forms.CheckBox
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.Frame10 = New System.Windows.Forms.GroupBox
		Me.Frame12 = New System.Windows.Forms.GroupBox
		Me.Frame15 = New System.Windows.Forms.GroupBox
		Me.Frame16 = New System.Windows.Forms.GroupBox
		Me._Label15_2 = New System.Windows.Forms.Label
		Me._Label15_1 = New System.Windows.Forms.Label
		Me._Label15_0 = New System.Windows.Forms.Label
		Me.Frame17 = New System.Windows.Forms.GroupBox
		Me._signature140_1 = New System.Windows.Forms.RadioButton
		Me._signature140_0 = New System.Windows.Forms.RadioButton
		Me._signature140_2 = New System.Windows.Forms.RadioButton
		Me.Frame18 = New System.Windows.Forms.GroupBox
		Me._mdfse_0 = New System.Windows.Forms.RadioButton
		Me._mdfse_1 = New System.Windows.Forms.RadioButton
		Me._mdfse_3 = New System.Windows.Forms.RadioButton
		Me._mdfse_4 = New System.Windows.Forms.RadioButton
		Me._mdfse_5 = New System.Windows.Forms.RadioButton
		Me._mdfse_2 = New System.Windows.Forms.RadioButton
		Me._optfds_TabPage2 = New System.Windows.Forms.TabPage
		Me.Specialite = New System.Windows.Forms.GroupBox
		Me.spec = New System.Windows.Forms.Label
		Me.Frame6 = New System.Windows.Forms.GroupBox
		Me.zik = New System.Windows.Forms.Label
		Me.Frame7 = New System.Windows.Forms.GroupBox
		Me.ztarif = New System.Windows.Forms.Label
		Me.Frame14 = New System.Windows.Forms.GroupBox
		Me.convps = New System.Windows.Forms.Label
		Me._nomps_1 = New System.Windows.Forms.Label
		Me.identps = New System.Windows.Forms.Label
		Me._nomps_0 = New System.Windows.Forms.Label
		Me._nomps_2 = New System.Windows.Forms.Label
		Me._optfds_TabPage3 = New System.Windows.Forms.TabPage
		Me.Infopatient = New System.Windows.Forms.Label
		Me.Command4 = New System.Windows.Forms.Button
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.nomass = New System.Windows.Forms.Label
		Me.prenomass = New System.Windows.Forms.Label
		Me.Frame13 = New System.Windows.Forms.GroupBox
		Me.noadh = New System.Windows.Forms.TextBox
		Me.Label16 = New System.Windows.Forms.Label
		Me.drmutuelle = New System.Windows.Forms.Label
		Me.idmut = New System.Windows.Forms.Label
		Me.garanties = New System.Windows.Forms.Label
		Me.topcmu = New System.Windows.Forms.Label
		Me.modegestion = New System.Windows.Forms.Label
		Me.indictrt = New System.Windows.Forms.Label
		Me.forcagesamo = New System.Windows.Forms.Label
		Me.forcagescomp = New System.Windows.Forms.Label
		Me.conventionreferentnew = New System.Windows.Forms.CheckBox
		Me.alsacemosnew = New System.Windows.Forms.CheckBox
		Me.nompat = New System.Windows.Forms.Label
		Me.prenompat = New System.Windows.Forms.Label
		Me.Labdnaiss = New System.Windows.Forms.Label
		Me.Label29 = New System.Windows.Forms.Label
		Me._optfds_TabPage4 = New System.Windows.Forms.TabPage
		Me.speciaprescrip = New System.Windows.Forms.ComboBox
		Me.opagmines = New System.Windows.Forms.CheckBox
		Me.Label17 = New System.Windows.Forms.Label
		Me.Panelblanc = New System.Windows.Forms.Panel
		Me.Label18x = New System.Windows.Forms.Label
		Me.BTA = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.Check1 = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.Label15 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Label6 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Label7 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Label8 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Label9 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Labpres = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Labprescripteur = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.c = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.datact = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.de = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.mdfse = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.nomps = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.ordo = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.picnomps = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.prescs = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.r = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.saiprescripteur = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.signature140 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.sigpres = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.t = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.t1 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
		Me.Timertraitant = New System.Windows.Forms.Timer(Me.components)
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.SSPanelverso.SuspendLayout()
		Me.SSPanel10.SuspendLayout()
		Me._t1_0.SuspendLayout()
		Me.SSPanel13.SuspendLayout()
		Me.Panelpai0.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.SSPanel15.SuspendLayout()
		Me.Panelparcours.SuspendLayout()
		Me.SSPanel12.SuspendLayout()
		Me.SSPanel11.SuspendLayout()
		Me.Panelpresc2.SuspendLayout()
		Me.Panelpresc.SuspendLayout()
		Me.SSPanel14.SuspendLayout()
		Me.SSPanelrecto.SuspendLayout()
		Me.SSPanel110.SuspendLayout()
		Me.SSPanel111.SuspendLayout()
		Me.SSPanel112.SuspendLayout()
		Me.SSPanel113.SuspendLayout()
		Me.SSPanel114.SuspendLayout()
		Me.sspanelBT.SuspendLayout()
		Me.optfds.SuspendLayout()
		Me._optfds_TabPage0.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me._optfds_TabPage1.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.frame11.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame10.SuspendLayout()
		Me.Frame12.SuspendLayout()
		Me.Frame15.SuspendLayout()
		Me.Frame16.SuspendLayout()
		Me.Frame17.SuspendLayout()
		Me.Frame18.SuspendLayout()
		Me._optfds_TabPage2.SuspendLayout()
		Me.Specialite.SuspendLayout()
		Me.Frame6.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame14.SuspendLayout()
		Me._optfds_TabPage3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame13.SuspendLayout()
		Me._optfds_TabPage4.SuspendLayout()
		CType(Me.BTA, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Check1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label15, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label9, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Labpres, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Labprescripteur, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.c, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.datact, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.de, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mdfse, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nomps, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ordo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picnomps, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.prescs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.r, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.saiprescripteur, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.signature140, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sigpres, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.t, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.t1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Combotiers.BackColor = System.Drawing.SystemColors.Window
		Me.Combotiers.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combotiers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combotiers.Items.AddRange(New Object() {"Paiement patient", "Avance patient", "Tiers payant AMO (mode manuel)", "Tiers payant mutuelle (mode manuel)", "AMG", "Paiement différé", "Paiement patient suivant"})
		Me.Combotiers.Location = New System.Drawing.Point(7, 74)
		Me.Combotiers.Name = "Combotiers"
		Me.Combotiers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combotiers.Size = New System.Drawing.Size(151, 21)
		Me.Combotiers.TabIndex = 270
		Me.ToolTip1.SetToolTip(Me.Combotiers, "Choisissez le type de tiers payant (Règlement patient par défaut)")
		Me.CheckAg2035.AutoSize = True
		Me.CheckAg2035.BackColor = System.Drawing.Color.Transparent
		Me.CheckAg2035.Checked = True
		Me.CheckAg2035.CheckState = System.Windows.Forms.CheckState.Indeterminate
		Me.CheckAg2035.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckAg2035.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckAg2035.Location = New System.Drawing.Point(8, 171)
		Me.CheckAg2035.Name = "CheckAg2035"
		Me.CheckAg2035.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckAg2035.Size = New System.Drawing.Size(15, 14)
		Me.CheckAg2035.TabIndex = 268
		Me.ToolTip1.SetToolTip(Me.CheckAg2035, "Décocher pour ne pas comptabiliser dans Ag2035")
		Me.CheckAg2035.UseVisualStyleBackColor = False
		Me.CheckAg2035.Visible = False
		Me._datact_0.AcceptsReturn = True
		Me._datact_0.BackColor = System.Drawing.SystemColors.Window
		Me._datact_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._datact_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.datact.SetIndex(Me._datact_0, CType(0, Short))
		Me._datact_0.Location = New System.Drawing.Point(12, 65)
		Me._datact_0.MaxLength = 0
		Me._datact_0.Name = "_datact_0"
		Me._datact_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._datact_0.Size = New System.Drawing.Size(53, 20)
		Me._datact_0.TabIndex = 257
		Me.ToolTip1.SetToolTip(Me._datact_0, "Date des actes médicaux Double-click pour date du jour, + pour ajouter 1 jour, - pour enlever un jour")
		Me._prescs_0.AcceptsReturn = True
		Me._prescs_0.BackColor = System.Drawing.SystemColors.Window
		Me._prescs_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._prescs_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.prescs.SetIndex(Me._prescs_0, CType(0, Short))
		Me._prescs_0.Location = New System.Drawing.Point(240, 65)
		Me._prescs_0.MaxLength = 0
		Me._prescs_0.Name = "_prescs_0"
		Me._prescs_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._prescs_0.Size = New System.Drawing.Size(29, 20)
		Me._prescs_0.TabIndex = 255
		Me._prescs_0.TabStop = False
		Me._prescs_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ToolTip1.SetToolTip(Me._prescs_0, "Prescription : 1=chambre 2=sortie autorisée")
		Me._ordo_0.AcceptsReturn = True
		Me._ordo_0.BackColor = System.Drawing.SystemColors.Window
		Me._ordo_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._ordo_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ordo.SetIndex(Me._ordo_0, CType(0, Short))
		Me._ordo_0.Location = New System.Drawing.Point(210, 65)
		Me._ordo_0.MaxLength = 0
		Me._ordo_0.Name = "_ordo_0"
		Me._ordo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._ordo_0.Size = New System.Drawing.Size(29, 20)
		Me._ordo_0.TabIndex = 253
		Me._ordo_0.TabStop = False
		Me._ordo_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ToolTip1.SetToolTip(Me._ordo_0, "O si délivrance d'une ordonnance")
		Me._BTA_0.BackColor = System.Drawing.SystemColors.Control
		Me._BTA_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._BTA_0.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._BTA_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BTA.SetIndex(Me._BTA_0, CType(0, Short))
		Me._BTA_0.Location = New System.Drawing.Point(0, 63)
		Me._BTA_0.Name = "_BTA_0"
		Me._BTA_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._BTA_0.Size = New System.Drawing.Size(29, 22)
		Me._BTA_0.TabIndex = 252
		Me._BTA_0.Text = "00"
		Me.ToolTip1.SetToolTip(Me._BTA_0, "Cliquez sur ce bouton pour recopier les prestations saisies à une autre date")
		Me._BTA_0.UseVisualStyleBackColor = True
		Me.Checkpasmt.AutoSize = True
		Me.Checkpasmt.BackColor = System.Drawing.Color.Transparent
		Me.Checkpasmt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Checkpasmt.Cursor = System.Windows.Forms.Cursors.Default
		Me.Checkpasmt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Checkpasmt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Checkpasmt.Location = New System.Drawing.Point(256, 12)
		Me.Checkpasmt.Name = "Checkpasmt"
		Me.Checkpasmt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Checkpasmt.Size = New System.Drawing.Size(60, 20)
		Me.Checkpasmt.TabIndex = 248
		Me.Checkpasmt.Text = "aucun"
		Me.ToolTip1.SetToolTip(Me.Checkpasmt, "Cochez cette case si le patient n'a pas de médecin traitant")
		Me.Checkpasmt.UseVisualStyleBackColor = False
		Me.Checkjemt.AutoSize = True
		Me.Checkjemt.BackColor = System.Drawing.Color.Transparent
		Me.Checkjemt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Checkjemt.Cursor = System.Windows.Forms.Cursors.Default
		Me.Checkjemt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Checkjemt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Checkjemt.Location = New System.Drawing.Point(2, 14)
		Me.Checkjemt.Name = "Checkjemt"
		Me.Checkjemt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Checkjemt.Size = New System.Drawing.Size(155, 20)
		Me.Checkjemt.TabIndex = 246
		Me.Checkjemt.Text = "je suis le méd. traitant"
		Me.ToolTip1.SetToolTip(Me.Checkjemt, "Cochez cette case si vous êtes le médecin traitant du patient")
		Me.Checkjemt.UseVisualStyleBackColor = False
		Me.Checkdeclmt.AutoSize = True
		Me.Checkdeclmt.BackColor = System.Drawing.Color.Transparent
		Me.Checkdeclmt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Checkdeclmt.Cursor = System.Windows.Forms.Cursors.Default
		Me.Checkdeclmt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Checkdeclmt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Checkdeclmt.Location = New System.Drawing.Point(174, 14)
		Me.Checkdeclmt.Name = "Checkdeclmt"
		Me.Checkdeclmt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Checkdeclmt.Size = New System.Drawing.Size(86, 20)
		Me.Checkdeclmt.TabIndex = 247
		Me.Checkdeclmt.Text = "autre M.T."
		Me.ToolTip1.SetToolTip(Me.Checkdeclmt, "Cochez cette case si le patient a signé une convention de médecin traitant avec un autre praticien")
		Me.Checkdeclmt.UseVisualStyleBackColor = False
		Me.nomoriente.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.nomoriente.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
		Me.nomoriente.BackColor = System.Drawing.SystemColors.Window
		Me.nomoriente.Cursor = System.Windows.Forms.Cursors.Default
		Me.nomoriente.ForeColor = System.Drawing.SystemColors.WindowText
		Me.nomoriente.Location = New System.Drawing.Point(97, 31)
		Me.nomoriente.Name = "nomoriente"
		Me.nomoriente.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.nomoriente.Size = New System.Drawing.Size(105, 21)
		Me.nomoriente.TabIndex = 249
		Me.ToolTip1.SetToolTip(Me.nomoriente, "Indiquez ici le NOM du médecin traitant (ou saisissez les premières lettres du nom et ouvrez la liste)")
		Me.prenomoriente.AcceptsReturn = True
		Me.prenomoriente.BackColor = System.Drawing.SystemColors.Window
		Me.prenomoriente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.prenomoriente.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.prenomoriente.ForeColor = System.Drawing.SystemColors.WindowText
		Me.prenomoriente.Location = New System.Drawing.Point(202, 32)
		Me.prenomoriente.MaxLength = 15
		Me.prenomoriente.Name = "prenomoriente"
		Me.prenomoriente.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.prenomoriente.Size = New System.Drawing.Size(76, 20)
		Me.prenomoriente.TabIndex = 250
		Me.ToolTip1.SetToolTip(Me.prenomoriente, "Indiquez ici le PRENOM du médecin traitant")
		Me._t_4.AcceptsReturn = True
		Me._t_4.BackColor = System.Drawing.SystemColors.Window
		Me._t_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._t_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.t.SetIndex(Me._t_4, CType(4, Short))
		Me._t_4.Location = New System.Drawing.Point(49, 34)
		Me._t_4.MaxLength = 3
		Me._t_4.Name = "_t_4"
		Me._t_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._t_4.Size = New System.Drawing.Size(30, 20)
		Me._t_4.TabIndex = 234
		Me._t_4.TabStop = False
		Me.ToolTip1.SetToolTip(Me._t_4, "Nombre de jours d'arret de travail")
		Me._t_5.AcceptsReturn = True
		Me._t_5.BackColor = System.Drawing.SystemColors.Window
		Me._t_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._t_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.t.SetIndex(Me._t_5, CType(5, Short))
		Me._t_5.Location = New System.Drawing.Point(128, 35)
		Me._t_5.MaxLength = 0
		Me._t_5.Name = "_t_5"
		Me._t_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._t_5.Size = New System.Drawing.Size(73, 20)
		Me._t_5.TabIndex = 233
		Me._t_5.TabStop = False
		Me.ToolTip1.SetToolTip(Me._t_5, "Entrez + ou - pour changer la date")
		Me.BtnSTS.BackColor = System.Drawing.SystemColors.Control
		Me.BtnSTS.Cursor = System.Windows.Forms.Cursors.Default
		Me.BtnSTS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BtnSTS.Location = New System.Drawing.Point(114, 3)
		Me.BtnSTS.Name = "BtnSTS"
		Me.BtnSTS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BtnSTS.Size = New System.Drawing.Size(113, 25)
		Me.BtnSTS.TabIndex = 121
		Me.BtnSTS.Text = "Part complémentaire"
		Me.ToolTip1.SetToolTip(Me.BtnSTS, "Assistance à la tarification de la part complémentaire")
		Me.BtnSTS.UseVisualStyleBackColor = True
		Me.CheckSMG.AutoEllipsis = True
		Me.CheckSMG.BackColor = System.Drawing.Color.Transparent
		Me.CheckSMG.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckSMG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckSMG.Location = New System.Drawing.Point(1, 256)
		Me.CheckSMG.Name = "CheckSMG"
		Me.CheckSMG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckSMG.Size = New System.Drawing.Size(135, 41)
		Me.CheckSMG.TabIndex = 10
		Me.CheckSMG.Text = "Soins médicaux gratuits (SMG)"
		Me.ToolTip1.SetToolTip(Me.CheckSMG, "Cocher si les soins sont dans le cadre des soins medicaux gratuits")
		Me.CheckSMG.UseVisualStyleBackColor = False
		Me.CheckSMG.Visible = False
		Me.carnetmed.AutoSize = True
		Me.carnetmed.BackColor = System.Drawing.Color.Transparent
		Me.carnetmed.Cursor = System.Windows.Forms.Cursors.Default
		Me.carnetmed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.carnetmed.Location = New System.Drawing.Point(1, 381)
		Me.carnetmed.Margin = New System.Windows.Forms.Padding(0)
		Me.carnetmed.Name = "carnetmed"
		Me.carnetmed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.carnetmed.Size = New System.Drawing.Size(140, 17)
		Me.carnetmed.TabIndex = 13
		Me.carnetmed.Text = "Carnet médical présenté"
		Me.ToolTip1.SetToolTip(Me.carnetmed, "Cocher si le carnet médical a été présenté")
		Me.carnetmed.UseVisualStyleBackColor = False
		Me.decavf.AutoSize = True
		Me.decavf.BackColor = System.Drawing.Color.Transparent
		Me.decavf.Cursor = System.Windows.Forms.Cursors.Default
		Me.decavf.ForeColor = System.Drawing.SystemColors.ControlText
		Me.decavf.Location = New System.Drawing.Point(1, 364)
		Me.decavf.Margin = New System.Windows.Forms.Padding(0)
		Me.decavf.Name = "decavf"
		Me.decavf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.decavf.Size = New System.Drawing.Size(100, 17)
		Me.decavf.TabIndex = 14
		Me.decavf.Text = "Avance de frais"
		Me.ToolTip1.SetToolTip(Me.decavf, "Cocher si vous forcez la décision d'avancer les frais")
		Me.decavf.UseVisualStyleBackColor = False
		Me.Check2.AutoSize = True
		Me.Check2.BackColor = System.Drawing.Color.Transparent
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(1, 330)
		Me.Check2.Margin = New System.Windows.Forms.Padding(0)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(100, 17)
		Me.Check2.TabIndex = 15
		Me.Check2.Text = "Concerne l'ALD"
		Me.ToolTip1.SetToolTip(Me.Check2, "Cocher si les soins sont en rapport avec l'ALD")
		Me.Check2.UseVisualStyleBackColor = False
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(103, 148)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(33, 22)
		Me.Command3.TabIndex = 16
		Me.Command3.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Command3, "Cliquez pour choisir l'organisme inscrit sur la carte du patient")
		Me.Command3.UseVisualStyleBackColor = True
		Me.Command3.Visible = False
		Me.Check4.AutoSize = True
		Me.Check4.BackColor = System.Drawing.Color.Transparent
		Me.Check4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check4.Location = New System.Drawing.Point(1, 347)
		Me.Check4.Margin = New System.Windows.Forms.Padding(0)
		Me.Check4.Name = "Check4"
		Me.Check4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check4.Size = New System.Drawing.Size(108, 17)
		Me.Check4.TabIndex = 69
		Me.Check4.Text = "Acte nouveau-né"
		Me.ToolTip1.SetToolTip(Me.Check4, "Acte en série prescrit dans les 30 premiers jours de la vie du nouveau-né")
		Me.Check4.UseVisualStyleBackColor = False
		Me.dateacc.AcceptsReturn = True
		Me.dateacc.BackColor = System.Drawing.SystemColors.Window
		Me.dateacc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.dateacc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.dateacc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.dateacc.Location = New System.Drawing.Point(52, 71)
		Me.dateacc.MaxLength = 10
		Me.dateacc.Name = "dateacc"
		Me.dateacc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.dateacc.Size = New System.Drawing.Size(84, 20)
		Me.dateacc.TabIndex = 80
		Me.ToolTip1.SetToolTip(Me.dateacc, "Saisir la date de l'accident du travail")
		Me.dateacc.Visible = False
		Me._Check1_1.BackColor = System.Drawing.Color.Transparent
		Me._Check1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.SetIndex(Me._Check1_1, CType(1, Short))
		Me._Check1_1.Location = New System.Drawing.Point(5, 31)
		Me._Check1_1.Margin = New System.Windows.Forms.Padding(0)
		Me._Check1_1.Name = "_Check1_1"
		Me._Check1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check1_1.Size = New System.Drawing.Size(124, 32)
		Me._Check1_1.TabIndex = 75
		Me._Check1_1.Text = "Accident Travail"
		Me.ToolTip1.SetToolTip(Me._Check1_1, "Cocher s'il s'agit d'un accident du travail (feuillet AT obligatoire)")
		Me._Check1_1.UseVisualStyleBackColor = False
		Me._Check1_0.AutoSize = True
		Me._Check1_0.BackColor = System.Drawing.Color.Transparent
		Me._Check1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.SetIndex(Me._Check1_0, CType(0, Short))
		Me._Check1_0.Location = New System.Drawing.Point(5, 13)
		Me._Check1_0.Margin = New System.Windows.Forms.Padding(0)
		Me._Check1_0.Name = "_Check1_0"
		Me._Check1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check1_0.Size = New System.Drawing.Size(68, 17)
		Me._Check1_0.TabIndex = 74
		Me._Check1_0.Text = "Accident"
		Me.ToolTip1.SetToolTip(Me._Check1_0, "Cocher s'il s'agit d'un accident de droit commun causé par un tiers")
		Me._Check1_0.UseVisualStyleBackColor = False
		Me.datmat.AcceptsReturn = True
		Me.datmat.BackColor = System.Drawing.SystemColors.Window
		Me.datmat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.datmat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.datmat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.datmat.Location = New System.Drawing.Point(61, 57)
		Me.datmat.MaxLength = 0
		Me.datmat.Name = "datmat"
		Me.datmat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.datmat.Size = New System.Drawing.Size(75, 20)
		Me.datmat.TabIndex = 88
		Me.ToolTip1.SetToolTip(Me.datmat, "Date début de grossesse si acte pré-natal ou accouchement ou adoption si acte post-natal")
		Me.datmat.Visible = False
		Me.Option2.AutoSize = True
		Me.Option2.BackColor = System.Drawing.Color.Transparent
		Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.Location = New System.Drawing.Point(63, 21)
		Me.Option2.Name = "Option2"
		Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option2.Size = New System.Drawing.Size(62, 17)
		Me.Option2.TabIndex = 99
		Me.Option2.TabStop = True
		Me.Option2.Text = "Déplac."
		Me.ToolTip1.SetToolTip(Me.Option2, "cliquez si les actes ont été exécutés en déplacement")
		Me.Option2.UseVisualStyleBackColor = False
		Me.Option1.AutoSize = True
		Me.Option1.BackColor = System.Drawing.Color.Transparent
		Me.Option1.Checked = True
		Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option1.Location = New System.Drawing.Point(1, 20)
		Me.Option1.Name = "Option1"
		Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option1.Size = New System.Drawing.Size(61, 17)
		Me.Option1.TabIndex = 98
		Me.Option1.TabStop = True
		Me.Option1.Text = "Cabinet"
		Me.ToolTip1.SetToolTip(Me.Option1, "cliquez si les actes ont été exécutés sur votre lieu d'exercice")
		Me.Option1.UseVisualStyleBackColor = False
		Me.fsevalid.BackColor = System.Drawing.Color.Transparent
		Me.fsevalid.Cursor = System.Windows.Forms.Cursors.Default
		Me.fsevalid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fsevalid.Location = New System.Drawing.Point(6, 12)
		Me.fsevalid.Name = "fsevalid"
		Me.fsevalid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fsevalid.Size = New System.Drawing.Size(129, 17)
		Me.fsevalid.TabIndex = 71
		Me.fsevalid.Text = "Mode F.S.E"
		Me.ToolTip1.SetToolTip(Me.fsevalid, "Décocher pour inhiber le mode FSE")
		Me.fsevalid.UseVisualStyleBackColor = False
		Me.tpamo.AutoSize = True
		Me.tpamo.BackColor = System.Drawing.Color.Transparent
		Me.tpamo.Cursor = System.Windows.Forms.Cursors.Default
		Me.tpamo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.tpamo.Location = New System.Drawing.Point(3, 20)
		Me.tpamo.Name = "tpamo"
		Me.tpamo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tpamo.Size = New System.Drawing.Size(50, 17)
		Me.tpamo.TabIndex = 51
		Me.tpamo.Text = "AMO"
		Me.ToolTip1.SetToolTip(Me.tpamo, "Cocher pour pratiquer le tiers payant sur la part Assurance Maladie Obligatoire")
		Me.tpamo.UseVisualStyleBackColor = False
		Me.tpcomp.AutoSize = True
		Me.tpcomp.BackColor = System.Drawing.Color.Transparent
		Me.tpcomp.Cursor = System.Windows.Forms.Cursors.Default
		Me.tpcomp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.tpcomp.Location = New System.Drawing.Point(3, 43)
		Me.tpcomp.Name = "tpcomp"
		Me.tpcomp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tpcomp.Size = New System.Drawing.Size(82, 17)
		Me.tpcomp.TabIndex = 50
		Me.tpcomp.Text = "Comp./Mut."
		Me.ToolTip1.SetToolTip(Me.tpcomp, "Tiers payant sur la part complémentaire")
		Me.tpcomp.UseVisualStyleBackColor = False
		Me.TopM.BackColor = System.Drawing.Color.Transparent
		Me.TopM.Cursor = System.Windows.Forms.Cursors.Default
		Me.TopM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.TopM.Location = New System.Drawing.Point(84, 12)
		Me.TopM.Name = "TopM"
		Me.TopM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TopM.Size = New System.Drawing.Size(52, 15)
		Me.TopM.TabIndex = 49
		Me.TopM.Text = "TMut"
		Me.ToolTip1.SetToolTip(Me.TopM, "Top Mutualiste (si accord de la caisse)")
		Me.TopM.UseVisualStyleBackColor = False
		Me.TopM.Visible = False
		Me.CMU.BackColor = System.Drawing.Color.Transparent
		Me.CMU.Cursor = System.Windows.Forms.Cursors.Default
		Me.CMU.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CMU.Location = New System.Drawing.Point(59, 10)
		Me.CMU.Name = "CMU"
		Me.CMU.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CMU.Size = New System.Drawing.Size(76, 32)
		Me.CMU.TabIndex = 48
		Me.CMU.Text = "Forcer ACS/CMU"
		Me.CMU.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		Me.ToolTip1.SetToolTip(Me.CMU, "Cocher pour pratiquer le tiers payant sur la part complémentaire sur justificatif CMU ou ACS")
		Me.CMU.UseVisualStyleBackColor = False
		Me.CASAME.BackColor = System.Drawing.Color.Transparent
		Me.CASAME.Cursor = System.Windows.Forms.Cursors.Default
		Me.CASAME.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CASAME.Location = New System.Drawing.Point(82, 43)
		Me.CASAME.Name = "CASAME"
		Me.CASAME.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CASAME.Size = New System.Drawing.Size(49, 16)
		Me.CASAME.TabIndex = 46
		Me.CASAME.Text = "AME"
		Me.ToolTip1.SetToolTip(Me.CASAME, "Cochez ici dans le cas de l'aide médicale d'état de base")
		Me.CASAME.UseVisualStyleBackColor = False
		Me.CASAME.Visible = False
		Me.datefds.AcceptsReturn = True
		Me.datefds.BackColor = System.Drawing.SystemColors.Window
		Me.datefds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.datefds.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.datefds.ForeColor = System.Drawing.SystemColors.WindowText
		Me.datefds.Location = New System.Drawing.Point(6, 15)
		Me.datefds.MaxLength = 0
		Me.datefds.Name = "datefds"
		Me.datefds.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.datefds.Size = New System.Drawing.Size(68, 20)
		Me.datefds.TabIndex = 44
		Me.datefds.Text = "12/12/2222"
		Me.ToolTip1.SetToolTip(Me.datefds, "Date de la feuille de soin Double-click pour date du jour, + pour ajouter 1 jour, - pour enlever un jour")
		Me.actserie.BackColor = System.Drawing.Color.Transparent
		Me.actserie.Cursor = System.Windows.Forms.Cursors.Default
		Me.actserie.ForeColor = System.Drawing.SystemColors.ControlText
		Me.actserie.Location = New System.Drawing.Point(16, 17)
		Me.actserie.Name = "actserie"
		Me.actserie.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.actserie.Size = New System.Drawing.Size(17, 13)
		Me.actserie.TabIndex = 42
		Me.ToolTip1.SetToolTip(Me.actserie, "Actes en série")
		Me.actserie.UseVisualStyleBackColor = False
		Me.signerfse.BackColor = System.Drawing.Color.Transparent
		Me.signerfse.Cursor = System.Windows.Forms.Cursors.Default
		Me.signerfse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.signerfse.Location = New System.Drawing.Point(3, 19)
		Me.signerfse.Name = "signerfse"
		Me.signerfse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.signerfse.Size = New System.Drawing.Size(119, 17)
		Me.signerfse.TabIndex = 39
		Me.signerfse.Text = "Signer FSE"
		Me.ToolTip1.SetToolTip(Me.signerfse, "Cocher pour signer la FSE")
		Me.signerfse.UseVisualStyleBackColor = False
		Me.Label21.BackColor = System.Drawing.Color.Transparent
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(114, 48)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(13, 16)
		Me.Label21.TabIndex = 35
		Me.ToolTip1.SetToolTip(Me.Label21, "numéro de ligne dl'éléments de tarification")
		Me.DRE.AutoSize = True
		Me.DRE.BackColor = System.Drawing.Color.Transparent
		Me.DRE.Cursor = System.Windows.Forms.Cursors.Default
		Me.DRE.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DRE.Location = New System.Drawing.Point(3, 50)
		Me.DRE.Name = "DRE"
		Me.DRE.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DRE.Size = New System.Drawing.Size(43, 17)
		Me.DRE.TabIndex = 22
		Me.DRE.Text = "Dre"
		Me.ToolTip1.SetToolTip(Me.DRE, "Générer une Demande de Remboursement Electronique pour la part complémentaire")
		Me.DRE.UseVisualStyleBackColor = False
		Me.DRE.Visible = False
		Me.dressfse.AutoSize = True
		Me.dressfse.BackColor = System.Drawing.Color.Transparent
		Me.dressfse.Cursor = System.Windows.Forms.Cursors.Default
		Me.dressfse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.dressfse.Location = New System.Drawing.Point(49, 50)
		Me.dressfse.Name = "dressfse"
		Me.dressfse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.dressfse.Size = New System.Drawing.Size(76, 17)
		Me.dressfse.TabIndex = 20
		Me.dressfse.TabStop = False
		Me.dressfse.Text = "Dre ss Fse"
		Me.ToolTip1.SetToolTip(Me.dressfse, "Générer une Demande de Remboursement Electronique pour la part complémentaire")
		Me.dressfse.UseVisualStyleBackColor = False
		Me.dressfse.Visible = False
		Me.checkActeExonerant.BackColor = System.Drawing.Color.Transparent
		Me.checkActeExonerant.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkActeExonerant.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkActeExonerant.Location = New System.Drawing.Point(3, 145)
		Me.checkActeExonerant.Name = "checkActeExonerant"
		Me.checkActeExonerant.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkActeExonerant.Size = New System.Drawing.Size(116, 36)
		Me.checkActeExonerant.TabIndex = 12
		Me.checkActeExonerant.Text = "En rapport avec un acte exonérant"
		Me.ToolTip1.SetToolTip(Me.checkActeExonerant, "Soins en rapport avec un acte exonérant hors facture")
		Me.checkActeExonerant.UseVisualStyleBackColor = False
		Me.checkActeExonerant.Visible = False
		Me.checkPrevention.BackColor = System.Drawing.Color.Transparent
		Me.checkPrevention.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkPrevention.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkPrevention.Location = New System.Drawing.Point(3, 176)
		Me.checkPrevention.Name = "checkPrevention"
		Me.checkPrevention.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkPrevention.Size = New System.Drawing.Size(145, 17)
		Me.checkPrevention.TabIndex = 11
		Me.checkPrevention.Text = "Action de prévention"
		Me.ToolTip1.SetToolTip(Me.checkPrevention, "Soins en rapport avec une action de prévention")
		Me.checkPrevention.UseVisualStyleBackColor = False
		Me.checkPrevention.Visible = False
		Me.regime.BackColor = System.Drawing.Color.Transparent
		Me.regime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.regime.Cursor = System.Windows.Forms.Cursors.Default
		Me.regime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.regime.Location = New System.Drawing.Point(3, 14)
		Me.regime.Name = "regime"
		Me.regime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.regime.Size = New System.Drawing.Size(19, 16)
		Me.regime.TabIndex = 107
		Me.regime.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ToolTip1.SetToolTip(Me.regime, "Cliquez ici pour visualiser les coordonnées de la caisse de ce patient")
		Me.codecouverture.BackColor = System.Drawing.Color.Transparent
		Me.codecouverture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.codecouverture.Cursor = System.Windows.Forms.Cursors.Default
		Me.codecouverture.ForeColor = System.Drawing.SystemColors.ControlText
		Me.codecouverture.Location = New System.Drawing.Point(84, 14)
		Me.codecouverture.Name = "codecouverture"
		Me.codecouverture.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.codecouverture.Size = New System.Drawing.Size(45, 17)
		Me.codecouverture.TabIndex = 106
		Me.codecouverture.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ToolTip1.SetToolTip(Me.codecouverture, "Cliquer pour obtenir les différentes situations du patient et ses périodes de droits")
		Me.caisse.BackColor = System.Drawing.Color.Transparent
		Me.caisse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.caisse.Cursor = System.Windows.Forms.Cursors.Default
		Me.caisse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.caisse.Location = New System.Drawing.Point(22, 14)
		Me.caisse.Name = "caisse"
		Me.caisse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.caisse.Size = New System.Drawing.Size(25, 16)
		Me.caisse.TabIndex = 105
		Me.caisse.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ToolTip1.SetToolTip(Me.caisse, "Cliquez ici pour visualiser les coordonnées de la caisse de ce patient")
		Me.centre.BackColor = System.Drawing.Color.Transparent
		Me.centre.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.centre.Cursor = System.Windows.Forms.Cursors.Default
		Me.centre.ForeColor = System.Drawing.SystemColors.ControlText
		Me.centre.Location = New System.Drawing.Point(49, 14)
		Me.centre.Name = "centre"
		Me.centre.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.centre.Size = New System.Drawing.Size(35, 16)
		Me.centre.TabIndex = 104
		Me.centre.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ToolTip1.SetToolTip(Me.centre, "Cliquez ici pour visualiser les coordonnées de la caisse de ce patient")
		Me.Check3.BackColor = System.Drawing.Color.Transparent
		Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check3.Location = New System.Drawing.Point(3, 19)
		Me.Check3.Name = "Check3"
		Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check3.Size = New System.Drawing.Size(136, 31)
		Me.Check3.TabIndex = 57
		Me.Check3.Text = "100% par Médecin SNCF"
		Me.ToolTip1.SetToolTip(Me.Check3, "Cocher si vous êtes médecin SNCF")
		Me.Check3.UseVisualStyleBackColor = False
		Me.Check3.Visible = False
		Me.Check5.BackColor = System.Drawing.Color.Transparent
		Me.Check5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check5.Location = New System.Drawing.Point(3, 55)
		Me.Check5.Name = "Check5"
		Me.Check5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check5.Size = New System.Drawing.Size(136, 31)
		Me.Check5.TabIndex = 56
		Me.Check5.Text = "Prescription par Médecin SNCF"
		Me.ToolTip1.SetToolTip(Me.Check5, "Cocher si la prescription a été délivrée par un médecin SNCF")
		Me.Check5.UseVisualStyleBackColor = False
		Me.agreeratpx.BackColor = System.Drawing.Color.Transparent
		Me.agreeratpx.Cursor = System.Windows.Forms.Cursors.Default
		Me.agreeratpx.ForeColor = System.Drawing.SystemColors.ControlText
		Me.agreeratpx.Location = New System.Drawing.Point(3, 95)
		Me.agreeratpx.Name = "agreeratpx"
		Me.agreeratpx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.agreeratpx.Size = New System.Drawing.Size(136, 43)
		Me.agreeratpx.TabIndex = 54
		Me.agreeratpx.Text = "Prescription par Médecin agréé  RATP"
		Me.ToolTip1.SetToolTip(Me.agreeratpx, "Cocher si la prescription a été délivrée par un médecin RATP")
		Me.agreeratpx.UseVisualStyleBackColor = False
		Me.agreeratpx.Visible = False
		Me.Label10x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
		Me.Label10x.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10x.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10x.Location = New System.Drawing.Point(508, 858)
		Me.Label10x.Name = "Label10x"
		Me.Label10x.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10x.Size = New System.Drawing.Size(53, 37)
		Me.Label10x.TabIndex = 4
		Me.Label10x.Text = "solde à payer"
		Me.Label10x.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ToolTip1.SetToolTip(Me.Label10x, "Solde à payer")
		Me._saiprescripteur_0.AcceptsReturn = True
		InitializeComponentPart2()
		InitializeComponentPart3()
		InitializeComponentPart4()
		InitializeComponentPart5()
	End Sub
#End Region
End Class
