Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.noufnoup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.sep4 = New System.Windows.Forms.ToolStripSeparator
        Me.patges = New System.Windows.Forms.ToolStripMenuItem
        Me.gprati = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.brouillon_lire = New System.Windows.Forms.ToolStripMenuItem
        Me.brouillon_enreg = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFilePageSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuFileprint = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuFileprintfac = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileSend = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar5 = New System.Windows.Forms.ToolStripSeparator
        Me._mnuFileMRU_0 = New System.Windows.Forms.ToolStripMenuItem
        Me._mnuFileMRU_1 = New System.Windows.Forms.ToolStripMenuItem
        Me._mnuFileMRU_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.printact = New System.Windows.Forms.ToolStripMenuItem
        Me.printassu = New System.Windows.Forms.ToolStripMenuItem
        Me.printnou = New System.Windows.Forms.ToolStripMenuItem
        Me.mnubid = New System.Windows.Forms.ToolStripSeparator
        Me.enregfse = New System.Windows.Forms.ToolStripMenuItem
        Me.enregregseul = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me._nenuclpb_0 = New System.Windows.Forms.ToolStripMenuItem
        Me._nenuclpb_1 = New System.Windows.Forms.ToolStripMenuItem
        Me._nenuclpb_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnusepar887 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditPasteSpecial = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.recnow = New System.Windows.Forms.ToolStripMenuItem
        Me.reclen = New System.Windows.Forms.ToolStripMenuItem
        Me.recop200 = New System.Windows.Forms.ToolStripMenuItem
        Me.premacte = New System.Windows.Forms.ToolStripMenuItem
        Me.deract = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewStatusBar = New System.Windows.Forms.ToolStripMenuItem
        Me.entvitale_qr = New System.Windows.Forms.ToolStripMenuItem
        Me.RécupérerContexteAPCVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.entvitale = New System.Windows.Forms.ToolStripMenuItem
        Me.entcps = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.patgesOld = New System.Windows.Forms.ToolStripMenuItem
        Me.choipat = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuActesPersos = New System.Windows.Forms.ToolStripMenuItem
        Me.saidetail = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.affreg = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.rendu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCB = New System.Windows.Forms.ToolStripMenuItem
        Me.modreg = New System.Windows.Forms.ToolStripMenuItem
        Me.modreg0 = New System.Windows.Forms.ToolStripMenuItem
        Me.modreg6 = New System.Windows.Forms.ToolStripMenuItem
        Me.modreg7 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTr = New System.Windows.Forms.ToolStripMenuItem
        Me.trSign = New System.Windows.Forms.ToolStripMenuItem
        Me.sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.trDep = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTransfert = New System.Windows.Forms.ToolStripMenuItem
        Me.trArr = New System.Windows.Forms.ToolStripMenuItem
        Me.sep3 = New System.Windows.Forms.ToolStripSeparator
        Me.trErrTrans = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGestion = New System.Windows.Forms.ToolStripMenuItem
        Me.GestionDesPatientsClinadentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.bonexam = New System.Windows.Forms.ToolStripMenuItem
        Me.mgbordord = New System.Windows.Forms.ToolStripMenuItem
        Me.teleAM = New System.Windows.Forms.ToolStripMenuItem
        Me.mgeshri = New System.Windows.Forms.ToolStripMenuItem
        Me.mgesdmt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnucertif = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu12040 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu12041 = New System.Windows.Forms.ToolStripMenuItem
        Me.gtierspayants = New System.Windows.Forms.ToolStripMenuItem
        Me.gtiersarecevoir = New System.Windows.Forms.ToolStripMenuItem
        Me.gretoursTP = New System.Windows.Forms.ToolStripMenuItem
        Me.gretoursreg = New System.Windows.Forms.ToolStripMenuItem
        Me.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TableauDesVirementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.gactesmedicaux = New System.Windows.Forms.ToolStripMenuItem
        Me.gstatactes = New System.Windows.Forms.ToolStripMenuItem
        Me.greglements = New System.Windows.Forms.ToolStripMenuItem
        Me.getatrecettes = New System.Windows.Forms.ToolStripMenuItem
        Me.gremiseenbanque = New System.Windows.Forms.ToolStripMenuItem
        Me.gfds = New System.Windows.Forms.ToolStripMenuItem
        Me.reeditfse = New System.Windows.Forms.ToolStripMenuItem
        Me.gesfds = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDRE = New System.Windows.Forms.ToolStripMenuItem
        Me.DRErecann = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuderrecu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mhistofac = New System.Windows.Forms.ToolStripMenuItem
        Me.parametres = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.sep27 = New System.Windows.Forms.ToolStripSeparator
        Me.paramtrans = New System.Windows.Forms.ToolStripMenuItem
        Me.loadlect = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepar22 = New System.Windows.Forms.ToolStripSeparator
        Me.createacte = New System.Windows.Forms.ToolStripMenuItem
        Me.createacteccam = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuparregroup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCCAM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.meffse = New System.Windows.Forms.ToolStripMenuItem
        Me.testTLB = New System.Windows.Forms.ToolStripMenuItem
        Me.apprad = New System.Windows.Forms.ToolStripMenuItem
        Me.partabspe = New System.Windows.Forms.ToolStripMenuItem
        Me.organis0 = New System.Windows.Forms.ToolStripMenuItem
        Me.organis = New System.Windows.Forms.ToolStripMenuItem
        Me.organisf = New System.Windows.Forms.ToolStripMenuItem
        Me.importorgadest = New System.Windows.Forms.ToolStripMenuItem
        Me.importtts = New System.Windows.Forms.ToolStripMenuItem
        Me.typd0 = New System.Windows.Forms.ToolStripMenuItem
        Me.majtypd = New System.Windows.Forms.ToolStripMenuItem
        Me.importtypd = New System.Windows.Forms.ToolStripMenuItem
        Me.partables = New System.Windows.Forms.ToolStripMenuItem
        Me.modregl = New System.Windows.Forms.ToolStripMenuItem
        Me.banqmed = New System.Windows.Forms.ToolStripMenuItem
        Me.majbp = New System.Windows.Forms.ToolStripMenuItem
        Me.correspAgc = New System.Windows.Forms.ToolStripMenuItem
        Me.majmutx = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuConvDisplay = New System.Windows.Forms.ToolStripMenuItem
        Me.convconvmut = New System.Windows.Forms.ToolStripMenuItem
        Me.majconv = New System.Windows.Forms.ToolStripMenuItem
        Me.majmut = New System.Windows.Forms.ToolStripMenuItem
        Me.impmut = New System.Windows.Forms.ToolStripMenuItem
        Me.impcompgie = New System.Windows.Forms.ToolStripMenuItem
        Me.majtrmut = New System.Windows.Forms.ToolStripMenuItem
        Me.majtrmutM = New System.Windows.Forms.ToolStripMenuItem
        Me.majtrmuti = New System.Windows.Forms.ToolStripMenuItem
        Me.impregroupgie = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcmut = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcmutM = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcmuti = New System.Windows.Forms.ToolStripMenuItem
        Me.impcorrespgie = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcs = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcsm = New System.Windows.Forms.ToolStripMenuItem
        Me.majtcsi = New System.Windows.Forms.ToolStripMenuItem
        Me.impcsgie = New System.Windows.Forms.ToolStripMenuItem
        Me.parc0 = New System.Windows.Forms.ToolStripMenuItem
        Me.parcoudimtau = New System.Windows.Forms.ToolStripMenuItem
        Me.parcprestaexcl = New System.Windows.Forms.ToolStripMenuItem
        Me.parcspeexcl = New System.Windows.Forms.ToolStripMenuItem
        Me.parcsituexcl = New System.Windows.Forms.ToolStripMenuItem
        Me.parcnatsoinexcl = New System.Windows.Forms.ToolStripMenuItem
        Me.parcouads = New System.Windows.Forms.ToolStripMenuItem
        Me.parcouurg = New System.Windows.Forms.ToolStripMenuItem
        Me.mnucompmajocoor = New System.Windows.Forms.ToolStripMenuItem
        Me.cpmaj = New System.Windows.Forms.ToolStripMenuItem
        Me.majcp = New System.Windows.Forms.ToolStripMenuItem
        Me.majrefcp = New System.Windows.Forms.ToolStripMenuItem
        Me.compcp = New System.Windows.Forms.ToolStripMenuItem
        Me.majcomp = New System.Windows.Forms.ToolStripMenuItem
        Me.impcompcp = New System.Windows.Forms.ToolStripMenuItem
        Me.asp = New System.Windows.Forms.ToolStripMenuItem
        Me.aspo = New System.Windows.Forms.ToolStripMenuItem
        Me.aspom = New System.Windows.Forms.ToolStripMenuItem
        Me.aspoi = New System.Windows.Forms.ToolStripMenuItem
        Me.majepp0 = New System.Windows.Forms.ToolStripMenuItem
        Me.majepp = New System.Windows.Forms.ToolStripMenuItem
        Me.majeppi = New System.Windows.Forms.ToolStripMenuItem
        Me.coben = New System.Windows.Forms.ToolStripMenuItem
        Me.majcompben = New System.Windows.Forms.ToolStripMenuItem
        Me.impcoben = New System.Windows.Forms.ToolStripMenuItem
        Me.MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AjoutActesTéléconsultationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MajActesMayotteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.partabdiv = New System.Windows.Forms.ToolStripMenuItem
        Me.jourferie = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_numlot = New System.Windows.Forms.ToolStripMenuItem
        Me.impconff = New System.Windows.Forms.ToolStripMenuItem
        Me.tbdivmt = New System.Windows.Forms.ToolStripMenuItem
        Me.obsoleterat = New System.Windows.Forms.ToolStripMenuItem
        Me.ratM = New System.Windows.Forms.ToolStripMenuItem
        Me.ratI = New System.Windows.Forms.ToolStripMenuItem
        Me.rcouvAT = New System.Windows.Forms.ToolStripMenuItem
        Me.rcouvATM = New System.Windows.Forms.ToolStripMenuItem
        Me.rcouvATI = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodele = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodep = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodentam = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodentAT = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodrecu = New System.Windows.Forms.ToolStripMenuItem
        Me.parmodbe = New System.Windows.Forms.ToolStripMenuItem
        Me.tarifsss = New System.Windows.Forms.ToolStripMenuItem
        Me.majtarss = New System.Windows.Forms.ToolStripMenuItem
        Me.imptarss = New System.Windows.Forms.ToolStripMenuItem
        Me.taur = New System.Windows.Forms.ToolStripMenuItem
        Me.majtaur = New System.Windows.Forms.ToolStripMenuItem
        Me.importbref = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuspecncf = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuprestasncf = New System.Windows.Forms.ToolStripMenuItem
        Me.tarperso = New System.Windows.Forms.ToolStripMenuItem
        Me.majtarperso = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuparlistepreso = New System.Windows.Forms.ToolStripMenuItem
        Me.imptarperso = New System.Windows.Forms.ToolStripMenuItem
        Me.tnatb = New System.Windows.Forms.ToolStripMenuItem
        Me.majtnb = New System.Windows.Forms.ToolStripMenuItem
        Me.imptnb = New System.Windows.Forms.ToolStripMenuItem
        Me.majtartnb = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOutils = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurechsv = New System.Windows.Forms.ToolStripMenuItem
        Me.purgaut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep18 = New System.Windows.Forms.ToolStripSeparator
        Me.visujournal = New System.Windows.Forms.ToolStripMenuItem
        Me.forcer = New System.Windows.Forms.ToolStripMenuItem
        Me.forcerARL = New System.Windows.Forms.ToolStripMenuItem
        Me.ForcerRSP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep17 = New System.Windows.Forms.ToolStripSeparator
        Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.assinst = New System.Windows.Forms.ToolStripMenuItem
        Me.mnufisimaj = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDiag = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep19 = New System.Windows.Forms.ToolStripSeparator
        Me.spe = New System.Windows.Forms.ToolStripMenuItem
        Me.mdecalage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnutcini = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuccamreindex = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuexpfact = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuexpb2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnalyseMemoire = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVerifTarifsPersos = New System.Windows.Forms.ToolStripMenuItem
        Me.MettreAJourTLAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VisualiserLesARLSCORNonRapprochésToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDevEC = New System.Windows.Forms.ToolStripMenuItem
        Me.testssv = New System.Windows.Forms.ToolStripMenuItem
        Me.instcnda = New System.Windows.Forms.ToolStripMenuItem
        Me.testtarifs = New System.Windows.Forms.ToolStripMenuItem
        Me.generertest = New System.Windows.Forms.ToolStripMenuItem
        Me.ChargementTablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.T4TerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.T2SpécialitésActesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SimplifierPrixPrestEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWin = New System.Windows.Forms.ToolStripMenuItem
        Me.enregtaille = New System.Windows.Forms.ToolStripMenuItem
        Me.menuReorgWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWinSepar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnureinitwin = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnusitefisi = New System.Windows.Forms.ToolStripMenuItem
        Me.mnunews = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.TéléAssistanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripQrCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMaj = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAssistance = New System.Windows.Forms.ToolStripMenuItem
        Me.versiontc = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.Timerconnexion = New System.Windows.Forms.Timer(Me.components)
        Me.Timercps2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timxml = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSignalerRejets = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEnvoiAuto = New System.Windows.Forms.Timer(Me.components)
        Me.timercps = New System.Windows.Forms.Timer(Me.components)
        Me.timervitale = New System.Windows.Forms.Timer(Me.components)
        Me.dlgCommonDialogOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgCommonDialogSave = New System.Windows.Forms.SaveFileDialog
        Me.dlgCommonDialogPrint = New System.Windows.Forms.PrintDialog
        Me.mnuFileMRU = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.nenuclpb = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.SbStatusbar = New System.Windows.Forms.StatusStrip
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MainMenu1.SuspendLayout()
        CType(Me.mnuFileMRU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nenuclpb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.mnuEdit, Me.mnuView, Me.mnuTr, Me.mnuGestion, Me.parametres, Me.mnuOutils, Me.mnuWin, Me.mnuHelp, Me.ToolStripQrCode, Me.mnuMaj, Me.mnuAssistance, Me.versiontc, Me.ToolStripMenuItem2})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(914, 24)
        Me.MainMenu1.TabIndex = 6
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.noufnoup, Me.mnuFileOpen, Me.sep4, Me.patges, Me.gprati, Me.mnuFileClose, Me.mnuFileBar1, Me.brouillon_lire, Me.brouillon_enreg, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileSaveAll, Me.mnuFileBar2, Me.mnuFileProperties, Me.mnuFileBar3, Me.mnuFilePageSetup, Me.mnuFilePrintPreview, Me.MnuFileprint, Me.MnuFileprintfac, Me.mnuFileBar4, Me.mnuFileSend, Me.mnuFileBar5, Me._mnuFileMRU_0, Me._mnuFileMRU_1, Me._mnuFileMRU_2, Me.printact, Me.printassu, Me.printnou, Me.mnubid, Me.enregfse, Me.enregregseul, Me.mnuFileBar6, Me.mnuFileExit})
        Me.MnuFile.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(54, 20)
        Me.MnuFile.Text = "&Fichier"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = CType(resources.GetObject("mnuFileNew.Image"), System.Drawing.Image)
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileNew.Text = "&Nouvelle feuille pour le même patient"
        '
        'noufnoup
        '
        Me.noufnoup.Image = CType(resources.GetObject("noufnoup.Image"), System.Drawing.Image)
        Me.noufnoup.Name = "noufnoup"
        Me.noufnoup.Size = New System.Drawing.Size(316, 22)
        Me.noufnoup.Text = "Nouvelle feuille pour nou&veau Patient"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileOpen.Text = "&Ouvrir"
        Me.mnuFileOpen.Visible = False
        '
        'sep4
        '
        Me.sep4.Name = "sep4"
        Me.sep4.Size = New System.Drawing.Size(313, 6)
        Me.sep4.Visible = False
        '
        'patges
        '
        Me.patges.Image = CType(resources.GetObject("patges.Image"), System.Drawing.Image)
        Me.patges.Name = "patges"
        Me.patges.Size = New System.Drawing.Size(316, 22)
        Me.patges.Text = "&Patients"
        '
        'gprati
        '
        Me.gprati.Image = CType(resources.GetObject("gprati.Image"), System.Drawing.Image)
        Me.gprati.Name = "gprati"
        Me.gprati.Size = New System.Drawing.Size(316, 22)
        Me.gprati.Text = "P&raticiens"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileClose.Text = "&Fermer"
        Me.mnuFileClose.Visible = False
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Name = "mnuFileBar1"
        Me.mnuFileBar1.Size = New System.Drawing.Size(313, 6)
        Me.mnuFileBar1.Visible = False
        '
        'brouillon_lire
        '
        Me.brouillon_lire.Name = "brouillon_lire"
        Me.brouillon_lire.Size = New System.Drawing.Size(316, 22)
        Me.brouillon_lire.Text = "Ouvrir &Brouillon"
        Me.brouillon_lire.Visible = True
        '
        'brouillon_enreg
        '
        Me.brouillon_enreg.Name = "brouillon_enreg"
        Me.brouillon_enreg.Size = New System.Drawing.Size(316, 22)
        Me.brouillon_enreg.Text = "Enregistrer dans le brouil&lon"
        Me.brouillon_enreg.Visible = False
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Image = CType(resources.GetObject("mnuFileSave.Image"), System.Drawing.Image)
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileSave.Text = "Enregistrer"
        Me.mnuFileSave.Visible = False
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Image = CType(resources.GetObject("mnuFileSaveAs.Image"), System.Drawing.Image)
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileSaveAs.Text = "Enregistrer &sous"
        Me.mnuFileSaveAs.Visible = False
        '
        'mnuFileSaveAll
        '
        Me.mnuFileSaveAll.Image = CType(resources.GetObject("mnuFileSaveAll.Image"), System.Drawing.Image)
        Me.mnuFileSaveAll.Name = "mnuFileSaveAll"
        Me.mnuFileSaveAll.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileSaveAll.Text = "Enregistret &Tout"
        Me.mnuFileSaveAll.Visible = False
        '
        'mnuFileBar2
        '
        Me.mnuFileBar2.Name = "mnuFileBar2"
        Me.mnuFileBar2.Size = New System.Drawing.Size(313, 6)
        '
        'mnuFileProperties
        '
        Me.mnuFileProperties.Image = CType(resources.GetObject("mnuFileProperties.Image"), System.Drawing.Image)
        Me.mnuFileProperties.Name = "mnuFileProperties"
        Me.mnuFileProperties.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileProperties.Text = "&Propriétés"
        Me.mnuFileProperties.Visible = False
        '
        'mnuFileBar3
        '
        Me.mnuFileBar3.Name = "mnuFileBar3"
        Me.mnuFileBar3.Size = New System.Drawing.Size(313, 6)
        Me.mnuFileBar3.Visible = False
        '
        'mnuFilePageSetup
        '
        Me.mnuFilePageSetup.Name = "mnuFilePageSetup"
        Me.mnuFilePageSetup.Size = New System.Drawing.Size(316, 22)
        Me.mnuFilePageSetup.Text = "&Mise en page..."
        Me.mnuFilePageSetup.Visible = False
        '
        'mnuFilePrintPreview
        '
        Me.mnuFilePrintPreview.Image = CType(resources.GetObject("mnuFilePrintPreview.Image"), System.Drawing.Image)
        Me.mnuFilePrintPreview.Name = "mnuFilePrintPreview"
        Me.mnuFilePrintPreview.Size = New System.Drawing.Size(316, 22)
        Me.mnuFilePrintPreview.Text = "&Aperçu avant impression"
        Me.mnuFilePrintPreview.Visible = False
        '
        'MnuFileprint
        '
        Me.MnuFileprint.Image = CType(resources.GetObject("MnuFileprint.Image"), System.Drawing.Image)
        Me.MnuFileprint.Name = "MnuFileprint"
        Me.MnuFileprint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MnuFileprint.Size = New System.Drawing.Size(316, 22)
        Me.MnuFileprint.Text = "&Imprimer"
        Me.MnuFileprint.Visible = False
        '
        'MnuFileprintfac
        '
        Me.MnuFileprintfac.Image = CType(resources.GetObject("MnuFileprintfac.Image"), System.Drawing.Image)
        Me.MnuFileprintfac.Name = "MnuFileprintfac"
        Me.MnuFileprintfac.Size = New System.Drawing.Size(316, 22)
        Me.MnuFileprintfac.Text = "Imprimer la facture"
        '
        'mnuFileBar4
        '
        Me.mnuFileBar4.Name = "mnuFileBar4"
        Me.mnuFileBar4.Size = New System.Drawing.Size(313, 6)
        Me.mnuFileBar4.Visible = False
        '
        'mnuFileSend
        '
        Me.mnuFileSend.Name = "mnuFileSend"
        Me.mnuFileSend.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileSend.Text = "En&voyer"
        Me.mnuFileSend.Visible = False
        '
        'mnuFileBar5
        '
        Me.mnuFileBar5.Name = "mnuFileBar5"
        Me.mnuFileBar5.Size = New System.Drawing.Size(313, 6)
        Me.mnuFileBar5.Visible = False
        '
        '_mnuFileMRU_0
        '
        Me.mnuFileMRU.SetIndex(Me._mnuFileMRU_0, CType(0, Short))
        Me._mnuFileMRU_0.Name = "_mnuFileMRU_0"
        Me._mnuFileMRU_0.Size = New System.Drawing.Size(316, 22)
        Me._mnuFileMRU_0.Visible = False
        '
        '_mnuFileMRU_1
        '
        Me.mnuFileMRU.SetIndex(Me._mnuFileMRU_1, CType(1, Short))
        Me._mnuFileMRU_1.Name = "_mnuFileMRU_1"
        Me._mnuFileMRU_1.Size = New System.Drawing.Size(316, 22)
        Me._mnuFileMRU_1.Visible = False
        '
        '_mnuFileMRU_2
        '
        Me.mnuFileMRU.SetIndex(Me._mnuFileMRU_2, CType(2, Short))
        Me._mnuFileMRU_2.Name = "_mnuFileMRU_2"
        Me._mnuFileMRU_2.Size = New System.Drawing.Size(316, 22)
        Me._mnuFileMRU_2.Visible = False
        '
        'printact
        '
        Me.printact.Image = CType(resources.GetObject("printact.Image"), System.Drawing.Image)
        Me.printact.Name = "printact"
        Me.printact.Size = New System.Drawing.Size(316, 22)
        Me.printact.Text = "Imprimer actes ancienne feuille"
        Me.printact.Visible = False
        '
        'printassu
        '
        Me.printassu.Image = CType(resources.GetObject("printassu.Image"), System.Drawing.Image)
        Me.printassu.Name = "printassu"
        Me.printassu.Size = New System.Drawing.Size(316, 22)
        Me.printassu.Text = "Imprimer assuré ancienne feuille"
        Me.printassu.Visible = False
        '
        'printnou
        '
        Me.printnou.Image = CType(resources.GetObject("printnou.Image"), System.Drawing.Image)
        Me.printnou.Name = "printnou"
        Me.printnou.Size = New System.Drawing.Size(316, 22)
        Me.printnou.Text = "Imprimer feuille"
        '
        'mnubid
        '
        Me.mnubid.Name = "mnubid"
        Me.mnubid.Size = New System.Drawing.Size(313, 6)
        '
        'enregfse
        '
        Me.enregfse.Image = CType(resources.GetObject("enregfse.Image"), System.Drawing.Image)
        Me.enregfse.Name = "enregfse"
        Me.enregfse.Size = New System.Drawing.Size(316, 22)
        Me.enregfse.Text = "&Enregistrer la feuille de soins"
        '
        'enregregseul
        '
        Me.enregregseul.Image = CType(resources.GetObject("enregregseul.Image"), System.Drawing.Image)
        Me.enregregseul.Name = "enregregseul"
        Me.enregregseul.Size = New System.Drawing.Size(316, 22)
        Me.enregregseul.Text = "Enregistrer le rè&glement seul"
        '
        'mnuFileBar6
        '
        Me.mnuFileBar6.Name = "mnuFileBar6"
        Me.mnuFileBar6.Size = New System.Drawing.Size(313, 6)
        Me.mnuFileBar6.Visible = False
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Image = CType(resources.GetObject("mnuFileExit.Image"), System.Drawing.Image)
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(316, 22)
        Me.mnuFileExit.Text = "&Quitter"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._nenuclpb_0, Me._nenuclpb_1, Me._nenuclpb_2, Me.mnusepar887, Me.mnuEditUndo, Me.mnuEditPasteSpecial, Me.mnuEditBar1, Me.recnow, Me.reclen, Me.recop200, Me.premacte, Me.deract})
        Me.mnuEdit.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(56, 20)
        Me.mnuEdit.Text = "&Edition"
        '
        '_nenuclpb_0
        '
        Me._nenuclpb_0.Image = CType(resources.GetObject("_nenuclpb_0.Image"), System.Drawing.Image)
        Me.nenuclpb.SetIndex(Me._nenuclpb_0, CType(0, Short))
        Me._nenuclpb_0.Name = "_nenuclpb_0"
        Me._nenuclpb_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me._nenuclpb_0.Size = New System.Drawing.Size(266, 22)
        Me._nenuclpb_0.Text = "Copier"
        '
        '_nenuclpb_1
        '
        Me._nenuclpb_1.Image = CType(resources.GetObject("_nenuclpb_1.Image"), System.Drawing.Image)
        Me.nenuclpb.SetIndex(Me._nenuclpb_1, CType(1, Short))
        Me._nenuclpb_1.Name = "_nenuclpb_1"
        Me._nenuclpb_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me._nenuclpb_1.Size = New System.Drawing.Size(266, 22)
        Me._nenuclpb_1.Text = "Couper"
        '
        '_nenuclpb_2
        '
        Me._nenuclpb_2.Image = CType(resources.GetObject("_nenuclpb_2.Image"), System.Drawing.Image)
        Me.nenuclpb.SetIndex(Me._nenuclpb_2, CType(2, Short))
        Me._nenuclpb_2.Name = "_nenuclpb_2"
        Me._nenuclpb_2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me._nenuclpb_2.Size = New System.Drawing.Size(266, 22)
        Me._nenuclpb_2.Text = "Coller"
        '
        'mnusepar887
        '
        Me.mnusepar887.Name = "mnusepar887"
        Me.mnusepar887.Size = New System.Drawing.Size(263, 6)
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Image = CType(resources.GetObject("mnuEditUndo.Image"), System.Drawing.Image)
        Me.mnuEditUndo.Name = "mnuEditUndo"
        Me.mnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuEditUndo.Size = New System.Drawing.Size(266, 22)
        Me.mnuEditUndo.Text = "&Annuler"
        Me.mnuEditUndo.Visible = False
        '
        'mnuEditPasteSpecial
        '
        Me.mnuEditPasteSpecial.Image = CType(resources.GetObject("mnuEditPasteSpecial.Image"), System.Drawing.Image)
        Me.mnuEditPasteSpecial.Name = "mnuEditPasteSpecial"
        Me.mnuEditPasteSpecial.Size = New System.Drawing.Size(266, 22)
        Me.mnuEditPasteSpecial.Text = "Paste &Special..."
        Me.mnuEditPasteSpecial.Visible = False
        '
        'mnuEditBar1
        '
        Me.mnuEditBar1.Name = "mnuEditBar1"
        Me.mnuEditBar1.Size = New System.Drawing.Size(263, 6)
        Me.mnuEditBar1.Visible = False
        '
        'recnow
        '
        Me.recnow.Image = CType(resources.GetObject("recnow.Image"), System.Drawing.Image)
        Me.recnow.Name = "recnow"
        Me.recnow.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.recnow.Size = New System.Drawing.Size(266, 22)
        Me.recnow.Text = "Recopier prestation au&jourd'hui"
        '
        'reclen
        '
        Me.reclen.Image = CType(resources.GetObject("reclen.Image"), System.Drawing.Image)
        Me.reclen.Name = "reclen"
        Me.reclen.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.reclen.Size = New System.Drawing.Size(266, 22)
        Me.reclen.Text = "Recopier prestation le &lendemain"
        '
        'recop200
        '
        Me.recop200.Enabled = False
        Me.recop200.Image = CType(resources.GetObject("recop200.Image"), System.Drawing.Image)
        Me.recop200.Name = "recop200"
        Me.recop200.Size = New System.Drawing.Size(266, 22)
        Me.recop200.Text = "Recopier prestation 99 fois"
        Me.recop200.Visible = False
        '
        'premacte
        '
        Me.premacte.Image = CType(resources.GetObject("premacte.Image"), System.Drawing.Image)
        Me.premacte.Name = "premacte"
        Me.premacte.Size = New System.Drawing.Size(266, 22)
        Me.premacte.Text = "Revenir au premier acte"
        '
        'deract
        '
        Me.deract.Image = CType(resources.GetObject("deract.Image"), System.Drawing.Image)
        Me.deract.Name = "deract"
        Me.deract.Size = New System.Drawing.Size(266, 22)
        Me.deract.Text = "Aller au dernier acte"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewToolbar, Me.mnuViewStatusBar, Me.entvitale_qr, Me.entvitale, Me.entcps, Me.mnuViewBar2, Me.patgesOld, Me.choipat, Me.mnuActesPersos, Me.saidetail, Me.mnuViewRefresh, Me.affreg, Me.mnuViewBar3, Me.rendu, Me.mnuCB, Me.modreg})
        Me.mnuView.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(66, 20)
        Me.mnuView.Text = "F&onction"
        '
        'mnuViewToolbar
        '
        Me.mnuViewToolbar.Checked = True
        Me.mnuViewToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewToolbar.Name = "mnuViewToolbar"
        Me.mnuViewToolbar.Size = New System.Drawing.Size(228, 22)
        Me.mnuViewToolbar.Text = "Barre d'&outils"
        Me.mnuViewToolbar.Visible = False
        '
        'mnuViewStatusBar
        '
        Me.mnuViewStatusBar.Checked = True
        Me.mnuViewStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewStatusBar.Name = "mnuViewStatusBar"
        Me.mnuViewStatusBar.Size = New System.Drawing.Size(228, 22)
        Me.mnuViewStatusBar.Text = "Barre d'&état"
        Me.mnuViewStatusBar.Visible = False
        '
        'entvitale_qr
        '
        Me.entvitale_qr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RécupérerContexteAPCVToolStripMenuItem})
        Me.entvitale_qr.Image = CType(resources.GetObject("entvitale_qr.Image"), System.Drawing.Image)
        Me.entvitale_qr.Name = "entvitale_qr"
        Me.entvitale_qr.Size = New System.Drawing.Size(228, 22)
        Me.entvitale_qr.Text = "Lire QR Vitale"
        Me.entvitale_qr.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'RécupérerContexteAPCVToolStripMenuItem
        '
        Me.RécupérerContexteAPCVToolStripMenuItem.Name = "RécupérerContexteAPCVToolStripMenuItem"
        Me.RécupérerContexteAPCVToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.RécupérerContexteAPCVToolStripMenuItem.Text = "Récupérer Contexte APCV"
        '
        'entvitale
        '
        Me.entvitale.Image = CType(resources.GetObject("entvitale.Image"), System.Drawing.Image)
        Me.entvitale.Name = "entvitale"
        Me.entvitale.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.entvitale.Size = New System.Drawing.Size(228, 22)
        Me.entvitale.Text = "Lire carte Vitale"
        '
        'entcps
        '
        Me.entcps.Image = CType(resources.GetObject("entcps.Image"), System.Drawing.Image)
        Me.entcps.Name = "entcps"
        Me.entcps.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.entcps.Size = New System.Drawing.Size(228, 22)
        Me.entcps.Text = "Lire CPS"
        '
        'mnuViewBar2
        '
        Me.mnuViewBar2.Name = "mnuViewBar2"
        Me.mnuViewBar2.Size = New System.Drawing.Size(225, 6)
        '
        'patgesOld
        '
        Me.patgesOld.Image = CType(resources.GetObject("patgesOld.Image"), System.Drawing.Image)
        Me.patgesOld.Name = "patgesOld"
        Me.patgesOld.Size = New System.Drawing.Size(228, 22)
        Me.patgesOld.Text = "&Patients"
        Me.patgesOld.Visible = False
        '
        'choipat
        '
        Me.choipat.Image = CType(resources.GetObject("choipat.Image"), System.Drawing.Image)
        Me.choipat.Name = "choipat"
        Me.choipat.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.choipat.Size = New System.Drawing.Size(228, 22)
        Me.choipat.Text = "&Choisir patient"
        '
        'mnuActesPersos
        '
        Me.mnuActesPersos.Image = CType(resources.GetObject("mnuActesPersos.Image"), System.Drawing.Image)
        Me.mnuActesPersos.Name = "mnuActesPersos"
        Me.mnuActesPersos.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.mnuActesPersos.Size = New System.Drawing.Size(228, 22)
        Me.mnuActesPersos.Text = "&Liste des actes personnels"
        Me.mnuActesPersos.Visible = False
        '
        'saidetail
        '
        Me.saidetail.Image = CType(resources.GetObject("saidetail.Image"), System.Drawing.Image)
        Me.saidetail.Name = "saidetail"
        Me.saidetail.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.saidetail.Size = New System.Drawing.Size(228, 22)
        Me.saidetail.Text = "&Saisie détaillée"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Image = CType(resources.GetObject("mnuViewRefresh.Image"), System.Drawing.Image)
        Me.mnuViewRefresh.Name = "mnuViewRefresh"
        Me.mnuViewRefresh.Size = New System.Drawing.Size(228, 22)
        Me.mnuViewRefresh.Text = "&Reinitialiser"
        Me.mnuViewRefresh.Visible = False
        '
        'affreg
        '
        Me.affreg.Image = CType(resources.GetObject("affreg.Image"), System.Drawing.Image)
        Me.affreg.Name = "affreg"
        Me.affreg.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.affreg.Size = New System.Drawing.Size(228, 22)
        Me.affreg.Text = "&Règlements feuille"
        '
        'mnuViewBar3
        '
        Me.mnuViewBar3.Name = "mnuViewBar3"
        Me.mnuViewBar3.Size = New System.Drawing.Size(225, 6)
        '
        'rendu
        '
        Me.rendu.Enabled = False
        Me.rendu.Name = "rendu"
        Me.rendu.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F11), System.Windows.Forms.Keys)
        Me.rendu.Size = New System.Drawing.Size(228, 22)
        Me.rendu.Text = "Rendu de monnaie"
        '
        'mnuCB
        '
        Me.mnuCB.Image = CType(resources.GetObject("mnuCB.Image"), System.Drawing.Image)
        Me.mnuCB.Name = "mnuCB"
        Me.mnuCB.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.mnuCB.Size = New System.Drawing.Size(228, 22)
        Me.mnuCB.Text = "Paiement Carte &Bancaire"
        '
        'modreg
        '
        Me.modreg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.modreg0, Me.modreg6, Me.modreg7})
        Me.modreg.Name = "modreg"
        Me.modreg.Size = New System.Drawing.Size(228, 22)
        Me.modreg.Text = "Mode de règlement"
        '
        'modreg0
        '
        Me.modreg0.Name = "modreg0"
        Me.modreg0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.modreg0.Size = New System.Drawing.Size(164, 22)
        Me.modreg0.Text = "Espèces "
        '
        'modreg6
        '
        Me.modreg6.Name = "modreg6"
        Me.modreg6.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.modreg6.Size = New System.Drawing.Size(164, 22)
        Me.modreg6.Text = "Chèque "
        '
        'modreg7
        '
        Me.modreg7.Name = "modreg7"
        Me.modreg7.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
        Me.modreg7.Size = New System.Drawing.Size(164, 22)
        Me.modreg7.Text = "CB"
        '
        'mnuTr
        '
        Me.mnuTr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.trSign, Me.sep2, Me.trDep, Me.mnuTransfert, Me.trArr, Me.sep3, Me.trErrTrans})
        Me.mnuTr.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuTr.Name = "mnuTr"
        Me.mnuTr.Size = New System.Drawing.Size(88, 20)
        Me.mnuTr.Text = "&Transmission"
        '
        'trSign
        '
        Me.trSign.Image = CType(resources.GetObject("trSign.Image"), System.Drawing.Image)
        Me.trSign.Name = "trSign"
        Me.trSign.Size = New System.Drawing.Size(242, 22)
        Me.trSign.Text = "&Préparation des feuilles de soins"
        '
        'sep2
        '
        Me.sep2.Name = "sep2"
        Me.sep2.Size = New System.Drawing.Size(239, 6)
        '
        'trDep
        '
        Me.trDep.Image = CType(resources.GetObject("trDep.Image"), System.Drawing.Image)
        Me.trDep.Name = "trDep"
        Me.trDep.Size = New System.Drawing.Size(242, 22)
        Me.trDep.Text = "Corbeille &Départ"
        '
        'mnuTransfert
        '
        Me.mnuTransfert.Image = CType(resources.GetObject("mnuTransfert.Image"), System.Drawing.Image)
        Me.mnuTransfert.Name = "mnuTransfert"
        Me.mnuTransfert.Size = New System.Drawing.Size(242, 22)
        Me.mnuTransfert.Text = "&Transmettre maintenant"
        '
        'trArr
        '
        Me.trArr.Image = CType(resources.GetObject("trArr.Image"), System.Drawing.Image)
        Me.trArr.Name = "trArr"
        Me.trArr.Size = New System.Drawing.Size(242, 22)
        Me.trArr.Text = "Corbeille &Arrivée"
        '
        'sep3
        '
        Me.sep3.Name = "sep3"
        Me.sep3.Size = New System.Drawing.Size(239, 6)
        '
        'trErrTrans
        '
        Me.trErrTrans.Image = CType(resources.GetObject("trErrTrans.Image"), System.Drawing.Image)
        Me.trErrTrans.Name = "trErrTrans"
        Me.trErrTrans.Size = New System.Drawing.Size(242, 22)
        Me.trErrTrans.Text = "E&rreurs de Traitement"
        '
        'mnuGestion
        '
        Me.mnuGestion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestionDesPatientsClinadentToolStripMenuItem, Me.bonexam, Me.mgbordord, Me.teleAM, Me.mgeshri, Me.mgesdmt, Me.mnucertif, Me.gtierspayants, Me.gactesmedicaux, Me.greglements, Me.gfds, Me.mnuDRE, Me.mnuderrecu, Me.ToolStripMenuItem1, Me.mhistofac})
        Me.mnuGestion.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuGestion.Name = "mnuGestion"
        Me.mnuGestion.Size = New System.Drawing.Size(59, 20)
        Me.mnuGestion.Text = "&Gestion"
        '
        'GestionDesPatientsClinadentToolStripMenuItem
        '
        Me.GestionDesPatientsClinadentToolStripMenuItem.Name = "GestionDesPatientsClinadentToolStripMenuItem"
        Me.GestionDesPatientsClinadentToolStripMenuItem.Size = New System.Drawing.Size(361, 22)
        Me.GestionDesPatientsClinadentToolStripMenuItem.Text = "Gestion des Patients Clinadent"
        Me.GestionDesPatientsClinadentToolStripMenuItem.Visible = False
        '
        'bonexam
        '
        Me.bonexam.Name = "bonexam"
        Me.bonexam.Size = New System.Drawing.Size(361, 22)
        Me.bonexam.Text = "&Bon d'examen"
        '
        'mgbordord
        '
        Me.mgbordord.Name = "mgbordord"
        Me.mgbordord.Size = New System.Drawing.Size(361, 22)
        Me.mgbordord.Text = "Edition bordereau accompagnement des ordonnances"
        '
        'teleAM
        '
        Me.teleAM.Name = "teleAM"
        Me.teleAM.Size = New System.Drawing.Size(361, 22)
        Me.teleAM.Text = "Accès aux téléservices Assurance Maladie"
        '
        'mgeshri
        '
        Me.mgeshri.Name = "mgeshri"
        Me.mgeshri.Size = New System.Drawing.Size(361, 22)
        Me.mgeshri.Text = "Historique des remboursements"
        '
        'mgesdmt
        '
        Me.mgesdmt.Name = "mgesdmt"
        Me.mgesdmt.Size = New System.Drawing.Size(361, 22)
        Me.mgesdmt.Text = "Déclaration médecin traitant"
        '
        'mnucertif
        '
        Me.mnucertif.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu12040, Me.mnu12041})
        Me.mnucertif.Name = "mnucertif"
        Me.mnucertif.Size = New System.Drawing.Size(361, 22)
        Me.mnucertif.Text = "Ententes préalables et autres états"
        '
        'mnu12040
        '
        Me.mnu12040.Name = "mnu12040"
        Me.mnu12040.Size = New System.Drawing.Size(185, 22)
        Me.mnu12040.Text = "Accord préalable AM"
        '
        'mnu12041
        '
        Me.mnu12041.Name = "mnu12041"
        Me.mnu12041.Size = New System.Drawing.Size(185, 22)
        Me.mnu12041.Text = "Accord préalable AT"
        '
        'gtierspayants
        '
        Me.gtierspayants.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.gtiersarecevoir, Me.gretoursTP, Me.gretoursreg, Me.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem, Me.TableauDesVirementsToolStripMenuItem})
        Me.gtierspayants.Name = "gtierspayants"
        Me.gtierspayants.Size = New System.Drawing.Size(361, 22)
        Me.gtierspayants.Text = "&Tiers payants"
        '
        'gtiersarecevoir
        '
        Me.gtiersarecevoir.Name = "gtiersarecevoir"
        Me.gtiersarecevoir.Size = New System.Drawing.Size(330, 22)
        Me.gtiersarecevoir.Text = "&Tiers payants à recevoir"
        '
        'gretoursTP
        '
        Me.gretoursTP.Name = "gretoursTP"
        Me.gretoursTP.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.gretoursTP.Size = New System.Drawing.Size(330, 22)
        Me.gretoursTP.Text = "&Gestion des retours / feuilles"
        '
        'gretoursreg
        '
        Me.gretoursreg.Name = "gretoursreg"
        Me.gretoursreg.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.gretoursreg.Size = New System.Drawing.Size(330, 22)
        Me.gretoursreg.Text = "Gestion des retours / règlements"
        '
        'TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem
        '
        Me.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem.Name = "TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem"
        Me.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem.Size = New System.Drawing.Size(330, 22)
        Me.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem.Text = "Tableau de suivi des facturations en tiers payants"
        '
        'TableauDesVirementsToolStripMenuItem
        '
        Me.TableauDesVirementsToolStripMenuItem.Name = "TableauDesVirementsToolStripMenuItem"
        Me.TableauDesVirementsToolStripMenuItem.Size = New System.Drawing.Size(330, 22)
        Me.TableauDesVirementsToolStripMenuItem.Text = "Tableau des virements"
        '
        'gactesmedicaux
        '
        Me.gactesmedicaux.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.gstatactes})
        Me.gactesmedicaux.Name = "gactesmedicaux"
        Me.gactesmedicaux.Size = New System.Drawing.Size(361, 22)
        Me.gactesmedicaux.Text = "&Actes médicaux"
        '
        'gstatactes
        '
        Me.gstatactes.Name = "gstatactes"
        Me.gstatactes.Size = New System.Drawing.Size(218, 22)
        Me.gstatactes.Text = "&Statistiques actes médicaux"
        '
        'greglements
        '
        Me.greglements.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.getatrecettes, Me.gremiseenbanque})
        Me.greglements.Name = "greglements"
        Me.greglements.Size = New System.Drawing.Size(361, 22)
        Me.greglements.Text = "&Règlements"
        '
        'getatrecettes
        '
        Me.getatrecettes.Enabled = False
        Me.getatrecettes.Name = "getatrecettes"
        Me.getatrecettes.Size = New System.Drawing.Size(171, 22)
        Me.getatrecettes.Text = "&Etat des recettes"
        '
        'gremiseenbanque
        '
        Me.gremiseenbanque.Name = "gremiseenbanque"
        Me.gremiseenbanque.Size = New System.Drawing.Size(171, 22)
        Me.gremiseenbanque.Text = "&Remise en banque"
        '
        'gfds
        '
        Me.gfds.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.reeditfse, Me.gesfds})
        Me.gfds.Name = "gfds"
        Me.gfds.Size = New System.Drawing.Size(361, 22)
        Me.gfds.Text = "&Feuilles de soins"
        '
        'reeditfse
        '
        Me.reeditfse.Name = "reeditfse"
        Me.reeditfse.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.reeditfse.Size = New System.Drawing.Size(263, 22)
        Me.reeditfse.Text = "&Copie Feuille de soin"
        '
        'gesfds
        '
        Me.gesfds.Name = "gesfds"
        Me.gesfds.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.gesfds.Size = New System.Drawing.Size(263, 22)
        Me.gesfds.Text = "&Gestion des feuilles de soins"
        '
        'mnuDRE
        '
        Me.mnuDRE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DRErecann})
        Me.mnuDRE.Name = "mnuDRE"
        Me.mnuDRE.Size = New System.Drawing.Size(361, 22)
        Me.mnuDRE.Text = "DRE"
        Me.mnuDRE.Visible = False
        '
        'DRErecann
        '
        Me.DRErecann.Name = "DRErecann"
        Me.DRErecann.Size = New System.Drawing.Size(165, 22)
        Me.DRErecann.Text = "DRE d'annulation"
        '
        'mnuderrecu
        '
        Me.mnuderrecu.Name = "mnuderrecu"
        Me.mnuderrecu.Size = New System.Drawing.Size(361, 22)
        Me.mnuderrecu.Text = "&Visualisation du dernier reçu"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(361, 22)
        Me.ToolStripMenuItem1.Text = "Impression du dernier reçu sur imprimante par défaut"
        '
        'mhistofac
        '
        Me.mhistofac.Name = "mhistofac"
        Me.mhistofac.Size = New System.Drawing.Size(361, 22)
        Me.mhistofac.Text = "Historique de facturation TransCAM"
        '
        'parametres
        '
        Me.parametres.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewOptions, Me.sep27, Me.paramtrans, Me.loadlect, Me.mnuSepar22, Me.createacte, Me.createacteccam, Me.mnuparregroup, Me.mnuCCAM, Me.mnuWindowBar2, Me.meffse, Me.testTLB, Me.apprad, Me.partabspe, Me.organis0, Me.partables, Me.majmutx, Me.parc0, Me.cpmaj, Me.partabdiv, Me.obsoleterat, Me.rcouvAT, Me.parmodele, Me.tarifsss, Me.tarperso, Me.tnatb})
        Me.parametres.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.parametres.Name = "parametres"
        Me.parametres.Size = New System.Drawing.Size(78, 20)
        Me.parametres.Text = "&Paramètres"
        '
        'mnuViewOptions
        '
        Me.mnuViewOptions.Image = CType(resources.GetObject("mnuViewOptions.Image"), System.Drawing.Image)
        Me.mnuViewOptions.Name = "mnuViewOptions"
        Me.mnuViewOptions.Size = New System.Drawing.Size(380, 22)
        Me.mnuViewOptions.Text = "&Options..."
        '
        'sep27
        '
        Me.sep27.Name = "sep27"
        Me.sep27.Size = New System.Drawing.Size(377, 6)
        '
        'paramtrans
        '
        Me.paramtrans.Image = CType(resources.GetObject("paramtrans.Image"), System.Drawing.Image)
        Me.paramtrans.Name = "paramtrans"
        Me.paramtrans.Size = New System.Drawing.Size(380, 22)
        Me.paramtrans.Text = "&Transmission..."
        '
        'loadlect
        '
        Me.loadlect.Image = CType(resources.GetObject("loadlect.Image"), System.Drawing.Image)
        Me.loadlect.Name = "loadlect"
        Me.loadlect.Size = New System.Drawing.Size(380, 22)
        Me.loadlect.Text = "&Lecteur SESAM-Vitale..."
        '
        'mnuSepar22
        '
        Me.mnuSepar22.Name = "mnuSepar22"
        Me.mnuSepar22.Size = New System.Drawing.Size(377, 6)
        '
        'createacte
        '
        Me.createacte.Name = "createacte"
        Me.createacte.Size = New System.Drawing.Size(380, 22)
        Me.createacte.Text = "Création/Mise à jour express d'actes NGAP"
        '
        'createacteccam
        '
        Me.createacteccam.Name = "createacteccam"
        Me.createacteccam.Size = New System.Drawing.Size(380, 22)
        Me.createacteccam.Text = "Création/Mise à jour express d'actes CCAM"
        '
        'mnuparregroup
        '
        Me.mnuparregroup.Name = "mnuparregroup"
        Me.mnuparregroup.Size = New System.Drawing.Size(380, 22)
        Me.mnuparregroup.Text = "Paramètres codes regroupement CCAM (T1BIS, 4BIS, 7BIS)"
        '
        'mnuCCAM
        '
        Me.mnuCCAM.Name = "mnuCCAM"
        Me.mnuCCAM.Size = New System.Drawing.Size(380, 22)
        Me.mnuCCAM.Text = "Référentiel CCAM..."
        '
        'mnuWindowBar2
        '
        Me.mnuWindowBar2.Name = "mnuWindowBar2"
        Me.mnuWindowBar2.Size = New System.Drawing.Size(377, 6)
        '
        'meffse
        '
        Me.meffse.Name = "meffse"
        Me.meffse.Size = New System.Drawing.Size(380, 22)
        Me.meffse.Text = "&Mise en forme FSE"
        Me.meffse.Visible = False
        '
        'testTLB
        '
        Me.testTLB.Name = "testTLB"
        Me.testTLB.Size = New System.Drawing.Size(380, 22)
        Me.testTLB.Text = "Tests TLB"
        Me.testTLB.Visible = False
        '
        'apprad
        '
        Me.apprad.Name = "apprad"
        Me.apprad.Size = New System.Drawing.Size(380, 22)
        Me.apprad.Text = "&Appareils de radiologie/scanner/IRM..."
        '
        'partabspe
        '
        Me.partabspe.Name = "partabspe"
        Me.partabspe.Size = New System.Drawing.Size(380, 22)
        Me.partabspe.Text = "&Spécialites "
        '
        'organis0
        '
        Me.organis0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.organis, Me.organisf, Me.importorgadest, Me.importtts, Me.typd0})
        Me.organis0.Name = "organis0"
        Me.organis0.Size = New System.Drawing.Size(380, 22)
        Me.organis0.Text = "&Organismes destinataires"
        '
        'organis
        '
        Me.organis.Name = "organis"
        Me.organis.Size = New System.Drawing.Size(371, 22)
        Me.organis.Text = "&Mise à jour des Organismes destinataires"
        '
        'organisf
        '
        Me.organisf.Name = "organisf"
        Me.organisf.Size = New System.Drawing.Size(371, 22)
        Me.organisf.Text = "&Importation base de référence"
        '
        'importorgadest
        '
        Me.importorgadest.Name = "importorgadest"
        Me.importorgadest.Size = New System.Drawing.Size(371, 22)
        Me.importorgadest.Text = "Importer table GIE orgadest.csv"
        '
        'importtts
        '
        Me.importtts.Name = "importtts"
        Me.importtts.Size = New System.Drawing.Size(371, 22)
        Me.importtts.Text = "Télécharger la table lors de la prochaine télétransmission"
        '
        'typd0
        '
        Me.typd0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtypd, Me.importtypd})
        Me.typd0.Name = "typd0"
        Me.typd0.Size = New System.Drawing.Size(371, 22)
        Me.typd0.Text = "Types de destinataires"
        '
        'majtypd
        '
        Me.majtypd.Name = "majtypd"
        Me.majtypd.Size = New System.Drawing.Size(269, 22)
        Me.majtypd.Text = "Mise à jour des types de destinataires"
        '
        'importtypd
        '
        Me.importtypd.Name = "importtypd"
        Me.importtypd.Size = New System.Drawing.Size(269, 22)
        Me.importtypd.Text = "Importation base de référence"
        '
        'partables
        '
        Me.partables.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.modregl, Me.banqmed, Me.majbp, Me.correspAgc})
        Me.partables.Name = "partables"
        Me.partables.Size = New System.Drawing.Size(380, 22)
        Me.partables.Text = "&Comptabilité"
        '
        'modregl
        '
        Me.modregl.Name = "modregl"
        Me.modregl.Size = New System.Drawing.Size(203, 22)
        Me.modregl.Text = "&Modes règlement"
        '
        'banqmed
        '
        Me.banqmed.Name = "banqmed"
        Me.banqmed.Size = New System.Drawing.Size(203, 22)
        Me.banqmed.Text = "&Banque médecin"
        '
        'majbp
        '
        Me.majbp.Name = "majbp"
        Me.majbp.Size = New System.Drawing.Size(203, 22)
        Me.majbp.Text = "Banques &Patients"
        '
        'correspAgc
        '
        Me.correspAgc.Name = "correspAgc"
        Me.correspAgc.Size = New System.Drawing.Size(203, 22)
        Me.correspAgc.Text = "Correspondance Ag2035"
        '
        'majmutx
        '
        Me.majmutx.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConvDisplay, Me.convconvmut, Me.majtrmut, Me.majtcmut, Me.majtcs})
        Me.majmutx.Name = "majmutx"
        Me.majmutx.Size = New System.Drawing.Size(380, 22)
        Me.majmutx.Text = "Conventions complémentaires / M&utuelles"
        '
        'mnuConvDisplay
        '
        Me.mnuConvDisplay.Name = "mnuConvDisplay"
        Me.mnuConvDisplay.Size = New System.Drawing.Size(420, 22)
        Me.mnuConvDisplay.Text = "Procédures de mise à jour automatique des tables de conventions"
        '
        'convconvmut
        '
        Me.convconvmut.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majconv, Me.majmut, Me.impmut, Me.impcompgie})
        Me.convconvmut.Name = "convconvmut"
        Me.convconvmut.Size = New System.Drawing.Size(420, 22)
        Me.convconvmut.Text = "Conventions complémentaires"
        '
        'majconv
        '
        Me.majconv.Name = "majconv"
        Me.majconv.Size = New System.Drawing.Size(345, 22)
        Me.majconv.Text = "Mise à jour table des conventions complémentaires"
        '
        'majmut
        '
        Me.majmut.Name = "majmut"
        Me.majmut.Size = New System.Drawing.Size(345, 22)
        Me.majmut.Text = "Mise à jour table mutuelles et complémentaires"
        '
        'impmut
        '
        Me.impmut.Name = "impmut"
        Me.impmut.Size = New System.Drawing.Size(345, 22)
        Me.impmut.Text = "Importation base de référence"
        '
        'impcompgie
        '
        Me.impcompgie.Name = "impcompgie"
        Me.impcompgie.Size = New System.Drawing.Size(345, 22)
        Me.impcompgie.Text = "Importer table du GIE au format CSV"
        '
        'majtrmut
        '
        Me.majtrmut.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtrmutM, Me.majtrmuti, Me.impregroupgie})
        Me.majtrmut.Name = "majtrmut"
        Me.majtrmut.Size = New System.Drawing.Size(420, 22)
        Me.majtrmut.Text = "Table des regroupements AMC"
        '
        'majtrmutM
        '
        Me.majtrmutM.Name = "majtrmutM"
        Me.majtrmutM.Size = New System.Drawing.Size(296, 22)
        Me.majtrmutM.Text = "Mise à jour table des regroupements AMC"
        '
        'majtrmuti
        '
        Me.majtrmuti.Name = "majtrmuti"
        Me.majtrmuti.Size = New System.Drawing.Size(296, 22)
        Me.majtrmuti.Text = "Importation base de référence"
        '
        'impregroupgie
        '
        Me.impregroupgie.Name = "impregroupgie"
        Me.impregroupgie.Size = New System.Drawing.Size(296, 22)
        Me.impregroupgie.Text = "Importer table du GIE au format CSV"
        '
        'majtcmut
        '
        Me.majtcmut.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtcmutM, Me.majtcmuti, Me.impcorrespgie})
        Me.majtcmut.Name = "majtcmut"
        Me.majtcmut.Size = New System.Drawing.Size(420, 22)
        Me.majtcmut.Text = "Table de correspondance Mutuelles"
        '
        'majtcmutM
        '
        Me.majtcmutM.Name = "majtcmutM"
        Me.majtcmutM.Size = New System.Drawing.Size(320, 22)
        Me.majtcmutM.Text = "Mise à jour table de correspondance Mutuelles"
        '
        'majtcmuti
        '
        Me.majtcmuti.Name = "majtcmuti"
        Me.majtcmuti.Size = New System.Drawing.Size(320, 22)
        Me.majtcmuti.Text = "Importation base de référence"
        '
        'impcorrespgie
        '
        Me.impcorrespgie.Name = "impcorrespgie"
        Me.impcorrespgie.Size = New System.Drawing.Size(320, 22)
        Me.impcorrespgie.Text = "Importer table du GIE au format CSV"
        '
        'majtcs
        '
        Me.majtcs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtcsm, Me.majtcsi, Me.impcsgie})
        Me.majtcs.Enabled = False
        Me.majtcs.Name = "majtcs"
        Me.majtcs.Size = New System.Drawing.Size(420, 22)
        Me.majtcs.Text = "Table des centres de service"
        '
        'majtcsm
        '
        Me.majtcsm.Name = "majtcsm"
        Me.majtcsm.Size = New System.Drawing.Size(278, 22)
        Me.majtcsm.Text = "Mise à jour table des centres de service"
        '
        'majtcsi
        '
        Me.majtcsi.Name = "majtcsi"
        Me.majtcsi.Size = New System.Drawing.Size(278, 22)
        Me.majtcsi.Text = "Importation base de référence"
        '
        'impcsgie
        '
        Me.impcsgie.Name = "impcsgie"
        Me.impcsgie.Size = New System.Drawing.Size(278, 22)
        Me.impcsgie.Text = "Importer table du GIE au format CSV"
        '
        'parc0
        '
        Me.parc0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.parcoudimtau, Me.parcprestaexcl, Me.parcspeexcl, Me.parcsituexcl, Me.parcnatsoinexcl, Me.parcouads, Me.parcouurg, Me.mnucompmajocoor})
        Me.parc0.Name = "parc0"
        Me.parc0.Size = New System.Drawing.Size(380, 22)
        Me.parc0.Text = "Parcours de soins"
        '
        'parcoudimtau
        '
        Me.parcoudimtau.Name = "parcoudimtau"
        Me.parcoudimtau.Size = New System.Drawing.Size(404, 22)
        Me.parcoudimtau.Text = "Diminution de taux hors parcours (T14)"
        '
        'parcprestaexcl
        '
        Me.parcprestaexcl.Name = "parcprestaexcl"
        Me.parcprestaexcl.Size = New System.Drawing.Size(404, 22)
        Me.parcprestaexcl.Text = "Prestations soumises à majoration T.M. (T14.1)"
        '
        'parcspeexcl
        '
        Me.parcspeexcl.Name = "parcspeexcl"
        Me.parcspeexcl.Size = New System.Drawing.Size(404, 22)
        Me.parcspeexcl.Text = "Spécialités exclues et contextes particuliers (T15.1,T16.X,T18)"
        '
        'parcsituexcl
        '
        Me.parcsituexcl.Name = "parcsituexcl"
        Me.parcsituexcl.Size = New System.Drawing.Size(404, 22)
        Me.parcsituexcl.Text = "Situations bénéficiaires exclues (T15.2)"
        '
        'parcnatsoinexcl
        '
        Me.parcnatsoinexcl.Name = "parcnatsoinexcl"
        Me.parcnatsoinexcl.Size = New System.Drawing.Size(404, 22)
        Me.parcnatsoinexcl.Text = "Natures des soins exclues (T15.3)"
        '
        'parcouads
        '
        Me.parcouads.Name = "parcouads"
        Me.parcouads.Size = New System.Drawing.Size(404, 22)
        Me.parcouads.Text = "Dépassements possibles selon le contexte (A0T2 T2BIS)"
        '
        'parcouurg
        '
        Me.parcouurg.Name = "parcouurg"
        Me.parcouurg.Size = New System.Drawing.Size(404, 22)
        Me.parcouurg.Text = "Prestations contexte urgence (T5BIS)"
        '
        'mnucompmajocoor
        '
        Me.mnucompmajocoor.Name = "mnucompmajocoor"
        Me.mnucompmajocoor.Size = New System.Drawing.Size(404, 22)
        Me.mnucompmajocoor.Text = "Compatibilité majorations coordination selon le contexte (T17)"
        '
        'cpmaj
        '
        Me.cpmaj.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majcp, Me.majrefcp, Me.compcp, Me.asp, Me.majepp0, Me.coben, Me.MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem, Me.AjoutActesTéléconsultationToolStripMenuItem, Me.MajActesMayotteToolStripMenuItem})
        Me.cpmaj.Name = "cpmaj"
        Me.cpmaj.Size = New System.Drawing.Size(380, 22)
        Me.cpmaj.Text = "&Codes prestations"
        '
        'majcp
        '
        Me.majcp.Name = "majcp"
        Me.majcp.Size = New System.Drawing.Size(302, 22)
        Me.majcp.Text = "Mise à jour Codes prestations (T1)"
        '
        'majrefcp
        '
        Me.majrefcp.Name = "majrefcp"
        Me.majrefcp.Size = New System.Drawing.Size(302, 22)
        Me.majrefcp.Text = "Importation base de référence"
        '
        'compcp
        '
        Me.compcp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majcomp, Me.impcompcp})
        Me.compcp.Name = "compcp"
        Me.compcp.Size = New System.Drawing.Size(302, 22)
        Me.compcp.Text = "Compatiblités codes prestations (T4, T4BIS)"
        '
        'majcomp
        '
        Me.majcomp.Name = "majcomp"
        Me.majcomp.Size = New System.Drawing.Size(304, 22)
        Me.majcomp.Text = "Mise à jour Compatiblités codes prestations"
        '
        'impcompcp
        '
        Me.impcompcp.Name = "impcompcp"
        Me.impcompcp.Size = New System.Drawing.Size(304, 22)
        Me.impcompcp.Text = "Importation base de référence"
        '
        'asp
        '
        Me.asp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aspo})
        Me.asp.Name = "asp"
        Me.asp.Size = New System.Drawing.Size(302, 22)
        Me.asp.Text = "Associations prestations (T12)"
        '
        'aspo
        '
        Me.aspo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aspom, Me.aspoi})
        Me.aspo.Name = "aspo"
        Me.aspo.Size = New System.Drawing.Size(272, 22)
        Me.aspo.Text = "Prestations obligatoirement associées"
        '
        'aspom
        '
        Me.aspom.Name = "aspom"
        Me.aspom.Size = New System.Drawing.Size(333, 22)
        Me.aspom.Text = "Mise à jour Prestations obligatoirement associées"
        '
        'aspoi
        '
        Me.aspoi.Name = "aspoi"
        Me.aspoi.Size = New System.Drawing.Size(333, 22)
        Me.aspoi.Text = "Importation base de référence"
        '
        'majepp0
        '
        Me.majepp0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majepp, Me.majeppi})
        Me.majepp0.Name = "majepp0"
        Me.majepp0.Size = New System.Drawing.Size(302, 22)
        Me.majepp0.Text = "Ententes préalables/presta (T6)"
        '
        'majepp
        '
        Me.majepp.Name = "majepp"
        Me.majepp.Size = New System.Drawing.Size(273, 22)
        Me.majepp.Text = "Mise à jour ententes préalables/presta"
        '
        'majeppi
        '
        Me.majeppi.Name = "majeppi"
        Me.majeppi.Size = New System.Drawing.Size(273, 22)
        Me.majeppi.Text = "Importation base de référence"
        '
        'coben
        '
        Me.coben.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majcompben, Me.impcoben})
        Me.coben.Name = "coben"
        Me.coben.Size = New System.Drawing.Size(302, 22)
        Me.coben.Text = "Compatibilité bénéficiaire prestations (T3)"
        '
        'majcompben
        '
        Me.majcompben.Name = "majcompben"
        Me.majcompben.Size = New System.Drawing.Size(332, 22)
        Me.majcompben.Text = "Mise à jour Compatibilité bénéficiaire prestations"
        '
        'impcoben
        '
        Me.impcoben.Name = "impcoben"
        Me.impcoben.Size = New System.Drawing.Size(332, 22)
        Me.impcoben.Text = "Importation base de référence"
        '
        'MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem
        '
        Me.MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem.Name = "MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem"
        Me.MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem.Text = "Mise à jour des actes jusqu'au 1er Juin 2018"
        '
        'AjoutActesTéléconsultationToolStripMenuItem
        '
        Me.AjoutActesTéléconsultationToolStripMenuItem.Name = "AjoutActesTéléconsultationToolStripMenuItem"
        Me.AjoutActesTéléconsultationToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.AjoutActesTéléconsultationToolStripMenuItem.Text = "Ajout actes Téléconsultation"
        '
        'MajActesMayotteToolStripMenuItem
        '
        Me.MajActesMayotteToolStripMenuItem.Name = "MajActesMayotteToolStripMenuItem"
        Me.MajActesMayotteToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.MajActesMayotteToolStripMenuItem.Text = "Maj Actes Mayotte"
        '
        'partabdiv
        '
        Me.partabdiv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.jourferie, Me.mnu_numlot, Me.impconff, Me.tbdivmt})
        Me.partabdiv.Name = "partabdiv"
        Me.partabdiv.Size = New System.Drawing.Size(380, 22)
        Me.partabdiv.Text = "Tables &Diverses"
        '
        'jourferie
        '
        Me.jourferie.Name = "jourferie"
        Me.jourferie.Size = New System.Drawing.Size(240, 22)
        Me.jourferie.Text = "Jours Fériés"
        '
        'mnu_numlot
        '
        Me.mnu_numlot.Name = "mnu_numlot"
        Me.mnu_numlot.Size = New System.Drawing.Size(240, 22)
        Me.mnu_numlot.Text = "&Numérotation des lots"
        '
        'impconff
        '
        Me.impconff.Name = "impconff"
        Me.impconff.Size = New System.Drawing.Size(240, 22)
        Me.impconff.Text = "Importer une table de confreres"
        '
        'tbdivmt
        '
        Me.tbdivmt.Name = "tbdivmt"
        Me.tbdivmt.Size = New System.Drawing.Size(240, 22)
        Me.tbdivmt.Text = "Médecins traitants"
        '
        'obsoleterat
        '
        Me.obsoleterat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ratM, Me.ratI})
        Me.obsoleterat.Enabled = False
        Me.obsoleterat.Name = "obsoleterat"
        Me.obsoleterat.Size = New System.Drawing.Size(380, 22)
        Me.obsoleterat.Text = "RisquesAT (T11.1)"
        Me.obsoleterat.Visible = False
        '
        'ratM
        '
        Me.ratM.Name = "ratM"
        Me.ratM.Size = New System.Drawing.Size(305, 22)
        Me.ratM.Text = "Mise à jour de la table des compatibilités AT"
        '
        'ratI
        '
        Me.ratI.Name = "ratI"
        Me.ratI.Size = New System.Drawing.Size(305, 22)
        Me.ratI.Text = "Importation base de référence"
        '
        'rcouvAT
        '
        Me.rcouvAT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.rcouvATM, Me.rcouvATI})
        Me.rcouvAT.Name = "rcouvAT"
        Me.rcouvAT.Size = New System.Drawing.Size(380, 22)
        Me.rcouvAT.Text = "Régimes couverts AT (T11.2,3,4)"
        '
        'rcouvATM
        '
        Me.rcouvATM.Name = "rcouvATM"
        Me.rcouvATM.Size = New System.Drawing.Size(272, 22)
        Me.rcouvATM.Text = "Mise à jour de la table des régimes AT"
        '
        'rcouvATI
        '
        Me.rcouvATI.Name = "rcouvATI"
        Me.rcouvATI.Size = New System.Drawing.Size(272, 22)
        Me.rcouvATI.Text = "Importation base de référence"
        '
        'parmodele
        '
        Me.parmodele.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.parmodep, Me.parmodentam, Me.parmodentAT, Me.parmodrecu, Me.parmodbe})
        Me.parmodele.Name = "parmodele"
        Me.parmodele.Size = New System.Drawing.Size(380, 22)
        Me.parmodele.Text = "Modèles"
        '
        'parmodep
        '
        Me.parmodep.Name = "parmodep"
        Me.parmodep.Size = New System.Drawing.Size(216, 22)
        Me.parmodep.Text = "&Entente préalable ancienne"
        '
        'parmodentam
        '
        Me.parmodentam.Name = "parmodentam"
        Me.parmodentam.Size = New System.Drawing.Size(216, 22)
        Me.parmodentam.Text = "Entente préalable AM"
        '
        'parmodentAT
        '
        Me.parmodentAT.Name = "parmodentAT"
        Me.parmodentAT.Size = New System.Drawing.Size(216, 22)
        Me.parmodentAT.Text = "Entente préalable AT"
        '
        'parmodrecu
        '
        Me.parmodrecu.Name = "parmodrecu"
        Me.parmodrecu.Size = New System.Drawing.Size(216, 22)
        Me.parmodrecu.Text = "&Reçus"
        '
        'parmodbe
        '
        Me.parmodbe.Name = "parmodbe"
        Me.parmodbe.Size = New System.Drawing.Size(216, 22)
        Me.parmodbe.Text = "&Bons d'examens"
        '
        'tarifsss
        '
        Me.tarifsss.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtarss, Me.imptarss, Me.taur, Me.mnuspecncf, Me.mnuprestasncf})
        Me.tarifsss.Name = "tarifsss"
        Me.tarifsss.Size = New System.Drawing.Size(380, 22)
        Me.tarifsss.Text = "Tarifs S.S."
        '
        'majtarss
        '
        Me.majtarss.Name = "majtarss"
        Me.majtarss.Size = New System.Drawing.Size(333, 22)
        Me.majtarss.Text = "Mise à jour des Tarifs &S.S."
        '
        'imptarss
        '
        Me.imptarss.Name = "imptarss"
        Me.imptarss.Size = New System.Drawing.Size(333, 22)
        Me.imptarss.Text = "Importation base de référence"
        '
        'taur
        '
        Me.taur.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtaur, Me.importbref})
        Me.taur.Name = "taur"
        Me.taur.Size = New System.Drawing.Size(333, 22)
        Me.taur.Text = "Taux remboursement SS (T8.X)"
        '
        'majtaur
        '
        Me.majtaur.Name = "majtaur"
        Me.majtaur.Size = New System.Drawing.Size(266, 22)
        Me.majtaur.Text = "Mise à jour des taux remboursement"
        '
        'importbref
        '
        Me.importbref.Name = "importbref"
        Me.importbref.Size = New System.Drawing.Size(266, 22)
        Me.importbref.Text = "Importation base de référence"
        '
        'mnuspecncf
        '
        Me.mnuspecncf.Name = "mnuspecncf"
        Me.mnuspecncf.Size = New System.Drawing.Size(333, 22)
        Me.mnuspecncf.Text = "Spécialités utilisées dans les calculs SNCF (T20.X)"
        '
        'mnuprestasncf
        '
        Me.mnuprestasncf.Name = "mnuprestasncf"
        Me.mnuprestasncf.Size = New System.Drawing.Size(333, 22)
        Me.mnuprestasncf.Text = "Prestations utilisées dans les calculs SNCF (T21.X)"
        '
        'tarperso
        '
        Me.tarperso.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtarperso, Me.mnuparlistepreso, Me.imptarperso})
        Me.tarperso.Name = "tarperso"
        Me.tarperso.Size = New System.Drawing.Size(380, 22)
        Me.tarperso.Text = "Tarifs perso&nnels"
        '
        'majtarperso
        '
        Me.majtarperso.Name = "majtarperso"
        Me.majtarperso.Size = New System.Drawing.Size(304, 22)
        Me.majtarperso.Text = "Mise à jour des Tarifs perso&nnels"
        '
        'mnuparlistepreso
        '
        Me.mnuparlistepreso.Name = "mnuparlistepreso"
        Me.mnuparlistepreso.Size = New System.Drawing.Size(304, 22)
        Me.mnuparlistepreso.Text = "Paramétrage de la liste des actes personnels"
        '
        'imptarperso
        '
        Me.imptarperso.Name = "imptarperso"
        Me.imptarperso.Size = New System.Drawing.Size(304, 22)
        Me.imptarperso.Text = "Importation base de référence"
        '
        'tnatb
        '
        Me.tnatb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.majtnb, Me.imptnb, Me.majtartnb})
        Me.tnatb.Name = "tnatb"
        Me.tnatb.Size = New System.Drawing.Size(380, 22)
        Me.tnatb.Text = "Table nationale de Biologie"
        '
        'majtnb
        '
        Me.majtnb.Name = "majtnb"
        Me.majtnb.Size = New System.Drawing.Size(212, 22)
        Me.majtnb.Text = "Mise à jour de la table"
        '
        'imptnb
        '
        Me.imptnb.Name = "imptnb"
        Me.imptnb.Size = New System.Drawing.Size(212, 22)
        Me.imptnb.Text = "Importation table nat. bio."
        '
        'majtartnb
        '
        Me.majtartnb.Name = "majtartnb"
        Me.majtartnb.Size = New System.Drawing.Size(212, 22)
        Me.majtartnb.Text = "Regénération des tarifs"
        '
        'mnuOutils
        '
        Me.mnuOutils.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurechsv, Me.purgaut, Me.mnuSep18, Me.visujournal, Me.forcer, Me.mnuSep17, Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem, Me.assinst, Me.mnufisimaj, Me.mnuDiag, Me.mnuMaint, Me.mnuSep19, Me.spe, Me.mnuDevEC, Me.testssv, Me.instcnda, Me.testtarifs, Me.generertest, Me.ChargementTablesToolStripMenuItem, Me.SimplifierPrixPrestEToolStripMenuItem})
        Me.mnuOutils.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuOutils.Name = "mnuOutils"
        Me.mnuOutils.Size = New System.Drawing.Size(50, 20)
        Me.mnuOutils.Text = "&Outils"
        '
        'mnurechsv
        '
        Me.mnurechsv.Name = "mnurechsv"
        Me.mnurechsv.Size = New System.Drawing.Size(339, 22)
        Me.mnurechsv.Text = "Rechercher un correspondant SESAM-VITALE"
        '
        'purgaut
        '
        Me.purgaut.Name = "purgaut"
        Me.purgaut.Size = New System.Drawing.Size(339, 22)
        Me.purgaut.Text = "&Purge..."
        '
        'mnuSep18
        '
        Me.mnuSep18.Name = "mnuSep18"
        Me.mnuSep18.Size = New System.Drawing.Size(336, 6)
        '
        'visujournal
        '
        Me.visujournal.Name = "visujournal"
        Me.visujournal.Size = New System.Drawing.Size(339, 22)
        Me.visujournal.Text = "Visualiser le journal des événements"
        '
        'forcer
        '
        Me.forcer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.forcerARL, Me.ForcerRSP})
        Me.forcer.Name = "forcer"
        Me.forcer.Size = New System.Drawing.Size(339, 22)
        Me.forcer.Text = "Forcer le traitement des retours"
        '
        'forcerARL
        '
        Me.forcerARL.Name = "forcerARL"
        Me.forcerARL.Size = New System.Drawing.Size(282, 22)
        Me.forcerARL.Text = "Forcer le traitement des ARL déjà traités"
        '
        'ForcerRSP
        '
        Me.ForcerRSP.Name = "ForcerRSP"
        Me.ForcerRSP.Size = New System.Drawing.Size(282, 22)
        Me.ForcerRSP.Text = "Forcer le traitement des RSP déjà traités"
        '
        'mnuSep17
        '
        Me.mnuSep17.Name = "mnuSep17"
        Me.mnuSep17.Size = New System.Drawing.Size(336, 6)
        '
        'AssistantDeMiseÀJourTransCAMToolStripMenuItem
        '
        Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem.Name = "AssistantDeMiseÀJourTransCAMToolStripMenuItem"
        Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem.Size = New System.Drawing.Size(339, 22)
        Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem.Text = "Assistant de mise à jour TransCAM"
        Me.AssistantDeMiseÀJourTransCAMToolStripMenuItem.Visible = False
        '
        'assinst
        '
        Me.assinst.Name = "assinst"
        Me.assinst.Size = New System.Drawing.Size(339, 22)
        Me.assinst.Text = "Assistant d'&installation TransCAM (TCinst)"
        Me.assinst.Visible = False
        '
        'mnufisimaj
        '
        Me.mnufisimaj.Name = "mnufisimaj"
        Me.mnufisimaj.Size = New System.Drawing.Size(339, 22)
        Me.mnufisimaj.Text = "Assistant de mise à jour TransCAM (FISImaj)"
        Me.mnufisimaj.Visible = False
        '
        'mnuDiag
        '
        Me.mnuDiag.Image = CType(resources.GetObject("mnuDiag.Image"), System.Drawing.Image)
        Me.mnuDiag.Name = "mnuDiag"
        Me.mnuDiag.Size = New System.Drawing.Size(339, 22)
        Me.mnuDiag.Text = "Outil de diagnostic"
        '
        'mnuMaint
        '
        Me.mnuMaint.Image = CType(resources.GetObject("mnuMaint.Image"), System.Drawing.Image)
        Me.mnuMaint.Name = "mnuMaint"
        Me.mnuMaint.Size = New System.Drawing.Size(339, 22)
        Me.mnuMaint.Text = "Outil de maintenance (TCmaint)"
        '
        'mnuSep19
        '
        Me.mnuSep19.Name = "mnuSep19"
        Me.mnuSep19.Size = New System.Drawing.Size(336, 6)
        '
        'spe
        '
        Me.spe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mdecalage, Me.mnutcini, Me.mnuccamreindex, Me.mnuexpfact, Me.mnuexpb2, Me.mnuAnalyseMemoire, Me.mnuVerifTarifsPersos, Me.MettreAJourTLAToolStripMenuItem, Me.RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem, Me.VisualiserLesARLSCORNonRapprochésToolStripMenuItem})
        Me.spe.Name = "spe"
        Me.spe.Size = New System.Drawing.Size(339, 22)
        Me.spe.Text = "Spécial"
        '
        'mdecalage
        '
        Me.mdecalage.Name = "mdecalage"
        Me.mdecalage.Size = New System.Drawing.Size(415, 22)
        Me.mdecalage.Text = "Décalage numero de facture"
        '
        'mnutcini
        '
        Me.mnutcini.Name = "mnutcini"
        Me.mnutcini.Size = New System.Drawing.Size(415, 22)
        Me.mnutcini.Text = "Récupérer le dernier transcam.ini sauvegardé lors de l'installation"
        '
        'mnuccamreindex
        '
        Me.mnuccamreindex.Name = "mnuccamreindex"
        Me.mnuccamreindex.Size = New System.Drawing.Size(415, 22)
        Me.mnuccamreindex.Text = "Réindexation du référentiel CCAM"
        '
        'mnuexpfact
        '
        Me.mnuexpfact.Name = "mnuexpfact"
        Me.mnuexpfact.Size = New System.Drawing.Size(415, 22)
        Me.mnuexpfact.Text = "Exporter les groupes d'une facture"
        '
        'mnuexpb2
        '
        Me.mnuexpb2.Name = "mnuexpb2"
        Me.mnuexpb2.Size = New System.Drawing.Size(415, 22)
        Me.mnuexpb2.Text = "Exporter les groupes B2 d'une facture"
        '
        'mnuAnalyseMemoire
        '
        Me.mnuAnalyseMemoire.Name = "mnuAnalyseMemoire"
        Me.mnuAnalyseMemoire.Size = New System.Drawing.Size(415, 22)
        Me.mnuAnalyseMemoire.Text = "Vidage mémoire de la facture"
        '
        'mnuVerifTarifsPersos
        '
        Me.mnuVerifTarifsPersos.Name = "mnuVerifTarifsPersos"
        Me.mnuVerifTarifsPersos.Size = New System.Drawing.Size(415, 22)
        Me.mnuVerifTarifsPersos.Text = "Vérifier les tarifs personnels (Addendum v2Bis)"
        Me.mnuVerifTarifsPersos.Visible = False
        '
        'MettreAJourTLAToolStripMenuItem
        '
        Me.MettreAJourTLAToolStripMenuItem.Name = "MettreAJourTLAToolStripMenuItem"
        Me.MettreAJourTLAToolStripMenuItem.Size = New System.Drawing.Size(415, 22)
        Me.MettreAJourTLAToolStripMenuItem.Text = "Mettre A jour TLA"
        '
        'RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem
        '
        Me.RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem.Name = "RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem"
        Me.RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem.Size = New System.Drawing.Size(415, 22)
        Me.RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem.Text = "Remettre les saisies enregistrées au tarif de référence"
        '
        'VisualiserLesARLSCORNonRapprochésToolStripMenuItem
        '
        Me.VisualiserLesARLSCORNonRapprochésToolStripMenuItem.Name = "VisualiserLesARLSCORNonRapprochésToolStripMenuItem"
        Me.VisualiserLesARLSCORNonRapprochésToolStripMenuItem.Size = New System.Drawing.Size(415, 22)
        Me.VisualiserLesARLSCORNonRapprochésToolStripMenuItem.Text = "Visualiser les ARL SCOR non rapprochés"
        '
        'mnuDevEC
        '
        Me.mnuDevEC.Name = "mnuDevEC"
        Me.mnuDevEC.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F12), System.Windows.Forms.Keys)
        Me.mnuDevEC.Size = New System.Drawing.Size(339, 22)
        Me.mnuDevEC.Text = "Développement en cours"
        '
        'testssv
        '
        Me.testssv.Enabled = False
        Me.testssv.Name = "testssv"
        Me.testssv.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.testssv.Size = New System.Drawing.Size(339, 22)
        Me.testssv.Text = "Pour les tests SESAM-Vitale"
        Me.testssv.Visible = False
        '
        'instcnda
        '
        Me.instcnda.Name = "instcnda"
        Me.instcnda.Size = New System.Drawing.Size(339, 22)
        Me.instcnda.Text = "Installer l'environnement tests CNDA"
        '
        'testtarifs
        '
        Me.testtarifs.Name = "testtarifs"
        Me.testtarifs.Size = New System.Drawing.Size(339, 22)
        Me.testtarifs.Text = "Test des tarifs"
        '
        'generertest
        '
        Me.generertest.Enabled = False
        Me.generertest.Name = "generertest"
        Me.generertest.Size = New System.Drawing.Size(339, 22)
        Me.generertest.Text = "Générer une base de tests à partir d'une base réelle"
        Me.generertest.Visible = False
        '
        'ChargementTablesToolStripMenuItem
        '
        Me.ChargementTablesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.T4TerToolStripMenuItem, Me.T2SpécialitésActesToolStripMenuItem})
        Me.ChargementTablesToolStripMenuItem.Name = "ChargementTablesToolStripMenuItem"
        Me.ChargementTablesToolStripMenuItem.Size = New System.Drawing.Size(339, 22)
        Me.ChargementTablesToolStripMenuItem.Text = "Chargement Tables Annexe 2 Bis"
        Me.ChargementTablesToolStripMenuItem.Visible = False
        '
        'T4TerToolStripMenuItem
        '
        Me.T4TerToolStripMenuItem.Name = "T4TerToolStripMenuItem"
        Me.T4TerToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.T4TerToolStripMenuItem.Text = "T4Ter (Taux Remb)"
        Me.T4TerToolStripMenuItem.Visible = False
        '
        'T2SpécialitésActesToolStripMenuItem
        '
        Me.T2SpécialitésActesToolStripMenuItem.Name = "T2SpécialitésActesToolStripMenuItem"
        Me.T2SpécialitésActesToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.T2SpécialitésActesToolStripMenuItem.Text = "T2 (Spécialités Actes)"
        '
        'SimplifierPrixPrestEToolStripMenuItem
        '
        Me.SimplifierPrixPrestEToolStripMenuItem.Name = "SimplifierPrixPrestEToolStripMenuItem"
        Me.SimplifierPrixPrestEToolStripMenuItem.Size = New System.Drawing.Size(339, 22)
        Me.SimplifierPrixPrestEToolStripMenuItem.Text = "Simplifier PrixPrestE"
        Me.SimplifierPrixPrestEToolStripMenuItem.Visible = False
        '
        'mnuWin
        '
        Me.mnuWin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.enregtaille, Me.menuReorgWindow, Me.mnuWinSepar1, Me.mnureinitwin})
        Me.mnuWin.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuWin.Name = "mnuWin"
        Me.mnuWin.Size = New System.Drawing.Size(58, 20)
        Me.mnuWin.Text = "Fenêtre"
        '
        'enregtaille
        '
        Me.enregtaille.Image = CType(resources.GetObject("enregtaille.Image"), System.Drawing.Image)
        Me.enregtaille.Name = "enregtaille"
        Me.enregtaille.Size = New System.Drawing.Size(258, 22)
        Me.enregtaille.Text = "&Enregistrer la position des fenêtres"
        '
        'menuReorgWindow
        '
        Me.menuReorgWindow.Image = CType(resources.GetObject("menuReorgWindow.Image"), System.Drawing.Image)
        Me.menuReorgWindow.Name = "menuReorgWindow"
        Me.menuReorgWindow.Size = New System.Drawing.Size(258, 22)
        Me.menuReorgWindow.Text = "&Réorganiser les fenêtres"
        '
        'mnuWinSepar1
        '
        Me.mnuWinSepar1.Name = "mnuWinSepar1"
        Me.mnuWinSepar1.Size = New System.Drawing.Size(255, 6)
        '
        'mnureinitwin
        '
        Me.mnureinitwin.Image = CType(resources.GetObject("mnureinitwin.Image"), System.Drawing.Image)
        Me.mnureinitwin.Name = "mnureinitwin"
        Me.mnureinitwin.Size = New System.Drawing.Size(258, 22)
        Me.mnureinitwin.Text = "Réinitialiser la position des fenêtres"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpSearch, Me.mnuHelpBar1, Me.mnusitefisi, Me.mnunews, Me.mnuHelpAbout, Me.TéléAssistanceToolStripMenuItem})
        Me.mnuHelp.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(24, 20)
        Me.mnuHelp.Text = "&?"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Image = CType(resources.GetObject("mnuHelpContents.Image"), System.Drawing.Image)
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.Size = New System.Drawing.Size(261, 22)
        Me.mnuHelpContents.Text = "&Sommaire de l'aide"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        Me.mnuHelpSearch.Size = New System.Drawing.Size(261, 22)
        Me.mnuHelpSearch.Text = "&Rechercher..."
        Me.mnuHelpSearch.Visible = False
        '
        'mnuHelpBar1
        '
        Me.mnuHelpBar1.Name = "mnuHelpBar1"
        Me.mnuHelpBar1.Size = New System.Drawing.Size(258, 6)
        '
        'mnusitefisi
        '
        Me.mnusitefisi.Image = CType(resources.GetObject("mnusitefisi.Image"), System.Drawing.Image)
        Me.mnusitefisi.Name = "mnusitefisi"
        Me.mnusitefisi.Size = New System.Drawing.Size(261, 22)
        Me.mnusitefisi.Text = "Consulter le site internet www.dalneria.fr"
        '
        'mnunews
        '
        Me.mnunews.Name = "mnunews"
        Me.mnunews.Size = New System.Drawing.Size(261, 22)
        Me.mnunews.Text = "Consulter les actualités"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Image = CType(resources.GetObject("mnuHelpAbout.Image"), System.Drawing.Image)
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(261, 22)
        Me.mnuHelpAbout.Text = "&A propos de TransCAM..."
        '
        'TéléAssistanceToolStripMenuItem
        '
        Me.TéléAssistanceToolStripMenuItem.Image = CType(resources.GetObject("TéléAssistanceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TéléAssistanceToolStripMenuItem.Name = "TéléAssistanceToolStripMenuItem"
        Me.TéléAssistanceToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.TéléAssistanceToolStripMenuItem.Text = "Télémaintenance DALNERIA"
        '
        'ToolStripQrCode
        '
        Me.ToolStripQrCode.Image = My.Resources.Resources.qrcodePetit
        Me.ToolStripQrCode.Name = "ToolStripQrCode"
        Me.ToolStripQrCode.Size = New System.Drawing.Size(28, 20)
        '
        'mnuMaj
        '
        Me.mnuMaj.Image = CType(resources.GetObject("mnuMaj.Image"), System.Drawing.Image)
        Me.mnuMaj.Name = "mnuMaj"
        Me.mnuMaj.Size = New System.Drawing.Size(28, 20)
        '
        'mnuAssistance
        '
        Me.mnuAssistance.Image = CType(resources.GetObject("mnuAssistance.Image"), System.Drawing.Image)
        Me.mnuAssistance.Name = "mnuAssistance"
        Me.mnuAssistance.Size = New System.Drawing.Size(28, 20)
        Me.mnuAssistance.ToolTipText = "Etat de l'Assistance"
        '
        'versiontc
        '
        Me.versiontc.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.versiontc.Name = "versiontc"
        Me.versiontc.Size = New System.Drawing.Size(25, 20)
        Me.versiontc.Text = "&v"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(12, 20)
        '
        'Timerconnexion
        '
        Me.Timerconnexion.Interval = 1000
        '
        'Timercps2
        '
        Me.Timercps2.Interval = 3000
        '
        'Timxml
        '
        Me.Timxml.Interval = 2
        '
        'TimerSignalerRejets
        '
        Me.TimerSignalerRejets.Interval = 10000
        '
        'TimerEnvoiAuto
        '
        Me.TimerEnvoiAuto.Interval = 60000
        '
        'timercps
        '
        Me.timercps.Interval = 3000
        '
        'timervitale
        '
        Me.timervitale.Interval = 4000
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(914, 25)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'SbStatusbar
        '
        Me.SbStatusbar.Location = New System.Drawing.Point(0, 219)
        Me.SbStatusbar.Name = "SbStatusbar"
        Me.SbStatusbar.Size = New System.Drawing.Size(914, 22)
        Me.SbStatusbar.TabIndex = 10
        Me.SbStatusbar.Text = "StatusStrip1"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "c:\TransCAM\aide_TransCAM.chm"
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(914, 241)
        Me.Controls.Add(Me.SbStatusbar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(102, 248)
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "TransCAM"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.mnuFileMRU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nenuclpb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
