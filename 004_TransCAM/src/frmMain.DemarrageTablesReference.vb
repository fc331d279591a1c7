Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM_Library
Imports TransCAM_Library.Strfse

''' <summary>
''' The start of the main window (Load, closing, size) and the menu handlers that the other pieces
''' lack: card reading, the last act, payment only, window sizes, the management screens and the
''' reference tables' updates and imports.
''' </summary>
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Démarrage et fermeture"

    ''' <summary>
    ''' The MDI main window. Load sets it before the library is initialised, so that the library's
    ''' callbacks and the other screens find it.
    ''' </summary>
    Public Shared fMainForm As frmMain

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' fMainForm is set first: the library's callbacks reach the main window through it while
        ' it starts.
        fMainForm = Me
        ' The teleservices' instance folder (their TLSI logs and assertions) is the program's own.
        CommonServices.cheminInstanceApplication = Application.StartupPath
        ' The library reads the ini named on the command line (tcsoin.ini without one), opens the
        ' bases and the readers. On failure it has already said why.
        If Not interface_entree_generale_librairie.initialiser_librairie(New Interface_pour_library_transCAM_entree, "DALNERIA", "TransCAM") Then
            End
        End If
        ' The teleservices' patient file and received messages are the program's own, as their host.
        Teleservices.teleservices_dossier_patient = interface_librairie
        Teleservices.traiterMessage.Communication_librairie = interface_librairie
        ' and of their DMP and INS accesses.
        Teleservices.interface_entree_TLSI.initialiser_acces_dmp(interface_librairie)
        ' The program's screens read the same ini through the shared settings.
        structures_publiques_generales.tcecini = structures_publiques_librairie.tcecini
        ' and the qualification mode, under which the teleservices' mail seeks the insurer's test certificates.
        structures_publiques_generales.encoursagrement = structures_publiques_librairie.encoursagrement
        ' and the CCAM base, where the care sheet looks up the acts typed on its lines.
        TransCAM_Library.CCAMmod.CCAM_Init(structures_publiques_librairie.tcecini, "general", "baseccam")
        ' The patients' base, which the care sheet, the patient screens and the library's patient file read.
        Dim chaine As String = Space(255)
        Dim lon As Integer = GetPrivateProfileString("general", "basepatient", "", chaine, 250, tcecini)
        basepatient = Microsoft.VisualBasic.Left(chaine, lon)
        open_base_patient()
        ' The INS statuses that the teleservices keep (StatutIns) stand in the patients' base.
        Teleservices.structures_publiques_dmp.dbaseDMP = base_patient
        ' The Vitale blocks' field numbers of this reader, as each card read loads them, for a patient
        ' taken from the base before any card is read.
        If lecteurunquarante Then
            chargerconstcommedroitsvitaleunquarante()
        Else
            chargerconstcommedroitsvitale()
            chargerconstcompunquarante()
        End If
        interface_entree_generale_librairie.initialiser_surface_parent(Me.ClientRectangle)
        load_toolbar(ToolStrip1, "")

        ' The care sheet is the default Formsoin instance, so the screens that name Formsoin and
        ' those that use FormSoin_Instance work on the same sheet.
        Formsoin.FormSoin_Instance = Formsoin
        ' The practitioner card gives the sheet its settings (lines, size) before the sheet loads.
        interface_librairie.lire_carte_ps_interface()
        Formsoin.FormSoin_Instance.Show()
        interface_librairie.montrerMessageAttente(False)

        ' Card polling, automatic sending (TransmissionAuto checks its own setting) and the
        ' rejections' notice; the XML exchange only where the ini asks for it.
        timervitale.Enabled = True
        TimerEnvoiAuto.Enabled = True
        TimerSignalerRejets.Enabled = True
        If GetPrivateProfileInt("general", "gestionxml", 0, tcecini) = 1 Then
            Timxml.Enabled = True
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timers' handlers stop working from here on.
        enFermetureApplication = True
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        fermerBasesTransCAM()
        fermerLibrairie()
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The MDI surface: the library places its windows inside it.
        hautmdi = ClientSize.Height
        largmdi = ClientSize.Width
        interface_entree_generale_librairie.initialiser_surface_parent(Me.ClientRectangle)
    End Sub

#End Region

#Region "Cartes"

    Public Sub entcps_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles entcps.Click
        interface_librairie.lire_carte_ps_interface()
    End Sub

    Public Sub entvitale_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles entvitale.Click
        ' The same read as the card timer's, asked for by hand.
        Dim timerVitaleLoc As Timer = timervitale
        interface_entree_vitale.lectureCarteVitale(timerVitaleLoc, Formsoin.FormSoin_Instance.datefds.Text, Formsoin.FormSoin_Instance.actserie.Checked, Formsoin.FormSoin_Instance.signature140(2).Checked, True)
        timervitale = timerVitaleLoc
    End Sub

    Private Sub ToolStripQrCode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripQrCode.Click
        lireQRVitale()
    End Sub

    Private Sub ToolStripQrCode_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ToolStripQrCode.MouseDown
        ' The right button listens for the QR reader again and refreshes its light.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Formsoin.FormSoin_Instance.rafraichirQrCode()
        End If
    End Sub

#End Region

#Region "Saisie"

    Public Sub deract_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles deract.Click
        ' Shows the page that ends on the last act entered and puts the focus on it.
        Dim der As Short = -1
        Dim k As Short
        For k = 0 To 200
            If saisiefse(k).prestasaisie = "" Then Exit For
            der = k
        Next k
        If der < 0 Then Exit Sub
        SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
        If der > pfds.nbligs1 - 1 Then
            pfds.premlig = der - pfds.nbligs1 + 1
        Else
            pfds.premlig = 0
        End If
        pfds.ligec = der
        pfds.oligec = der
        For k = 0 To pfds.nbligs1 - 1
            Formsoin.FormSoin_Instance.datact(k).Text = saisiefse(pfds.premlig + k).datesaisie
            forclost = False
            SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(k), saisiefse(pfds.premlig + k).prestasaisie, pfds.premlig + k, True)
            Formsoin.FormSoin_Instance.BTA(k).Text = (pfds.premlig + k + 1).ToString("00")
        Next k
        Formsoin.FormSoin_Instance.cp_Click(Formsoin.FormSoin_Instance.tableaucp(der - pfds.premlig), New System.EventArgs())
    End Sub

    Public Sub enregregseul_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enregregseul.Click
        ' Records the payment of the sheet on screen without the sheet itself.
        If benec = 0 Then
            MsgBox("Il faut au moins choisir un patient" & Chr(10) & Chr(13) & "Ou bien lire une carte VITALE", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        Dim parametresReglement As TransCAM_Library.structures_publiques_librairie.parametresSauvegardeReglement = getParametresSauvegardeReglement()
        If GetPrivateProfileInt("general", "lienag2035", 0, tcecini) = 1 Then
            interface_entree_reglement.enregistrerReglement(parametresReglement, Formsoin.FormSoin_Instance.CheckAg2035.Checked, True)
        Else
            interface_entree_reglement.enregistrerReglement(parametresReglement, False, True)
        End If
        interface_entree_reglement.initialiserReglement()
        Formsoin.FormSoin_Instance.Montantregle.Text = ""
        Formsoin.FormSoin_Instance.mtpaye.Text = ""
    End Sub

    Public Sub gprati_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gprati.Click
        ' The practitioners of the base; its default instance, which majprati reads when it saves.
        frmps.ShowDialog()
    End Sub

    Public Sub meffse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles meffse.Click
        set_parametres_mise_en_forme_fse()
        Interface_entree_librairie.mise_en_forme_fse()
    End Sub

#End Region

#Region "Fenêtres"

    Public Sub enregtaille_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enregtaille.Click
        ' The care sheet's size, in twips, where the start reads it (general/largeurrfsoin and
        ' hauteurrfsoin).
        Dim retour As Integer
        largeurrfsoin = CInt(Teleservices.ImprimanteUtil._PixelsToTwipsX(Formsoin.FormSoin_Instance.Width))
        hauteurrfsoin = CInt(Teleservices.ImprimanteUtil._PixelsToTwipsY(Formsoin.FormSoin_Instance.Height))
        retour = WritePrivateProfileString("general", "largeurrfsoin", CStr(largeurrfsoin), tcecini)
        retour = WritePrivateProfileString("general", "hauteurrfsoin", CStr(hauteurrfsoin), tcecini)
    End Sub

    ''' <summary>
    ''' Puts the windows back where they first open: the positions that each window keeps in its
    ''' section of the ini (top and left, or topn and leftn) are removed, so a window that was left
    ''' off the screen opens at its default place again. Sizes stay.
    ''' </summary>
    Private Sub ReinitialiserFenetres()
        Dim retour As Integer
        If Not System.IO.File.Exists(tcecini) Then Exit Sub
        For Each ligne As String In System.IO.File.ReadAllLines(tcecini, System.Text.Encoding.Default)
            ligne = Trim(ligne)
            If ligne.StartsWith("[") And ligne.EndsWith("]") Then
                For Each cle As String In New String() {"top", "left", "topn", "leftn"}
                    ' No value removes the key.
                    retour = WritePrivateProfileString(Mid(ligne, 2, Len(ligne) - 2), cle, vbNullString, tcecini)
                Next
            End If
        Next
    End Sub

