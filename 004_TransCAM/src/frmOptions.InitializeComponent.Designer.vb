Partial Class frmOptions
	'NOTE: The following procedure is required by the Windows Form Designer
	' One tab each for the general options, the invoice, printing, the practitioner, the links
	' with the accounting programs, the parameters table, the other options, the backup, the
	' third-party payment, the signature and the attached pieces.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialog2Open = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
		Me.TimerDBgrid = New System.Windows.Forms.Timer(Me.components)
		Me.Check5 = New System.Windows.Forms.CheckBox()
		Me.Command13 = New System.Windows.Forms.Button()
		Me.Checkactsaisie = New System.Windows.Forms.CheckBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label27 = New System.Windows.Forms.Label()
		Me.Framelienag2035 = New System.Windows.Forms.GroupBox()
		Me.List3 = New System.Windows.Forms.ListBox()
		Me.Text3 = New System.Windows.Forms.TextBox()
		Me.Text4 = New System.Windows.Forms.TextBox()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Framelienixranix = New System.Windows.Forms.GroupBox()
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Frame17 = New System.Windows.Forms.GroupBox()
		Me.PMSS = New System.Windows.Forms.TextBox()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.nocontratAME = New System.Windows.Forms.TextBox()
		Me.Label36 = New System.Windows.Forms.Label()
		Me.Label37 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Frame22 = New System.Windows.Forms.GroupBox()
		Me.cfisimajVerif = New System.Windows.Forms.CheckBox()
		Me.cfisimajDownload = New System.Windows.Forms.CheckBox()
		Me.Frame26 = New System.Windows.Forms.GroupBox()
		Me.CheckTS = New System.Windows.Forms.CheckBox()
		Me.TextTS = New System.Windows.Forms.TextBox()
		Me.Frame27 = New System.Windows.Forms.GroupBox()
		Me._Optionpav_0 = New System.Windows.Forms.RadioButton()
		Me.montantPAV = New System.Windows.Forms.TextBox()
		Me._Optionpav_4 = New System.Windows.Forms.RadioButton()
		Me._Optionpav_3 = New System.Windows.Forms.RadioButton()
		Me._Optionpav_2 = New System.Windows.Forms.RadioButton()
		Me._Optionpav_1 = New System.Windows.Forms.RadioButton()
		Me.Label41 = New System.Windows.Forms.Label()
		Me.Frame29 = New System.Windows.Forms.GroupBox()
		Me.Frame33 = New System.Windows.Forms.GroupBox()
		Me.Checkactualites = New System.Windows.Forms.CheckBox()
		Me.Frame35 = New System.Windows.Forms.GroupBox()
		Me.Framedivers = New System.Windows.Forms.GroupBox()
		Me.pascompress = New System.Windows.Forms.RadioButton()
		Me.Text5 = New System.Windows.Forms.TextBox()
		Me.compresszip = New System.Windows.Forms.RadioButton()
		Me.compressbak = New System.Windows.Forms.RadioButton()
		Me.Text17 = New System.Windows.Forms.TextBox()
		Me.Text16 = New System.Windows.Forms.TextBox()
		Me.Command12 = New System.Windows.Forms.Button()
		Me.pascompressfc = New System.Windows.Forms.RadioButton()
		Me.nbcpy = New System.Windows.Forms.TextBox()
		Me.Label40 = New System.Windows.Forms.Label()
		Me.Label30 = New System.Windows.Forms.Label()
		Me.Label28 = New System.Windows.Forms.Label()
		Me.Frame8 = New System.Windows.Forms.GroupBox()
		Me.Passauver = New System.Windows.Forms.CheckBox()
		Me.Framesauvegarde = New System.Windows.Forms.GroupBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdApply = New System.Windows.Forms.Button()
		Me.fraSample4 = New System.Windows.Forms.GroupBox()
		Me._picOptions_3 = New System.Windows.Forms.Panel()
		Me.fraSample3 = New System.Windows.Forms.GroupBox()
		Me._picOptions_2 = New System.Windows.Forms.Panel()
		Me.fraSample2 = New System.Windows.Forms.GroupBox()
		Me.Label50 = New System.Windows.Forms.Label()
		Me.opcmd = New System.Windows.Forms.CheckBox()
		Me.opctou = New System.Windows.Forms.CheckBox()
		Me.opapfse = New System.Windows.Forms.CheckBox()
		Me.Check4 = New System.Windows.Forms.CheckBox()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._Option1_0 = New System.Windows.Forms.RadioButton()
		Me._Option1_1 = New System.Windows.Forms.RadioButton()
		Me._Option1_2 = New System.Windows.Forms.RadioButton()
		Me._Option1_3 = New System.Windows.Forms.RadioButton()
		Me.List4 = New System.Windows.Forms.ListBox()
		Me._optttx_0 = New System.Windows.Forms.RadioButton()
		Me._optttx_1 = New System.Windows.Forms.RadioButton()
		Me.Frame34 = New System.Windows.Forms.GroupBox()
		Me.frame2 = New System.Windows.Forms.GroupBox()
		Me._Option3_0 = New System.Windows.Forms.RadioButton()
		Me._Option3_1 = New System.Windows.Forms.RadioButton()
		Me._Option3_2 = New System.Windows.Forms.RadioButton()
		Me.Frame7 = New System.Windows.Forms.GroupBox()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Label29 = New System.Windows.Forms.Label()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label39 = New System.Windows.Forms.Label()
		Me.Frame12 = New System.Windows.Forms.GroupBox()
		Me.opboutitx = New System.Windows.Forms.CheckBox()
		Me.opboutigi = New System.Windows.Forms.CheckBox()
		Me.opbouti = New System.Windows.Forms.CheckBox()
		Me.Frame13 = New System.Windows.Forms.GroupBox()
		Me.Command10 = New System.Windows.Forms.Button()
		Me.chkcurseur = New System.Windows.Forms.CheckBox()
		Me.carcurseur = New System.Windows.Forms.TextBox()
		Me.Label42 = New System.Windows.Forms.Label()
		Me.Label43 = New System.Windows.Forms.Label()
		Me.Frame32 = New System.Windows.Forms.GroupBox()
		Me.Framegeneral = New System.Windows.Forms.GroupBox()
		Me._Check1_0 = New System.Windows.Forms.CheckBox()
		Me._Check1_1 = New System.Windows.Forms.CheckBox()
		Me._Check1_2 = New System.Windows.Forms.CheckBox()
		Me._Check1_3 = New System.Windows.Forms.CheckBox()
		Me.actedefaut = New System.Windows.Forms.TextBox()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me._modefse140_1 = New System.Windows.Forms.RadioButton()
		Me._modefse140_2 = New System.Windows.Forms.RadioButton()
		Me._modefse140_3 = New System.Windows.Forms.RadioButton()
		Me._modefse140_4 = New System.Windows.Forms.RadioButton()
		Me.Frame6 = New System.Windows.Forms.GroupBox()
		Me.Text10 = New System.Windows.Forms.TextBox()
		Me.Text11 = New System.Windows.Forms.TextBox()
		Me.Combo1 = New System.Windows.Forms.ComboBox()
		Me.Combo2 = New System.Windows.Forms.ComboBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.Label20 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame10 = New System.Windows.Forms.GroupBox()
		Me.Combo4 = New System.Windows.Forms.ComboBox()
		Me.Combo3 = New System.Windows.Forms.ComboBox()
		Me.Text13 = New System.Windows.Forms.TextBox()
		Me.Text12 = New System.Windows.Forms.TextBox()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Label22 = New System.Windows.Forms.Label()
		Me.Label23 = New System.Windows.Forms.Label()
		Me.Frame11 = New System.Windows.Forms.GroupBox()
		Me.Combo5 = New System.Windows.Forms.ComboBox()
		Me.depass = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame16 = New System.Windows.Forms.GroupBox()
		Me._Option2_0 = New System.Windows.Forms.RadioButton()
		Me._picOptions_1 = New System.Windows.Forms.Panel()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me.TabPage2 = New System.Windows.Forms.TabPage()
		Me.TabPage3 = New System.Windows.Forms.TabPage()
		Me.TabPage4 = New System.Windows.Forms.TabPage()
		Me.TabPage5 = New System.Windows.Forms.TabPage()
		Me.TabPage6 = New System.Windows.Forms.TabPage()
		Me.TabPage7 = New System.Windows.Forms.TabPage()
		Me.TabPage8 = New System.Windows.Forms.TabPage()
		Me.Checkgras2 = New System.Windows.Forms.CheckBox()
		Me.Checkgras1 = New System.Windows.Forms.CheckBox()
		Me.Checkmessage = New System.Windows.Forms.CheckBox()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Option9 = New System.Windows.Forms.RadioButton()
		Me.Option8 = New System.Windows.Forms.RadioButton()
		Me.Option11 = New System.Windows.Forms.RadioButton()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.Option10 = New System.Windows.Forms.RadioButton()
		Me.RadioButton1 = New System.Windows.Forms.RadioButton()
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.Command15 = New System.Windows.Forms.Button()
		Me.Panel5 = New System.Windows.Forms.Panel()
		Me.Command11 = New System.Windows.Forms.Button()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.Command5 = New System.Windows.Forms.Button()
		Me.Panel6 = New System.Windows.Forms.Panel()
		Me.Command14 = New System.Windows.Forms.Button()
		Me.dbgparam = New Fisigrille.Fisigrille()
		Me.TabPage9 = New System.Windows.Forms.TabPage()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.tpamo = New System.Windows.Forms.CheckBox()
		Me.tpmut = New System.Windows.Forms.CheckBox()
		Me.avecDRE = New System.Windows.Forms.CheckBox()
		Me.Rbtpcontrat = New System.Windows.Forms.RadioButton()
		Me.RBTPCOORD = New System.Windows.Forms.RadioButton()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.CheckBoxOM = New System.Windows.Forms.CheckBox()
		Me.ComboOM = New System.Windows.Forms.ComboBox()
		Me.Boutonag = New System.Windows.Forms.CheckBox()
		Me.ActiverADR = New System.Windows.Forms.CheckBox()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.cbSuggestions = New System.Windows.Forms.CheckBox()
		Me.ActiverIMT = New System.Windows.Forms.CheckBox()
		Me.cbAffConvUnique = New System.Windows.Forms.CheckBox()
		Me.cbAutoFormule = New System.Windows.Forms.CheckBox()
		Me.cbAutoContrat = New System.Windows.Forms.CheckBox()
		Me.tpInvalidite = New System.Windows.Forms.CheckBox()
		Me.TabPage10 = New System.Windows.Forms.TabPage()
		Me.GroupBox4 = New System.Windows.Forms.GroupBox()
		Me.PictureBox1 = New TransCAM_Library.UserControlSignature()
		Me.Label44 = New System.Windows.Forms.Label()
		Me.nomStruct = New System.Windows.Forms.TextBox()
		Me.structadresse1 = New System.Windows.Forms.TextBox()
		Me.structadresse2 = New System.Windows.Forms.TextBox()
		Me.Label45 = New System.Windows.Forms.Label()
		Me.Label46 = New System.Windows.Forms.Label()
		Me.Label47 = New System.Windows.Forms.Label()
		Me.btEffacerSignature = New System.Windows.Forms.Button()
		Me._Optionpav_5 = New System.Windows.Forms.RadioButton()
		Me.TabPage11 = New System.Windows.Forms.TabPage()
		Me.GroupBox5 = New System.Windows.Forms.GroupBox()
		Me.OptionLancementManuel = New System.Windows.Forms.RadioButton()
		Me.OptionLancementCible = New System.Windows.Forms.RadioButton()
		Me.OptionLancementSystematique = New System.Windows.Forms.RadioButton()
		Me.GroupBox6 = New System.Windows.Forms.GroupBox()
		Me.Label49 = New System.Windows.Forms.Label()
		Me.Label48 = New System.Windows.Forms.Label()
		Me.TrackBarTailleLotPJ = New System.Windows.Forms.TrackBar()
		Me.TrackBarTaillePJ = New System.Windows.Forms.TrackBar()
		Me.lblMaxLotPJ = New System.Windows.Forms.Label()
		Me.lblMaxPJ = New System.Windows.Forms.Label()
		Me._Option2_1 = New System.Windows.Forms.RadioButton()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me._signerfse140_3 = New System.Windows.Forms.RadioButton()
		Me._signerfse140_2 = New System.Windows.Forms.RadioButton()
		Me._signerfse140_1 = New System.Windows.Forms.RadioButton()
		Me.okdesynchro = New System.Windows.Forms.CheckBox()
		Me.Frame23 = New System.Windows.Forms.GroupBox()
		Me.cbbtnsaisieactes = New System.Windows.Forms.ComboBox()
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.Label38 = New System.Windows.Forms.Label()
		Me.Frame28 = New System.Windows.Forms.GroupBox()
		Me.Framefacture = New System.Windows.Forms.GroupBox()
		Me.wccam = New System.Windows.Forms.CheckBox()
		Me.woptccam = New System.Windows.Forms.ComboBox()
		Me.woptcadre = New System.Windows.Forms.ComboBox()
		Me.wact = New System.Windows.Forms.TextBox()
		Me.wpha = New System.Windows.Forms.TextBox()
		Me.Label31 = New System.Windows.Forms.Label()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.Label34 = New System.Windows.Forms.Label()
		Me.Frame9 = New System.Windows.Forms.GroupBox()
		Me.opagmines = New System.Windows.Forms.CheckBox()
		Me.opagratp = New System.Windows.Forms.CheckBox()
		Me.opagsncf = New System.Windows.Forms.CheckBox()
		Me.nocaiss = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Frame14 = New System.Windows.Forms.GroupBox()
		Me.wsts = New System.Windows.Forms.CheckBox()
		Me.wstsauto = New System.Windows.Forms.CheckBox()
		Me.wstsinfo = New System.Windows.Forms.CheckBox()
		Me.formdef = New System.Windows.Forms.TextBox()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.Frame18 = New System.Windows.Forms.GroupBox()
		Me.wexec = New System.Windows.Forms.CheckBox()
		Me.Frame19 = New System.Windows.Forms.GroupBox()
		Me.nbsaisie = New System.Windows.Forms.TextBox()
		Me.Label35 = New System.Windows.Forms.Label()
		Me.Frame20 = New System.Windows.Forms.GroupBox()
		Me.wngap = New System.Windows.Forms.CheckBox()
		Me.Frame21 = New System.Windows.Forms.GroupBox()
		Me.tarifssecu = New System.Windows.Forms.CheckBox()
		Me.Frame30 = New System.Windows.Forms.GroupBox()
		Me._Optionclick_0 = New System.Windows.Forms.RadioButton()
		Me._Optionclick_1 = New System.Windows.Forms.RadioButton()
		Me.Frame31 = New System.Windows.Forms.GroupBox()
		Me.Framepraticien = New System.Windows.Forms.GroupBox()
		Me.List2 = New System.Windows.Forms.ListBox()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Text7 = New System.Windows.Forms.TextBox()
		Me.Text6 = New System.Windows.Forms.TextBox()
		Me.Text15 = New System.Windows.Forms.TextBox()
		Me._Option13_0 = New System.Windows.Forms.RadioButton()
		Me._Option13_1 = New System.Windows.Forms.RadioButton()
		Me._Option13_2 = New System.Windows.Forms.RadioButton()
		Me._Option13_3 = New System.Windows.Forms.RadioButton()
		Me._Option13_4 = New System.Windows.Forms.RadioButton()
		Me.Frame15 = New System.Windows.Forms.GroupBox()
		Me.Text14 = New System.Windows.Forms.TextBox()
		Me.Text9 = New System.Windows.Forms.TextBox()
		Me.Text8 = New System.Windows.Forms.TextBox()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Frame24 = New System.Windows.Forms.GroupBox()
		Me._Option4_0 = New System.Windows.Forms.RadioButton()
		Me._Option4_1 = New System.Windows.Forms.RadioButton()
		Me._Option4_2 = New System.Windows.Forms.RadioButton()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.Frame25 = New System.Windows.Forms.GroupBox()
		Me.traiterretours = New System.Windows.Forms.CheckBox()
		Me.Check1 = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.Option1 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Option13 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Option2 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Option3 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Option4 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Optionclick = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Optionpav = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.modefse140 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.optttx = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.picOptions = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
		Me.signerfse140 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.SuspendLayout()
		Me.Check5.Name = "Check5"
		Me.Command13.Name = "Command13"
		Me.Checkactsaisie.Name = "Checkactsaisie"
		Me.Label3.Name = "Label3"
		Me.Label4.Name = "Label4"
		Me.Label9.Name = "Label9"
		Me.Label8.Name = "Label8"
		Me.Label27.Name = "Label27"
		Me.Framelienag2035.Name = "Framelienag2035"
		Me.List3.Name = "List3"
		Me.Text3.Name = "Text3"
		Me.Text4.Name = "Text4"
		Me.Command4.Name = "Command4"
		Me.Label5.Name = "Label5"
		Me.Label6.Name = "Label6"
		Me.Framelienixranix.Name = "Framelienixranix"
		Me.List1.Name = "List1"
		Me.Command1.Name = "Command1"
		Me.Frame17.Name = "Frame17"
		Me.PMSS.Name = "PMSS"
		Me.Command8.Name = "Command8"
		Me.nocontratAME.Name = "nocontratAME"
		Me.Label36.Name = "Label36"
		Me.Label37.Name = "Label37"
		Me.Label7.Name = "Label7"
		Me.Frame22.Name = "Frame22"
		Me.cfisimajVerif.Name = "cfisimajVerif"
		Me.cfisimajDownload.Name = "cfisimajDownload"
		Me.Frame26.Name = "Frame26"
		Me.CheckTS.Name = "CheckTS"
		Me.TextTS.Name = "TextTS"
		Me.Frame27.Name = "Frame27"
		Me._Optionpav_0.Name = "_Optionpav_0"
		Me.montantPAV.Name = "montantPAV"
		Me._Optionpav_4.Name = "_Optionpav_4"
		Me._Optionpav_3.Name = "_Optionpav_3"
		Me._Optionpav_2.Name = "_Optionpav_2"
		Me._Optionpav_1.Name = "_Optionpav_1"
		Me.Label41.Name = "Label41"
		Me.Frame29.Name = "Frame29"
		Me.Frame33.Name = "Frame33"
		Me.Checkactualites.Name = "Checkactualites"
		Me.Frame35.Name = "Frame35"
		Me.Framedivers.Name = "Framedivers"
		Me.pascompress.Name = "pascompress"
		Me.Text5.Name = "Text5"
		Me.compresszip.Name = "compresszip"
		Me.compressbak.Name = "compressbak"
		Me.Text17.Name = "Text17"
		Me.Text16.Name = "Text16"
		Me.Command12.Name = "Command12"
		Me.pascompressfc.Name = "pascompressfc"
		Me.nbcpy.Name = "nbcpy"
		Me.Label40.Name = "Label40"
		Me.Label30.Name = "Label30"
		Me.Label28.Name = "Label28"
		Me.Frame8.Name = "Frame8"
		Me.Passauver.Name = "Passauver"
		Me.Framesauvegarde.Name = "Framesauvegarde"
		Me.cmdOK.Name = "cmdOK"
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdApply.Name = "cmdApply"
		Me.fraSample4.Name = "fraSample4"
		Me._picOptions_3.Name = "_picOptions_3"
		Me.fraSample3.Name = "fraSample3"
		Me._picOptions_2.Name = "_picOptions_2"
		Me.fraSample2.Name = "fraSample2"
		Me.Label50.Name = "Label50"
		Me.opcmd.Name = "opcmd"
		Me.opctou.Name = "opctou"
		Me.opapfse.Name = "opapfse"
		Me.Check4.Name = "Check4"
		Me.Frame1.Name = "Frame1"
		Me._Option1_0.Name = "_Option1_0"
		Me._Option1_1.Name = "_Option1_1"
		Me._Option1_2.Name = "_Option1_2"
		Me._Option1_3.Name = "_Option1_3"
		Me.List4.Name = "List4"
		Me._optttx_0.Name = "_optttx_0"
		Me._optttx_1.Name = "_optttx_1"
		Me.Frame34.Name = "Frame34"
		Me.frame2.Name = "frame2"
		Me._Option3_0.Name = "_Option3_0"
		Me._Option3_1.Name = "_Option3_1"
		Me._Option3_2.Name = "_Option3_2"
		Me.Frame7.Name = "Frame7"
		Me.Command6.Name = "Command6"
		Me.Label29.Name = "Label29"
		Me.Label24.Name = "Label24"
		Me.Label39.Name = "Label39"
		Me.Frame12.Name = "Frame12"
		Me.opboutitx.Name = "opboutitx"
		Me.opboutigi.Name = "opboutigi"
		Me.opbouti.Name = "opbouti"
		Me.Frame13.Name = "Frame13"
		Me.Command10.Name = "Command10"
		Me.chkcurseur.Name = "chkcurseur"
		Me.carcurseur.Name = "carcurseur"
		Me.Label42.Name = "Label42"
		Me.Label43.Name = "Label43"
		Me.Frame32.Name = "Frame32"
		Me.Framegeneral.Name = "Framegeneral"
		Me._Check1_0.Name = "_Check1_0"
		Me._Check1_1.Name = "_Check1_1"
		Me._Check1_2.Name = "_Check1_2"
		Me._Check1_3.Name = "_Check1_3"
		Me.actedefaut.Name = "actedefaut"
		Me.Label11.Name = "Label11"
		Me.Frame4.Name = "Frame4"
		Me._modefse140_1.Name = "_modefse140_1"
		Me._modefse140_2.Name = "_modefse140_2"
		Me._modefse140_3.Name = "_modefse140_3"
		Me._modefse140_4.Name = "_modefse140_4"
		Me.Frame6.Name = "Frame6"
		Me.Text10.Name = "Text10"
		Me.Text11.Name = "Text11"
		Me.Combo1.Name = "Combo1"
		Me.Combo2.Name = "Combo2"
		Me.Label12.Name = "Label12"
		Me.Label13.Name = "Label13"
		Me.Label14.Name = "Label14"
		Me.Label15.Name = "Label15"
		Me.Label20.Name = "Label20"
		Me.Label21.Name = "Label21"
		Me.Frame10.Name = "Frame10"
		Me.Combo4.Name = "Combo4"
		Me.Combo3.Name = "Combo3"
		Me.Text13.Name = "Text13"
		Me.Text12.Name = "Text12"
		Me.Label16.Name = "Label16"
		Me.Label17.Name = "Label17"
		Me.Label18.Name = "Label18"
		Me.Label19.Name = "Label19"
		Me.Label22.Name = "Label22"
		Me.Label23.Name = "Label23"
		Me.Frame11.Name = "Frame11"
		Me.Combo5.Name = "Combo5"
		Me.depass.Name = "depass"
		Me.Label1.Name = "Label1"
		Me.Frame16.Name = "Frame16"
		Me._Option2_0.Name = "_Option2_0"
		Me._picOptions_1.Name = "_picOptions_1"
		Me.TabControl1.Name = "TabControl1"
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage5.Name = "TabPage5"
		Me.TabPage6.Name = "TabPage6"
		Me.TabPage7.Name = "TabPage7"
		Me.TabPage8.Name = "TabPage8"
		Me.Checkgras2.Name = "Checkgras2"
		Me.Checkgras1.Name = "Checkgras1"
		Me.Checkmessage.Name = "Checkmessage"
		Me.Panel1.Name = "Panel1"
		Me.Option9.Name = "Option9"
		Me.Option8.Name = "Option8"
		Me.Option11.Name = "Option11"
		Me.Panel2.Name = "Panel2"
		Me.Option10.Name = "Option10"
		Me.RadioButton1.Name = "RadioButton1"
		Me.Panel3.Name = "Panel3"
		Me.Command15.Name = "Command15"
		Me.Panel5.Name = "Panel5"
		Me.Command11.Name = "Command11"
		Me.Panel4.Name = "Panel4"
		Me.Command5.Name = "Command5"
		Me.Panel6.Name = "Panel6"
		Me.Command14.Name = "Command14"
		Me.dbgparam.Name = "dbgparam"
		Me.TabPage9.Name = "TabPage9"
		Me.GroupBox1.Name = "GroupBox1"
		Me.Frame3.Name = "Frame3"
		Me.tpamo.Name = "tpamo"
		Me.tpmut.Name = "tpmut"
		Me.avecDRE.Name = "avecDRE"
		Me.Rbtpcontrat.Name = "Rbtpcontrat"
		Me.RBTPCOORD.Name = "RBTPCOORD"
		Me.GroupBox2.Name = "GroupBox2"
		Me.CheckBoxOM.Name = "CheckBoxOM"
		Me.ComboOM.Name = "ComboOM"
		Me.Boutonag.Name = "Boutonag"
		Me.ActiverADR.Name = "ActiverADR"
		Me.GroupBox3.Name = "GroupBox3"
		Me.cbSuggestions.Name = "cbSuggestions"
		Me.ActiverIMT.Name = "ActiverIMT"
		Me.cbAffConvUnique.Name = "cbAffConvUnique"
		Me.cbAutoFormule.Name = "cbAutoFormule"
		Me.cbAutoContrat.Name = "cbAutoContrat"
		Me.tpInvalidite.Name = "tpInvalidite"
		Me.TabPage10.Name = "TabPage10"
		Me.GroupBox4.Name = "GroupBox4"
		Me.PictureBox1.Name = "PictureBox1"
		Me.Label44.Name = "Label44"
		Me.nomStruct.Name = "nomStruct"
		Me.structadresse1.Name = "structadresse1"
		Me.structadresse2.Name = "structadresse2"
		Me.Label45.Name = "Label45"
		Me.Label46.Name = "Label46"
		Me.Label47.Name = "Label47"
		Me.btEffacerSignature.Name = "btEffacerSignature"
		Me._Optionpav_5.Name = "_Optionpav_5"
		Me.TabPage11.Name = "TabPage11"
		Me.GroupBox5.Name = "GroupBox5"
		Me.OptionLancementManuel.Name = "OptionLancementManuel"
		Me.OptionLancementCible.Name = "OptionLancementCible"
		Me.OptionLancementSystematique.Name = "OptionLancementSystematique"
		Me.GroupBox6.Name = "GroupBox6"
		Me.Label49.Name = "Label49"
		Me.Label48.Name = "Label48"
		Me.TrackBarTailleLotPJ.Name = "TrackBarTailleLotPJ"
		Me.TrackBarTaillePJ.Name = "TrackBarTaillePJ"
		Me.lblMaxLotPJ.Name = "lblMaxLotPJ"
		Me.lblMaxPJ.Name = "lblMaxPJ"
		Me._Option2_1.Name = "_Option2_1"
		Me.Frame5.Name = "Frame5"
		Me._signerfse140_3.Name = "_signerfse140_3"
		Me._signerfse140_2.Name = "_signerfse140_2"
		Me._signerfse140_1.Name = "_signerfse140_1"
		Me.okdesynchro.Name = "okdesynchro"
		Me.Frame23.Name = "Frame23"
		Me.cbbtnsaisieactes.Name = "cbbtnsaisieactes"
		Me.Picture1.Name = "Picture1"
		Me.Label38.Name = "Label38"
		Me.Frame28.Name = "Frame28"
		Me.Framefacture.Name = "Framefacture"
		Me.wccam.Name = "wccam"
		Me.woptccam.Name = "woptccam"
		Me.woptcadre.Name = "woptcadre"
		Me.wact.Name = "wact"
		Me.wpha.Name = "wpha"
		Me.Label31.Name = "Label31"
		Me.Label32.Name = "Label32"
		Me.Label33.Name = "Label33"
		Me.Label34.Name = "Label34"
		Me.Frame9.Name = "Frame9"
		Me.opagmines.Name = "opagmines"
		Me.opagratp.Name = "opagratp"
		Me.opagsncf.Name = "opagsncf"
		Me.nocaiss.Name = "nocaiss"
		Me.Label2.Name = "Label2"
		Me.Frame14.Name = "Frame14"
		Me.wsts.Name = "wsts"
		Me.wstsauto.Name = "wstsauto"
		Me.wstsinfo.Name = "wstsinfo"
		Me.formdef.Name = "formdef"
		Me.Label25.Name = "Label25"
		Me.Frame18.Name = "Frame18"
		Me.wexec.Name = "wexec"
		Me.Frame19.Name = "Frame19"
		Me.nbsaisie.Name = "nbsaisie"
		Me.Label35.Name = "Label35"
		Me.Frame20.Name = "Frame20"
		Me.wngap.Name = "wngap"
		Me.Frame21.Name = "Frame21"
		Me.tarifssecu.Name = "tarifssecu"
		Me.Frame30.Name = "Frame30"
		Me._Optionclick_0.Name = "_Optionclick_0"
		Me._Optionclick_1.Name = "_Optionclick_1"
		Me.Frame31.Name = "Frame31"
		Me.Framepraticien.Name = "Framepraticien"
		Me.List2.Name = "List2"
		Me.Text1.Name = "Text1"
		Me.Text2.Name = "Text2"
		Me.Command2.Name = "Command2"
		Me.Command3.Name = "Command3"
		Me.Text7.Name = "Text7"
		Me.Text6.Name = "Text6"
		Me.Text15.Name = "Text15"
		Me._Option13_0.Name = "_Option13_0"
		Me._Option13_1.Name = "_Option13_1"
		Me._Option13_2.Name = "_Option13_2"
		Me._Option13_3.Name = "_Option13_3"
		Me._Option13_4.Name = "_Option13_4"
		Me.Frame15.Name = "Frame15"
		Me.Text14.Name = "Text14"
		Me.Text9.Name = "Text9"
		Me.Text8.Name = "Text8"
		Me.Label26.Name = "Label26"
		Me.Label10.Name = "Label10"
		Me.Frame24.Name = "Frame24"
		Me._Option4_0.Name = "_Option4_0"
		Me._Option4_1.Name = "_Option4_1"
		Me._Option4_2.Name = "_Option4_2"
		Me.Command9.Name = "Command9"
		Me.Frame25.Name = "Frame25"
		Me.traiterretours.Name = "traiterretours"
		Me.Check1.SetIndex(Me._Check1_0, CType(0, Short))
		Me.Check1.SetIndex(Me._Check1_1, CType(1, Short))
		Me.Check1.SetIndex(Me._Check1_2, CType(2, Short))
		Me.Check1.SetIndex(Me._Check1_3, CType(3, Short))
		Me.Option1.SetIndex(Me._Option1_0, CType(0, Short))
		Me.Option1.SetIndex(Me._Option1_1, CType(1, Short))
		Me.Option1.SetIndex(Me._Option1_2, CType(2, Short))
		Me.Option1.SetIndex(Me._Option1_3, CType(3, Short))
		Me.Option13.SetIndex(Me._Option13_0, CType(0, Short))
		Me.Option13.SetIndex(Me._Option13_1, CType(1, Short))
		Me.Option13.SetIndex(Me._Option13_2, CType(2, Short))
		Me.Option13.SetIndex(Me._Option13_3, CType(3, Short))
		Me.Option13.SetIndex(Me._Option13_4, CType(4, Short))
		Me.Option2.SetIndex(Me._Option2_0, CType(0, Short))
		Me.Option2.SetIndex(Me._Option2_1, CType(1, Short))
		Me.Option3.SetIndex(Me._Option3_0, CType(0, Short))
		Me.Option3.SetIndex(Me._Option3_1, CType(1, Short))
		Me.Option3.SetIndex(Me._Option3_2, CType(2, Short))
		Me.Option4.SetIndex(Me._Option4_0, CType(0, Short))
		Me.Option4.SetIndex(Me._Option4_1, CType(1, Short))
		Me.Option4.SetIndex(Me._Option4_2, CType(2, Short))
		Me.Optionclick.SetIndex(Me._Optionclick_0, CType(0, Short))
		Me.Optionclick.SetIndex(Me._Optionclick_1, CType(1, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_0, CType(0, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_4, CType(4, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_3, CType(3, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_2, CType(2, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_1, CType(1, Short))
		Me.Optionpav.SetIndex(Me._Optionpav_5, CType(5, Short))
		Me.modefse140.SetIndex(Me._modefse140_1, CType(1, Short))
		Me.modefse140.SetIndex(Me._modefse140_2, CType(2, Short))
		Me.modefse140.SetIndex(Me._modefse140_3, CType(3, Short))
		Me.modefse140.SetIndex(Me._modefse140_4, CType(4, Short))
		Me.optttx.SetIndex(Me._optttx_0, CType(0, Short))
		Me.optttx.SetIndex(Me._optttx_1, CType(1, Short))
		Me.picOptions.SetIndex(Me._picOptions_3, CType(3, Short))
		Me.picOptions.SetIndex(Me._picOptions_2, CType(2, Short))
		Me.picOptions.SetIndex(Me._picOptions_1, CType(1, Short))
		Me.signerfse140.SetIndex(Me._signerfse140_3, CType(3, Short))
		Me.signerfse140.SetIndex(Me._signerfse140_2, CType(2, Short))
		Me.signerfse140.SetIndex(Me._signerfse140_1, CType(1, Short))
		Me.TabPage1.Text = "Général"
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabPage1.AutoScroll = True
		Me.Framegeneral.Location = New System.Drawing.Point(4, 4)
		Me.Framegeneral.Text = "Options générales"
		Me.TabPage1.Controls.Add(Me.Framegeneral)
		Me.opcmd.Location = New System.Drawing.Point(6, 16)
		Me.opcmd.Size = New System.Drawing.Size(338, 20)
		Me.opcmd.Text = "Contrôle du montant dû"
		Me.Frame1.Controls.Add(Me.opcmd)
		Me.opctou.Location = New System.Drawing.Point(6, 38)
		Me.opctou.Size = New System.Drawing.Size(338, 20)
		Me.opctou.Text = "Contrôle de tous les montants"
		Me.Frame1.Controls.Add(Me.opctou)
		Me.opapfse.Location = New System.Drawing.Point(6, 60)
		Me.opapfse.Size = New System.Drawing.Size(338, 20)
		Me.opapfse.Text = "Options après la feuille de soins"
		Me.Frame1.Controls.Add(Me.opapfse)
		Me.Check4.Location = New System.Drawing.Point(6, 82)
		Me.Check4.Size = New System.Drawing.Size(150, 20)
		Me.Frame1.Controls.Add(Me.Check4)
		Me.Frame1.Location = New System.Drawing.Point(6, 16)
		Me.Frame1.Size = New System.Drawing.Size(350, 94)
		Me.Frame1.Text = "Contrôles"
		Me.Framegeneral.Controls.Add(Me.Frame1)
		Me._Option1_0.Location = New System.Drawing.Point(6, 16)
		Me._Option1_0.Size = New System.Drawing.Size(338, 20)
		Me._Option1_0.Text = "Editer le reçu"
		Me.frame2.Controls.Add(Me._Option1_0)
		Me._Option1_1.Location = New System.Drawing.Point(6, 38)
		Me._Option1_1.Size = New System.Drawing.Size(338, 20)
		Me._Option1_1.Text = "Demander l'édition du reçu"
		Me.frame2.Controls.Add(Me._Option1_1)
		Me._Option1_2.Location = New System.Drawing.Point(6, 60)
		Me._Option1_2.Size = New System.Drawing.Size(338, 20)
		Me._Option1_2.Text = "Archiver le reçu sans l'éditer"
		Me.frame2.Controls.Add(Me._Option1_2)
		Me._Option1_3.Location = New System.Drawing.Point(6, 82)
		Me._Option1_3.Size = New System.Drawing.Size(338, 20)
		Me._Option1_3.Text = "Imprimer le reçu sur :"
		Me.frame2.Controls.Add(Me._Option1_3)
		Me.List4.Location = New System.Drawing.Point(6, 104)
		Me.List4.Size = New System.Drawing.Size(338, 60)
		Me.frame2.Controls.Add(Me.List4)
		Me._optttx_0.Location = New System.Drawing.Point(6, 16)
		Me._optttx_0.Size = New System.Drawing.Size(326, 20)
		Me._optttx_0.Text = "Traitement de texte de Windows"
		Me.Frame34.Controls.Add(Me._optttx_0)
		Me._optttx_1.Location = New System.Drawing.Point(6, 38)
		Me._optttx_1.Size = New System.Drawing.Size(326, 20)
		Me._optttx_1.Text = "Traitement de texte intégré"
		Me.Frame34.Controls.Add(Me._optttx_1)
		Me.Frame34.Location = New System.Drawing.Point(6, 166)
		Me.Frame34.Size = New System.Drawing.Size(338, 50)
		Me.Frame34.Text = "Traitement de texte"
		Me.frame2.Controls.Add(Me.Frame34)
		Me.frame2.Location = New System.Drawing.Point(6, 114)
		Me.frame2.Size = New System.Drawing.Size(350, 210)
		Me.frame2.Text = "Reçu"
		Me.Framegeneral.Controls.Add(Me.frame2)
		Me._Option3_0.Location = New System.Drawing.Point(6, 16)
		Me._Option3_0.Size = New System.Drawing.Size(150, 20)
		Me.Frame7.Controls.Add(Me._Option3_0)
		Me._Option3_1.Location = New System.Drawing.Point(6, 38)
		Me._Option3_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame7.Controls.Add(Me._Option3_1)
		Me._Option3_2.Location = New System.Drawing.Point(6, 60)
		Me._Option3_2.Size = New System.Drawing.Size(150, 20)
		Me.Frame7.Controls.Add(Me._Option3_2)
		Me.Frame7.Location = New System.Drawing.Point(6, 328)
		Me.Frame7.Size = New System.Drawing.Size(350, 72)
		Me.Framegeneral.Controls.Add(Me.Frame7)
		Me.Command6.Location = New System.Drawing.Point(6, 16)
		Me.Command6.Size = New System.Drawing.Size(338, 20)
		Me.Command6.Text = "Couleur de saisie"
		Me.Frame12.Controls.Add(Me.Command6)
		Me.Label29.Location = New System.Drawing.Point(6, 38)
		Me.Label29.Size = New System.Drawing.Size(150, 20)
		Me.Frame12.Controls.Add(Me.Label29)
		Me.Label24.Location = New System.Drawing.Point(6, 60)
		Me.Label24.Size = New System.Drawing.Size(150, 20)
		Me.Frame12.Controls.Add(Me.Label24)
		Me.Label39.Location = New System.Drawing.Point(6, 82)
		Me.Label39.Size = New System.Drawing.Size(338, 20)
		Me.Label39.Text = "Zone de saisie"
		Me.Frame12.Controls.Add(Me.Label39)
		Me.Frame12.Location = New System.Drawing.Point(360, 16)
		Me.Frame12.Size = New System.Drawing.Size(350, 94)
		Me.Framegeneral.Controls.Add(Me.Frame12)
		Me.opboutitx.Location = New System.Drawing.Point(6, 16)
		Me.opboutitx.Size = New System.Drawing.Size(150, 20)
		Me.Frame13.Controls.Add(Me.opboutitx)
		Me.opboutigi.Location = New System.Drawing.Point(6, 38)
		Me.opboutigi.Size = New System.Drawing.Size(150, 20)
		Me.Frame13.Controls.Add(Me.opboutigi)
		Me.opbouti.Location = New System.Drawing.Point(6, 60)
		Me.opbouti.Size = New System.Drawing.Size(150, 20)
		Me.Frame13.Controls.Add(Me.opbouti)
		Me.Frame13.Location = New System.Drawing.Point(360, 114)
		Me.Frame13.Size = New System.Drawing.Size(350, 72)
		Me.Framegeneral.Controls.Add(Me.Frame13)
		Me.chkcurseur.Location = New System.Drawing.Point(6, 16)
		Me.chkcurseur.Size = New System.Drawing.Size(338, 20)
		Me.chkcurseur.Text = "Curseur clignotant"
		Me.Frame32.Controls.Add(Me.chkcurseur)
		Me.carcurseur.Location = New System.Drawing.Point(6, 38)
		Me.carcurseur.Size = New System.Drawing.Size(150, 20)
		Me.Frame32.Controls.Add(Me.carcurseur)
		Me.Label42.Location = New System.Drawing.Point(6, 60)
		Me.Label42.Size = New System.Drawing.Size(338, 20)
		Me.Label42.Text = "Caractère du curseur"
		Me.Frame32.Controls.Add(Me.Label42)
		Me.Label43.Location = New System.Drawing.Point(6, 82)
		Me.Label43.Size = New System.Drawing.Size(150, 20)
		Me.Frame32.Controls.Add(Me.Label43)
		Me.Command10.Location = New System.Drawing.Point(6, 104)
		Me.Command10.Size = New System.Drawing.Size(338, 20)
		Me.Command10.Text = "Par défaut"
		Me.Frame32.Controls.Add(Me.Command10)
		Me.Frame32.Location = New System.Drawing.Point(360, 190)
		Me.Frame32.Size = New System.Drawing.Size(350, 116)
		Me.Frame32.Text = "Curseur"
		Me.Framegeneral.Controls.Add(Me.Frame32)
		Me.Framegeneral.Size = New System.Drawing.Size(716, 410)
		Me.TabPage2.Text = "Facture"
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabPage2.AutoScroll = True
		Me.Framefacture.Location = New System.Drawing.Point(4, 4)
		Me.Framefacture.Text = "Facture"
		Me.TabPage2.Controls.Add(Me.Framefacture)
		Me._Check1_0.Location = New System.Drawing.Point(6, 16)
		Me._Check1_0.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me._Check1_0)
		Me._Check1_1.Location = New System.Drawing.Point(6, 38)
		Me._Check1_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me._Check1_1)
		Me._Check1_2.Location = New System.Drawing.Point(6, 60)
		Me._Check1_2.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me._Check1_2)
		Me._Check1_3.Location = New System.Drawing.Point(6, 82)
		Me._Check1_3.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me._Check1_3)
		Me.Label11.Location = New System.Drawing.Point(6, 104)
		Me.Label11.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me.Label11)
		Me.actedefaut.Location = New System.Drawing.Point(6, 126)
		Me.actedefaut.Size = New System.Drawing.Size(150, 20)
		Me.Frame4.Controls.Add(Me.actedefaut)
		Me.Frame4.Location = New System.Drawing.Point(6, 16)
		Me.Frame4.Size = New System.Drawing.Size(350, 138)
		Me.Framefacture.Controls.Add(Me.Frame4)
		Me._modefse140_1.Location = New System.Drawing.Point(6, 16)
		Me._modefse140_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame6.Controls.Add(Me._modefse140_1)
		Me._modefse140_2.Location = New System.Drawing.Point(6, 38)
		Me._modefse140_2.Size = New System.Drawing.Size(150, 20)
		Me.Frame6.Controls.Add(Me._modefse140_2)
		Me._modefse140_3.Location = New System.Drawing.Point(6, 60)
		Me._modefse140_3.Size = New System.Drawing.Size(150, 20)
		Me.Frame6.Controls.Add(Me._modefse140_3)
		Me._modefse140_4.Location = New System.Drawing.Point(6, 82)
		Me._modefse140_4.Size = New System.Drawing.Size(150, 20)
		Me.Frame6.Controls.Add(Me._modefse140_4)
		Me.Frame6.Location = New System.Drawing.Point(6, 158)
		Me.Frame6.Size = New System.Drawing.Size(350, 94)
		Me.Frame6.Text = "Mode"
		Me.Framefacture.Controls.Add(Me.Frame6)
		Me.Label1.Location = New System.Drawing.Point(6, 16)
		Me.Label1.Size = New System.Drawing.Size(338, 20)
		Me.Label1.Text = "Dépassement autorisé"
		Me.Frame16.Controls.Add(Me.Label1)
		Me.depass.Location = New System.Drawing.Point(6, 38)
		Me.depass.Size = New System.Drawing.Size(150, 20)
		Me.Frame16.Controls.Add(Me.depass)
		Me.Combo5.Location = New System.Drawing.Point(6, 60)
		Me.Combo5.Size = New System.Drawing.Size(150, 20)
		Me.Frame16.Controls.Add(Me.Combo5)
		Me.Frame16.Location = New System.Drawing.Point(6, 256)
		Me.Frame16.Size = New System.Drawing.Size(350, 72)
		Me.Frame16.Text = "Dépassement"
		Me.Framefacture.Controls.Add(Me.Frame16)
		Me._Option2_0.Location = New System.Drawing.Point(6, 16)
		Me._Option2_0.Size = New System.Drawing.Size(150, 20)
		Me.Frame5.Controls.Add(Me._Option2_0)
		Me._Option2_1.Location = New System.Drawing.Point(6, 38)
		Me._Option2_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame5.Controls.Add(Me._Option2_1)
		Me.Frame5.Location = New System.Drawing.Point(360, 16)
		Me.Frame5.Size = New System.Drawing.Size(350, 50)
		Me.Framefacture.Controls.Add(Me.Frame5)
		Me._signerfse140_1.Location = New System.Drawing.Point(6, 16)
		Me._signerfse140_1.Size = New System.Drawing.Size(338, 20)
		Me._signerfse140_1.Text = "Normal"
		Me.Frame23.Controls.Add(Me._signerfse140_1)
		Me._signerfse140_2.Location = New System.Drawing.Point(6, 38)
		Me._signerfse140_2.Size = New System.Drawing.Size(338, 20)
		Me._signerfse140_2.Text = "Désynchronisé"
		Me.Frame23.Controls.Add(Me._signerfse140_2)
		Me._signerfse140_3.Location = New System.Drawing.Point(6, 60)
		Me._signerfse140_3.Size = New System.Drawing.Size(338, 20)
		Me._signerfse140_3.Text = "Non signée"
		Me.Frame23.Controls.Add(Me._signerfse140_3)
		Me.okdesynchro.Location = New System.Drawing.Point(6, 82)
		Me.okdesynchro.Size = New System.Drawing.Size(150, 20)
		Me.Frame23.Controls.Add(Me.okdesynchro)
		Me.Frame23.Location = New System.Drawing.Point(360, 70)
		Me.Frame23.Size = New System.Drawing.Size(350, 94)
		Me.Frame23.Text = "Signature"
		Me.Framefacture.Controls.Add(Me.Frame23)
		Me.Label38.Location = New System.Drawing.Point(6, 16)
		Me.Label38.Size = New System.Drawing.Size(338, 20)
		Me.Label38.Text = "Action du bouton"
		Me.Frame28.Controls.Add(Me.Label38)
		Me.cbbtnsaisieactes.Location = New System.Drawing.Point(6, 38)
		Me.cbbtnsaisieactes.Size = New System.Drawing.Size(150, 20)
		Me.Frame28.Controls.Add(Me.cbbtnsaisieactes)
		Me.Picture1.Location = New System.Drawing.Point(6, 60)
		Me.Picture1.Size = New System.Drawing.Size(338, 60)
		Me.Frame28.Controls.Add(Me.Picture1)
		Me.Frame28.Location = New System.Drawing.Point(360, 168)
		Me.Frame28.Size = New System.Drawing.Size(350, 112)
		Me.Frame28.Text = "Bouton de la ligne d'acte"
		Me.Framefacture.Controls.Add(Me.Frame28)
		Me.Framefacture.Size = New System.Drawing.Size(716, 338)
		Me.TabPage3.Text = "Impression"
		Me.TabControl1.Controls.Add(Me.TabPage3)
		Me.TabPage3.AutoScroll = True
		Me.Label12.Location = New System.Drawing.Point(6, 16)
		Me.Label12.Size = New System.Drawing.Size(338, 20)
		Me.Label12.Text = "Police"
		Me.Frame10.Controls.Add(Me.Label12)
		Me.Combo1.Location = New System.Drawing.Point(6, 38)
		Me.Combo1.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Combo1)
		Me.Label13.Location = New System.Drawing.Point(6, 60)
		Me.Label13.Size = New System.Drawing.Size(338, 20)
		Me.Label13.Text = "Taille"
		Me.Frame10.Controls.Add(Me.Label13)
		Me.Combo2.Location = New System.Drawing.Point(6, 82)
		Me.Combo2.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Combo2)
		Me.Label14.Location = New System.Drawing.Point(6, 104)
		Me.Label14.Size = New System.Drawing.Size(338, 20)
		Me.Label14.Text = "Marge haute (cm)"
		Me.Frame10.Controls.Add(Me.Label14)
		Me.Text10.Location = New System.Drawing.Point(6, 126)
		Me.Text10.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Text10)
		Me.Label15.Location = New System.Drawing.Point(6, 148)
		Me.Label15.Size = New System.Drawing.Size(338, 20)
		Me.Label15.Text = "Marge gauche (cm)"
		Me.Frame10.Controls.Add(Me.Label15)
		Me.Text11.Location = New System.Drawing.Point(6, 170)
		Me.Text11.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Text11)
		Me.Label20.Location = New System.Drawing.Point(6, 192)
		Me.Label20.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Label20)
		Me.Label21.Location = New System.Drawing.Point(6, 214)
		Me.Label21.Size = New System.Drawing.Size(150, 20)
		Me.Frame10.Controls.Add(Me.Label21)
		Me.Checkgras2.Location = New System.Drawing.Point(6, 236)
		Me.Checkgras2.Size = New System.Drawing.Size(338, 20)
		Me.Checkgras2.Text = "Gras"
		Me.Frame10.Controls.Add(Me.Checkgras2)
		Me.Option9.Location = New System.Drawing.Point(6, 16)
		Me.Option9.Size = New System.Drawing.Size(326, 20)
		Me.Option9.Text = "Paysage"
		Me.Panel1.Controls.Add(Me.Option9)
		Me.Option8.Location = New System.Drawing.Point(6, 38)
		Me.Option8.Size = New System.Drawing.Size(326, 20)
		Me.Option8.Text = "Portrait"
		Me.Panel1.Controls.Add(Me.Option8)
		Me.Panel1.Location = New System.Drawing.Point(6, 258)
		Me.Panel1.Size = New System.Drawing.Size(338, 50)
		Me.Frame10.Controls.Add(Me.Panel1)
		Me.Frame10.Location = New System.Drawing.Point(4, 4)
		Me.Frame10.Size = New System.Drawing.Size(350, 302)
		Me.Frame10.Text = "Feuille de l'assuré"
		Me.TabPage3.Controls.Add(Me.Frame10)
		Me.Label16.Location = New System.Drawing.Point(6, 16)
		Me.Label16.Size = New System.Drawing.Size(338, 20)
		Me.Label16.Text = "Police"
		Me.Frame11.Controls.Add(Me.Label16)
		Me.Combo3.Location = New System.Drawing.Point(6, 38)
		Me.Combo3.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Combo3)
		Me.Label17.Location = New System.Drawing.Point(6, 60)
		Me.Label17.Size = New System.Drawing.Size(338, 20)
		Me.Label17.Text = "Taille"
		Me.Frame11.Controls.Add(Me.Label17)
		Me.Combo4.Location = New System.Drawing.Point(6, 82)
		Me.Combo4.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Combo4)
		Me.Label18.Location = New System.Drawing.Point(6, 104)
		Me.Label18.Size = New System.Drawing.Size(338, 20)
		Me.Label18.Text = "Marge haute"
		Me.Frame11.Controls.Add(Me.Label18)
		Me.Text12.Location = New System.Drawing.Point(6, 126)
		Me.Text12.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Text12)
		Me.Label19.Location = New System.Drawing.Point(6, 148)
		Me.Label19.Size = New System.Drawing.Size(338, 20)
		Me.Label19.Text = "Marge gauche"
		Me.Frame11.Controls.Add(Me.Label19)
		Me.Text13.Location = New System.Drawing.Point(6, 170)
		Me.Text13.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Text13)
		Me.Label22.Location = New System.Drawing.Point(6, 192)
		Me.Label22.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Label22)
		Me.Label23.Location = New System.Drawing.Point(6, 214)
		Me.Label23.Size = New System.Drawing.Size(150, 20)
		Me.Frame11.Controls.Add(Me.Label23)
		Me.Checkgras1.Location = New System.Drawing.Point(6, 236)
		Me.Checkgras1.Size = New System.Drawing.Size(338, 20)
		Me.Checkgras1.Text = "Gras"
		Me.Frame11.Controls.Add(Me.Checkgras1)
		Me.Option11.Location = New System.Drawing.Point(6, 16)
		Me.Option11.Size = New System.Drawing.Size(326, 20)
		Me.Option11.Text = "Paysage"
		Me.Panel2.Controls.Add(Me.Option11)
		Me.Option10.Location = New System.Drawing.Point(6, 38)
		Me.Option10.Size = New System.Drawing.Size(326, 20)
		Me.Option10.Text = "Portrait"
		Me.Panel2.Controls.Add(Me.Option10)
		Me.RadioButton1.Location = New System.Drawing.Point(6, 60)
		Me.RadioButton1.Size = New System.Drawing.Size(150, 20)
		Me.Panel2.Controls.Add(Me.RadioButton1)
		Me.Panel2.Location = New System.Drawing.Point(6, 258)
		Me.Panel2.Size = New System.Drawing.Size(338, 72)
		Me.Frame11.Controls.Add(Me.Panel2)
		Me.Frame11.Location = New System.Drawing.Point(364, 4)
		Me.Frame11.Size = New System.Drawing.Size(350, 324)
		Me.Frame11.Text = "Liste des actes"
		Me.TabPage3.Controls.Add(Me.Frame11)
		Me.Checkmessage.Location = New System.Drawing.Point(364, 332)
		Me.Checkmessage.Size = New System.Drawing.Size(350, 20)
		Me.Checkmessage.Text = "Confirmation avant la page suivante"
		Me.TabPage3.Controls.Add(Me.Checkmessage)
		Me.Command14.Location = New System.Drawing.Point(6, 16)
		Me.Command14.Size = New System.Drawing.Size(338, 20)
		Me.Command14.Text = "Appliquer"
		Me.Panel6.Controls.Add(Me.Command14)
		Me.Panel6.Location = New System.Drawing.Point(364, 354)
		Me.Panel6.Size = New System.Drawing.Size(350, 28)
		Me.TabPage3.Controls.Add(Me.Panel6)
		Me.Command15.Location = New System.Drawing.Point(6, 16)
		Me.Command15.Size = New System.Drawing.Size(338, 20)
		Me.Command15.Text = "Rétablir"
		Me.Panel3.Controls.Add(Me.Command15)
		Me.Panel3.Location = New System.Drawing.Point(364, 386)
		Me.Panel3.Size = New System.Drawing.Size(350, 28)
		Me.TabPage3.Controls.Add(Me.Panel3)
		Me.TabPage4.Text = "Praticien"
		Me.TabControl1.Controls.Add(Me.TabPage4)
		Me.TabPage4.AutoScroll = True
		Me.Framepraticien.Location = New System.Drawing.Point(4, 4)
		Me.Framepraticien.Text = "Praticien"
		Me.TabPage4.Controls.Add(Me.Framepraticien)
		Me.wccam.Location = New System.Drawing.Point(6, 16)
		Me.wccam.Size = New System.Drawing.Size(338, 20)
		Me.wccam.Text = "Gestion de la CCAM"
		Me.Frame9.Controls.Add(Me.wccam)
		Me.Label31.Location = New System.Drawing.Point(6, 38)
		Me.Label31.Size = New System.Drawing.Size(338, 20)
		Me.Label31.Text = "Recherche"
		Me.Frame9.Controls.Add(Me.Label31)
		Me.woptccam.Location = New System.Drawing.Point(6, 60)
		Me.woptccam.Size = New System.Drawing.Size(150, 20)
		Me.Frame9.Controls.Add(Me.woptccam)
		Me.Label32.Location = New System.Drawing.Point(6, 82)
		Me.Label32.Size = New System.Drawing.Size(338, 20)
		Me.Label32.Text = "Cadre"
		Me.Frame9.Controls.Add(Me.Label32)
		Me.woptcadre.Location = New System.Drawing.Point(6, 104)
		Me.woptcadre.Size = New System.Drawing.Size(150, 20)
		Me.Frame9.Controls.Add(Me.woptcadre)
		Me.Label33.Location = New System.Drawing.Point(6, 126)
		Me.Label33.Size = New System.Drawing.Size(338, 20)
		Me.Label33.Text = "Activité par défaut"
		Me.Frame9.Controls.Add(Me.Label33)
		Me.wact.Location = New System.Drawing.Point(6, 148)
		Me.wact.Size = New System.Drawing.Size(150, 20)
		Me.Frame9.Controls.Add(Me.wact)
		Me.Label34.Location = New System.Drawing.Point(6, 170)
		Me.Label34.Size = New System.Drawing.Size(338, 20)
		Me.Label34.Text = "Phase par défaut"
		Me.Frame9.Controls.Add(Me.Label34)
		Me.wpha.Location = New System.Drawing.Point(6, 192)
		Me.wpha.Size = New System.Drawing.Size(150, 20)
		Me.Frame9.Controls.Add(Me.wpha)
		Me.Frame9.Location = New System.Drawing.Point(6, 16)
		Me.Frame9.Size = New System.Drawing.Size(350, 204)
		Me.Frame9.Text = "CCAM"
		Me.Framepraticien.Controls.Add(Me.Frame9)
		Me.opagmines.Location = New System.Drawing.Point(6, 16)
		Me.opagmines.Size = New System.Drawing.Size(150, 20)
		Me.Frame14.Controls.Add(Me.opagmines)
		Me.opagratp.Location = New System.Drawing.Point(6, 38)
		Me.opagratp.Size = New System.Drawing.Size(150, 20)
		Me.Frame14.Controls.Add(Me.opagratp)
		Me.opagsncf.Location = New System.Drawing.Point(6, 60)
		Me.opagsncf.Size = New System.Drawing.Size(150, 20)
		Me.Frame14.Controls.Add(Me.opagsncf)
		Me.Label2.Location = New System.Drawing.Point(6, 82)
		Me.Label2.Size = New System.Drawing.Size(338, 20)
		Me.Label2.Text = "Caisse de l'exécutant"
		Me.Frame14.Controls.Add(Me.Label2)
		Me.nocaiss.Location = New System.Drawing.Point(6, 104)
		Me.nocaiss.Size = New System.Drawing.Size(150, 20)
		Me.Frame14.Controls.Add(Me.nocaiss)
		Me.Frame14.Location = New System.Drawing.Point(6, 224)
		Me.Frame14.Size = New System.Drawing.Size(350, 116)
		Me.Frame14.Text = "Exécutant"
		Me.Framepraticien.Controls.Add(Me.Frame14)
		Me.wsts.Location = New System.Drawing.Point(6, 16)
		Me.wsts.Size = New System.Drawing.Size(338, 20)
		Me.wsts.Text = "Utilisation du STS"
		Me.Frame18.Controls.Add(Me.wsts)
		Me.wstsauto.Location = New System.Drawing.Point(6, 38)
		Me.wstsauto.Size = New System.Drawing.Size(338, 20)
		Me.wstsauto.Text = "Assistance automatique"
		Me.Frame18.Controls.Add(Me.wstsauto)
		Me.wstsinfo.Location = New System.Drawing.Point(6, 60)
		Me.wstsinfo.Size = New System.Drawing.Size(338, 20)
		Me.wstsinfo.Text = "Affichage des informations"
		Me.Frame18.Controls.Add(Me.wstsinfo)
		Me.Label25.Location = New System.Drawing.Point(6, 82)
		Me.Label25.Size = New System.Drawing.Size(338, 20)
		Me.Label25.Text = "Formule par défaut"
		Me.Frame18.Controls.Add(Me.Label25)
		Me.formdef.Location = New System.Drawing.Point(6, 104)
		Me.formdef.Size = New System.Drawing.Size(150, 20)
		Me.Frame18.Controls.Add(Me.formdef)
		Me.Frame18.Location = New System.Drawing.Point(6, 344)
		Me.Frame18.Size = New System.Drawing.Size(350, 116)
		Me.Frame18.Text = "STS"
		Me.Framepraticien.Controls.Add(Me.Frame18)
		Me.wexec.Location = New System.Drawing.Point(6, 16)
		Me.wexec.Size = New System.Drawing.Size(338, 20)
		Me.wexec.Text = "Gestion de l'exécutant"
		Me.Frame19.Controls.Add(Me.wexec)
		Me.Frame19.Location = New System.Drawing.Point(6, 464)
		Me.Frame19.Size = New System.Drawing.Size(350, 28)
		Me.Framepraticien.Controls.Add(Me.Frame19)
		Me.Label35.Location = New System.Drawing.Point(6, 16)
		Me.Label35.Size = New System.Drawing.Size(338, 20)
		Me.Label35.Text = "Nombre de lignes de saisie"
		Me.Frame20.Controls.Add(Me.Label35)
		Me.nbsaisie.Location = New System.Drawing.Point(6, 38)
		Me.nbsaisie.Size = New System.Drawing.Size(150, 20)
		Me.Frame20.Controls.Add(Me.nbsaisie)
		Me.Frame20.Location = New System.Drawing.Point(360, 16)
		Me.Frame20.Size = New System.Drawing.Size(350, 50)
		Me.Framepraticien.Controls.Add(Me.Frame20)
		Me.wngap.Location = New System.Drawing.Point(6, 16)
		Me.wngap.Size = New System.Drawing.Size(338, 20)
		Me.wngap.Text = "Gestion de la NGAP"
		Me.Frame21.Controls.Add(Me.wngap)
		Me.Frame21.Location = New System.Drawing.Point(360, 70)
		Me.Frame21.Size = New System.Drawing.Size(350, 28)
		Me.Framepraticien.Controls.Add(Me.Frame21)
		Me.tarifssecu.Location = New System.Drawing.Point(6, 16)
		Me.tarifssecu.Size = New System.Drawing.Size(150, 20)
		Me.Frame30.Controls.Add(Me.tarifssecu)
		Me.Frame30.Location = New System.Drawing.Point(360, 102)
		Me.Frame30.Size = New System.Drawing.Size(350, 28)
		Me.Framepraticien.Controls.Add(Me.Frame30)
		Me._Optionclick_0.Location = New System.Drawing.Point(6, 16)
		Me._Optionclick_0.Size = New System.Drawing.Size(150, 20)
		Me.Frame31.Controls.Add(Me._Optionclick_0)
		Me._Optionclick_1.Location = New System.Drawing.Point(6, 38)
		Me._Optionclick_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame31.Controls.Add(Me._Optionclick_1)
		Me.Frame31.Location = New System.Drawing.Point(360, 134)
		Me.Frame31.Size = New System.Drawing.Size(350, 50)
		Me.Framepraticien.Controls.Add(Me.Frame31)
		Me.Framepraticien.Size = New System.Drawing.Size(716, 502)
		Me.TabPage5.Text = "Liens"
		Me.TabControl1.Controls.Add(Me.TabPage5)
		Me.TabPage5.AutoScroll = True
		Me.List2.Location = New System.Drawing.Point(6, 16)
		Me.List2.Size = New System.Drawing.Size(338, 60)
		Me.Framelienag2035.Controls.Add(Me.List2)
		Me.Label3.Location = New System.Drawing.Point(6, 78)
		Me.Label3.Size = New System.Drawing.Size(338, 20)
		Me.Label3.Text = "Lien banques"
		Me.Framelienag2035.Controls.Add(Me.Label3)
		Me.Text1.Location = New System.Drawing.Point(6, 100)
		Me.Text1.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Text1)
		Me.Command2.Location = New System.Drawing.Point(6, 122)
		Me.Command2.Size = New System.Drawing.Size(338, 20)
		Me.Command2.Text = "..."
		Me.Framelienag2035.Controls.Add(Me.Command2)
		Me.Label4.Location = New System.Drawing.Point(6, 144)
		Me.Label4.Size = New System.Drawing.Size(338, 20)
		Me.Label4.Text = "Programme Ag2035"
		Me.Framelienag2035.Controls.Add(Me.Label4)
		Me.Text2.Location = New System.Drawing.Point(6, 166)
		Me.Text2.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Text2)
		Me.Command3.Location = New System.Drawing.Point(6, 188)
		Me.Command3.Size = New System.Drawing.Size(338, 20)
		Me.Command3.Text = "..."
		Me.Framelienag2035.Controls.Add(Me.Command3)
		Me.Label9.Location = New System.Drawing.Point(6, 210)
		Me.Label9.Size = New System.Drawing.Size(338, 20)
		Me.Label9.Text = "Recettes"
		Me.Framelienag2035.Controls.Add(Me.Label9)
		Me.Text7.Location = New System.Drawing.Point(6, 232)
		Me.Text7.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Text7)
		Me.Label8.Location = New System.Drawing.Point(6, 254)
		Me.Label8.Size = New System.Drawing.Size(338, 20)
		Me.Label8.Text = "Retours Noemie"
		Me.Framelienag2035.Controls.Add(Me.Label8)
		Me.Text6.Location = New System.Drawing.Point(6, 276)
		Me.Text6.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Text6)
		Me.Label27.Location = New System.Drawing.Point(6, 298)
		Me.Label27.Size = New System.Drawing.Size(338, 20)
		Me.Label27.Text = "Suffixe des actes"
		Me.Framelienag2035.Controls.Add(Me.Label27)
		Me.Text15.Location = New System.Drawing.Point(6, 320)
		Me.Text15.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Text15)
		Me._Option13_0.Location = New System.Drawing.Point(6, 16)
		Me._Option13_0.Size = New System.Drawing.Size(150, 20)
		Me.Frame15.Controls.Add(Me._Option13_0)
		Me._Option13_1.Location = New System.Drawing.Point(6, 38)
		Me._Option13_1.Size = New System.Drawing.Size(150, 20)
		Me.Frame15.Controls.Add(Me._Option13_1)
		Me._Option13_2.Location = New System.Drawing.Point(6, 60)
		Me._Option13_2.Size = New System.Drawing.Size(150, 20)
		Me.Frame15.Controls.Add(Me._Option13_2)
		Me._Option13_3.Location = New System.Drawing.Point(6, 82)
		Me._Option13_3.Size = New System.Drawing.Size(150, 20)
		Me.Frame15.Controls.Add(Me._Option13_3)
		Me._Option13_4.Location = New System.Drawing.Point(6, 104)
		Me._Option13_4.Size = New System.Drawing.Size(150, 20)
		Me.Frame15.Controls.Add(Me._Option13_4)
		Me.Frame15.Location = New System.Drawing.Point(6, 342)
		Me.Frame15.Size = New System.Drawing.Size(338, 116)
		Me.Framelienag2035.Controls.Add(Me.Frame15)
		Me.Label26.Location = New System.Drawing.Point(6, 16)
		Me.Label26.Size = New System.Drawing.Size(326, 20)
		Me.Label26.Text = "Honoraires / tiers AMO / tiers AMC"
		Me.Frame24.Controls.Add(Me.Label26)
		Me.Text14.Location = New System.Drawing.Point(6, 38)
		Me.Text14.Size = New System.Drawing.Size(150, 20)
		Me.Frame24.Controls.Add(Me.Text14)
		Me.Label10.Location = New System.Drawing.Point(6, 60)
		Me.Label10.Size = New System.Drawing.Size(150, 20)
		Me.Frame24.Controls.Add(Me.Label10)
		Me.Text9.Location = New System.Drawing.Point(6, 82)
		Me.Text9.Size = New System.Drawing.Size(150, 20)
		Me.Frame24.Controls.Add(Me.Text9)
		Me.Text8.Location = New System.Drawing.Point(6, 104)
		Me.Text8.Size = New System.Drawing.Size(150, 20)
		Me.Frame24.Controls.Add(Me.Text8)
		Me.Frame24.Location = New System.Drawing.Point(6, 462)
		Me.Frame24.Size = New System.Drawing.Size(338, 116)
		Me.Frame24.Text = "Comptes"
		Me.Framelienag2035.Controls.Add(Me.Frame24)
		Me._Option4_0.Location = New System.Drawing.Point(6, 16)
		Me._Option4_0.Size = New System.Drawing.Size(326, 20)
		Me._Option4_0.Text = "Tels quels"
		Me.Frame25.Controls.Add(Me._Option4_0)
		Me._Option4_1.Location = New System.Drawing.Point(6, 38)
		Me._Option4_1.Size = New System.Drawing.Size(326, 20)
		Me._Option4_1.Text = "Code de regroupement"
		Me.Frame25.Controls.Add(Me._Option4_1)
		Me._Option4_2.Location = New System.Drawing.Point(6, 60)
		Me._Option4_2.Size = New System.Drawing.Size(326, 20)
		Me._Option4_2.Text = "Table de correspondance"
		Me.Frame25.Controls.Add(Me._Option4_2)
		Me.Command9.Location = New System.Drawing.Point(6, 82)
		Me.Command9.Size = New System.Drawing.Size(150, 20)
		Me.Frame25.Controls.Add(Me.Command9)
		Me.Frame25.Location = New System.Drawing.Point(6, 582)
		Me.Frame25.Size = New System.Drawing.Size(338, 94)
		Me.Frame25.Text = "Export des actes CCAM"
		Me.Framelienag2035.Controls.Add(Me.Frame25)
		Me.traiterretours.Location = New System.Drawing.Point(6, 680)
		Me.traiterretours.Size = New System.Drawing.Size(338, 20)
		Me.traiterretours.Text = "Export automatique des retours"
		Me.Framelienag2035.Controls.Add(Me.traiterretours)
		Me.Check5.Location = New System.Drawing.Point(6, 702)
		Me.Check5.Size = New System.Drawing.Size(150, 20)
		Me.Framelienag2035.Controls.Add(Me.Check5)
		Me.Checkactsaisie.Location = New System.Drawing.Point(6, 724)
		Me.Checkactsaisie.Size = New System.Drawing.Size(338, 20)
		Me.Checkactsaisie.Text = "Actes tels que saisis"
		Me.Framelienag2035.Controls.Add(Me.Checkactsaisie)
		Me.Command13.Location = New System.Drawing.Point(6, 746)
		Me.Command13.Size = New System.Drawing.Size(338, 20)
		Me.Command13.Text = "..."
		Me.Framelienag2035.Controls.Add(Me.Command13)
		Me.Framelienag2035.Location = New System.Drawing.Point(4, 4)
		Me.Framelienag2035.Size = New System.Drawing.Size(350, 758)
		Me.Framelienag2035.Text = "Lien Ag2035"
		Me.TabPage5.Controls.Add(Me.Framelienag2035)
		Me.List3.Location = New System.Drawing.Point(6, 16)
		Me.List3.Size = New System.Drawing.Size(338, 60)
		Me.Framelienixranix.Controls.Add(Me.List3)
		Me.Label5.Location = New System.Drawing.Point(6, 78)
		Me.Label5.Size = New System.Drawing.Size(338, 20)
		Me.Label5.Text = "Fichier ini"
		Me.Framelienixranix.Controls.Add(Me.Label5)
		Me.Text3.Location = New System.Drawing.Point(6, 100)
		Me.Text3.Size = New System.Drawing.Size(150, 20)
		Me.Framelienixranix.Controls.Add(Me.Text3)
		Me.Label6.Location = New System.Drawing.Point(6, 122)
		Me.Label6.Size = New System.Drawing.Size(338, 20)
		Me.Label6.Text = "Fichier lien"
		Me.Framelienixranix.Controls.Add(Me.Label6)
		Me.Text4.Location = New System.Drawing.Point(6, 144)
		Me.Text4.Size = New System.Drawing.Size(150, 20)
		Me.Framelienixranix.Controls.Add(Me.Text4)
		Me.Command4.Location = New System.Drawing.Point(6, 166)
		Me.Command4.Size = New System.Drawing.Size(338, 20)
		Me.Command4.Text = "..."
		Me.Framelienixranix.Controls.Add(Me.Command4)
		Me.Framelienixranix.Location = New System.Drawing.Point(364, 4)
		Me.Framelienixranix.Size = New System.Drawing.Size(350, 178)
		Me.Framelienixranix.Text = "Lien Ixranix"
		Me.TabPage5.Controls.Add(Me.Framelienixranix)
		Me.TabPage6.Text = "Paramètres"
		Me.TabControl1.Controls.Add(Me.TabPage6)
		Me.TabPage6.AutoScroll = True
		Me.dbgparam.Location = New System.Drawing.Point(4, 4)
		Me.dbgparam.Size = New System.Drawing.Size(710, 400)
		Me.TabPage6.Controls.Add(Me.dbgparam)
		Me.Command5.Location = New System.Drawing.Point(6, 16)
		Me.Command5.Size = New System.Drawing.Size(698, 20)
		Me.Command5.Text = "Enregistrer"
		Me.Panel4.Controls.Add(Me.Command5)
		Me.Panel4.Location = New System.Drawing.Point(4, 406)
		Me.Panel4.Size = New System.Drawing.Size(710, 28)
		Me.TabPage6.Controls.Add(Me.Panel4)
		Me.Command11.Location = New System.Drawing.Point(6, 16)
		Me.Command11.Size = New System.Drawing.Size(698, 20)
		Me.Command11.Text = "Recharger"
		Me.Panel5.Controls.Add(Me.Command11)
		Me.Panel5.Location = New System.Drawing.Point(4, 438)
		Me.Panel5.Size = New System.Drawing.Size(710, 28)
		Me.TabPage6.Controls.Add(Me.Panel5)
		Me.TabPage7.Text = "Divers"
		Me.TabControl1.Controls.Add(Me.TabPage7)
		Me.TabPage7.AutoScroll = True
		Me.Framedivers.Location = New System.Drawing.Point(4, 4)
		Me.Framedivers.Text = "Divers"
		Me.TabPage7.Controls.Add(Me.Framedivers)
		Me.List1.Location = New System.Drawing.Point(6, 16)
		Me.List1.Size = New System.Drawing.Size(338, 60)
		Me.List1.Text = ""
		Me.Frame17.Controls.Add(Me.List1)
		Me.Command1.Location = New System.Drawing.Point(6, 78)
		Me.Command1.Size = New System.Drawing.Size(338, 20)
		Me.Command1.Text = "Ports"
		Me.Frame17.Controls.Add(Me.Command1)
		Me.Frame17.Location = New System.Drawing.Point(6, 16)
		Me.Frame17.Size = New System.Drawing.Size(350, 90)
		Me.Framedivers.Controls.Add(Me.Frame17)
		Me.Label36.Location = New System.Drawing.Point(6, 16)
		Me.Label36.Size = New System.Drawing.Size(338, 20)
		Me.Label36.Text = "Plafond mensuel de la Sécurité sociale (centimes)"
		Me.Frame22.Controls.Add(Me.Label36)
		Me.PMSS.Location = New System.Drawing.Point(6, 38)
		Me.PMSS.Size = New System.Drawing.Size(150, 20)
		Me.Frame22.Controls.Add(Me.PMSS)
		Me.Command8.Location = New System.Drawing.Point(6, 60)
		Me.Command8.Size = New System.Drawing.Size(338, 20)
		Me.Command8.Text = "Contrat par défaut"
		Me.Frame22.Controls.Add(Me.Command8)
		Me.Label37.Location = New System.Drawing.Point(6, 82)
		Me.Label37.Size = New System.Drawing.Size(338, 20)
		Me.Label37.Text = "Contrat AME"
		Me.Frame22.Controls.Add(Me.Label37)
		Me.nocontratAME.Location = New System.Drawing.Point(6, 104)
		Me.nocontratAME.Size = New System.Drawing.Size(150, 20)
		Me.Frame22.Controls.Add(Me.nocontratAME)
		Me.Label7.Location = New System.Drawing.Point(6, 126)
		Me.Label7.Size = New System.Drawing.Size(150, 20)
		Me.Frame22.Controls.Add(Me.Label7)
		Me.Frame22.Location = New System.Drawing.Point(6, 110)
		Me.Frame22.Size = New System.Drawing.Size(350, 138)
		Me.Framedivers.Controls.Add(Me.Frame22)
		Me.cfisimajVerif.Location = New System.Drawing.Point(6, 16)
		Me.cfisimajVerif.Size = New System.Drawing.Size(338, 20)
		Me.cfisimajVerif.Text = "Vérifier les mises à jour"
		Me.Frame26.Controls.Add(Me.cfisimajVerif)
		Me.cfisimajDownload.Location = New System.Drawing.Point(6, 38)
		Me.cfisimajDownload.Size = New System.Drawing.Size(338, 20)
		Me.cfisimajDownload.Text = "Télécharger les mises à jour"
		Me.Frame26.Controls.Add(Me.cfisimajDownload)
		Me.Frame26.Location = New System.Drawing.Point(6, 252)
		Me.Frame26.Size = New System.Drawing.Size(350, 50)
		Me.Frame26.Text = "Mises à jour"
		Me.Framedivers.Controls.Add(Me.Frame26)
		Me.CheckTS.Location = New System.Drawing.Point(6, 16)
		Me.CheckTS.Size = New System.Drawing.Size(150, 20)
		Me.Frame27.Controls.Add(Me.CheckTS)
		Me.TextTS.Location = New System.Drawing.Point(6, 38)
		Me.TextTS.Size = New System.Drawing.Size(150, 20)
		Me.Frame27.Controls.Add(Me.TextTS)
		Me.Frame27.Location = New System.Drawing.Point(360, 16)
		Me.Frame27.Size = New System.Drawing.Size(350, 50)
		Me.Framedivers.Controls.Add(Me.Frame27)
		Me._Optionpav_0.Location = New System.Drawing.Point(6, 16)
		Me._Optionpav_0.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_0.Text = "0"
		Me.Frame29.Controls.Add(Me._Optionpav_0)
		Me._Optionpav_1.Location = New System.Drawing.Point(6, 38)
		Me._Optionpav_1.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_1.Text = "1"
		Me.Frame29.Controls.Add(Me._Optionpav_1)
		Me._Optionpav_2.Location = New System.Drawing.Point(6, 60)
		Me._Optionpav_2.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_2.Text = "2"
		Me.Frame29.Controls.Add(Me._Optionpav_2)
		Me._Optionpav_3.Location = New System.Drawing.Point(6, 82)
		Me._Optionpav_3.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_3.Text = "3"
		Me.Frame29.Controls.Add(Me._Optionpav_3)
		Me._Optionpav_4.Location = New System.Drawing.Point(6, 104)
		Me._Optionpav_4.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_4.Text = "4"
		Me.Frame29.Controls.Add(Me._Optionpav_4)
		Me._Optionpav_5.Location = New System.Drawing.Point(6, 126)
		Me._Optionpav_5.Size = New System.Drawing.Size(338, 20)
		Me._Optionpav_5.Text = "5"
		Me.Frame29.Controls.Add(Me._Optionpav_5)
		Me.Label41.Location = New System.Drawing.Point(6, 148)
		Me.Label41.Size = New System.Drawing.Size(338, 20)
		Me.Label41.Text = "Montant"
		Me.Frame29.Controls.Add(Me.Label41)
		Me.montantPAV.Location = New System.Drawing.Point(6, 170)
		Me.montantPAV.Size = New System.Drawing.Size(150, 20)
		Me.Frame29.Controls.Add(Me.montantPAV)
		Me.Frame29.Location = New System.Drawing.Point(360, 70)
		Me.Frame29.Size = New System.Drawing.Size(350, 182)
		Me.Frame29.Text = "Participation de l'assuré"
		Me.Framedivers.Controls.Add(Me.Frame29)
		Me.Checkactualites.Location = New System.Drawing.Point(6, 16)
		Me.Checkactualites.Size = New System.Drawing.Size(150, 20)
		Me.Frame35.Controls.Add(Me.Checkactualites)
		Me.Frame35.Location = New System.Drawing.Point(6, 16)
		Me.Frame35.Size = New System.Drawing.Size(338, 28)
		Me.Frame33.Controls.Add(Me.Frame35)
		Me.Frame33.Location = New System.Drawing.Point(360, 256)
		Me.Frame33.Size = New System.Drawing.Size(350, 38)
		Me.Framedivers.Controls.Add(Me.Frame33)
		Me.Framedivers.Size = New System.Drawing.Size(716, 312)
		Me.TabPage8.Text = "Sauvegarde"
		Me.TabControl1.Controls.Add(Me.TabPage8)
		Me.TabPage8.AutoScroll = True
		Me.Passauver.Location = New System.Drawing.Point(6, 16)
		Me.Passauver.Size = New System.Drawing.Size(338, 20)
		Me.Passauver.Text = "Pas de sauvegarde"
		Me.Framesauvegarde.Controls.Add(Me.Passauver)
		Me.Label28.Location = New System.Drawing.Point(6, 16)
		Me.Label28.Size = New System.Drawing.Size(326, 20)
		Me.Label28.Text = "Source"
		Me.Frame8.Controls.Add(Me.Label28)
		Me.Text5.Location = New System.Drawing.Point(6, 38)
		Me.Text5.Size = New System.Drawing.Size(150, 20)
		Me.Frame8.Controls.Add(Me.Text5)
		Me.Label30.Location = New System.Drawing.Point(6, 60)
		Me.Label30.Size = New System.Drawing.Size(326, 20)
		Me.Label30.Text = "Source (suite)"
		Me.Frame8.Controls.Add(Me.Label30)
		Me.Text16.Location = New System.Drawing.Point(6, 82)
		Me.Text16.Size = New System.Drawing.Size(150, 20)
		Me.Frame8.Controls.Add(Me.Text16)
		Me.Label40.Location = New System.Drawing.Point(6, 104)
		Me.Label40.Size = New System.Drawing.Size(326, 20)
		Me.Label40.Text = "Destination"
		Me.Frame8.Controls.Add(Me.Label40)
		Me.Text17.Location = New System.Drawing.Point(6, 126)
		Me.Text17.Size = New System.Drawing.Size(150, 20)
		Me.Frame8.Controls.Add(Me.Text17)
		Me.Command12.Location = New System.Drawing.Point(6, 148)
		Me.Command12.Size = New System.Drawing.Size(326, 20)
		Me.Command12.Text = "..."
		Me.Frame8.Controls.Add(Me.Command12)
		Me.pascompress.Location = New System.Drawing.Point(6, 170)
		Me.pascompress.Size = New System.Drawing.Size(326, 20)
		Me.pascompress.Text = "Sans compression"
		Me.Frame8.Controls.Add(Me.pascompress)
		Me.compresszip.Location = New System.Drawing.Point(6, 192)
		Me.compresszip.Size = New System.Drawing.Size(326, 20)
		Me.compresszip.Text = "Compression zip"
		Me.Frame8.Controls.Add(Me.compresszip)
		Me.compressbak.Location = New System.Drawing.Point(6, 214)
		Me.compressbak.Size = New System.Drawing.Size(326, 20)
		Me.compressbak.Text = "Compression bak"
		Me.Frame8.Controls.Add(Me.compressbak)
		Me.pascompressfc.Location = New System.Drawing.Point(6, 236)
		Me.pascompressfc.Size = New System.Drawing.Size(326, 20)
		Me.pascompressfc.Text = "Copie des fichiers (robocopy)"
		Me.Frame8.Controls.Add(Me.pascompressfc)
		Me.nbcpy.Location = New System.Drawing.Point(6, 258)
		Me.nbcpy.Size = New System.Drawing.Size(150, 20)
		Me.Frame8.Controls.Add(Me.nbcpy)
		Me.Frame8.Location = New System.Drawing.Point(6, 38)
		Me.Frame8.Size = New System.Drawing.Size(338, 270)
		Me.Framesauvegarde.Controls.Add(Me.Frame8)
		Me.Framesauvegarde.Location = New System.Drawing.Point(4, 4)
		Me.Framesauvegarde.Size = New System.Drawing.Size(350, 302)
		Me.Framesauvegarde.Text = "Sauvegarde"
		Me.TabPage8.Controls.Add(Me.Framesauvegarde)
		Me.TabPage9.Text = "Tiers payant"
		Me.TabControl1.Controls.Add(Me.TabPage9)
		Me.TabPage9.AutoScroll = True
		Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
		Me.GroupBox1.Text = "Tiers payant"
		Me.TabPage9.Controls.Add(Me.GroupBox1)
		Me.tpamo.Location = New System.Drawing.Point(6, 16)
		Me.tpamo.Size = New System.Drawing.Size(338, 20)
		Me.tpamo.Text = "Tiers payant AMO"
		Me.Frame3.Controls.Add(Me.tpamo)
		Me.tpmut.Location = New System.Drawing.Point(6, 38)
		Me.tpmut.Size = New System.Drawing.Size(338, 20)
		Me.tpmut.Text = "Tiers payant complémentaire"
		Me.Frame3.Controls.Add(Me.tpmut)
		Me.avecDRE.Location = New System.Drawing.Point(6, 60)
		Me.avecDRE.Size = New System.Drawing.Size(338, 20)
		Me.avecDRE.Text = "Avec DRE"
		Me.Frame3.Controls.Add(Me.avecDRE)
		Me.Rbtpcontrat.Location = New System.Drawing.Point(6, 82)
		Me.Rbtpcontrat.Size = New System.Drawing.Size(338, 20)
		Me.Rbtpcontrat.Text = "Selon le contrat"
		Me.Frame3.Controls.Add(Me.Rbtpcontrat)
		Me.RBTPCOORD.Location = New System.Drawing.Point(6, 104)
		Me.RBTPCOORD.Size = New System.Drawing.Size(338, 20)
		Me.RBTPCOORD.Text = "Coordonné"
		Me.Frame3.Controls.Add(Me.RBTPCOORD)
		Me.Frame3.Location = New System.Drawing.Point(6, 16)
		Me.Frame3.Size = New System.Drawing.Size(350, 116)
		Me.Frame3.Text = "Par défaut"
		Me.GroupBox1.Controls.Add(Me.Frame3)
		Me.CheckBoxOM.Location = New System.Drawing.Point(6, 16)
		Me.CheckBoxOM.Size = New System.Drawing.Size(338, 20)
		Me.CheckBoxOM.Text = "Tarifs outre-mer"
		Me.GroupBox2.Controls.Add(Me.CheckBoxOM)
		Me.ComboOM.Location = New System.Drawing.Point(6, 38)
		Me.ComboOM.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox2.Controls.Add(Me.ComboOM)
		Me.GroupBox2.Location = New System.Drawing.Point(6, 136)
		Me.GroupBox2.Size = New System.Drawing.Size(350, 50)
		Me.GroupBox2.Text = "Outre-mer"
		Me.GroupBox1.Controls.Add(Me.GroupBox2)
		Me.Boutonag.Location = New System.Drawing.Point(6, 190)
		Me.Boutonag.Size = New System.Drawing.Size(350, 20)
		Me.Boutonag.Text = "Bouton Ag2035"
		Me.GroupBox1.Controls.Add(Me.Boutonag)
		Me.ActiverADR.Location = New System.Drawing.Point(360, 16)
		Me.ActiverADR.Size = New System.Drawing.Size(350, 20)
		Me.ActiverADR.Text = "Activer ADR"
		Me.GroupBox1.Controls.Add(Me.ActiverADR)
		Me.cbSuggestions.Location = New System.Drawing.Point(6, 16)
		Me.cbSuggestions.Size = New System.Drawing.Size(338, 20)
		Me.cbSuggestions.Text = "Suggestions dans les listes"
		Me.GroupBox3.Controls.Add(Me.cbSuggestions)
		Me.ActiverIMT.Location = New System.Drawing.Point(6, 38)
		Me.ActiverIMT.Size = New System.Drawing.Size(338, 20)
		Me.ActiverIMT.Text = "Appel automatique IMT"
		Me.GroupBox3.Controls.Add(Me.ActiverIMT)
		Me.cbAffConvUnique.Location = New System.Drawing.Point(6, 60)
		Me.cbAffConvUnique.Size = New System.Drawing.Size(338, 20)
		Me.cbAffConvUnique.Text = "Afficher la convention unique"
		Me.GroupBox3.Controls.Add(Me.cbAffConvUnique)
		Me.cbAutoFormule.Location = New System.Drawing.Point(6, 82)
		Me.cbAutoFormule.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox3.Controls.Add(Me.cbAutoFormule)
		Me.cbAutoContrat.Location = New System.Drawing.Point(6, 104)
		Me.cbAutoContrat.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox3.Controls.Add(Me.cbAutoContrat)
		Me.tpInvalidite.Location = New System.Drawing.Point(6, 126)
		Me.tpInvalidite.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox3.Controls.Add(Me.tpInvalidite)
		Me.GroupBox3.Location = New System.Drawing.Point(360, 38)
		Me.GroupBox3.Size = New System.Drawing.Size(350, 138)
		Me.GroupBox3.Text = "Saisie"
		Me.GroupBox1.Controls.Add(Me.GroupBox3)
		Me.GroupBox1.Size = New System.Drawing.Size(716, 218)
		Me.TabPage10.Text = "Signature"
		Me.TabControl1.Controls.Add(Me.TabPage10)
		Me.TabPage10.AutoScroll = True
		Me.GroupBox4.Location = New System.Drawing.Point(4, 4)
		Me.GroupBox4.Text = "Structure et signature"
		Me.TabPage10.Controls.Add(Me.GroupBox4)
		Me.Label44.Location = New System.Drawing.Point(6, 16)
		Me.Label44.Size = New System.Drawing.Size(350, 20)
		Me.Label44.Text = "Nom de la structure"
		Me.GroupBox4.Controls.Add(Me.Label44)
		Me.nomStruct.Location = New System.Drawing.Point(6, 38)
		Me.nomStruct.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox4.Controls.Add(Me.nomStruct)
		Me.Label45.Location = New System.Drawing.Point(6, 60)
		Me.Label45.Size = New System.Drawing.Size(350, 20)
		Me.Label45.Text = "Adresse"
		Me.GroupBox4.Controls.Add(Me.Label45)
		Me.structadresse1.Location = New System.Drawing.Point(6, 82)
		Me.structadresse1.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox4.Controls.Add(Me.structadresse1)
		Me.Label46.Location = New System.Drawing.Point(6, 104)
		Me.Label46.Size = New System.Drawing.Size(350, 20)
		Me.Label46.Text = "Adresse (suite)"
		Me.GroupBox4.Controls.Add(Me.Label46)
		Me.structadresse2.Location = New System.Drawing.Point(360, 16)
		Me.structadresse2.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox4.Controls.Add(Me.structadresse2)
		Me.Label47.Location = New System.Drawing.Point(360, 38)
		Me.Label47.Size = New System.Drawing.Size(350, 20)
		Me.Label47.Text = "Signature"
		Me.GroupBox4.Controls.Add(Me.Label47)
		Me.PictureBox1.Location = New System.Drawing.Point(360, 60)
		Me.PictureBox1.Size = New System.Drawing.Size(350, 80)
		Me.GroupBox4.Controls.Add(Me.PictureBox1)
		Me.btEffacerSignature.Location = New System.Drawing.Point(360, 142)
		Me.btEffacerSignature.Size = New System.Drawing.Size(350, 20)
		Me.btEffacerSignature.Text = "Effacer"
		Me.GroupBox4.Controls.Add(Me.btEffacerSignature)
		Me.GroupBox4.Size = New System.Drawing.Size(716, 170)
		Me.TabPage11.Text = "Pièces jointes"
		Me.TabControl1.Controls.Add(Me.TabPage11)
		Me.TabPage11.AutoScroll = True
		Me.OptionLancementManuel.Location = New System.Drawing.Point(6, 16)
		Me.OptionLancementManuel.Size = New System.Drawing.Size(338, 20)
		Me.OptionLancementManuel.Text = "Manuel"
		Me.GroupBox5.Controls.Add(Me.OptionLancementManuel)
		Me.OptionLancementCible.Location = New System.Drawing.Point(6, 38)
		Me.OptionLancementCible.Size = New System.Drawing.Size(338, 20)
		Me.OptionLancementCible.Text = "Ciblé"
		Me.GroupBox5.Controls.Add(Me.OptionLancementCible)
		Me.OptionLancementSystematique.Location = New System.Drawing.Point(6, 60)
		Me.OptionLancementSystematique.Size = New System.Drawing.Size(338, 20)
		Me.OptionLancementSystematique.Text = "Systématique"
		Me.GroupBox5.Controls.Add(Me.OptionLancementSystematique)
		Me.GroupBox5.Location = New System.Drawing.Point(4, 4)
		Me.GroupBox5.Size = New System.Drawing.Size(350, 72)
		Me.GroupBox5.Text = "Envoi des pièces jointes"
		Me.TabPage11.Controls.Add(Me.GroupBox5)
		Me.Label48.Location = New System.Drawing.Point(6, 16)
		Me.Label48.Size = New System.Drawing.Size(338, 20)
		Me.Label48.Text = "Taille maximale d'une pièce"
		Me.GroupBox6.Controls.Add(Me.Label48)
		Me.TrackBarTaillePJ.Location = New System.Drawing.Point(6, 38)
		Me.TrackBarTaillePJ.Size = New System.Drawing.Size(338, 45)
		Me.GroupBox6.Controls.Add(Me.TrackBarTaillePJ)
		Me.lblMaxPJ.Location = New System.Drawing.Point(6, 85)
		Me.lblMaxPJ.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox6.Controls.Add(Me.lblMaxPJ)
		Me.Label49.Location = New System.Drawing.Point(6, 107)
		Me.Label49.Size = New System.Drawing.Size(338, 20)
		Me.Label49.Text = "Taille maximale d'un lot"
		Me.GroupBox6.Controls.Add(Me.Label49)
		Me.TrackBarTailleLotPJ.Location = New System.Drawing.Point(6, 129)
		Me.TrackBarTailleLotPJ.Size = New System.Drawing.Size(338, 45)
		Me.GroupBox6.Controls.Add(Me.TrackBarTailleLotPJ)
		Me.lblMaxLotPJ.Location = New System.Drawing.Point(6, 176)
		Me.lblMaxLotPJ.Size = New System.Drawing.Size(150, 20)
		Me.GroupBox6.Controls.Add(Me.lblMaxLotPJ)
		Me.GroupBox6.Location = New System.Drawing.Point(364, 4)
		Me.GroupBox6.Size = New System.Drawing.Size(350, 188)
		Me.GroupBox6.Text = "Taille"
		Me.TabPage11.Controls.Add(Me.GroupBox6)
		Me.TabControl1.Location = New System.Drawing.Point(4, 4)
		Me.TabControl1.Size = New System.Drawing.Size(740, 480)
		Me.cmdOK.Location = New System.Drawing.Point(500, 490)
		Me.cmdCancel.Location = New System.Drawing.Point(580, 490)
		Me.cmdApply.Location = New System.Drawing.Point(660, 490)
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.Text = "OK"
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.Text = "Annuler"
		Me.cmdApply.Size = New System.Drawing.Size(75, 25)
		Me.cmdApply.Text = "Appliquer"
		Me.fraSample4.Visible = False
		Me.Controls.Add(Me.fraSample4)
		Me._picOptions_3.Visible = False
		Me.Controls.Add(Me._picOptions_3)
		Me.fraSample3.Visible = False
		Me.Controls.Add(Me.fraSample3)
		Me._picOptions_2.Visible = False
		Me.Controls.Add(Me._picOptions_2)
		Me.fraSample2.Visible = False
		Me.Controls.Add(Me.fraSample2)
		Me.Label50.Visible = False
		Me.Controls.Add(Me.Label50)
		Me._picOptions_1.Visible = False
		Me.Controls.Add(Me._picOptions_1)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdApply)
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(748, 522)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptions"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Options"
		Me.ResumeLayout(False)
	End Sub
End Class
