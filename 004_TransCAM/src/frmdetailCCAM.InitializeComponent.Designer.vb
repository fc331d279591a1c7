Partial Class frmdetailCCAM
    Inherits System.Windows.Forms.Form
#Region "Construction du formulaire"
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'Éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmdetailCCAM))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.selCCAM = New System.Windows.Forms.TextBox()
        Me._Optionrccam_2 = New System.Windows.Forms.RadioButton()
        Me._Optionrccam_3 = New System.Windows.Forms.RadioButton()
        Me._Optionrccam_4 = New System.Windows.Forms.RadioButton()
        Me._Optionrccam_1 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.preventioncommune = New System.Windows.Forms.CheckBox()
        Me.radionbis = New System.Windows.Forms.ComboBox()
        Me._denombrement_0 = New System.Windows.Forms.TextBox()
        Me._plusngapb_0 = New System.Windows.Forms.Button()
        Me._epdate_0 = New System.Windows.Forms.TextBox()
        Me._ep_0 = New System.Windows.Forms.TextBox()
        Me._montant_0 = New System.Windows.Forms.TextBox()
        Me._baseremb_0 = New System.Windows.Forms.TextBox()
        Me._tauxremb_0 = New System.Windows.Forms.TextBox()
        Me._comp_0 = New System.Windows.Forms.TextBox()
        Me._qd_0 = New System.Windows.Forms.TextBox()
        Me._just_0 = New System.Windows.Forms.TextBox()
        Me._puccam_0 = New System.Windows.Forms.TextBox()
        Me.btnRecopAssoc = New System.Windows.Forms.Button()
        Me._caccam_0 = New System.Windows.Forms.TextBox()
        Me._crccam_0 = New System.Windows.Forms.TextBox()
        Me._qdccam_0 = New System.Windows.Forms.TextBox()
        Me._tauxrccam_0 = New System.Windows.Forms.TextBox()
        Me._brccam_0 = New System.Windows.Forms.TextBox()
        Me._epdateccam_0 = New System.Windows.Forms.TextBox()
        Me._epccam_0 = New System.Windows.Forms.TextBox()
        Me._mtccam_0 = New System.Windows.Forms.TextBox()
        Me._just1_0 = New System.Windows.Forms.TextBox()
        Me._mod4_0 = New System.Windows.Forms.TextBox()
        Me._mod3_0 = New System.Windows.Forms.TextBox()
        Me._mod2_0 = New System.Windows.Forms.TextBox()
        Me._mod1_0 = New System.Windows.Forms.TextBox()
        Me._dentccam_0 = New System.Windows.Forms.TextBox()
        Me._ph_0 = New System.Windows.Forms.TextBox()
        Me._act_0 = New System.Windows.Forms.TextBox()
        Me._SC_0 = New System.Windows.Forms.TextBox()
        Me._RE_0 = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.RECH_mnuActe = New System.Windows.Forms.ToolStripMenuItem()
        Me.RECH_mnuActe_AjouterFacture = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RECH_mnuActe_AffichageDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RECH_mnuActe_AjouterPerso = New System.Windows.Forms.ToolStripMenuItem()
        Me.RECH_mnuActe_ModifierMontant = New System.Windows.Forms.ToolStripMenuItem()
        Me.RECH_mnuActe_PrixReferentiel = New System.Windows.Forms.ToolStripMenuItem()
        Me.RECH_mnuActe_SupprimerPerso = New System.Windows.Forms.ToolStripMenuItem()
        Me.RECH_mnuActe_Supprimerfreq = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCAM_mnuActe = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCAM_mnuActe_SupprimerActe = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCAM_mnuActe_AffichageDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.Frameexecutant = New System.Windows.Forms.GroupBox()
        Me.Bt_details = New System.Windows.Forms.Button()
        Me.Textstruc = New System.Windows.Forms.TextBox()
        Me.TextRPPS = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FrameRechCCAM = New System.Windows.Forms.GroupBox()
        Me.Listrech = New Fisigrille.Fisigrille()
        Me.Combmc = New System.Windows.Forms.ComboBox()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.lselCCAM = New System.Windows.Forms.Label()
        Me.lcombomc = New System.Windows.Forms.Label()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.FrameInfos = New System.Windows.Forms.GroupBox()
        Me.ald = New System.Windows.Forms.CheckBox()
        Me.cprevc = New System.Windows.Forms.TextBox()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.IdFiliere = New System.Windows.Forms.TextBox()
        Me.NoFINESS = New System.Windows.Forms.TextBox()
        Me._saisie_0 = New System.Windows.Forms.TextBox()
        Me._datprest_0 = New System.Windows.Forms.TextBox()
        Me.LabelIdFiliere = New System.Windows.Forms.Label()
        Me.labelNoFINESS = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._Label1_15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.List4 = New System.Windows.Forms.ListBox()
        Me.List3 = New System.Windows.Forms.ListBox()
        Me.List2 = New System.Windows.Forms.ListBox()
        Me.TimerRechCCAM = New System.Windows.Forms.Timer(Me.components)
        Me.FrameNGAP = New System.Windows.Forms.GroupBox()
        Me._rmo_0 = New System.Windows.Forms.CheckBox()
        Me._PlusNGAP_0 = New System.Windows.Forms.Button()
        Me._nomenc_0 = New System.Windows.Forms.TextBox()
        Me._presta_0 = New System.Windows.Forms.TextBox()
        Me._quantite_0 = New System.Windows.Forms.TextBox()
        Me._coefficient_0 = New System.Windows.Forms.TextBox()
        Me.scrlbar = New System.Windows.Forms.VScrollBar()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me._Label1_4 = New System.Windows.Forms.Label()
        Me._Label1_5 = New System.Windows.Forms.Label()
        Me._Label1_6 = New System.Windows.Forms.Label()
        Me._Label1_7 = New System.Windows.Forms.Label()
        Me._Label1_8 = New System.Windows.Forms.Label()
        Me._Label1_9 = New System.Windows.Forms.Label()
        Me._Label1_11 = New System.Windows.Forms.Label()
        Me._Label1_12 = New System.Windows.Forms.Label()
        Me._Label1_13 = New System.Windows.Forms.Label()
        Me.FrameCCAM = New System.Windows.Forms.GroupBox()
        Me._PlusCCAM_0 = New System.Windows.Forms.Button()
        Me.scrollbarCCAM = New System.Windows.Forms.VScrollBar()
        Me._ccam_0 = New System.Windows.Forms.TextBox()
        Me._LabelCCAM_15 = New System.Windows.Forms.Label()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.listeOptions = New System.Windows.Forms.ListView()
        Me._listeOptions_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Optionrccam = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.PlusCCAM = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.PlusNGAP = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.RE = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.SC = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.act = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.baseremb = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.brccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.caccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.coefficient = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.comp = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.crccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.datprest = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.denombrement = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.dentccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ep = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.epccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.epdate = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.epdateccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.just = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.just1 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.mod1 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.mod2 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.mod3 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.mod4 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.montant = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.mtccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.nomenc = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ph = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.plusngapb = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.presta = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.puccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.qd = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.qdccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.quantite = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.rmo = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.saisie = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.tauxrccam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.tauxremb = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ContextMenuActe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuActe_Ajouterfacture = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuActe_Affichagedetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuActe_Ajouterperso = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuActe_Modifiermontant = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuActe_Prixreferentiel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuActe_Supprimerperso = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuActe_Supprimerfreq = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuCCAM = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuCCAM_SupprimerActe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuCCAM_AffichageDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1.SuspendLayout()
        Me.Frameexecutant.SuspendLayout()
        Me.FrameRechCCAM.SuspendLayout()
        CType(Me.Listrech, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameInfos.SuspendLayout()
        Me.FrameNGAP.SuspendLayout()
        Me.FrameCCAM.SuspendLayout()
        CType(Me.Optionrccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlusCCAM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlusNGAP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.act, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baseremb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.brccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.caccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.coefficient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.comp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.crccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datprest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.denombrement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dentccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.epccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.epdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.epdateccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.just, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.just1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mod3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mod4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.montant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mtccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nomenc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.plusngapb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.presta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.puccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qdccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.quantite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rmo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.saisie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tauxrccam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tauxremb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuActe.SuspendLayout()
        Me.ContextMenuCCAM.SuspendLayout()
        Me.SuspendLayout()
        '
        'selCCAM
        '
        Me.selCCAM.AcceptsReturn = True
        Me.selCCAM.BackColor = System.Drawing.SystemColors.Window
        Me.selCCAM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.selCCAM.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.selCCAM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.selCCAM.Location = New System.Drawing.Point(177, 18)
        Me.selCCAM.MaxLength = 4
        Me.selCCAM.Name = "selCCAM"
        Me.selCCAM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.selCCAM.Size = New System.Drawing.Size(45, 20)
        Me.selCCAM.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.selCCAM, "Saisissez les premières lettres du code CCAM à afficher (3 lettres minimum)")
        '
        '_Optionrccam_2
        '
        Me._Optionrccam_2.BackColor = System.Drawing.SystemColors.Control
        Me._Optionrccam_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Optionrccam_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optionrccam.SetIndex(Me._Optionrccam_2, CType(2, Short))
        Me._Optionrccam_2.Location = New System.Drawing.Point(9, 28)
        Me._Optionrccam_2.Name = "_Optionrccam_2"
        Me._Optionrccam_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Optionrccam_2.Size = New System.Drawing.Size(13, 17)
        Me._Optionrccam_2.TabIndex = 12
        Me._Optionrccam_2.TabStop = True
        Me.ToolTip1.SetToolTip(Me._Optionrccam_2, "Affichage de tous les actes CCAM correspondant aux critères et autorisés pour vot" & _
        "re spécialité")
        Me._Optionrccam_2.UseVisualStyleBackColor = False
        '
        '_Optionrccam_3
        '
        Me._Optionrccam_3.BackColor = System.Drawing.SystemColors.Control
        Me._Optionrccam_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Optionrccam_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optionrccam.SetIndex(Me._Optionrccam_3, CType(3, Short))
        Me._Optionrccam_3.Location = New System.Drawing.Point(32, 28)
        Me._Optionrccam_3.Name = "_Optionrccam_3"
        Me._Optionrccam_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Optionrccam_3.Size = New System.Drawing.Size(13, 17)
        Me._Optionrccam_3.TabIndex = 18
        Me._Optionrccam_3.TabStop = True
        Me.ToolTip1.SetToolTip(Me._Optionrccam_3, "Affichage de vos actes CCAM personnels")
        Me._Optionrccam_3.UseVisualStyleBackColor = False
        '
        '_Optionrccam_4
        '
        Me._Optionrccam_4.BackColor = System.Drawing.SystemColors.Control
        Me._Optionrccam_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Optionrccam_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optionrccam.SetIndex(Me._Optionrccam_4, CType(4, Short))
        Me._Optionrccam_4.Location = New System.Drawing.Point(54, 28)
        Me._Optionrccam_4.Name = "_Optionrccam_4"
        Me._Optionrccam_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Optionrccam_4.Size = New System.Drawing.Size(13, 17)
        Me._Optionrccam_4.TabIndex = 19
        Me._Optionrccam_4.TabStop = True
        Me.ToolTip1.SetToolTip(Me._Optionrccam_4, "Affichage des actes CCAM que vous utilisez le plus fréquemment")
        Me._Optionrccam_4.UseVisualStyleBackColor = False
        '
        '_Optionrccam_1
        '
        Me._Optionrccam_1.BackColor = System.Drawing.SystemColors.Control
        Me._Optionrccam_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Optionrccam_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optionrccam.SetIndex(Me._Optionrccam_1, CType(1, Short))
        Me._Optionrccam_1.Location = New System.Drawing.Point(101, 29)
        Me._Optionrccam_1.Name = "_Optionrccam_1"
        Me._Optionrccam_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Optionrccam_1.Size = New System.Drawing.Size(21, 15)
        Me._Optionrccam_1.TabIndex = 20
        Me._Optionrccam_1.TabStop = True
        Me.ToolTip1.SetToolTip(Me._Optionrccam_1, "Affichage de tous les actes CCAM correspondant aux critères")
        Me._Optionrccam_1.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(4, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(127, 16)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Sp  Pers  Fréq       Tous"
        Me.ToolTip1.SetToolTip(Me.Label3, "Pour votre spécialité / Personnels / Fréquents / Tous")
        '
        'preventioncommune
        '
        Me.preventioncommune.BackColor = System.Drawing.SystemColors.Control
        Me.preventioncommune.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.preventioncommune.Cursor = System.Windows.Forms.Cursors.Default
        Me.preventioncommune.ForeColor = System.Drawing.SystemColors.ControlText
        Me.preventioncommune.Location = New System.Drawing.Point(3, 40)
        Me.preventioncommune.Name = "preventioncommune"
        Me.preventioncommune.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.preventioncommune.Size = New System.Drawing.Size(240, 17)
        Me.preventioncommune.TabIndex = 98
        Me.preventioncommune.Text = "Action de prévention commune AMO/AMC"
        Me.ToolTip1.SetToolTip(Me.preventioncommune, "Soins en rapport avec une action de prévention")
        Me.preventioncommune.UseVisualStyleBackColor = False
        Me.preventioncommune.Visible = False
        '
        'radionbis
        '
        Me.radionbis.BackColor = System.Drawing.SystemColors.Window
        Me.radionbis.Cursor = System.Windows.Forms.Cursors.Default
        Me.radionbis.ForeColor = System.Drawing.SystemColors.WindowText
        Me.radionbis.Location = New System.Drawing.Point(416, 52)
        Me.radionbis.Name = "radionbis"
        Me.radionbis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radionbis.Size = New System.Drawing.Size(201, 21)
        Me.radionbis.TabIndex = 79
        Me.ToolTip1.SetToolTip(Me.radionbis, "Radiations Ionisantes : identification de l'appareil utilisé")
        Me.radionbis.Visible = False
        '
        '_denombrement_0
        '
        Me._denombrement_0.AcceptsReturn = True
        Me._denombrement_0.BackColor = System.Drawing.SystemColors.Window
        Me._denombrement_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._denombrement_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._denombrement_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.denombrement.SetIndex(Me._denombrement_0, CType(0, Short))
        Me._denombrement_0.Location = New System.Drawing.Point(266, 28)
        Me._denombrement_0.MaxLength = 1
        Me._denombrement_0.Name = "_denombrement_0"
        Me._denombrement_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._denombrement_0.Size = New System.Drawing.Size(13, 20)
        Me._denombrement_0.TabIndex = 106
        Me.ToolTip1.SetToolTip(Me._denombrement_0, "Dénombrement")
        Me._denombrement_0.Visible = False
        '
        '_plusngapb_0
        '
        Me._plusngapb_0.BackColor = System.Drawing.SystemColors.Control
        Me._plusngapb_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._plusngapb_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.plusngapb.SetIndex(Me._plusngapb_0, CType(0, Short))
        Me._plusngapb_0.Location = New System.Drawing.Point(512, 66)
        Me._plusngapb_0.Name = "_plusngapb_0"
        Me._plusngapb_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._plusngapb_0.Size = New System.Drawing.Size(17, 22)
        Me._plusngapb_0.TabIndex = 100
        Me._plusngapb_0.TabStop = False
        Me._plusngapb_0.Text = "+"
        Me.ToolTip1.SetToolTip(Me._plusngapb_0, "Informations complémentaires pour cette prestation")
        Me._plusngapb_0.UseVisualStyleBackColor = True
        Me._plusngapb_0.Visible = False
        '
        '_epdate_0
        '
        Me._epdate_0.AcceptsReturn = True
        Me._epdate_0.BackColor = System.Drawing.SystemColors.Window
        Me._epdate_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._epdate_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._epdate_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.epdate.SetIndex(Me._epdate_0, CType(0, Short))
        Me._epdate_0.Location = New System.Drawing.Point(410, 28)
        Me._epdate_0.MaxLength = 0
        Me._epdate_0.Name = "_epdate_0"
        Me._epdate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._epdate_0.Size = New System.Drawing.Size(63, 20)
        Me._epdate_0.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me._epdate_0, "Date d'envoi ou de retour entente préalable")
        '
        '_ep_0
        '
        Me._ep_0.AcceptsReturn = True
        Me._ep_0.BackColor = System.Drawing.SystemColors.Window
        Me._ep_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._ep_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ep_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ep.SetIndex(Me._ep_0, CType(0, Short))
        Me._ep_0.Location = New System.Drawing.Point(388, 28)
        Me._ep_0.MaxLength = 1
        Me._ep_0.Name = "_ep_0"
        Me._ep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ep_0.Size = New System.Drawing.Size(23, 20)
        Me._ep_0.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me._ep_0, "Code entente préalable (Click gauche ou touche + pour visualiser la liste)")
        '
        '_montant_0
        '
        Me._montant_0.AcceptsReturn = True
        Me._montant_0.BackColor = System.Drawing.SystemColors.Window
        Me._montant_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._montant_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._montant_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.montant.SetIndex(Me._montant_0, CType(0, Short))
        Me._montant_0.Location = New System.Drawing.Point(326, 28)
        Me._montant_0.MaxLength = 0
        Me._montant_0.Name = "_montant_0"
        Me._montant_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._montant_0.Size = New System.Drawing.Size(63, 20)
        Me._montant_0.TabIndex = 28
        Me._montant_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._montant_0, "Montant facturé ")
        '
        '_baseremb_0
        '
        Me._baseremb_0.AcceptsReturn = True
        Me._baseremb_0.BackColor = System.Drawing.SystemColors.Window
        Me._baseremb_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._baseremb_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._baseremb_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.baseremb.SetIndex(Me._baseremb_0, CType(0, Short))
        Me._baseremb_0.Location = New System.Drawing.Point(472, 28)
        Me._baseremb_0.MaxLength = 0
        Me._baseremb_0.Name = "_baseremb_0"
        Me._baseremb_0.ReadOnly = True
        Me._baseremb_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._baseremb_0.Size = New System.Drawing.Size(69, 20)
        Me._baseremb_0.TabIndex = 31
        Me._baseremb_0.TabStop = False
        Me._baseremb_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._baseremb_0, "Base de remboursement pour le patient")
        '
        '_tauxremb_0
        '
        Me._tauxremb_0.AcceptsReturn = True
        Me._tauxremb_0.BackColor = System.Drawing.SystemColors.Window
        Me._tauxremb_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._tauxremb_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._tauxremb_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tauxremb.SetIndex(Me._tauxremb_0, CType(0, Short))
        Me._tauxremb_0.Location = New System.Drawing.Point(539, 28)
        Me._tauxremb_0.MaxLength = 0
        Me._tauxremb_0.Name = "_tauxremb_0"
        Me._tauxremb_0.ReadOnly = True
        Me._tauxremb_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._tauxremb_0.Size = New System.Drawing.Size(44, 20)
        Me._tauxremb_0.TabIndex = 32
        Me._tauxremb_0.TabStop = False
        Me._tauxremb_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._tauxremb_0, "Taux de remboursement pour le patient")
        '
        '_comp_0
        '
        Me._comp_0.AcceptsReturn = True
        Me._comp_0.BackColor = System.Drawing.SystemColors.Window
        Me._comp_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._comp_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._comp_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comp.SetIndex(Me._comp_0, CType(0, Short))
        Me._comp_0.Location = New System.Drawing.Point(112, 28)
        Me._comp_0.MaxLength = 1
        Me._comp_0.Name = "_comp_0"
        Me._comp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comp_0.Size = New System.Drawing.Size(21, 20)
        Me._comp_0.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me._comp_0, "Complément prestation (Click gauche ou touche + pour visualiser la liste)")
        '
        '_qd_0
        '
        Me._qd_0.AcceptsReturn = True
        Me._qd_0.BackColor = System.Drawing.SystemColors.Window
        Me._qd_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._qd_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._qd_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.qd.SetIndex(Me._qd_0, CType(0, Short))
        Me._qd_0.Location = New System.Drawing.Point(132, 28)
        Me._qd_0.MaxLength = 1
        Me._qd_0.Name = "_qd_0"
        Me._qd_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._qd_0.Size = New System.Drawing.Size(23, 20)
        Me._qd_0.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me._qd_0, "Qualificatif de la dépense (Click gauche ou touche + pour visualiser la liste)")
        '
        '_just_0
        '
        Me._just_0.AcceptsReturn = True
        Me._just_0.BackColor = System.Drawing.SystemColors.Window
        Me._just_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._just_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._just_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.just.SetIndex(Me._just_0, CType(0, Short))
        Me._just_0.Location = New System.Drawing.Point(308, 28)
        Me._just_0.MaxLength = 1
        Me._just_0.Name = "_just_0"
        Me._just_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._just_0.Size = New System.Drawing.Size(19, 20)
        Me._just_0.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me._just_0, "Justificatif d'exonération (Click gauche ou touche + pour visualiser la liste)")
        '
        '_puccam_0
        '
        Me._puccam_0.AcceptsReturn = True
        Me._puccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._puccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._puccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._puccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.puccam.SetIndex(Me._puccam_0, CType(0, Short))
        Me._puccam_0.Location = New System.Drawing.Point(251, 28)
        Me._puccam_0.MaxLength = 0
        Me._puccam_0.Name = "_puccam_0"
        Me._puccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._puccam_0.Size = New System.Drawing.Size(49, 20)
        Me._puccam_0.TabIndex = 95
        Me._puccam_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._puccam_0, "Montant de l'acte")
        '
        'btnRecopAssoc
        '
        Me.btnRecopAssoc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnRecopAssoc.BackgroundImage = CType(resources.GetObject("btnRecopAssoc.BackgroundImage"), System.Drawing.Image)
        Me.btnRecopAssoc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnRecopAssoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRecopAssoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRecopAssoc.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnRecopAssoc.Location = New System.Drawing.Point(554, 2)
        Me.btnRecopAssoc.Name = "btnRecopAssoc"
        Me.btnRecopAssoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnRecopAssoc.Size = New System.Drawing.Size(29, 15)
        Me.btnRecopAssoc.TabIndex = 94
        Me.ToolTip1.SetToolTip(Me.btnRecopAssoc, "Recopie du premier code association affiché dans toutes les lignes")
        Me.btnRecopAssoc.UseVisualStyleBackColor = True
        '
        '_caccam_0
        '
        Me._caccam_0.AcceptsReturn = True
        Me._caccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._caccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._caccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._caccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.caccam.SetIndex(Me._caccam_0, CType(0, Short))
        Me._caccam_0.Location = New System.Drawing.Point(554, 28)
        Me._caccam_0.MaxLength = 1
        Me._caccam_0.Name = "_caccam_0"
        Me._caccam_0.ReadOnly = True
        Me._caccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._caccam_0.Size = New System.Drawing.Size(29, 20)
        Me._caccam_0.TabIndex = 77
        Me.ToolTip1.SetToolTip(Me._caccam_0, "Code association non prévue (Click gauche ou touche + pour visualiser la liste)")
        '
        '_crccam_0
        '
        Me._crccam_0.AcceptsReturn = True
        Me._crccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._crccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._crccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._crccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.crccam.SetIndex(Me._crccam_0, CType(0, Short))
        Me._crccam_0.Location = New System.Drawing.Point(523, 28)
        Me._crccam_0.MaxLength = 3
        Me._crccam_0.Name = "_crccam_0"
        Me._crccam_0.ReadOnly = True
        Me._crccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._crccam_0.Size = New System.Drawing.Size(32, 20)
        Me._crccam_0.TabIndex = 76
        Me.ToolTip1.SetToolTip(Me._crccam_0, "Code regroupement (Click gauche ou touche + pour visualiser la liste)")
        '
        '_qdccam_0
        '
        Me._qdccam_0.AcceptsReturn = True
        Me._qdccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._qdccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._qdccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._qdccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.qdccam.SetIndex(Me._qdccam_0, CType(0, Short))
        Me._qdccam_0.Location = New System.Drawing.Point(239, 28)
        Me._qdccam_0.MaxLength = 1
        Me._qdccam_0.Name = "_qdccam_0"
        Me._qdccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._qdccam_0.Size = New System.Drawing.Size(14, 20)
        Me._qdccam_0.TabIndex = 70
        Me.ToolTip1.SetToolTip(Me._qdccam_0, "Qualificatif de la Dépense")
        '
        '_tauxrccam_0
        '
        Me._tauxrccam_0.AcceptsReturn = True
        Me._tauxrccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._tauxrccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._tauxrccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._tauxrccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tauxrccam.SetIndex(Me._tauxrccam_0, CType(0, Short))
        Me._tauxrccam_0.Location = New System.Drawing.Point(483, 28)
        Me._tauxrccam_0.MaxLength = 0
        Me._tauxrccam_0.Name = "_tauxrccam_0"
        Me._tauxrccam_0.ReadOnly = True
        Me._tauxrccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._tauxrccam_0.Size = New System.Drawing.Size(41, 20)
        Me._tauxrccam_0.TabIndex = 75
        Me._tauxrccam_0.TabStop = False
        Me._tauxrccam_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._tauxrccam_0, "Taux de remboursement pour le patient")
        '
        '_brccam_0
        '
        Me._brccam_0.AcceptsReturn = True
        Me._brccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._brccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._brccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._brccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.brccam.SetIndex(Me._brccam_0, CType(0, Short))
        Me._brccam_0.Location = New System.Drawing.Point(431, 28)
        Me._brccam_0.MaxLength = 0
        Me._brccam_0.Name = "_brccam_0"
        Me._brccam_0.ReadOnly = True
        Me._brccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._brccam_0.Size = New System.Drawing.Size(53, 20)
        Me._brccam_0.TabIndex = 74
        Me._brccam_0.TabStop = False
        Me._brccam_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._brccam_0, "Base de remboursement pour le patient")
        '
        '_epdateccam_0
        '
        Me._epdateccam_0.AcceptsReturn = True
        Me._epdateccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._epdateccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._epdateccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._epdateccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.epdateccam.SetIndex(Me._epdateccam_0, CType(0, Short))
        Me._epdateccam_0.Location = New System.Drawing.Point(367, 28)
        Me._epdateccam_0.MaxLength = 0
        Me._epdateccam_0.Name = "_epdateccam_0"
        Me._epdateccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._epdateccam_0.Size = New System.Drawing.Size(65, 20)
        Me._epdateccam_0.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me._epdateccam_0, "Date d'envoi ou de retour entente préalable")
        '
        '_epccam_0
        '
        Me._epccam_0.AcceptsReturn = True
        Me._epccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._epccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._epccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._epccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.epccam.SetIndex(Me._epccam_0, CType(0, Short))
        Me._epccam_0.Location = New System.Drawing.Point(347, 28)
        Me._epccam_0.MaxLength = 1
        Me._epccam_0.Name = "_epccam_0"
        Me._epccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._epccam_0.Size = New System.Drawing.Size(21, 20)
        Me._epccam_0.TabIndex = 72
        Me.ToolTip1.SetToolTip(Me._epccam_0, "Code entente préalable (Click gauche ou touche + pour visualiser la liste)")
        '
        '_mtccam_0
        '
        Me._mtccam_0.AcceptsReturn = True
        Me._mtccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._mtccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._mtccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._mtccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mtccam.SetIndex(Me._mtccam_0, CType(0, Short))
        Me._mtccam_0.Location = New System.Drawing.Point(299, 28)
        Me._mtccam_0.MaxLength = 0
        Me._mtccam_0.Name = "_mtccam_0"
        Me._mtccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mtccam_0.Size = New System.Drawing.Size(49, 20)
        Me._mtccam_0.TabIndex = 71
        Me._mtccam_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._mtccam_0, "Montant de l'acte")
        '
        '_just1_0
        '
        Me._just1_0.AcceptsReturn = True
        Me._just1_0.BackColor = System.Drawing.SystemColors.Window
        Me._just1_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._just1_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._just1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.just1.SetIndex(Me._just1_0, CType(0, Short))
        Me._just1_0.Location = New System.Drawing.Point(227, 28)
        Me._just1_0.MaxLength = 1
        Me._just1_0.Name = "_just1_0"
        Me._just1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._just1_0.Size = New System.Drawing.Size(14, 20)
        Me._just1_0.TabIndex = 69
        Me.ToolTip1.SetToolTip(Me._just1_0, "Justificatif d'exonération (Click gauche ou touche + pour visualiser la liste)")
        '
        '_mod4_0
        '
        Me._mod4_0.AcceptsReturn = True
        Me._mod4_0.BackColor = System.Drawing.SystemColors.Window
        Me._mod4_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._mod4_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._mod4_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mod4.SetIndex(Me._mod4_0, CType(0, Short))
        Me._mod4_0.Location = New System.Drawing.Point(212, 28)
        Me._mod4_0.MaxLength = 1
        Me._mod4_0.Name = "_mod4_0"
        Me._mod4_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mod4_0.Size = New System.Drawing.Size(16, 20)
        Me._mod4_0.TabIndex = 68
        Me.ToolTip1.SetToolTip(Me._mod4_0, "Code modificateur 4 (Click gauche ou touche + pour visualiser la liste)")
        '
        '_mod3_0
        '
        Me._mod3_0.AcceptsReturn = True
        Me._mod3_0.BackColor = System.Drawing.SystemColors.Window
        Me._mod3_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._mod3_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._mod3_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mod3.SetIndex(Me._mod3_0, CType(0, Short))
        Me._mod3_0.Location = New System.Drawing.Point(198, 28)
        Me._mod3_0.MaxLength = 1
        Me._mod3_0.Name = "_mod3_0"
        Me._mod3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mod3_0.Size = New System.Drawing.Size(15, 20)
        Me._mod3_0.TabIndex = 67
        Me.ToolTip1.SetToolTip(Me._mod3_0, "Code modificateur 3 (Click gauche ou touche + pour visualiser la liste)")
        '
        '_mod2_0
        '
        Me._mod2_0.AcceptsReturn = True
        Me._mod2_0.BackColor = System.Drawing.SystemColors.Window
        Me._mod2_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._mod2_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._mod2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mod2.SetIndex(Me._mod2_0, CType(0, Short))
        Me._mod2_0.Location = New System.Drawing.Point(184, 28)
        Me._mod2_0.MaxLength = 1
        Me._mod2_0.Name = "_mod2_0"
        Me._mod2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mod2_0.Size = New System.Drawing.Size(15, 20)
        Me._mod2_0.TabIndex = 66
        Me.ToolTip1.SetToolTip(Me._mod2_0, "Code modificateur 2 (Click gauche ou touche + pour visualiser la liste)")
        '
        '_mod1_0
        '
        Me._mod1_0.AcceptsReturn = True
        Me._mod1_0.BackColor = System.Drawing.SystemColors.Window
        Me._mod1_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._mod1_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._mod1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mod1.SetIndex(Me._mod1_0, CType(0, Short))
        Me._mod1_0.Location = New System.Drawing.Point(170, 28)
        Me._mod1_0.MaxLength = 1
        Me._mod1_0.Name = "_mod1_0"
        Me._mod1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mod1_0.Size = New System.Drawing.Size(15, 20)
        Me._mod1_0.TabIndex = 65
        Me.ToolTip1.SetToolTip(Me._mod1_0, "Code modificateur 1 (Click gauche ou touche + pour visualiser la liste)")
        '
        '_dentccam_0
        '
        Me._dentccam_0.AcceptsReturn = True
        Me._dentccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._dentccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._dentccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._dentccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.dentccam.SetIndex(Me._dentccam_0, CType(0, Short))
        Me._dentccam_0.Location = New System.Drawing.Point(132, 28)
        Me._dentccam_0.MaxLength = 47
        Me._dentccam_0.Name = "_dentccam_0"
        Me._dentccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._dentccam_0.Size = New System.Drawing.Size(39, 20)
        Me._dentccam_0.TabIndex = 64
        Me.ToolTip1.SetToolTip(Me._dentccam_0, "N° des dents concernées")
        '
        '_ph_0
        '
        Me._ph_0.AcceptsReturn = True
        Me._ph_0.BackColor = System.Drawing.SystemColors.Window
        Me._ph_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._ph_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ph_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ph.SetIndex(Me._ph_0, CType(0, Short))
        Me._ph_0.Location = New System.Drawing.Point(118, 28)
        Me._ph_0.MaxLength = 1
        Me._ph_0.Name = "_ph_0"
        Me._ph_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ph_0.Size = New System.Drawing.Size(15, 20)
        Me._ph_0.TabIndex = 63
        Me.ToolTip1.SetToolTip(Me._ph_0, "Code phase de traitement (Click gauche ou touche + pour visualiser la liste)")
        '
        '_act_0
        '
        Me._act_0.AcceptsReturn = True
        Me._act_0.BackColor = System.Drawing.SystemColors.Window
        Me._act_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._act_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._act_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.act.SetIndex(Me._act_0, CType(0, Short))
        Me._act_0.Location = New System.Drawing.Point(102, 28)
        Me._act_0.MaxLength = 1
        Me._act_0.Name = "_act_0"
        Me._act_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._act_0.Size = New System.Drawing.Size(17, 20)
        Me._act_0.TabIndex = 62
        Me.ToolTip1.SetToolTip(Me._act_0, "Code activité (Click gauche ou touche + pour visualiser la liste)")
        '
        '_SC_0
        '
        Me._SC_0.AcceptsReturn = True
        Me._SC_0.BackColor = System.Drawing.SystemColors.Window
        Me._SC_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._SC_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._SC_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SC.SetIndex(Me._SC_0, CType(0, Short))
        Me._SC_0.Location = New System.Drawing.Point(18, 28)
        Me._SC_0.MaxLength = 1
        Me._SC_0.Name = "_SC_0"
        Me._SC_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._SC_0.Size = New System.Drawing.Size(15, 20)
        Me._SC_0.TabIndex = 60
        Me.ToolTip1.SetToolTip(Me._SC_0, "SC = Supplément de charge en cabinet (Click gauche ou touche + pour visualiser la" & _
        " liste)")
        '
        '_RE_0
        '
        Me._RE_0.AcceptsReturn = True
        Me._RE_0.BackColor = System.Drawing.SystemColors.Window
        Me._RE_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._RE_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._RE_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RE.SetIndex(Me._RE_0, CType(0, Short))
        Me._RE_0.Location = New System.Drawing.Point(4, 28)
        Me._RE_0.MaxLength = 1
        Me._RE_0.Name = "_RE_0"
        Me._RE_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RE_0.Size = New System.Drawing.Size(15, 20)
        Me._RE_0.TabIndex = 59
        Me.ToolTip1.SetToolTip(Me._RE_0, "RE = Remboursement exceptionnel (Click gauche ou touche + pour visualiser la list" & _
        "e)")
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(472, 494)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(73, 25)
        Me.Command2.TabIndex = 2
        Me.Command2.Text = "&Annuler"
        Me.ToolTip1.SetToolTip(Me.Command2, "Annuler les modifications")
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(547, 494)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(73, 25)
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "&OK"
        Me.ToolTip1.SetToolTip(Me.Command1, "Valider la saisie")
        Me.Command1.UseVisualStyleBackColor = True
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RECH_mnuActe, Me.CCAM_mnuActe})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(632, 24)
        Me.MainMenu1.TabIndex = 79
        '
        'RECH_mnuActe
        '
        Me.RECH_mnuActe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RECH_mnuActe_AjouterFacture, Me.sep1, Me.RECH_mnuActe_AffichageDetail, Me.sep2, Me.RECH_mnuActe_AjouterPerso, Me.RECH_mnuActe_ModifierMontant, Me.RECH_mnuActe_PrixReferentiel, Me.RECH_mnuActe_SupprimerPerso, Me.RECH_mnuActe_Supprimerfreq})
        Me.RECH_mnuActe.Name = "RECH_mnuActe"
        Me.RECH_mnuActe.Size = New System.Drawing.Size(103, 20)
        Me.RECH_mnuActe.Text = "RECH_mnuActe"
        Me.RECH_mnuActe.Visible = False
        '
        'RECH_mnuActe_AjouterFacture
        '
        Me.RECH_mnuActe_AjouterFacture.Name = "RECH_mnuActe_AjouterFacture"
        Me.RECH_mnuActe_AjouterFacture.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_AjouterFacture.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_AjouterFacture.Text = "Ajouter cet acte à la facture"
        '
        'sep1
        '
        Me.sep1.Name = "sep1"
        Me.sep1.Size = New System.Drawing.Size(295, 6)
        '
        'RECH_mnuActe_AffichageDetail
        '
        Me.RECH_mnuActe_AffichageDetail.Name = "RECH_mnuActe_AffichageDetail"
        Me.RECH_mnuActe_AffichageDetail.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_AffichageDetail.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_AffichageDetail.Text = "Afficher le détail de cet acte"
        '
        'sep2
        '
        Me.sep2.Name = "sep2"
        Me.sep2.Size = New System.Drawing.Size(295, 6)
        '
        'RECH_mnuActe_AjouterPerso
        '
        Me.RECH_mnuActe_AjouterPerso.Name = "RECH_mnuActe_AjouterPerso"
        Me.RECH_mnuActe_AjouterPerso.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_AjouterPerso.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_AjouterPerso.Text = "Ajouter aux actes personnels"
        '
        'RECH_mnuActe_ModifierMontant
        '
        Me.RECH_mnuActe_ModifierMontant.Name = "RECH_mnuActe_ModifierMontant"
        Me.RECH_mnuActe_ModifierMontant.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_ModifierMontant.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_ModifierMontant.Text = "Modifier votre montant personnel"
        '
        'RECH_mnuActe_PrixReferentiel
        '
        Me.RECH_mnuActe_PrixReferentiel.Name = "RECH_mnuActe_PrixReferentiel"
        Me.RECH_mnuActe_PrixReferentiel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_PrixReferentiel.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_PrixReferentiel.Text = "Remettre au tarif de référence"
        '
        'RECH_mnuActe_SupprimerPerso
        '
        Me.RECH_mnuActe_SupprimerPerso.Name = "RECH_mnuActe_SupprimerPerso"
        Me.RECH_mnuActe_SupprimerPerso.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.RECH_mnuActe_SupprimerPerso.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_SupprimerPerso.Text = "Enlever des actes personnels"
        '
        'RECH_mnuActe_Supprimerfreq
        '
        Me.RECH_mnuActe_Supprimerfreq.Name = "RECH_mnuActe_Supprimerfreq"
        Me.RECH_mnuActe_Supprimerfreq.Size = New System.Drawing.Size(298, 22)
        Me.RECH_mnuActe_Supprimerfreq.Text = "Enlever des actes fréquents"
        '
        'CCAM_mnuActe
        '
        Me.CCAM_mnuActe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CCAM_mnuActe_SupprimerActe, Me.CCAM_mnuActe_AffichageDetail})
        Me.CCAM_mnuActe.Name = "CCAM_mnuActe"
        Me.CCAM_mnuActe.Size = New System.Drawing.Size(108, 20)
        Me.CCAM_mnuActe.Text = "CCAM_mnuActe"
        Me.CCAM_mnuActe.Visible = False
        '
        'CCAM_mnuActe_SupprimerActe
        '
        Me.CCAM_mnuActe_SupprimerActe.Name = "CCAM_mnuActe_SupprimerActe"
        Me.CCAM_mnuActe_SupprimerActe.Size = New System.Drawing.Size(241, 22)
        Me.CCAM_mnuActe_SupprimerActe.Text = "Supprimer cet acte de la facture"
        '
        'CCAM_mnuActe_AffichageDetail
        '
        Me.CCAM_mnuActe_AffichageDetail.Name = "CCAM_mnuActe_AffichageDetail"
        Me.CCAM_mnuActe_AffichageDetail.Size = New System.Drawing.Size(241, 22)
        Me.CCAM_mnuActe_AffichageDetail.Text = "Afficher le détail de cet acte"
        '
        'Frameexecutant
        '
        Me.Frameexecutant.BackColor = System.Drawing.SystemColors.Control
        Me.Frameexecutant.Controls.Add(Me.Bt_details)
        Me.Frameexecutant.Controls.Add(Me.Textstruc)
        Me.Frameexecutant.Controls.Add(Me.TextRPPS)
        Me.Frameexecutant.Controls.Add(Me.Command4)
        Me.Frameexecutant.Controls.Add(Me.Text1)
        Me.Frameexecutant.Controls.Add(Me.Combo1)
        Me.Frameexecutant.Controls.Add(Me.Label12)
        Me.Frameexecutant.Controls.Add(Me.Label11)
        Me.Frameexecutant.Controls.Add(Me.Label4)
        Me.Frameexecutant.ForeColor = System.Drawing.Color.Navy
        Me.Frameexecutant.Location = New System.Drawing.Point(0, 24)
        Me.Frameexecutant.Name = "Frameexecutant"
        Me.Frameexecutant.Padding = New System.Windows.Forms.Padding(0)
        Me.Frameexecutant.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frameexecutant.Size = New System.Drawing.Size(627, 43)
        Me.Frameexecutant.TabIndex = 4
        Me.Frameexecutant.TabStop = False
        Me.Frameexecutant.Text = "Exécutant"
        Me.Frameexecutant.Visible = False
        '
        'Bt_details
        '
        Me.Bt_details.Location = New System.Drawing.Point(385, 15)
        Me.Bt_details.Name = "Bt_details"
        Me.Bt_details.Size = New System.Drawing.Size(85, 20)
        Me.Bt_details.TabIndex = 105
        Me.Bt_details.Text = "Détails"
        Me.Bt_details.UseVisualStyleBackColor = True
        '
        'Textstruc
        '
        Me.Textstruc.AcceptsReturn = True
        Me.Textstruc.BackColor = System.Drawing.SystemColors.Window
        Me.Textstruc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Textstruc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Textstruc.Location = New System.Drawing.Point(404, 44)
        Me.Textstruc.MaxLength = 14
        Me.Textstruc.Name = "Textstruc"
        Me.Textstruc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Textstruc.Size = New System.Drawing.Size(105, 20)
        Me.Textstruc.TabIndex = 104
        '
        'TextRPPS
        '
        Me.TextRPPS.AcceptsReturn = True
        Me.TextRPPS.BackColor = System.Drawing.SystemColors.Window
        Me.TextRPPS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextRPPS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextRPPS.Location = New System.Drawing.Point(220, 44)
        Me.TextRPPS.MaxLength = 11
        Me.TextRPPS.Name = "TextRPPS"
        Me.TextRPPS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextRPPS.Size = New System.Drawing.Size(105, 20)
        Me.TextRPPS.TabIndex = 102
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(6, 15)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(52, 23)
        Me.Command4.TabIndex = 7
        Me.Command4.Text = "&Lire CPS"
        Me.Command4.UseVisualStyleBackColor = True
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(308, 15)
        Me.Text1.MaxLength = 9
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(60, 20)
        Me.Text1.TabIndex = 9
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(66, 16)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(109, 21)
        Me.Combo1.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(332, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(58, 15)
        Me.Label12.TabIndex = 103
        Me.Label12.Text = "Structure :"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(180, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(38, 15)
        Me.Label11.TabIndex = 101
        Me.Label11.Text = "RPPS"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(179, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(130, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Identifiant de Facturation :"
        '
        'FrameRechCCAM
        '
        Me.FrameRechCCAM.BackColor = System.Drawing.SystemColors.Control
        Me.FrameRechCCAM.Controls.Add(Me.Listrech)
        Me.FrameRechCCAM.Controls.Add(Me.selCCAM)
        Me.FrameRechCCAM.Controls.Add(Me._Optionrccam_2)
        Me.FrameRechCCAM.Controls.Add(Me._Optionrccam_3)
        Me.FrameRechCCAM.Controls.Add(Me._Optionrccam_4)
        Me.FrameRechCCAM.Controls.Add(Me.Combmc)
        Me.FrameRechCCAM.Controls.Add(Me.Command5)
        Me.FrameRechCCAM.Controls.Add(Me._Optionrccam_1)
        Me.FrameRechCCAM.Controls.Add(Me.Label3)
        Me.FrameRechCCAM.Controls.Add(Me.lselCCAM)
        Me.FrameRechCCAM.Controls.Add(Me.lcombomc)
        Me.FrameRechCCAM.ForeColor = System.Drawing.Color.Navy
        Me.FrameRechCCAM.Location = New System.Drawing.Point(0, 70)
        Me.FrameRechCCAM.Name = "FrameRechCCAM"
        Me.FrameRechCCAM.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameRechCCAM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameRechCCAM.Size = New System.Drawing.Size(627, 118)
        Me.FrameRechCCAM.TabIndex = 5
        Me.FrameRechCCAM.TabStop = False
        Me.FrameRechCCAM.Text = "Recherche des actes CCAM"
        Me.FrameRechCCAM.Visible = False
        '
        'Listrech
        '
        Me.Listrech.AllowUserToAddRows = False
        Me.Listrech.AllowUserToDeleteRows = False
        Me.Listrech.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Listrech.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Listrech.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Listrech.DefaultCellStyle = DataGridViewCellStyle2
        Me.Listrech.Location = New System.Drawing.Point(4, 49)
        Me.Listrech.MultiSelect = False
        Me.Listrech.Name = "Listrech"
        Me.Listrech.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Listrech.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.Listrech.RowHeadersVisible = False
        Me.Listrech.RowHeadersWidth = 35
        Me.Listrech.RowTemplate.Height = 18
        Me.Listrech.RowTemplate.ReadOnly = True
        Me.Listrech.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Listrech.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Listrech.Size = New System.Drawing.Size(616, 68)
        Me.Listrech.TabIndex = 53
        '
        'Combmc
        '
        Me.Combmc.BackColor = System.Drawing.SystemColors.Window
        Me.Combmc.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combmc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combmc.Location = New System.Drawing.Point(285, 17)
        Me.Combmc.Name = "Combmc"
        Me.Combmc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combmc.Size = New System.Drawing.Size(147, 21)
        Me.Combmc.TabIndex = 14
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(445, 15)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(176, 25)
        Me.Command5.TabIndex = 15
        Me.Command5.Text = "&Recherche dans le Référentiel"
        Me.Command5.UseVisualStyleBackColor = True
        '
        'lselCCAM
        '
        Me.lselCCAM.AutoSize = True
        Me.lselCCAM.BackColor = System.Drawing.SystemColors.Control
        Me.lselCCAM.Cursor = System.Windows.Forms.Cursors.Default
        Me.lselCCAM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lselCCAM.Location = New System.Drawing.Point(133, 21)
        Me.lselCCAM.Name = "lselCCAM"
        Me.lselCCAM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lselCCAM.Size = New System.Drawing.Size(38, 13)
        Me.lselCCAM.TabIndex = 51
        Me.lselCCAM.Text = "Code :"
        Me.lselCCAM.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lcombomc
        '
        Me.lcombomc.AutoSize = True
        Me.lcombomc.BackColor = System.Drawing.SystemColors.Control
        Me.lcombomc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lcombomc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lcombomc.Location = New System.Drawing.Point(238, 19)
        Me.lcombomc.Name = "lcombomc"
        Me.lcombomc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lcombomc.Size = New System.Drawing.Size(51, 13)
        Me.lcombomc.TabIndex = 36
        Me.lcombomc.Text = "Mot clé : "
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(3, 494)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(157, 25)
        Me.Command6.TabIndex = 0
        Me.Command6.Text = "&Réinitialiser la saisie CCAM"
        Me.Command6.UseVisualStyleBackColor = True
        '
        'FrameInfos
        '
        Me.FrameInfos.BackColor = System.Drawing.SystemColors.Control
        Me.FrameInfos.Controls.Add(Me.ald)
        Me.FrameInfos.Controls.Add(Me.cprevc)
        Me.FrameInfos.Controls.Add(Me.preventioncommune)
        Me.FrameInfos.Controls.Add(Me.Option2)
        Me.FrameInfos.Controls.Add(Me.Option1)
        Me.FrameInfos.Controls.Add(Me.IdFiliere)
        Me.FrameInfos.Controls.Add(Me.NoFINESS)
        Me.FrameInfos.Controls.Add(Me._saisie_0)
        Me.FrameInfos.Controls.Add(Me._datprest_0)
        Me.FrameInfos.Controls.Add(Me.radionbis)
        Me.FrameInfos.Controls.Add(Me.LabelIdFiliere)
        Me.FrameInfos.Controls.Add(Me.labelNoFINESS)
        Me.FrameInfos.Controls.Add(Me.Label8)
        Me.FrameInfos.Controls.Add(Me.Label7)
        Me.FrameInfos.Controls.Add(Me._Label1_15)
        Me.FrameInfos.Controls.Add(Me.Label2)
        Me.FrameInfos.ForeColor = System.Drawing.Color.Navy
        Me.FrameInfos.Location = New System.Drawing.Point(0, 370)
        Me.FrameInfos.Name = "FrameInfos"
        Me.FrameInfos.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameInfos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameInfos.Size = New System.Drawing.Size(627, 100)
        Me.FrameInfos.TabIndex = 78
        Me.FrameInfos.TabStop = False
        Me.FrameInfos.Text = "Informations complémentaires"
        Me.FrameInfos.Visible = False
        '
        'ald
        '
        Me.ald.BackColor = System.Drawing.SystemColors.Control
        Me.ald.Cursor = System.Windows.Forms.Cursors.Default
        Me.ald.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ald.Location = New System.Drawing.Point(166, 58)
        Me.ald.Name = "ald"
        Me.ald.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ald.Size = New System.Drawing.Size(13, 13)
        Me.ald.TabIndex = 110
        Me.ald.UseVisualStyleBackColor = False
        '
        'cprevc
        '
        Me.cprevc.AcceptsReturn = True
        Me.cprevc.BackColor = System.Drawing.SystemColors.Window
        Me.cprevc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cprevc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cprevc.Location = New System.Drawing.Point(248, 36)
        Me.cprevc.MaxLength = 2
        Me.cprevc.Name = "cprevc"
        Me.cprevc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cprevc.Size = New System.Drawing.Size(33, 20)
        Me.cprevc.TabIndex = 99
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.SystemColors.Control
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.Location = New System.Drawing.Point(510, 10)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(110, 15)
        Me.Option2.TabIndex = 97
        Me.Option2.TabStop = True
        Me.Option2.Text = "Au cabinet"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.Location = New System.Drawing.Point(510, 31)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(102, 17)
        Me.Option1.TabIndex = 96
        Me.Option1.TabStop = True
        Me.Option1.Text = "En déplacement"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'IdFiliere
        '
        Me.IdFiliere.AcceptsReturn = True
        Me.IdFiliere.BackColor = System.Drawing.SystemColors.Window
        Me.IdFiliere.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IdFiliere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdFiliere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdFiliere.Location = New System.Drawing.Point(480, 76)
        Me.IdFiliere.MaxLength = 14
        Me.IdFiliere.Name = "IdFiliere"
        Me.IdFiliere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdFiliere.Size = New System.Drawing.Size(137, 20)
        Me.IdFiliere.TabIndex = 88
        '
        'NoFINESS
        '
        Me.NoFINESS.AcceptsReturn = True
        Me.NoFINESS.BackColor = System.Drawing.SystemColors.Window
        Me.NoFINESS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoFINESS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NoFINESS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NoFINESS.Location = New System.Drawing.Point(166, 76)
        Me.NoFINESS.MaxLength = 14
        Me.NoFINESS.Name = "NoFINESS"
        Me.NoFINESS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NoFINESS.Size = New System.Drawing.Size(133, 20)
        Me.NoFINESS.TabIndex = 87
        '
        '_saisie_0
        '
        Me._saisie_0.AcceptsReturn = True
        Me._saisie_0.BackColor = System.Drawing.Color.White
        Me._saisie_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._saisie_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._saisie_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saisie.SetIndex(Me._saisie_0, CType(0, Short))
        Me._saisie_0.Location = New System.Drawing.Point(228, 16)
        Me._saisie_0.MaxLength = 0
        Me._saisie_0.Multiline = True
        Me._saisie_0.Name = "_saisie_0"
        Me._saisie_0.ReadOnly = True
        Me._saisie_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._saisie_0.Size = New System.Drawing.Size(277, 19)
        Me._saisie_0.TabIndex = 84
        Me._saisie_0.TabStop = False
        '
        '_datprest_0
        '
        Me._datprest_0.AcceptsReturn = True
        Me._datprest_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._datprest_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._datprest_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._datprest_0.ForeColor = System.Drawing.Color.Black
        Me.datprest.SetIndex(Me._datprest_0, CType(0, Short))
        Me._datprest_0.Location = New System.Drawing.Point(116, 16)
        Me._datprest_0.MaxLength = 0
        Me._datprest_0.Name = "_datprest_0"
        Me._datprest_0.ReadOnly = True
        Me._datprest_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._datprest_0.Size = New System.Drawing.Size(65, 20)
        Me._datprest_0.TabIndex = 83
        Me._datprest_0.TabStop = False
        '
        'LabelIdFiliere
        '
        Me.LabelIdFiliere.AutoEllipsis = True
        Me.LabelIdFiliere.AutoSize = True
        Me.LabelIdFiliere.BackColor = System.Drawing.SystemColors.Control
        Me.LabelIdFiliere.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelIdFiliere.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelIdFiliere.Location = New System.Drawing.Point(298, 82)
        Me.LabelIdFiliere.Name = "LabelIdFiliere"
        Me.LabelIdFiliere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelIdFiliere.Size = New System.Drawing.Size(176, 13)
        Me.LabelIdFiliere.TabIndex = 89
        Me.LabelIdFiliere.Text = "Identifiant  filière ou réseau de soin :"
        '
        'labelNoFINESS
        '
        Me.labelNoFINESS.AutoEllipsis = True
        Me.labelNoFINESS.AutoSize = True
        Me.labelNoFINESS.BackColor = System.Drawing.SystemColors.Control
        Me.labelNoFINESS.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelNoFINESS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNoFINESS.Location = New System.Drawing.Point(6, 81)
        Me.labelNoFINESS.Name = "labelNoFINESS"
        Me.labelNoFINESS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNoFINESS.Size = New System.Drawing.Size(156, 13)
        Me.labelNoFINESS.TabIndex = 86
        Me.labelNoFINESS.Text = "No FINESS du lieu d'exercice : "
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(184, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(42, 15)
        Me.Label8.TabIndex = 85
        Me.Label8.Text = "Saisie :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(110, 13)
        Me.Label7.TabIndex = 82
        Me.Label7.Text = "Date des prestations :"
        '
        '_Label1_15
        '
        Me._Label1_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_15.Location = New System.Drawing.Point(6, 58)
        Me._Label1_15.Name = "_Label1_15"
        Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_15.Size = New System.Drawing.Size(158, 17)
        Me._Label1_15.TabIndex = 81
        Me._Label1_15.Text = "Soins en rapport avec l'ALD : "
        Me._Label1_15.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(225, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(229, 17)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "Identification de l'appareil de RI utilisé :"
        Me.Label2.Visible = False
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.Color.White
        Me.List1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.IntegralHeight = False
        Me.List1.Items.AddRange(New Object() {"0 - Pas d'exonération", "1 - Soins avec K ou KC > 50", "3 - Soins particuliers exonérés", "4 - Soins relatifs aux ALD", "5 - Assuré ou bénéficiaire exonéré", "6 - Régimes spéciaux", "7 - Dispositif prévention grippe ROR", "8 - Réservé Régime Général", "9 - FNS"})
        Me.List1.Location = New System.Drawing.Point(82, 522)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(182, 106)
        Me.List1.TabIndex = 58
        Me.List1.Visible = False
        '
        'List4
        '
        Me.List4.BackColor = System.Drawing.Color.White
        Me.List4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.List4.Cursor = System.Windows.Forms.Cursors.Default
        Me.List4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List4.Items.AddRange(New Object() {"0 - Délai passé sans réponse", "4 - Réponse favorable obtenue", "5 - Soins d'urgence manifeste"})
        Me.List4.Location = New System.Drawing.Point(48, 532)
        Me.List4.Name = "List4"
        Me.List4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List4.Size = New System.Drawing.Size(156, 41)
        Me.List4.TabIndex = 57
        Me.List4.Visible = False
        '
        'List3
        '
        Me.List3.BackColor = System.Drawing.Color.White
        Me.List3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.List3.Cursor = System.Windows.Forms.Cursors.Default
        Me.List3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List3.Items.AddRange(New Object() {"D - Entente directe", "E - Exigence particulière", "F - Déplacement non prescrit", "G - Acte gratuit", "N - Non remboursable"})
        Me.List3.Location = New System.Drawing.Point(22, 516)
        Me.List3.Name = "List3"
        Me.List3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List3.Size = New System.Drawing.Size(145, 67)
        Me.List3.TabIndex = 56
        Me.List3.Visible = False
        '
        'List2
        '
        Me.List2.BackColor = System.Drawing.Color.White
        Me.List2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.List2.Cursor = System.Windows.Forms.Cursors.Default
        Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List2.Items.AddRange(New Object() {"N - Nuit", "F - Dimanche Jour férié", "U - Urgence"})
        Me.List2.Location = New System.Drawing.Point(4, 494)
        Me.List2.Name = "List2"
        Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List2.Size = New System.Drawing.Size(118, 41)
        Me.List2.TabIndex = 55
        Me.List2.Visible = False
        '
        'TimerRechCCAM
        '
        Me.TimerRechCCAM.Interval = 1000
        '
        'FrameNGAP
        '
        Me.FrameNGAP.BackColor = System.Drawing.SystemColors.Control
        Me.FrameNGAP.Controls.Add(Me._rmo_0)
        Me.FrameNGAP.Controls.Add(Me._PlusNGAP_0)
        Me.FrameNGAP.Controls.Add(Me._denombrement_0)
        Me.FrameNGAP.Controls.Add(Me._plusngapb_0)
        Me.FrameNGAP.Controls.Add(Me._epdate_0)
        Me.FrameNGAP.Controls.Add(Me._ep_0)
        Me.FrameNGAP.Controls.Add(Me._nomenc_0)
        Me.FrameNGAP.Controls.Add(Me._presta_0)
        Me.FrameNGAP.Controls.Add(Me._quantite_0)
        Me.FrameNGAP.Controls.Add(Me._coefficient_0)
        Me.FrameNGAP.Controls.Add(Me._montant_0)
        Me.FrameNGAP.Controls.Add(Me._baseremb_0)
        Me.FrameNGAP.Controls.Add(Me._tauxremb_0)
        Me.FrameNGAP.Controls.Add(Me.scrlbar)
        Me.FrameNGAP.Controls.Add(Me._comp_0)
        Me.FrameNGAP.Controls.Add(Me._qd_0)
        Me.FrameNGAP.Controls.Add(Me._just_0)
        Me.FrameNGAP.Controls.Add(Me._Label1_0)
        Me.FrameNGAP.Controls.Add(Me._Label1_1)
        Me.FrameNGAP.Controls.Add(Me._Label1_2)
        Me.FrameNGAP.Controls.Add(Me._Label1_3)
        Me.FrameNGAP.Controls.Add(Me._Label1_4)
        Me.FrameNGAP.Controls.Add(Me._Label1_5)
        Me.FrameNGAP.Controls.Add(Me._Label1_6)
        Me.FrameNGAP.Controls.Add(Me._Label1_7)
        Me.FrameNGAP.Controls.Add(Me._Label1_8)
        Me.FrameNGAP.Controls.Add(Me._Label1_9)
        Me.FrameNGAP.Controls.Add(Me._Label1_11)
        Me.FrameNGAP.Controls.Add(Me._Label1_12)
        Me.FrameNGAP.Controls.Add(Me._Label1_13)
        Me.FrameNGAP.ForeColor = System.Drawing.Color.Navy
        Me.FrameNGAP.Location = New System.Drawing.Point(0, 188)
        Me.FrameNGAP.Name = "FrameNGAP"
        Me.FrameNGAP.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameNGAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameNGAP.Size = New System.Drawing.Size(625, 100)
        Me.FrameNGAP.TabIndex = 17
        Me.FrameNGAP.TabStop = False
        Me.FrameNGAP.Text = "Actes Nomenclature Générale des Actes Professionnels (NGAP)"
        '
        '_rmo_0
        '
        Me._rmo_0.BackColor = System.Drawing.SystemColors.Control
        Me._rmo_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._rmo_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rmo.SetIndex(Me._rmo_0, CType(0, Short))
        Me._rmo_0.Location = New System.Drawing.Point(18, 32)
        Me._rmo_0.Name = "_rmo_0"
        Me._rmo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._rmo_0.Size = New System.Drawing.Size(13, 13)
        Me._rmo_0.TabIndex = 109
        Me._rmo_0.Text = "Check1"
        Me._rmo_0.UseVisualStyleBackColor = False
        '
        '_PlusNGAP_0
        '
        Me._PlusNGAP_0.BackColor = System.Drawing.SystemColors.Control
        Me._PlusNGAP_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PlusNGAP_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PlusNGAP.SetIndex(Me._PlusNGAP_0, CType(0, Short))
        Me._PlusNGAP_0.Location = New System.Drawing.Point(584, 27)
        Me._PlusNGAP_0.Name = "_PlusNGAP_0"
        Me._PlusNGAP_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PlusNGAP_0.Size = New System.Drawing.Size(17, 22)
        Me._PlusNGAP_0.TabIndex = 107
        Me._PlusNGAP_0.Text = "+"
        Me._PlusNGAP_0.UseVisualStyleBackColor = True
        '
        '_nomenc_0
        '
        Me._nomenc_0.AcceptsReturn = True
        Me._nomenc_0.BackColor = System.Drawing.SystemColors.Window
        Me._nomenc_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._nomenc_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._nomenc_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nomenc.SetIndex(Me._nomenc_0, CType(0, Short))
        Me._nomenc_0.Location = New System.Drawing.Point(154, 28)
        Me._nomenc_0.MaxLength = 0
        Me._nomenc_0.Name = "_nomenc_0"
        Me._nomenc_0.ReadOnly = True
        Me._nomenc_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._nomenc_0.Size = New System.Drawing.Size(86, 20)
        Me._nomenc_0.TabIndex = 24
        '
        '_presta_0
        '
        Me._presta_0.AcceptsReturn = True
        Me._presta_0.BackColor = System.Drawing.SystemColors.Window
        Me._presta_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._presta_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._presta_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.presta.SetIndex(Me._presta_0, CType(0, Short))
        Me._presta_0.Location = New System.Drawing.Point(36, 28)
        Me._presta_0.MaxLength = 0
        Me._presta_0.Name = "_presta_0"
        Me._presta_0.ReadOnly = True
        Me._presta_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._presta_0.Size = New System.Drawing.Size(77, 20)
        Me._presta_0.TabIndex = 21
        Me._presta_0.TabStop = False
        '
        '_quantite_0
        '
        Me._quantite_0.AcceptsReturn = True
        Me._quantite_0.BackColor = System.Drawing.SystemColors.Window
        Me._quantite_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._quantite_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._quantite_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.quantite.SetIndex(Me._quantite_0, CType(0, Short))
        Me._quantite_0.Location = New System.Drawing.Point(238, 28)
        Me._quantite_0.MaxLength = 0
        Me._quantite_0.Name = "_quantite_0"
        Me._quantite_0.ReadOnly = True
        Me._quantite_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._quantite_0.Size = New System.Drawing.Size(29, 20)
        Me._quantite_0.TabIndex = 25
        Me._quantite_0.TabStop = False
        Me._quantite_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_coefficient_0
        '
        Me._coefficient_0.AcceptsReturn = True
        Me._coefficient_0.BackColor = System.Drawing.SystemColors.Window
        Me._coefficient_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._coefficient_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._coefficient_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.coefficient.SetIndex(Me._coefficient_0, CType(0, Short))
        Me._coefficient_0.Location = New System.Drawing.Point(278, 28)
        Me._coefficient_0.MaxLength = 0
        Me._coefficient_0.Name = "_coefficient_0"
        Me._coefficient_0.ReadOnly = True
        Me._coefficient_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._coefficient_0.Size = New System.Drawing.Size(31, 20)
        Me._coefficient_0.TabIndex = 26
        Me._coefficient_0.TabStop = False
        Me._coefficient_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'scrlbar
        '
        Me.scrlbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrlbar.Location = New System.Drawing.Point(602, 28)
        Me.scrlbar.Maximum = 32776
        Me.scrlbar.Name = "scrlbar"
        Me.scrlbar.Size = New System.Drawing.Size(17, 62)
        Me.scrlbar.TabIndex = 37
        Me.scrlbar.TabStop = True
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(266, 14)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(13, 13)
        Me._Label1_0.TabIndex = 105
        Me._Label1_0.Text = "D"
        Me._Label1_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(154, 14)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(85, 13)
        Me._Label1_1.TabIndex = 49
        Me._Label1_1.Text = "Détail"
        Me._Label1_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(36, 14)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(75, 13)
        Me._Label1_2.TabIndex = 48
        Me._Label1_2.Text = "Prestations."
        Me._Label1_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(238, 14)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(29, 13)
        Me._Label1_3.TabIndex = 47
        Me._Label1_3.Text = "Qté"
        Me._Label1_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_4
        '
        Me._Label1_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_4.Location = New System.Drawing.Point(278, 14)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(30, 13)
        Me._Label1_4.TabIndex = 46
        Me._Label1_4.Text = "Coef"
        Me._Label1_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_5
        '
        Me._Label1_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_5.Location = New System.Drawing.Point(330, 14)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(58, 13)
        Me._Label1_5.TabIndex = 45
        Me._Label1_5.Text = "Montant"
        Me._Label1_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_6
        '
        Me._Label1_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_6.Location = New System.Drawing.Point(474, 14)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(67, 13)
        Me._Label1_6.TabIndex = 44
        Me._Label1_6.Text = "BaseRemb"
        Me._Label1_6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_7
        '
        Me._Label1_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_7.Location = New System.Drawing.Point(540, 13)
        Me._Label1_7.Name = "_Label1_7"
        Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_7.Size = New System.Drawing.Size(61, 14)
        Me._Label1_7.TabIndex = 43
        Me._Label1_7.Text = "TxRemb"
        '
        '_Label1_8
        '
        Me._Label1_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_8.Location = New System.Drawing.Point(110, 14)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(23, 13)
        Me._Label1_8.TabIndex = 42
        Me._Label1_8.Text = "CP"
        Me._Label1_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_9
        '
        Me._Label1_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_9.Location = New System.Drawing.Point(6, 14)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(34, 13)
        Me._Label1_9.TabIndex = 41
        Me._Label1_9.Text = "RMO"
        Me._Label1_9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_11
        '
        Me._Label1_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_11.Location = New System.Drawing.Point(132, 14)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(25, 13)
        Me._Label1_11.TabIndex = 40
        Me._Label1_11.Text = "QD"
        Me._Label1_11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_12
        '
        Me._Label1_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_12.Location = New System.Drawing.Point(308, 14)
        Me._Label1_12.Name = "_Label1_12"
        Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_12.Size = New System.Drawing.Size(30, 13)
        Me._Label1_12.TabIndex = 39
        Me._Label1_12.Text = "Just"
        Me._Label1_12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_13
        '
        Me._Label1_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_13.Location = New System.Drawing.Point(388, 14)
        Me._Label1_13.Name = "_Label1_13"
        Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_13.Size = New System.Drawing.Size(86, 13)
        Me._Label1_13.TabIndex = 38
        Me._Label1_13.Text = "E.P.    Date E.P."
        Me._Label1_13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrameCCAM
        '
        Me.FrameCCAM.BackColor = System.Drawing.SystemColors.Control
        Me.FrameCCAM.Controls.Add(Me._PlusCCAM_0)
        Me.FrameCCAM.Controls.Add(Me._puccam_0)
        Me.FrameCCAM.Controls.Add(Me.btnRecopAssoc)
        Me.FrameCCAM.Controls.Add(Me._caccam_0)
        Me.FrameCCAM.Controls.Add(Me._crccam_0)
        Me.FrameCCAM.Controls.Add(Me.scrollbarCCAM)
        Me.FrameCCAM.Controls.Add(Me._qdccam_0)
        Me.FrameCCAM.Controls.Add(Me._tauxrccam_0)
        Me.FrameCCAM.Controls.Add(Me._brccam_0)
        Me.FrameCCAM.Controls.Add(Me._epdateccam_0)
        Me.FrameCCAM.Controls.Add(Me._epccam_0)
        Me.FrameCCAM.Controls.Add(Me._mtccam_0)
        Me.FrameCCAM.Controls.Add(Me._just1_0)
        Me.FrameCCAM.Controls.Add(Me._mod4_0)
        Me.FrameCCAM.Controls.Add(Me._mod3_0)
        Me.FrameCCAM.Controls.Add(Me._mod2_0)
        Me.FrameCCAM.Controls.Add(Me._mod1_0)
        Me.FrameCCAM.Controls.Add(Me._dentccam_0)
        Me.FrameCCAM.Controls.Add(Me._ph_0)
        Me.FrameCCAM.Controls.Add(Me._act_0)
        Me.FrameCCAM.Controls.Add(Me._ccam_0)
        Me.FrameCCAM.Controls.Add(Me._SC_0)
        Me.FrameCCAM.Controls.Add(Me._RE_0)
        Me.FrameCCAM.Controls.Add(Me._LabelCCAM_15)
        Me.FrameCCAM.ForeColor = System.Drawing.Color.Navy
        Me.FrameCCAM.Location = New System.Drawing.Point(0, 288)
        Me.FrameCCAM.Name = "FrameCCAM"
        Me.FrameCCAM.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameCCAM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameCCAM.Size = New System.Drawing.Size(627, 82)
        Me.FrameCCAM.TabIndex = 6
        Me.FrameCCAM.TabStop = False
        Me.FrameCCAM.Text = "Actes Codification Commune des Actes Médicaux (CCAM)"
        Me.FrameCCAM.Visible = False
        '
        '_PlusCCAM_0
        '
        Me._PlusCCAM_0.BackColor = System.Drawing.SystemColors.Control
        Me._PlusCCAM_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PlusCCAM_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PlusCCAM.SetIndex(Me._PlusCCAM_0, CType(0, Short))
        Me._PlusCCAM_0.Location = New System.Drawing.Point(584, 27)
        Me._PlusCCAM_0.Name = "_PlusCCAM_0"
        Me._PlusCCAM_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PlusCCAM_0.Size = New System.Drawing.Size(17, 22)
        Me._PlusCCAM_0.TabIndex = 108
        Me._PlusCCAM_0.Text = "+"
        Me._PlusCCAM_0.UseVisualStyleBackColor = True
        '
        'scrollbarCCAM
        '
        Me.scrollbarCCAM.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrollbarCCAM.Location = New System.Drawing.Point(604, 27)
        Me.scrollbarCCAM.Maximum = 32776
        Me.scrollbarCCAM.Name = "scrollbarCCAM"
        Me.scrollbarCCAM.Size = New System.Drawing.Size(17, 44)
        Me.scrollbarCCAM.TabIndex = 50
        Me.scrollbarCCAM.TabStop = True
        '
        '_ccam_0
        '
        Me._ccam_0.AcceptsReturn = True
        Me._ccam_0.BackColor = System.Drawing.SystemColors.Window
        Me._ccam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._ccam_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ccam_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ccam.SetIndex(Me._ccam_0, CType(0, Short))
        Me._ccam_0.Location = New System.Drawing.Point(36, 28)
        Me._ccam_0.MaxLength = 7
        Me._ccam_0.Name = "_ccam_0"
        Me._ccam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ccam_0.Size = New System.Drawing.Size(63, 20)
        Me._ccam_0.TabIndex = 61
        '
        '_LabelCCAM_15
        '
        Me._LabelCCAM_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._LabelCCAM_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._LabelCCAM_15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me._LabelCCAM_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LabelCCAM_15.Location = New System.Drawing.Point(0, 15)
        Me._LabelCCAM_15.Name = "_LabelCCAM_15"
        Me._LabelCCAM_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LabelCCAM_15.Size = New System.Drawing.Size(598, 14)
        Me._LabelCCAM_15.TabIndex = 53
        Me._LabelCCAM_15.Text = "RE SC       CAM       Act Ph Dents  <--  Mod  --> J QD Prix Unit.  Montant " & _
            "  EP     Date EP      Base R    Taux R  Reg.  Assoc."
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(166, 494)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(304, 25)
        Me.Command3.TabIndex = 1
        Me.Command3.Text = "&Copier entente préalable et justificatif d' exonération"
        Me.Command3.UseVisualStyleBackColor = True
        '
        'listeOptions
        '
        Me.listeOptions.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.listeOptions.BackColor = System.Drawing.Color.White
        Me.listeOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.listeOptions.CheckBoxes = True
        Me.listeOptions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._listeOptions_ColumnHeader_1})
        Me.listeOptions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listeOptions.FullRowSelect = True
        Me.listeOptions.GridLines = True
        Me.listeOptions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.listeOptions.HotTracking = True
        Me.listeOptions.HoverSelection = True
        Me.listeOptions.Location = New System.Drawing.Point(288, 530)
        Me.listeOptions.Name = "listeOptions"
        Me.listeOptions.Size = New System.Drawing.Size(76, 55)
        Me.listeOptions.TabIndex = 54
        Me.listeOptions.UseCompatibleStateImageBehavior = False
        Me.listeOptions.View = System.Windows.Forms.View.Details
        Me.listeOptions.Visible = False
        '
        '_listeOptions_ColumnHeader_1
        '
        Me._listeOptions_ColumnHeader_1.Text = "Acte"
        Me._listeOptions_ColumnHeader_1.Width = 24
        '
        'ContextMenuActe
        '
        Me.ContextMenuActe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuActe_Ajouterfacture, Me.ToolStripSeparator1, Me.ContextMenuActe_Affichagedetail, Me.ToolStripSeparator2, Me.ContextMenuActe_Ajouterperso, Me.ContextMenuActe_Modifiermontant, Me.ContextMenuActe_Prixreferentiel, Me.ContextMenuActe_Supprimerperso, Me.ContextMenuActe_Supprimerfreq})
        Me.ContextMenuActe.Name = "ContextMenuActe"
        Me.ContextMenuActe.Size = New System.Drawing.Size(254, 170)
        '
        'ContextMenuActe_Ajouterfacture
        '
        Me.ContextMenuActe_Ajouterfacture.Name = "ContextMenuActe_Ajouterfacture"
        Me.ContextMenuActe_Ajouterfacture.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Ajouterfacture.Text = "Ajouter cet acte à la facture"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(250, 6)
        '
        'ContextMenuActe_Affichagedetail
        '
        Me.ContextMenuActe_Affichagedetail.Name = "ContextMenuActe_Affichagedetail"
        Me.ContextMenuActe_Affichagedetail.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Affichagedetail.Text = "Afficher le détail de cet acte"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(250, 6)
        '
        'ContextMenuActe_Ajouterperso
        '
        Me.ContextMenuActe_Ajouterperso.Name = "ContextMenuActe_Ajouterperso"
        Me.ContextMenuActe_Ajouterperso.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Ajouterperso.Text = "Ajouter aux actes personnels"
        '
        'ContextMenuActe_Modifiermontant
        '
        Me.ContextMenuActe_Modifiermontant.Name = "ContextMenuActe_Modifiermontant"
        Me.ContextMenuActe_Modifiermontant.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Modifiermontant.Text = "Modifier votre montant personnel"
        '
        'ContextMenuActe_Prixreferentiel
        '
        Me.ContextMenuActe_Prixreferentiel.Name = "ContextMenuActe_Prixreferentiel"
        Me.ContextMenuActe_Prixreferentiel.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Prixreferentiel.Text = "Remettre au tarif de référence"
        '
        'ContextMenuActe_Supprimerperso
        '
        Me.ContextMenuActe_Supprimerperso.Name = "ContextMenuActe_Supprimerperso"
        Me.ContextMenuActe_Supprimerperso.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Supprimerperso.Text = "Enlever des actes personnels"
        '
        'ContextMenuActe_Supprimerfreq
        '
        Me.ContextMenuActe_Supprimerfreq.Name = "ContextMenuActe_Supprimerfreq"
        Me.ContextMenuActe_Supprimerfreq.Size = New System.Drawing.Size(253, 22)
        Me.ContextMenuActe_Supprimerfreq.Text = "Enlever des actes fréquents"
        '
        'ContextMenuCCAM
        '
        Me.ContextMenuCCAM.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuCCAM_SupprimerActe, Me.ContextMenuCCAM_AffichageDetail})
        Me.ContextMenuCCAM.Name = "ContextMenuCCAM"
        Me.ContextMenuCCAM.Size = New System.Drawing.Size(242, 48)
        '
        'ContextMenuCCAM_SupprimerActe
        '
        Me.ContextMenuCCAM_SupprimerActe.Name = "ContextMenuCCAM_SupprimerActe"
        Me.ContextMenuCCAM_SupprimerActe.Size = New System.Drawing.Size(241, 22)
        Me.ContextMenuCCAM_SupprimerActe.Text = "Supprimer cet acte de la facture"
        '
        'ContextMenuCCAM_AffichageDetail
        '
        Me.ContextMenuCCAM_AffichageDetail.Name = "ContextMenuCCAM_AffichageDetail"
        Me.ContextMenuCCAM_AffichageDetail.Size = New System.Drawing.Size(241, 22)
        Me.ContextMenuCCAM_AffichageDetail.Text = "Afficher le détail de cet acte"
        '
        'frmdetailCCAM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command2
        Me.ClientSize = New System.Drawing.Size(632, 523)
        Me.Controls.Add(Me.Frameexecutant)
        Me.Controls.Add(Me.FrameRechCCAM)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.FrameInfos)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.List4)
        Me.Controls.Add(Me.List3)
        Me.Controls.Add(Me.List2)
        Me.Controls.Add(Me.FrameNGAP)
        Me.Controls.Add(Me.FrameCCAM)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.listeOptions)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(104, 357)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(648, 100000)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(648, 562)
        Me.Name = "frmdetailCCAM"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Détail saisie prestations"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Frameexecutant.ResumeLayout(False)
        Me.Frameexecutant.PerformLayout()
        Me.FrameRechCCAM.ResumeLayout(False)
        Me.FrameRechCCAM.PerformLayout()
        CType(Me.Listrech, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameInfos.ResumeLayout(False)
        Me.FrameInfos.PerformLayout()
        Me.FrameNGAP.ResumeLayout(False)
        Me.FrameNGAP.PerformLayout()
        Me.FrameCCAM.ResumeLayout(False)
        Me.FrameCCAM.PerformLayout()
        CType(Me.Optionrccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlusCCAM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlusNGAP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.act, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baseremb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.brccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.caccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.coefficient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.comp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.crccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datprest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.denombrement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dentccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.epccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.epdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.epdateccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.just, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.just1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mod3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mod4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.montant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mtccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nomenc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plusngapb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.presta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.puccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qdccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.quantite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rmo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.saisie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tauxrccam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tauxremb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuActe.ResumeLayout(False)
        Me.ContextMenuCCAM.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