#End Region

#Region "Gestion"

    ''' <summary>
    ''' This field stays Nothing until it is assigned, so code in the form must check it before use.
    ''' It is not WithEvents, so events of gestionFSE can only be handled through AddHandler.
    ''' </summary>
    Private ecranGestionFSE As TransCAM_Library.gestionFSE

    Public Sub gesfds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gesfds.Click
        ecranGestionFSE = New TransCAM_Library.gestionFSE
        ecranGestionFSE.ShowDialog()
        ecranGestionFSE = Nothing
    End Sub

    Public Sub getatrecettes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles getatrecettes.Click
        FETATRECETTES.ShowDialog()
        FETATRECETTES = Nothing
    End Sub

    Public Sub gretoursreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gretoursreg.Click
        ' The returns by payment, as the transfers' table shows them.
        declare32.retoursreglement = True
        ftableaudesvirements.ShowDialog()
    End Sub

    Public Sub gretoursTP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gretoursTP.Click
        ' The returns by care sheet.
        declare32.retoursreglement = False
        ftableaudesvirements.ShowDialog()
    End Sub

    ''' <summary>
    ''' The item "octItem" that the library's gereAffichageMenuOct adds to Gestion for an OCT
    ''' practitioner: the window of exchanges with the OCT.
    ''' </summary>
    Public Sub octItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As New TransCAM_Library.frmEchangesOCT
        f.ShowDialog()
        f = Nothing
    End Sub

    Private Sub VisualiserLesARLSCORNonRapprochésToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisualiserLesARLSCORNonRapprochésToolStripMenuItem.Click
        Dim f As New TransCAM_Library.ARLNonRapproche
        f.ShowDialog()
        f = Nothing
    End Sub

#End Region

#Region "Paramètres et tables de référence"

    ''' <summary>
    ''' Opens the reference table editor on table typeTable after the two warnings the other
    ''' reference tables' entries ask; No at either leaves the tables untouched.
    ''' </summary>
    Private Sub ouvrirTableReference(ByVal typeTable As Short)
        Dim resp As MsgBoxResult
        resp = MsgBox("ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
        If resp = MsgBoxResult.No Then Exit Sub
        resp = MsgBox("ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
        If resp = MsgBoxResult.No Then Exit Sub
        typpar = typeTable
        Dim PartabForm As New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    ''' <summary>
    ''' Updates table typeMaj (majref's numbering) from the reference base.
    ''' </summary>
    Private Sub importerBaseReference(ByVal typeMaj As Short)
        declare32.typemajbaseref = typeMaj
        majref.ShowDialog()
        majref = Nothing
    End Sub

    ''' <summary>
    ''' Asks for a CSV file of the GIE; "" when none is chosen.
    ''' </summary>
    Private Function choisirFichierGIE(ByVal titre As String) As String
        With Me.dlgCommonDialogOpen
            .Title = titre
            .Filter = "Fichiers CSV (*.csv)|*.csv|Tous les fichiers (*.*)|*.*"
            .FileName = ""
            If .ShowDialog() <> DialogResult.OK Then Return ""
            Return .FileName
        End With
    End Function

    Public Sub majmut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majmut.Click
        ouvrirTableReference(4)
    End Sub

    Public Sub majbp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majbp.Click
        ouvrirTableReference(5)
    End Sub

    Public Sub majcp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majcp.Click
        ouvrirTableReference(6)
    End Sub

    Public Sub majepp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majepp.Click
        ouvrirTableReference(9)
    End Sub

    Public Sub majcompben_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majcompben.Click
        ouvrirTableReference(10)
    End Sub

    Public Sub majtaur_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtaur.Click
        ouvrirTableReference(11)
    End Sub

    Public Sub majtnb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtnb.Click
        ouvrirTableReference(12)
    End Sub

    Public Sub majtypd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtypd.Click
        ouvrirTableReference(13)
    End Sub

    Public Sub majtrmutM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtrmutM.Click
        ouvrirTableReference(14)
    End Sub

    Public Sub majtcmutM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtcmutM.Click
        ouvrirTableReference(15)
    End Sub

    Public Sub majcomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majcomp.Click
        ouvrirTableReference(17)
    End Sub

    Public Sub majrefcp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majrefcp.Click
        importerBaseReference(1)
    End Sub

    Public Sub impcompcp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impcompcp.Click
        importerBaseReference(2)
    End Sub

    Public Sub impcoben_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impcoben.Click
        importerBaseReference(3)
    End Sub

    Public Sub majeppi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majeppi.Click
        importerBaseReference(4)
    End Sub

    Public Sub importbref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles importbref.Click
        importerBaseReference(5)
    End Sub

    Public Sub imptarss_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imptarss.Click
        importerBaseReference(12)
    End Sub

    Public Sub imptarperso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imptarperso.Click
        importerBaseReference(13)
    End Sub

    Public Sub importtypd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles importtypd.Click
        importerBaseReference(15)
    End Sub

    Public Sub impmut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impmut.Click
        importerBaseReference(17)
    End Sub

    Public Sub majtcmuti_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtcmuti.Click
        importerBaseReference(20)
    End Sub

    Public Sub impcompgie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impcompgie.Click
        Dim fichier As String = choisirFichierGIE("Table des conventions du GIE")
        If fichier <> "" Then interface_librairie.fenetre_importation_fichier_complementaire(fichier, True)
    End Sub

    Public Sub impregroupgie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impregroupgie.Click
        Dim fichier As String = choisirFichierGIE("Table des regroupements du GIE")
        If fichier <> "" Then interface_librairie.fenetre_importation_fichier_complementaire(fichier, False)
    End Sub

    Public Sub importorgadest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles importorgadest.Click
        Dim fichier As String = choisirFichierGIE("Table orgadest.csv du GIE")
        If fichier <> "" Then Interface_entree_librairie.chargerFichierOrgadest(fichier)
    End Sub

    Public Sub impcorrespgie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impcorrespgie.Click
        Dim fichier As String = choisirFichierGIE("Table des correspondances mutuelles du GIE")
        If fichier <> "" Then Interface_entree_librairie.chargerFichierCorrespondances(fichier)
    End Sub

    Public Sub importtts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles importtts.Click
        ' The next transmission opens the download of the recipients' table
        ' (transvoirfichiersamettreajour), then clears the flag.
        Dim retour As Integer = WritePrivateProfileString("telechargement", "orgadest", "1", tcecini)
    End Sub

    Public Sub impconff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impconff.Click
        frmimpconf.ShowDialog()
        frmimpconf = Nothing
    End Sub

    Public Sub majtarss_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtarss.Click
        majtar.ShowDialog()
        majtar = Nothing
    End Sub

    Public Sub majtartnb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtartnb.Click
        Cursor.Current = Cursors.WaitCursor
        Interface_entree_librairie.miseAJourTarifsTableNationaleDeBiologie()
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub jourferie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles jourferie.Click
        Interface_entree_librairie.genererJoursFeries()
    End Sub

    Public Sub loadlect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles loadlect.Click
        ' Loads a program file into the SESAM-Vitale reader.
        With Me.dlgCommonDialogOpen
            .Title = "Lecteur SESAM-Vitale"
            .Filter = "Tous les fichiers (*.*)|*.*"
            .FileName = ""
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            If Interface_entree_librairie.chargementLogicielLecteur(.FileName) Then
                MsgBox("Le lecteur a été chargé.", MsgBoxStyle.Information, "TransCAM")
            Else
                MsgBox("Le chargement du lecteur a échoué.", MsgBoxStyle.Exclamation, "TransCAM")
            End If
        End With
    End Sub

#End Region

End Class
