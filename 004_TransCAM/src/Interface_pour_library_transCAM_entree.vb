Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM_Library
Imports TransCAM_Library.Structures_publiques_librairie
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.patient_base
Imports Teleservices.fonctionsCommunes
Imports Teleservices.Vitale_declaration
Imports Teleservices.mAssistantMaj
Imports Teleservices.IMTservice
Imports Services
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' As a Teleservice_interface_acces_dmp and an implementer of both teleservice interfaces, one
''' instance serves the billing library and the teleservices alike; the overriding members at the
''' end of the class exist to satisfy that base class.
''' </summary>
Public Class Interface_pour_library_transCAM_entree
    Inherits Teleservices.Teleservice_interface_acces_dmp
    Implements TransCAM_Library.Formsoin_interface
    Implements Teleservices.Teleservices_interface_dossier_patient, Teleservices.Communication_Interface
    ''' <summary>
    ''' The dialog is shown modally through its default instance. Setting the default instance to
    ''' Nothing afterwards disposes it, so the next call builds a fresh window instead of reusing
    ''' the closed one.
    ''' </summary>
    Sub visualiser_ARL() Implements TransCAM_Library.Formsoin_interface.visualiser_ARL
        TransCAM.visuarl.ShowDialog()
        visuarl = Nothing
    End Sub
    ''' <summary>
    ''' navigate(False) is the call without display, while retourTransmission passes True to show
    ''' the alert. The form's display timer is then enabled and the method returns at once; nothing
    ''' here waits for the alerts.
    ''' </summary>
    Sub visualiser_alertes() Implements TransCAM_Library.Formsoin_interface.visualiser_alertes
        TransCAM.frmalerte.navigate(False)
        TransCAM.frmalerte.Timeraffichage.Enabled = True
    End Sub
    Sub affiche_options_nouveau_praticien() Implements TransCAM_Library.Formsoin_interface.affiche_options_nouveau_praticien
        ' A new options form is built on each call and dropped once ShowDialog returns, so this
        ' method carries no form state from one call to the next.
        Dim f As New Formoptps1
        f.ShowDialog()
        f = Nothing
    End Sub
    ''' <summary>
    ''' The dialog learns what it imports from Tag ("1" for a convention file, "2" for any other
    ''' file) and from fichier. Both are set before Timer1 is enabled. A WinForms timer only ticks
    ''' from a running message loop, so its first tick comes once ShowDialog is pumping, when both
    ''' values are already in place.
    ''' </summary>
    Sub fenetre_importation_fichier_complementaire(ByVal fichier As String, ByVal fichier_convention As Boolean) Implements TransCAM_Library.Formsoin_interface.fenetre_importation_fichier_complementaire
        Dim f As frmimptab
        f = New frmimptab
        If fichier_convention = True Then
            f.Tag = "1"
        Else
            f.Tag = "2"
        End If
        f.fichier = fichier
        f.Timer1.Enabled = True
        f.ShowDialog()

    End Sub

    ''' <summary>
    ''' Returns True only when the user answers No, meaning the caller may go on without the
    ''' contract; on that answer a non-enriched sheet also gets contrat cleared through ByRef. Yes
    ''' opens the complementary-table editor prefilled with the contract and returns False, and so
    ''' do Cancel and closing the box. Example: fseEnrichie False with No gives contrat = "" and
    ''' True; fseEnrichie True with No keeps the number and gives True.
    ''' </summary>
    Function gerer_contrat_complementaire_convention_non_trouvee(ByRef contrat As String, ByVal fseEnrichie As Boolean) As Boolean Implements TransCAM_Library.Formsoin_interface.gerer_contrat_complementaire_convention_non_trouvee
        Dim rep As MsgBoxResult
        If fseEnrichie = True Then
            ' DefaultButton2 makes No the preselected answer, so pressing Enter alone does not
            ' open the editor. The non-enriched text adds that neither third-party payment on the
            ' complementary share nor DRE is possible.
            rep = MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & Chr(13) & Chr(10) & "Voulez-vous accéder à la table des conventions pour créer ce contrat ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNoCancel)
        Else
            rep = MsgBox("Attention : Le numéro de contrat complémentaire n'est pas connu dans la table des conventions." & Chr(13) & Chr(10) & "Pas de tiers payant sur part AMC ni de DRE possible" & Chr(13) & Chr(10) & "Voulez-vous accéder à la table des conventions pour créer ce contrat ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNoCancel)
        End If

        If rep = MsgBoxResult.Yes Then
            ' The care sheet's parent window is hidden while the editor is modal and shown again
            ' afterwards, whatever the user did in the editor.
            Formsoin.FormSoin_Instance.ParentForm.Hide()

            Dim frm As New fmajcomp
            frm.Text1.Text = contrat
            ' ShowDialog refuses a form that is already visible. The Hide call keeps the form,
            ' touched through Text1 just before, in the hidden state that ShowDialog needs.
            frm.Hide()
            frm.ShowDialog()
            frm = Nothing

            Formsoin.FormSoin_Instance.ParentForm.Show()

            'si l'utilisateur annule, en le laisse sur la fenetre !
            Return False
        ElseIf rep = MsgBoxResult.No Then
            If fseEnrichie = False Then
                contrat = ""
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Brings the application forward before the automatic-sending dialog opens. It beeps,
    ''' activates the window bearing the application's title and maximises the main form; DoEvents
    ''' then lets the maximise be processed before the modal loop of fEnvoiAuto starts.
    ''' </summary>
    Sub affiche_envoi_auto() Implements TransCAM_Library.Formsoin_interface.affiche_envoi_auto
        Beep()
        AppActivate(My.Application.Info.Title)
        frmMain.fMainForm.WindowState = FormWindowState.Maximized
        System.Windows.Forms.Application.DoEvents()

        fEnvoiAuto.ShowDialog()
    End Sub
    ''' <summary>
    ''' choixremplace belongs to TransCAM_Library. This method only shows it modally and reads
    ''' nothing back from it.
    ''' </summary>
    Sub affiche_choix_situation_remplacement_praticien() Implements TransCAM_Library.Formsoin_interface.affiche_choix_situation_remplacement_praticien
        Dim f As TransCAM_Library.choixremplace
        f = New TransCAM_Library.choixremplace
        f.ShowDialog()
        f = Nothing
    End Sub
    ''' <summary>
    ''' The current cursor, which may be a wait cursor during library work, is saved, replaced by
    ''' the default one while the STS window is open, and then put back. pourLibrairie is set before
    ''' ShowDialog, so it is already set when the form loads.
    ''' </summary>
    Sub STS_OuvrirEcran() Implements TransCAM_Library.Formsoin_interface.STS_OuvrirEcran
        Dim curs As Cursor
        curs = Cursor.Current
        Cursor.Current = Cursors.Default
        Dim f As New frmSTS
        f.pourLibrairie = True
        f.ShowDialog()
        Cursor.Current = curs
    End Sub
    Sub AfficherErreursTransmission() Implements TransCAM_Library.Formsoin_interface.AfficherErreursTransmission
        Formsoin.FormSoin_Instance.AfficherErreursTransmission()
    End Sub
    ''' <summary>
    ''' The PIN dialog is created, shown and dropped in one statement. Only the reading result left
    ''' in Vitale_declaration.lectureOK is carried back: it is copied into Declarat.codepin2OK for
    ''' the library once the dialog has closed.
    ''' </summary>
    Public Sub demandeCodePinTLA() Implements TransCAM_Library.Formsoin_interface.demandeCodePinTLA
        Call New Teleservices.fcodepin2().ShowDialog()
        ' The TLA's functions go on once the card is read with the PIN typed (EchangeCPSok).
        TransCAM_Library.Declarat.codepin2OK = Teleservices.Vitale_declaration.lectureOK
    End Sub
    ''' <summary>
    ''' Empty strings, which are the defaults, leave the form's current contract and routing text in
    ''' place; only non-empty values overwrite Text2 and Text3. The default instance is cleared
    ''' after the modal closes, so the next opening starts from a new form.
    ''' </summary>
    Sub affiche_parametres_complementaires(Optional ByVal contrat As String = "", _
                                           Optional ByVal routage As String = "") Implements TransCAM_Library.Formsoin_interface.affiche_parametres_complementaires
        If contrat.Length > 0 Then
            frmcompmanuel.Text2.Text = contrat
        End If
        If routage.Length > 0 Then
            frmcompmanuel.Text3.Text = routage
        End If
        frmcompmanuel.ShowDialog()
        frmcompmanuel = Nothing
    End Sub
    ''' <summary>
    ''' Before a reprint, the insured's print options are applied to the preview box, but only when
    ''' the ini key [impressions] apercu is 1. When the key is missing, the default 0 leaves the
    ''' preview font as it is.
    ''' </summary>
    Sub avant_reimpression_fse() Implements TransCAM_Library.Formsoin_interface.avant_reimpression_fse
        Dim optprairie As optionsImpression
        optprairie = TransCAM_Library.Interface_entree_librairie.getOptionsImpressionAssure()
        If DeclareCS32.GetPrivateProfileInt("impressions", "apercu", 0, structures_publiques_generales.tcecini) = 1 Then
            ' FontChangeName and FontChangeSize return a new Font instead of changing the old one,
            ' which is why each result is assigned back. The size is then applied to the already
            ' renamed font, so both options end up on the box.
            frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, optprairie.police)
        Else
        End If
        If DeclareCS32.GetPrivateProfileInt("impressions", "apercu", 0, structures_publiques_generales.tcecini) = 1 Then
            frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, optprairie.taille)
        Else
        End If
    End Sub
    Function choix_imprimante() As Short Implements TransCAM_Library.Formsoin_interface.choix_imprimante
        Return Formsoin.FormSoin_Instance.choix_imprimante()
    End Function
    ''' <summary>
    ''' A form shown with ShowDialog is not disposed when it closes, and this default instance is
    ''' never cleared, so later calls show the same form object again.
    ''' </summary>
    Sub afficheRelectureVitale() Implements TransCAM_Library.Formsoin_interface.afficheRelectureVitale
        choixbenvit.ShowDialog()
    End Sub
    Sub setValiditeFse(ByVal fse_valide As Boolean) Implements TransCAM_Library.Formsoin_interface.setValiditeFse
        Formsoin.FormSoin_Instance.fsevalid.Checked = fse_valide
    End Sub
    Sub majongpat() Implements TransCAM_Library.Formsoin_interface.majongpat
        Formsoin.FormSoin_Instance.majongpat()
    End Sub
    Sub charger_sup_assure() Implements TransCAM_Library.Formsoin_interface.charger_sup_assure
        Formsoin.FormSoin_Instance.charger_sup_assure()
    End Sub
    ''' <summary>
    ''' The parameters are Object, so under Option Strict Off titre and message are converted to
    ''' text at run time and erreur is tested as a Boolean; a value that cannot convert raises
    ''' InvalidCastException. The error button appears only when erreur converts to True. The ini
    ''' path is handed to the form for its own use.
    ''' </summary>
    Sub affichemessage(ByRef message As Object, ByRef titre As Object, ByRef erreur As Object, ByVal mi_fichierini As String) Implements TransCAM_Library.Formsoin_interface.affichemessage
        Dim f As frmmessage
        f = New frmmessage
        f.Text = titre
        f.Text1.Text = message
        f.mi_fichierini = mi_fichierini

        If erreur Then
            f.Cmderreur.Visible = True
        Else
            f.Cmderreur.Visible = False
        End If
        f.ShowDialog()
        f = Nothing
    End Sub
    Sub loadrecto() Implements TransCAM_Library.Formsoin_interface.loadrecto
        Formsoin.FormSoin_Instance.loadrecto()
    End Sub
    Sub chdonfds() Implements TransCAM_Library.Formsoin_interface.chdonfds
        Formsoin.FormSoin_Instance.chdonfds()
    End Sub
    Sub miseAJourTotal_Fse() Implements TransCAM_Library.Formsoin_interface.miseAJourTotal_Fse
        Formsoin.FormSoin_Instance.miseAJourTotal_Fse()
    End Sub
    ''' <summary>
    ''' Reloads the current invoice's complementary contract into the manual complementary form,
    ''' lets the user edit it, then reruns the complementary lookup and carries its outcome back to
    ''' the care sheet. With modegestion 2 the form opens on its second tab. In that mode, when the
    ''' beneficiary has complementary blocks and the upper bound of the array's first dimension is
    ''' 1, the validity start and end dates of block 1 are shown, each cut to its first ten
    ''' characters. Any other mode keeps the form's current tab.
    ''' </summary>
    Sub recharge_complementaire_de_facture_controlechampsfse() Implements TransCAM_Library.Formsoin_interface.recharge_complementaire_de_facture_controlechampsfse
        If Strfse.facfse.ident.cc.modegestion = 2 Then
            frmcompmanuel.Tabstrip1.SelectedIndex = 1

            If VITALE.cbenef(benec).nbdonneescomp > 0 Then
                If UBound(VITALE.cbenef(benec).donneescomp, 1) = 1 Then
                    frmcompmanuel.Text8.Text = Mid(TransCAM_Library.interface_entree_generale_librairie.DateSSVToDateDB(VITALE.cbenef(benec).donneescomp(1).Fields(VITALE_COMPL_DEBUTVALID)), 1, 10)
                    frmcompmanuel.Text9.Text = Mid(TransCAM_Library.interface_entree_generale_librairie.DateSSVToDateDB(VITALE.cbenef(benec).donneescomp(1).Fields(VITALE_COMPL_FINVALID)), 1, 10)
                End If
            End If

        Else
        End If

        ' The flag is set before the fields are filled. All ten fields come from
        ' Strfse.facfse.ident.cc, so the dialog opens on what the invoice currently holds.
        frmcompmanuel.conserversaisie = True
        frmcompmanuel.Text2.Text = Strfse.facfse.ident.cc.contrat
        frmcompmanuel.Text3.Text = Strfse.facfse.ident.cc.Routage
        frmcompmanuel.Text1.Text = Strfse.facfse.ident.cc.noadherent
        frmcompmanuel.Text4.Text = Strfse.facfse.ident.cc.domaine
        frmcompmanuel.Text5.Text = Strfse.facfse.ident.cc.indictrt
        frmcompmanuel.Text6.Text = Strfse.facfse.ident.cc.hote
        frmcompmanuel.Text10.Text = Strfse.facfse.ident.cc.aiguillage
        frmcompmanuel.Text7.Text = Strfse.facfse.ident.cc.identifiantassureAMC
        frmcompmanuel.Text12.Text = Strfse.facfse.ident.cc.typeconvention
        frmcompmanuel.Text13.Text = Strfse.facfse.ident.cc.criteresecondaire

        frmcompmanuel.ShowDialog()

        ' After the dialog closes, the default instance is released, the parameters for
        ' voircompmutuelle140 are set, and only then is the lookup run. tpcomp is refreshed from
        ' tpAmc_b after the call, so it mirrors the state the lookup left. The care sheet's
        ' follow-up runs only when the lookup returns True.
        frmcompmanuel = Nothing
        set_parametres_voircompmutuelle140()

        Dim bret As Boolean = TransCAM_Library.Interface_entree_complementaire.voircompmutuelle140()

        Formsoin.FormSoin_Instance.tpcomp.Checked = TransCAM_Library.Strfse.facfse.ident.tpAmc_b


        If bret = True Then
            Formsoin.FormSoin_Instance.gerer_retour_voircompmutuelle140()
        End If

    End Sub
    Sub voirenregpartiel() Implements TransCAM_Library.Formsoin_interface.voirenregpartiel
        Formsoin.FormSoin_Instance.voirenregpartiel()
    End Sub
    Function reinitparcours() As Integer Implements TransCAM_Library.Formsoin_interface.reinitparcours
        Return Formsoin.FormSoin_Instance.reinitparcours()
    End Function
    Sub rechargelistemt() Implements TransCAM_Library.Formsoin_interface.rechargelistemt
        Formsoin.FormSoin_Instance.rechargelistemt()
    End Sub
    Function gereaffichageparcours(ByRef reinit As Integer, Optional ByVal reInitValeurParcours As Boolean = False) As Integer Implements TransCAM_Library.Formsoin_interface.gereaffichageparcours
        Return Formsoin.FormSoin_Instance.gereaffichageparcours(reinit, reInitValeurParcours)
    End Function
    Function geretopparcours() As Integer Implements TransCAM_Library.Formsoin_interface.geretopparcours
        Return Formsoin.FormSoin_Instance.geretopparcours()
    End Function
    ''' <summary>
    ''' Adds the OCT exchange item to the management menu when it is missing, and removes it when it
    ''' is present while the invoice has no OCT. The add branch does not test avecOct, and the
    ''' callers in this class only call the method when avecOct is set. DropDownItems("octItem")
    ''' looks the item up by its Name and gives Nothing when no item has it; that lookup is what
    ''' keeps a second call from adding a duplicate.
    ''' </summary>
    Sub gereAffichageMenuOct() Implements TransCAM_Library.Formsoin_interface.gereAffichageMenuOct
        If frmMain.mnuGestion.DropDownItems("octItem") Is Nothing Then
            'NOUVEAU
            Dim toolStripMenuItem48 As New System.Windows.Forms.ToolStripMenuItem()
            toolStripMenuItem48.Name = "octItem"
            toolStripMenuItem48.Tag = "Lancer la fenêtre d'échange avec les OCT"
            toolStripMenuItem48.Text = "Fenêtre d'échange avec les OCT"
            ' The click goes to the main form's octItem_Click. miseAJourOct builds an item with
            ' the same Name, Tag and text, so either method can later find and remove the other's
            ' item.
            AddHandler toolStripMenuItem48.Click, New System.EventHandler(AddressOf frmMain.octItem_Click)
            frmMain.mnuGestion.DropDownItems.Add(toolStripMenuItem48)
        ElseIf Not TransCAM_Library.Strfse.facfse.ident.avecOct And Not frmMain.mnuGestion.DropDownItems("octItem") Is Nothing Then
            frmMain.mnuGestion.DropDownItems.Remove(frmMain.mnuGestion.DropDownItems("octItem"))
        End If
    End Sub
    ''' <summary>
    ''' Tag "1" opens the PIN window in its startup form.
    ''' </summary>
    Sub demanderCodePinDemarrage() Implements TransCAM_Library.Formsoin_interface.demanderCodePinDemarrage
        Dim fcodepin As New Teleservices.fcodepin
        fcodepin.Tag = "1"
        fcodepin.ShowDialog()
        fcodepin = Nothing

    End Sub
    ''' <summary>
    ''' Unlike demanderCodePinDemarrage, no Tag is set, so the PIN form opens without the startup
    ''' tag.
    ''' </summary>
    Sub demanderCodePinSimple() Implements TransCAM_Library.Formsoin_interface.demanderCodePinSimple
        Call New Teleservices.fcodepin().ShowDialog()
    End Sub
    ''' <summary>
    ''' The window title, the message and the log name go to the common log window together with the
    ''' option flag and the ini path; the fifth argument is False here.
    ''' </summary>
    Sub montrerLogTransmission(ByVal message As String, ByVal logfenoption As Boolean) Implements TransCAM_Library.Formsoin_interface.montrerLogTransmission
        fenetrelog.logfenetre("Transcam télétransmission", message, "TransCAMlog", logfenoption, False, tcecini)
    End Sub

    ''' <summary>
    ''' Show is modeless, so the caller keeps running while the preview stays on screen until
    ''' fermerApercu closes it. After Show has created the form, the preview box is set to Fixedsys
    ''' at size 12, a fixed-pitch font. avant_reimpression_fse may later replace that name and size
    ''' with the insured's print options.
    ''' </summary>
    Sub montrerApercu() Implements TransCAM_Library.Formsoin_interface.montrerApercu
        frmapercu.Show()
        frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, "Fixedsys")
        frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, 12)
    End Sub
    Sub fermerApercu() Implements TransCAM_Library.Formsoin_interface.fermerApercu
        frmapercu.Close()
    End Sub
    ''' <summary>
    ''' forcagesLibrairie is set before the dialog, so it is already set when the full CCAM control
    ''' form loads. The local reference is dropped once the form closes.
    ''' </summary>
    Sub montrerControleCompletCCAM() Implements TransCAM_Library.Formsoin_interface.montrerControleCompletCCAM
        Dim frm As New frmControleComplet
        frm.forcagesLibrairie = True
        frm.ShowDialog()
        frm = Nothing
    End Sub
    Sub maj_donnees_patient() Implements TransCAM_Library.Formsoin_interface.maj_donnees_patient
        frmpatient.maj_donnees_patient()
    End Sub
    Public Sub reinitialiserMontant() Implements TransCAM_Library.Formsoin_interface.reinitialiserMontant
        Formsoin.FormSoin_Instance.reinitialiserMontant()
    End Sub
    Public Sub initNouFds_formsoin() Implements TransCAM_Library.Formsoin_interface.initNouFds_formsoin
        Formsoin.FormSoin_Instance.initNouFds_formsoin()
    End Sub
    Public Sub mise_a_jour_ligne_prestation_charger_fse_brouillon(ByVal ligne As Integer) Implements TransCAM_Library.Formsoin_interface.mise_a_jour_ligne_prestation_charger_fse_brouillon
        Formsoin.FormSoin_Instance.mise_a_jour_ligne_prestation_charger_fse_brouillon(ligne)
    End Sub
    ''' <summary>
    ''' Fills the convention list, lets the user pick one, and returns the chosen index, with the
    ''' contract name passed back through nomContrat. Show creates the form so that its list view
    ''' exists for remplirlistecomp. Both results are reset to 0 and "" first, so closing without a
    ''' choice yields index 0 and an empty name. Visible is set to False before ShowDialog because
    ''' ShowDialog throws on a form that is already shown. The fill's result goes to the shared res,
    ''' and the fill uses no regime filter ("").
    ''' </summary>
    Public Function afficheChoixConventionOC_Separe(ByRef rscor As DAO.Recordset, ByRef nomContrat As String) As Integer Implements TransCAM_Library.Formsoin_interface.afficheChoixConventionOC_Separe
        Dim indxc As Integer
        choixConventionFrm.Show()
        choixConventionFrm.windicechoixcomp = 0
        choixConventionFrm.wcontchoixcomp = ""
        TransCAM_Library.structures_publiques_librairie.res = choixConventionFrm.remplirlistecomp(rscor, choixConventionFrm, choixConventionFrm.lv1, "")
        choixConventionFrm.Visible = False
        choixConventionFrm.ShowDialog()
        nomContrat = choixConventionFrm.wcontchoixcomp
        indxc = choixConventionFrm.windicechoixcomp
        Return indxc
    End Function
    ''' <summary>
    ''' Fills the same list filtered by regime_caisse_centre, without the early Show. A fill result
    ''' of 0 returns 0 with an empty contract and shows nothing. A result of 1 with the ini key
    ''' [general] afficheconventionunique set to 0 takes the index the form already holds and closes
    ''' the form unseen; the key's default of 1 still shows the dialog. Every other case lets the
    ''' user pick, and an index of 0 after the dialog also clears numOc. Example: a result of 1 with
    ''' the key at 0 returns at once, while a result of 2 always opens the dialog.
    ''' </summary>
    Public Function afficheChoixConventionOC_Unique(ByRef rscor As DAO.Recordset, ByRef regime_caisse_centre As String, ByRef numOc As String) As Integer Implements TransCAM_Library.Formsoin_interface.afficheChoixConventionOC_Unique
        Dim indxc As Integer

        choixConventionFrm.windicechoixcomp = 0
        choixConventionFrm.wcontchoixcomp = ""

        TransCAM_Library.structures_publiques_librairie.res = choixConventionFrm.remplirlistecomp(rscor, choixConventionFrm, choixConventionFrm.lv1, regime_caisse_centre)

        If TransCAM_Library.structures_publiques_librairie.res = 0 Then
            indxc = 0
            choixConventionFrm.wcontchoixcomp = ""
        Else
            If TransCAM_Library.structures_publiques_librairie.res = 1 And DeclareCS32.GetPrivateProfileInt("general", "afficheconventionunique", 1, structures_publiques_generales.tcecini) = 0 Then
                indxc = choixConventionFrm.windicechoixcomp
                choixConventionFrm.Close()
            Else
                choixConventionFrm.ShowDialog()
                indxc = choixConventionFrm.windicechoixcomp
                If indxc = 0 Then
                    numOc = ""
                End If
            End If
        End If

        Return indxc
    End Function
    ''' <summary>
    ''' Reads the practitioner card and sets the care sheet up for that practitioner. With no reader
    ''' the method returns at once. A care sheet shown on its back side is first turned to its
    ''' front. lire_carte_ps reports through ByRef flags whether the card was unknown and whether it
    ''' was not programmed, and also returns a code; only its True result starts the setup below.
    ''' The bank loading, the unknown-card handling and the TLA state of mdfse item 4 at the end run
    ''' whatever the outcome.
    ''' </summary>
    Sub lire_carte_ps_interface() Implements TransCAM_Library.Formsoin_interface.lire_carte_ps_interface
        If TransCAM_Library.Declarat.pasdelecteur Then Exit Sub
        If Formsoin.FormSoin_Instance.btverso.Visible Then Formsoin.FormSoin_Instance.btversoclick()
        Dim carte_inconnue_erreur As Boolean
        Dim carte_non_programmee As Boolean = False

        Dim code_retour_carte_ps_inconnue As Integer = 0

        If Interface_entree_cps.lire_carte_ps(frmMain.fMainForm.timercps, carte_inconnue_erreur, carte_non_programmee, code_retour_carte_ps_inconnue) Then

            CommonServices.Log("miseajour_manuelle_autres_fichiers")
            TransCAM_Library.Mmain.miseajour_manuelle_autres_fichiers()

            ' A return code below 3 (0, 1 or 2) takes the direct path with the card's
            ' practitioner. A code of 3 or more goes through the situation choice dialog.
            If code_retour_carte_ps_inconnue < 3 Then
                SPrest.SP_Init()
                ajoute_acte_saisie_et_prix_liste()
                apres_chargement_praticien()


                If TransCAM_Library.Strfse.facfse.ident.avecOct Then
                    gereAffichageMenuOct()
                End If


                Dim retourWritePrivateProfileString As Integer
                ' Stores field 5 of the card block as [general] lastcps in the ini; retourIMT uses
                ' the same field as the practitioner's name. The result of the Windows call is
                ' kept in a local and not examined.
                retourWritePrivateProfileString = WritePrivateProfileString("general", "lastcps", bloc1cps.Fields(5), tcecini)

                'Initialisation des paramètres de la FSE
                TransCAM_Library.Interface_entree_librairie.initialisationParametresFeuilleDeSoins()
                ' The library's care-sheet parameters come first, then this interface's, then the
                ' form's initialisation and its data reload. init_interface_parfds runs the
                ' interface step and the form initialisation in the same order.
                initparfds_interface()

                Formsoin.FormSoin_Instance.initialisation_feuille_de_soins()

                Formsoin.FormSoin_Instance.chdonfds()
            Else
                'afficher la fenetre de choix du praticien
                Dim rep As New choixsitucps
                ' If the situation dialog reports a critical error, the library is closed and End
                ' stops the process at once. When the user confirms a situation, the prestation
                ' setup runs as on the direct path, except that the OCT menu is handled before the
                ' acts are added and the banks are loaded only for a programmed card.
                rep.ShowDialog()

                If rep.erreurCritique Then
                    fermerLibrairie()
                    End
                End If

                If rep.okChoixSituation Then
                    SPrest.SP_Init()
                    If Strfse.facfse.ident.avecOct Then
                        gereAffichageMenuOct()
                    End If
                    ajoute_acte_saisie_et_prix_liste()
                    If carte_non_programmee = False Then
                        Formsoin.FormSoin_Instance.chargementbanques()
                    End If

                    If TransCAM_Library.Declarat.modeTLA Then
                        Formsoin.FormSoin_Instance.mdfse.Item(4).Enabled = True
                    Else
                        Formsoin.FormSoin_Instance.mdfse.Item(4).Enabled = False
                    End If
                Else
                    ' Leaving the dialog without confirming a situation unchecks the validity box,
                    ' but only when the dialog reports the sheet as not valid.
                    If rep.fse_valide = False Then
                        Formsoin.FormSoin_Instance.fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                End If
            End If

        End If

        ' These final steps run on every path that reaches here, a failed read included. Banks are
        ' loaded unless the card is not programmed, an unknown card unchecks the validity box, and
        ' mdfse item 4 is enabled only in TLA mode.
        If carte_non_programmee = False Then
            Formsoin.FormSoin_Instance.chargementbanques()
        End If

        If carte_inconnue_erreur Then
            Formsoin.FormSoin_Instance.fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If TransCAM_Library.Declarat.modeTLA Then
            Formsoin.FormSoin_Instance.mdfse.Item(4).Enabled = True
        Else
            Formsoin.FormSoin_Instance.mdfse.Item(4).Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Loads an XML invoice into the care sheet by replaying it through the form, so that the
    ''' form's own events compute each line as if it had been typed. The patient and header fields
    ''' are written first, then each line, then the sheet-wide flags, the complementary data and the
    ''' care pathway, and the full recalculation comes last. The function returns 0 whenever it
    ''' reaches the end; the starting value of -1 is returned on none of the paths shown, and any
    ''' failure comes out as an exception from the calls.
    ''' </summary>
    Function chargerfsexml(ByVal nblignesxml As Short, _
                           ByVal patientxml As structures_publiques_xml.patientcartexml, _
                           ByVal facxml As structures_publiques_xml.facturexml) As Integer Implements TransCAM_Library.Formsoin_interface.chargerfsexml
        Dim i As Short
        Dim s As Short
        Dim j As Short

        Dim retourChargementFse As Integer = -1

        ' Only a non-empty invoice resets the form to a fresh draft. With 0 lines, the header
        ' fields are still written over the sheet on screen, and the line loop makes no pass
        ' because 0 To -1 is empty.
        If nblignesxml > 0 Then
            'avant chargement, mettre l'interface dans l'état brouillon pour pouvoir travailler 
            Formsoin.FormSoin_Instance.btversoclick()
            TransCAM_Library.Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
            Formsoin.FormSoin_Instance.chdonfds()
            Formsoin.FormSoin_Instance.loadrecto()
            Formsoin.FormSoin_Instance.Montantregle.Text = ""
            Formsoin.FormSoin_Instance.mtpaye.Text = ""
            Formsoin.FormSoin_Instance.c.Item(5).Text = "0.00"

            ' Focus is moved to the first act date and then to the first entry cell, which raises
            ' their focus events. The 100 DoEvents calls let those queued events run before the
            ' patient fields are written; this is a message pump, not a timed wait.
            Formsoin.FormSoin_Instance.datact.Item(0).Focus()
            Formsoin.FormSoin_Instance.tableaucp(0).Focus()
            modifcomboprescripteur = False

            For j = 1 To 100
                System.Windows.Forms.Application.DoEvents()
            Next j
        End If

        Formsoin.FormSoin_Instance.t.Item(2).Text = patientxml.nom
        Formsoin.FormSoin_Instance.t.Item(3).Text = patientxml.prenom

        Strfse.facfse.ident.datfse = facxml.ident.DateFSE
        ' In a .NET custom date format, "/" stands for the current culture's date separator, so
        ' the box shows day, month and year separated by that culture's character.
        Formsoin.FormSoin_Instance.datefds.Text = facxml.ident.DateFSE.ToString("dd/MM/yyyy")

        Strfse.facfse.ident.aldfse = facxml.ident.aldfse
        ' Under Option Compare Text the flags match both "O" and "o". Any other value, empty
        ' included, unchecks the box.
        If facxml.ident.aldfse = "O" Then
            Formsoin.FormSoin_Instance.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            Formsoin.FormSoin_Instance.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        Strfse.facfse.ident.accfse = facxml.ident.accfse
        If facxml.ident.accfse = "O" Then
            Formsoin.FormSoin_Instance.Check1.Item(0).CheckState = System.Windows.Forms.CheckState.Checked
            ' Work accident and maternity share the single date field dateaccmat: both accident
            ' flags copy it into dateacc, and maternity copies it into datmat. CDate runs only
            ' when the flag is "O", and it throws if the date text cannot be read. Example: accfse
            ' "O" and matfse "O" put the same date into both boxes.
            Strfse.facfse.ident.dateaccmat = CDate(facxml.ident.dateaccmat).ToString("dd/MM/yyyy")
            Formsoin.FormSoin_Instance.dateacc.Text = Strfse.facfse.ident.dateaccmat
        Else
            Formsoin.FormSoin_Instance.Check1.Item(0).CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        Strfse.facfse.ident.acctfse = facxml.ident.acctfse
        If facxml.ident.acctfse = "O" Then
            Formsoin.FormSoin_Instance.Check1.Item(1).CheckState = System.Windows.Forms.CheckState.Checked
            Strfse.facfse.ident.dateaccmat = CDate(facxml.ident.dateaccmat).ToString("dd/MM/yyyy")
            Formsoin.FormSoin_Instance.dateacc.Text = Strfse.facfse.ident.dateaccmat
        Else
            Formsoin.FormSoin_Instance.Check1.Item(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        Strfse.facfse.ident.matfse = facxml.ident.matfse
        If facxml.ident.matfse = "O" Then
            Formsoin.FormSoin_Instance.mater.CheckState = System.Windows.Forms.CheckState.Checked
            Strfse.facfse.ident.dateaccmat = CDate(facxml.ident.dateaccmat).ToString("dd/MM/yyyy")
            Formsoin.FormSoin_Instance.datmat.Text = Strfse.facfse.ident.dateaccmat
        Else
            Formsoin.FormSoin_Instance.mater.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If


        ' lieuexec 0 selects Option1; any other number selects Option2.
        If facxml.ident.lieuexec = 0 Then
            Formsoin.FormSoin_Instance.Option1.Checked = True
        Else
            Formsoin.FormSoin_Instance.Option2.Checked = True
        End If
        If facxml.ident.actserie = True Then
            Formsoin.FormSoin_Instance.actserie.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            Formsoin.FormSoin_Instance.actserie.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' natpj counts from 1 while SelectedIndex counts from 0, so natpj 3 selects index 2. A
        ' value of 0 or below leaves the combo as it was, and a value past the end of the list
        ' makes SelectedIndex throw.
        If facxml.ident.natpj > 0 Then
            Formsoin.FormSoin_Instance.Combonpj.SelectedIndex = facxml.ident.natpj - 1
        End If
        If facxml.ident.datepj <> "" Then
            Formsoin.FormSoin_Instance.datepj.Text = facxml.ident.datepj
        End If
        If facxml.ident.origpj <> "" Then
            Formsoin.FormSoin_Instance.origpj.Text = facxml.ident.origpj
        End If
        ' The prescription date is applied only when the text parses as a date; it is then stored
        ' and shown in dd/MM/yyyy form. Otherwise both keep their previous values.
        If IsDate(facxml.ident.datpres) Then
            Strfse.facfse.ident.datpres = CDate(facxml.ident.datpres).ToString("dd/MM/yyyy")
            Formsoin.FormSoin_Instance._saiprescripteur_0.Text = CDate(facxml.ident.datpres).ToString("dd/MM/yyyy")
        End If

        ' The prescriber's name and identifier are copied without any check, so an empty XML value
        ' empties the field.
        Formsoin.FormSoin_Instance._combosaiprescripteur_1.Text = facxml.ident.nomprescrip
        Strfse.facfse.ident.idprescripteur = facxml.ident.idprescripteur
        Formsoin.FormSoin_Instance._saiprescripteur_2.Text = Strfse.facfse.ident.idprescripteur


        ' forclost frames every line call below: it is True while a line is loaded directly as
        ' results and False while a line is replayed through its entry cell.
        Teleservices.Vitale_declaration.forclost = True

        pfds.premlig = 0
        pfds.oligec = 0

        SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), strfse.saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
        For i = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next i

        For s = 0 To nblignesxml - 1
            'chargement des données de la ligne
            Interface_entree_xml.chargerLigneXML(s)


            'si la ligne entre dans l'ecran
            If s >= pfds.premlig And s <= pfds.premlig + pfds.nbligs1 - 1 Then

                '++++++++++ ligne visible  ++++++++++++++++++++++++++++
                'Que l'on recharge sous forme de saisie


                Teleservices.Vitale_declaration.forclost = False

                ' A visible line is replayed in this order: focus in, make it the current line,
                ' set its date, pump, focus out, set the line parameters, rebuild the line detail,
                ' pump, and finally load the computed result, passing True for a visible line.
                ' oligec must be set before SP_LostFocus, which finds the row through it.
                saisiePrestation.SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(s - pfds.premlig), strfse.saisiefse(s).prestasaisie, s, True)

                pfds.oligec = s

                Formsoin.FormSoin_Instance.datact.Item(s - pfds.premlig).Text = strfse.saisiefse(s).datesaisie

                'attendre le chargement de la datefse
                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i

                SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), strfse.saisiefse(pfds.oligec).prestasaisie, pfds.oligec)

                set_parametres_ligne_presta()
                chgdetfds_interface(pfds.oligec)


                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i

                Interface_entree_xml.chargerLigneXML_Fin(s, True) 'chargement du resultat du calcul

            Else
                '********* ligne invisible ***************************

                'Que l'on charge directement sous forme de resultats de calcul
                Teleservices.Vitale_declaration.forclost = True
                ' on perd le focus pour ajouter le texte de prestation s dans la ligne presta
                SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(s - pfds.premlig), strfse.saisiefse(s).prestasaisie, s)

                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i
                ' For a hidden line the parameters and the detail are built for line s itself,
                ' while pfds.oligec keeps the last visible line; False is passed to
                ' chargerLigneXML_Fin.
                set_parametres_ligne_presta()
                chgdetfds_interface(s)

                Interface_entree_xml.chargerLigneXML_Fin(s, False) 'chargement du resultat du calcul

            End If
        Next

        ' A second pass goes over the screen rows and stops at the first empty entry. Each filled
        ' row gets the focus and then loses it again with forclost False, with 20 pumps after each
        ' step, so that every visible line goes through the form's entry handling once more after
        ' all lines are loaded.
        For j = 0 To pfds.nbligs1 - 1
            If strfse.saisiefse(j).prestasaisie = "" Then
                Exit For
            Else

                'défocaliser
                Teleservices.Vitale_declaration.forclost = False
                saisiePrestation.SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(j), strfse.saisiefse(j).prestasaisie, j, True)
                For i = 1 To 20
                    System.Windows.Forms.Application.DoEvents()
                Next i

                'refocaliser
                Teleservices.Vitale_declaration.forclost = False
                SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(j), strfse.saisiefse(j).prestasaisie, j)

                For i = 1 To 20
                    System.Windows.Forms.Application.DoEvents()
                Next i
            End If
        Next j
        For i = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next i

        ' on impose l'enregistrement partiel
        Formsoin.FormSoin_Instance.enregreg.DialogResult = System.Windows.Forms.DialogResult.Yes

        'si TPAMO = 'O'
        If facxml.ident.tpamo = "O" Then Formsoin.FormSoin_Instance.tpamo.CheckState = 1 Else Formsoin.FormSoin_Instance.tpamo.CheckState = 0


        'si TPCOMP = 'O'
        If facxml.ident.tpcomp = "O" Then

            'le nom de l'assuré peut changer
            Formsoin.FormSoin_Instance.majongpat()
            'appliquer seulement les informations de la facture XML
            TransCAM_Library.Interface_entree_xml.set_complementaire_xml(facxml, Formsoin.FormSoin_Instance.CASAME.Checked)

            ' The complementary third-party box is ticked only for an attest that is not CMU. When
            ' attcmu is True the box keeps its current state, and CMU itself is ticked after the
            ' recalculation below.
            If facxml.ident.attcmu = False Then Formsoin.FormSoin_Instance.tpcomp.CheckState = 1

        Else
            Formsoin.FormSoin_Instance.tpcomp.CheckState = 0
        End If

        ' forcermodeXML "2" forces piecejustif to "2" on the complementary part, after
        ' set_complementaire_xml has written it.
        If TransCAM_Library.structures_publiques_xml.forcermodeXML = "2" Then
            TransCAM_Library.Strfse.facfse.ident.cc.piecejustif = "2"
        End If

        For j = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next j

        ' doit etre fait avant le recalcul et situé après le chargement du complémentaire
        If TransCAM_Library.Interface_entree_cps.verifierDreXML(facxml) Then
            Formsoin.FormSoin_Instance.DRE.CheckState = 1
        End If

        ' The care-pathway boxes, the oriented doctor's names and the IPS choice are applied only
        ' when the practitioner is concerned by the pathway. The names pass through ucasejc before
        ' they are displayed.
        If TransCAM_Library.Interface_entree_cps.ps_concerne_parcours() Then
            If facxml.ident.JEMT Then
                Formsoin.FormSoin_Instance.Checkjemt.CheckState = 1
            End If
            If facxml.ident.AUTMT Then
                Formsoin.FormSoin_Instance.Checkdeclmt.CheckState = 1
            End If
            If facxml.ident.PASMT Then
                Formsoin.FormSoin_Instance.Checkpasmt.CheckState = 1
            End If

            If facxml.ident.nomoriente <> "" Then
                Formsoin.FormSoin_Instance.nomoriente.Text = Teleservices.StringUtil.ucasejc(facxml.ident.nomoriente)
            End If
            If facxml.ident.prenomoriente <> "" Then
                Formsoin.FormSoin_Instance.prenomoriente.Text = Teleservices.StringUtil.ucasejc(facxml.ident.prenomoriente)
            End If

            For j = 1 To 10
                System.Windows.Forms.Application.DoEvents()
            Next j

            For j = 0 To Formsoin.FormSoin_Instance.listmt.Items.Count - 1
                ' IPS is compared with the last character of each list item's text. There is no
                ' Exit For, so when several items end with that character the last one stays
                ' selected; when none matches, the selection is left untouched. Under Option
                ' Compare Text, the UCase call changes nothing in the match.
                If Right(Formsoin.FormSoin_Instance.listmt.GetItemText(Formsoin.FormSoin_Instance.listmt.Items(j)), 1) = UCase(facxml.ident.IPS) Then
                    Formsoin.FormSoin_Instance.listmt.SelectedIndex = j
                End If
            Next j
        End If

        ' Every field is in place before these two calls: the base and rate parameters are set
        ' first, then recalcul_fse rebuilds the totals from the loaded acts. The CMU flag is set
        ' only after this recalculation.
        set_parametres_calcul_base_taux_remb()


        'recalcul de la feuille de soins pour avoir tout à jour à partir des pactes
        recalcul_fse()

        If facxml.ident.attcmu = True Then
            'si nonassuré CMU declarer ainsi (une seule ligne de soins à zero et pas de
            'complémentaire, on coche la case CMU
            'si CMU, que ne sois pas ensuite accidentable
            Strfse.facfse.ident.topcmu = True
            Formsoin.FormSoin_Instance.CMU.CheckState = System.Windows.Forms.CheckState.Checked

        End If

        retourChargementFse = 0 'réussite

        Return retourChargementFse

    End Function
    Function reglementpartiel() As Integer Implements TransCAM_Library.Formsoin_interface.reglementpartiel
        Return Formsoin.FormSoin_Instance.reglementPartielFsoin()
    End Function
    ''' <summary>
    ''' Purge progress is not shown here; whatever the counts, the answer is False.
    ''' </summary>
    Function signalerAvancementPurge(type As PURGEAUTO_TYPE, duree As PURGEAUTO_DUREE, enrDeleted As Integer, filesDeleted As Integer) As Boolean Implements Formsoin_interface.signalerAvancementPurge
        Return False
    End Function
    ''' <summary>
    ''' After the modal closes, the chosen type is copied out before the default instance is
    ''' released. The last line assigns a comparison: the result is True when cmuabandon is 0 after
    ''' the dialog, and False otherwise.
    ''' </summary>
    Public Function choixCMU(ByRef ACStypechoix As TransCAM_Library.structures_publiques_sts.ACStypechoixenum) As Boolean Implements TransCAM_Library.Formsoin_interface.choixCMU
        frmcmu.ShowDialog()
        ACStypechoix = frmcmu.ACStypechoix
        frmcmu = Nothing
        choixCMU = cmuabandon = 0
    End Function
    Public Sub afficheChoixForcage() Implements TransCAM_Library.Formsoin_interface.afficheChoixForcage
        frmForcage.ShowDialog()
    End Sub
    Public Sub verifierSaisie(ByRef SP_Value As String, ByRef indicesaisie As Short) Implements TransCAM_Library.Formsoin_interface.verifierSaisie
        SPrest.verifierSaisie(SP_Value, indicesaisie)
    End Sub
    ''' <summary>
    ''' Shows or hides the waiting form's default instance without closing it, so
    ''' afficherMessageAttente can change its label while the form is up.
    ''' </summary>
    Public Sub montrerMessageAttente(ByVal montrer As Boolean) Implements TransCAM_Library.Formsoin_interface.montrerMessageAttente
        If montrer Then
            Formattente.Show()
        Else
            Formattente.Hide()
        End If
    End Sub
    ''' <summary>
    ''' A message under 30 characters is framed by a prefix ending in four dots and a trailing "
    ''' ...."; from 30 characters on, a shorter two-dot prefix and no tail keep the label narrower.
    ''' Example: a 10-character message gets both frames, and a 40-character message gets only the
    ''' short prefix.
    ''' </summary>
    Public Sub afficherMessageAttente(ByVal message As String) Implements TransCAM_Library.Formsoin_interface.afficherMessageAttente
        If message.Length < 30 Then
            Formattente.Labattente.Text = "TransCAM .... " & message & " ...."
        Else
            Formattente.Labattente.Text = "TransCAM .. " & message
        End If
    End Sub
    Public Sub creer_patient(ByVal indp As Integer) Implements TransCAM_Library.Formsoin_interface.creer_patient
        TransCAM_Library.patient_base.db_dyna_add_patient(indp)
    End Sub
    Public Sub misajour_patient(ByVal indp As Object) Implements TransCAM_Library.Formsoin_interface.misajour_patient
        TransCAM_Library.patient_base.db_dyna_upd_patient(indp)

    End Sub
    ''' <summary>
    ''' Finds the current card beneficiary in the patients' base and returns the complementary
    ''' identifier stored for them, or "" when no row matches or the field is Null. The match uses
    ''' LIKE on the normalised birth name and first name, with accents handled by trtaccentforlike,
    ''' plus the first eight characters of the card's birth date against datelunaire. After the
    ''' query the code reads Vitale_declaration.dyna_patient, so the result is expected there, and
    ''' the current patient row seen by okPatientBase and getIdentifiantPatientCourantBase changes
    ''' too. With several matches, the first row is used.
    ''' </summary>
    Public Function getContratMutuelleBasePatient() As String Implements TransCAM_Library.Formsoin_interface.getContratMutuelleBasePatient
        Dim rq As String
        'recherche code cpam patient
        rq = "select * from patient where nom like '" & accesbd32.trtaccentforlike(Teleservices.Vitale_function.normalizenomprenom(structures_publiques_cartevitale.VITALE.benef(benec).Fields(structures_publiques_cartevitale.VITALE_NOM_PATRO))) & _
                "' and prenom like '" & accesbd32.trtaccentforlike(Teleservices.Vitale_function.normalizenomprenom(structures_publiques_cartevitale.VITALE.benef(benec).Fields(structures_publiques_cartevitale.VITALE_PRENOM))) & _
                "' and datelunaire='" & Microsoft.VisualBasic.Left(VITALE.benef(benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 8) & "'"

        TransCAM_Library.patient_base.db_dyna_patient(rq)

        ' EOF and BOF are both True only on a recordset with no rows.
        If Teleservices.Vitale_declaration.dyna_patient.EOF And Teleservices.Vitale_declaration.dyna_patient.BOF Then
            getContratMutuelleBasePatient = ""
        Else
            Teleservices.Vitale_declaration.dyna_patient.MoveFirst()
            getContratMutuelleBasePatient = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("identmutuelle"))
        End If
    End Function
    Public Sub ajout_patient_xml(ByVal patientnvxml As structures_publiques_cartevitale.patientcreationxml) Implements TransCAM_Library.Formsoin_interface.ajout_patient_xml
        TransCAM_Library.patient_base.ajout_patient_xml(patientnvxml)
    End Sub
    Public Sub charger_vitale_manuel(ByVal en_smg As Boolean) Implements TransCAM_Library.Formsoin_interface.charger_vitale_manuel
        'rajouter le sexe ici, quand les données le permettent
        TransCAM_Library.patient_base.charger_vitale_manuel(en_smg)
    End Sub
    Public Function exportXmlPatient(ByVal patientxml As structures_publiques_xml.patientcartexml, _
                                     ByVal nomAssure As String, _
                                     ByVal nomBeneficiaire As String) As TransCAM_Library.structures_publiques_xml.retourExportXMLStr _
                                     Implements TransCAM_Library.Formsoin_interface.exportXmlPatient
        Return TransCAM_Library.patient_base.exportXmlPatient(patientxml, nomAssure, nomBeneficiaire)
    End Function
    Public Function rechercher_patient_vitale(ByVal indvitale As Short) As Boolean Implements TransCAM_Library.Formsoin_interface.rechercher_patient_vitale
        Return TransCAM_Library.patient_base.rechercher_patient_vitale(indvitale)
    End Function

    Public Sub TLA_MAJ_DonneesComp(ByVal donneesCompTLA() As SSVBloc, _
                                   ByVal nbdonneesCompTLA As Short) Implements TransCAM_Library.Formsoin_interface.TLA_MAJ_DonneesComp
        TransCAM_Library.patient_base.TLA_MAJ_DonneesComp(donneesCompTLA, nbdonneesCompTLA)
    End Sub

    'Cette fonction prend en argument une chaine indiquant le nom du champs dont on souhaite l'information
    'par exemple "nompatronymique".
    'la fonction retourne ensuite la chaine de caractère demandée 
    Public Function getInfoRtfDeBasePatient(ByVal typeInfoAChercher As String, _
                                            ByRef infoRetournee As String) As Boolean Implements TransCAM_Library.Formsoin_interface.getInfoRtfDeBasePatient
        Return TransCAM_Library.patient_base.getInfoRtfDeBasePatient(typeInfoAChercher, infoRetournee)
    End Function
    ''' <summary>
    ''' True as soon as the current patient recordset has any row, whatever its position.
    ''' </summary>
    Public Function okPatientBase() As Boolean Implements TransCAM_Library.Formsoin_interface.okPatientBase
        If Teleservices.Vitale_declaration.dyna_patient.EOF And Teleservices.Vitale_declaration.dyna_patient.BOF Then
            'patient courant non trouvé dans la base
            Return False
        End If
        Return True
    End Function
    Public Sub selectionnerPatientCourantBaseSiPresent(ByVal identPatient As Integer) Implements TransCAM_Library.Formsoin_interface.selectionnerPatientCourantBaseSiPresent
        TransCAM_Library.patient_base.selectionnerPatientCourantBaseSiPresent(identPatient)
    End Sub
    Public Function recupereInfosPatientImpression(ByVal identPatient As Integer, _
                                                   ByVal nomPatient As String, _
                                                   ByVal prenomPatient As String) As TransCAM_Library.structures_publiques_librairie.tPatientInfos Implements TransCAM_Library.Formsoin_interface.recupereInfosPatientImpression
        Return TransCAM_Library.patient_base.recupereInfosPatientImpression(identPatient, nomPatient, prenomPatient)
    End Function
    Public Sub savprixixranix() Implements TransCAM_Library.Formsoin_interface.savprixixranix
        TransCAM_Library.patient_base.savprixixranix()
    End Sub
    ''' <summary>
    ''' Returns -1 for an empty recordset. Otherwise it returns the current row's identifiant,
    ''' trimmed and converted; text that is not a number throws.
    ''' </summary>
    Public Overloads Function getIdentifiantPatientCourantBase() As Integer Implements TransCAM_Library.Formsoin_interface.getIdentifiantPatientCourantBase
        If Teleservices.Vitale_declaration.dyna_patient.EOF And Teleservices.Vitale_declaration.dyna_patient.BOF Then
            Return -1
        Else
            Return CType(Trim(Teleservices.Vitale_declaration.dyna_patient.Fields("identifiant").Value), Integer)
        End If
    End Function
    Public Sub SetPeriodesMutuelleDeBasePatient(index_beneficiaire As Int32,
                                                contrat_vitale_sans_date_de_validite As Boolean) Implements TransCAM_Library.Formsoin_interface.SetPeriodesMutuelleDeBasePatient
        TransCAM_Library.patient_base.SetPeriodesMutuelleDeBasePatient(index_beneficiaire, contrat_vitale_sans_date_de_validite)
    End Sub
    ''' <summary>
    ''' getInfosPatientBase reads the current row of dyna_patient, as left by the last query that
    ''' filled it.
    ''' </summary>
    Public Function getInfosPatientBase() As donnpatass Implements TransCAM_Library.Formsoin_interface.getInfosPatientBase
        Return TransCAM_Library.patient_base.getInfosPatientBase(dyna_patient)
    End Function
    ''' <summary>
    ''' Every quote in the three values is doubled so that they stay inside the SQL literals: a'b
    ''' becomes a''b. The recordset is closed as soon as getInfosPatientBase has filled the
    ''' structure. With no match, the result is whatever that function gives for an empty recordset.
    ''' </summary>
    Public Function getInfosPatientBaseSelection(ByVal numSecu As String, ByVal dateNaissance As String, ByVal rang As String) As donnpatass Implements TransCAM_Library.Formsoin_interface.getInfosPatientBaseSelection
        Dim dyna As DAO.Recordset = TransCAM_Library.patient_base.base_patient.OpenRecordset("select * from patient where secuassu = '" & Replace(numSecu, "'", "''") & "' and datelunaire = '" & Replace(dateNaissance, "'", "''") & "' and ranggem = '" & Replace(rang, "'", "''") & "'", _
                                                                                         DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        Dim infos As donnpatass = TransCAM_Library.patient_base.getInfosPatientBase(dyna)
        dyna.Close()
        Return infos
    End Function
    ''' <summary>
    ''' identPatient goes into the SQL as a bare number, so it must be numeric text. Open type 4 is
    ''' DAO's snapshot. No row gives the fixed unknown-regime text; otherwise the label is built
    ''' from the regime, caissegest and centregest fields, with Null fields read as "" or 0.
    ''' </summary>
    Public Function getLibelleRegimePatient(ByVal identPatient As String) As String Implements TransCAM_Library.Formsoin_interface.getLibelleRegimePatient
        Dim laCaisse As String = ""

        Dim request As String = "select * from patient where identifiant=" + identPatient

        Dim dynapat As DAO.Recordset = base_patient.OpenRecordset(request, 4, dbOptions)
        If dynapat.EOF And dynapat.BOF Then
            laCaisse = "Regime patient inconnu"
        Else
            laCaisse = Interface_entree_librairie.get_libelle_regime(Teleservices.fonctionsCommunes.videsinull(dynapat.Fields("regime")), _
                                                                     zerosinull(dynapat.Fields("caissegest")), _
                                                                      videsinull(dynapat.Fields("centregest")), _
                                                                      True)
        End If
        dynapat.Close()
        Return laCaisse
    End Function
    ''' <summary>
    ''' The invoice of a manual treatment is printed as its care sheet is reprinted.
    ''' </summary>
    Public Sub TransImpressionFacture(ByVal nofact As Integer) Implements Formsoin_interface.TransImpressionFacture
        imprimerFeuilleDeSoins(nofact)
    End Sub
    Public Sub receptionRSP(ByVal infosRspRecu As TransCAM_Library.structures_publiques_librairie.RSPInfos) _
           Implements TransCAM_Library.Formsoin_interface.receptionRSP
    End Sub
    ''' <summary>
    ''' Puts the form into a printable state before the library reprints FSE noFse. The steps are:
    ''' formatting parameters, front side, cleared amount boxes, a pump for the form's events,
    ''' default cursor, reprint parameters, and finally imprimerFse called with Nothing, 0 and True.
    ''' TransImpressionFacture uses this same path for invoices.
    ''' </summary>
    Public Sub imprimerFeuilleDeSoins(ByVal noFse As Integer) Implements Formsoin_interface.imprimerFeuilleDeSoins
        'voir la procédure reimpfse
        'reimprime une fds

        set_parametres_mise_en_forme_fse()

        Formsoin.FormSoin_Instance.loadrecto()

        Formsoin.FormSoin_Instance.Montantregle.Text = ""
        Formsoin.FormSoin_Instance.mtpaye.Text = ""
        Formsoin.FormSoin_Instance.c.Item(5).Text = "0.00"

        Dim i As Integer
        For i = 1 To 100
            System.Windows.Forms.Application.DoEvents()
        Next i

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        set_parametres_reimpression_fse()
        modifcomboprescripteur = False

        TransCAM_Library.interface_entree_Transmission.imprimerFse(noFse, Nothing, 0, True)
    End Sub
    ''' <summary>
    ''' Shows the news alert at most once per calendar week and reports whether the alert asked the
    ''' application to close. [actualites] aucune = 1 turns the alert off for good. The week number
    ''' comes from the current culture's calendar with the FirstDay rule and Sunday as the first
    ''' day, so the week holding 1 January is week 1. The year and the two-digit week form a single
    ''' number: in week 7 it is the four-digit year followed by 07, and a dejavu at or above it
    ''' means the alert was already shown this week. The main form is closed and True returned only
    ''' when the alert sets coderetourne.
    ''' </summary>
    Public Function retourTransmission() As Boolean Implements Formsoin_interface.retourTransmission
        Dim fDateInfo As System.Globalization.DateTimeFormatInfo
        Dim fCalendar As System.Globalization.Calendar
        Dim Num_sem As Integer

        'si la consultation du site a été refusée definitivement retourne false
        If GetPrivateProfileInt("actualites", "aucune", 0, structures_publiques_generales.tcecini) = 1 Then
            Return False
        End If
        'Recherche du numéro de semaine


        fDateInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
        fCalendar = fDateInfo.Calendar
        Num_sem = fCalendar.GetWeekOfYear(Microsoft.VisualBasic.Now, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
        'recherche si déja l'alerte déja affichée
        If GetPrivateProfileInt("actualites", "dejavu", 0, structures_publiques_generales.tcecini) >= Microsoft.VisualBasic.Val(CStr(Microsoft.VisualBasic.Now.ToString("yyyy")) + CStr(Num_sem.ToString("00"))) Then
            Return False
        End If

        coderetourne = False
        frmalerte.navigate(True)  'avec affichage
        If coderetourne Then
            frmMain.fMainForm.Close()
            Return True
        End If


        Return False
    End Function

    ''' <summary>
    ''' Compaction runs with the timers that could touch the bases stopped and base_patient closed;
    ''' compacterBaseDeDonnees reports through baseCopiee whether its copy was made. Success returns
    ''' True. A failure after the copy logs and shows where the copy sits in the Windows temp
    ''' folder, then ends the process. A failure before the copy leaves the base as it was and
    ''' returns False. The timers are not restarted here; the only caller in this class ends the
    ''' process afterwards.
    ''' </summary>
    Public Function Purge_CompactDatabase() As Boolean
        'fonction qui compacte la DB
        'effectue une copie
        'ne compacte pas si la copie ne réussit pas
        'compacte la base si la copie a réussit
        Dim baseCopiee As Boolean

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        Log("Début du compactage")

        System.Windows.Forms.Application.DoEvents()

        'arrêter les timers
        With frmMain.fMainForm
            .timervitale.Enabled = False
            .timercps.Enabled = False
            .TimerEnvoiAuto.Enabled = False
            .TimerSignalerRejets.Enabled = False
            .Timxml.Enabled = False
            .Timercps2.Enabled = False
        End With

        baseCopiee = False

        Log(vbTab & "Fermeture des bases de données")

        'fermer les bases pour faire le compactage
        base_patient.Close()

        If Interface_entree_librairie.compacterBaseDeDonnees(baseCopiee) Then
            'avec succès
            Log("Fin du compactage")
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Purge_CompactDatabase = True
        Else
            If baseCopiee Then
                Log("ERREUR : Erreur pendant le compactage")


                Log("Il faut copier le fichier " & GetWindowsTempDir() & "tmp.mdb sous " & accesbd32.baseenvoi)

                MsgBox("Erreur " & Err.Number & " (" & ErrorToString() & ")" & vbCrLf & vbCrLf & "Une erreur s'est produite pendant le compactage de la base de données TransCAM." & vbCrLf & _
                       "TransCAM ne pourra sans doute pas fonctionner correctement." & vbCrLf & _
                       "Une copie de votre base de données après la purge et avant compactage a été effectuée dans le fichier " & GetWindowsTempDir() & "tmp.mdb" & vbCrLf & vbCrLf & _
                       "Contactez le support technique TransCAM...", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
                Purge_CompactDatabase = False
                End

            Else
                Log("ERREUR : impossible de copier la base sous " & GetWindowsTempDir() & "tmp.mdb")
                MsgBox("Erreur " & Err.Number & " (" & ErrorToString() & ")" & vbCrLf & vbCrLf & "Une erreur s'est produite avant le compactage de la base de données TransCAM." & vbCrLf & _
                       "Cette erreur a peut-être été provoquée par un manque de place sur le disque dur C:" & vbCrLf & vbCrLf & _
                       "Votre base de donnée n'a pas été compactée mais vous pouvez utiliser TransCAM normalement...", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
                Purge_CompactDatabase = False
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function
    ''' <summary>
    ''' Whatever the compaction result, the user is told the program must stop, the library is
    ''' closed, and End ends the process.
    ''' </summary>
    Public Sub compacterBaseDeDonneePurge() Implements TransCAM_Library.Formsoin_interface.compacterBaseDeDonneePurge
        Dim message As String
        message = ""
        If Purge_CompactDatabase() Then
            message = message & vbCrLf & vbCrLf & "La base de données de télétransmission a été compactée." & vbCrLf
        Else
            message = message & vbCrLf & vbCrLf & "La base de données de télétransmission n'a pas été compactée." & vbCrLf
        End If
        message = message & "TransCAM doit maintenant être arrêté..."

        MsgBox(message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "TransCAM")

        fermerLibrairie()
        End
    End Sub
    Public Sub afficherParametresTransmission() Implements TransCAM_Library.Formsoin_interface.afficherParametresTransmission
        ParamEnv.ShowDialog()
    End Sub
    ''' <summary>
    ''' annule unticks the work-accident box, the same box that acctfse drives in chargerfsexml.
    ''' Otherwise the card's answer is applied: premiersSoins "O" ticks the box, "N" unticks it, and
    ''' any other value leaves it alone. The six accident fields are copied as given, then
    ''' recalcul_fse and voirenregpartiel run in that order.
    ''' </summary>
    Public Sub choixAccidentDeTravail(ByVal annule As Boolean, ByVal choixAtV As tChoixAt) Implements TransCAM_Library.Formsoin_interface.choixAccidentDeTravail
        If annule Then
            Formsoin.FormSoin_Instance.Check1.Item(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            'réponse de la carte vitale
            'appliquer la réponse à la FSE enrichie

            If choixAtV.premiersSoins = "O" Then Formsoin.FormSoin_Instance.prems.CheckState = 1
            If choixAtV.premiersSoins = "N" Then Formsoin.FormSoin_Instance.prems.CheckState = 0

            Formsoin.FormSoin_Instance.noacc.Text = choixAtV.noacc
            Formsoin.FormSoin_Instance.cleacc.Text = choixAtV.cleacc
            Formsoin.FormSoin_Instance.dateacc.Text = choixAtV.dateacc
            Formsoin.FormSoin_Instance.regacc.Text = choixAtV.regacc
            Formsoin.FormSoin_Instance.caisseacc.Text = choixAtV.caisseacc
            Formsoin.FormSoin_Instance.centacc.Text = choixAtV.centacc

            'mettre à vue une mise à jour du calcul
            Interface_pour_library_transCAM_sortie.recalcul_fse()
            Formsoin.FormSoin_Instance.voirenregpartiel()
        End If


    End Sub
    ''' <summary>
    ''' Every control of the prescriber area takes the same visibility, so the panel, its check box,
    ''' the labels, the entry boxes and the combo appear or vanish together.
    ''' </summary>
    Public Sub afficheChoixPrescripteur(ByVal affiche As Boolean) Implements TransCAM_Library.Formsoin_interface.afficheChoixPrescripteur
        Formsoin.FormSoin_Instance.Panelpresc2.Visible = affiche
        Formsoin.FormSoin_Instance.Check6.Visible = affiche

        Formsoin.FormSoin_Instance._Labprescripteur_0.Visible = affiche
        Formsoin.FormSoin_Instance._saiprescripteur_0.Visible = affiche
        Formsoin.FormSoin_Instance._Labprescripteur_1.Visible = affiche
        Formsoin.FormSoin_Instance._saiprescripteur_1.Visible = affiche
        Formsoin.FormSoin_Instance._combosaiprescripteur_1.Visible = affiche
        Formsoin.FormSoin_Instance._Labprescripteur_2.Visible = affiche
        Formsoin.FormSoin_Instance._saiprescripteur_2.Visible = affiche
    End Sub
    ''' <summary>
    ''' Uses the same interface-then-form order as the setup after a card read in
    ''' lire_carte_ps_interface.
    ''' </summary>
    Public Sub init_interface_parfds() Implements TransCAM_Library.Formsoin_interface.init_interface_parfds
        initparfds_interface()
        Formsoin.FormSoin_Instance.initialisation_feuille_de_soins()
    End Sub
    ''' <summary>
    ''' Unlike gereAffichageMenuOct, this method adds the item only when the invoice has OCT, and it
    ''' always finishes with the form's OCT and DRE refresh. In the Else branch avecOct is already
    ''' False, so only the item's presence decides the removal.
    ''' </summary>
    Public Sub miseAJourOct() Implements TransCAM_Library.Formsoin_interface.miseAJourOct
        'si l'utilisateur n'est pas OCT, ne pas afficher le menu OCT
        If Strfse.facfse.ident.avecOct Then
            If frmMain.mnuGestion.DropDownItems("octItem") Is Nothing Then
                Dim toolStripMenuItem48 As New System.Windows.Forms.ToolStripMenuItem()
                toolStripMenuItem48.Name = "octItem"
                toolStripMenuItem48.Tag = "Lancer la fenêtre d'échange avec les OCT"
                toolStripMenuItem48.Text = "Fenêtre d'échange avec les OCT"
                AddHandler toolStripMenuItem48.Click, New System.EventHandler(AddressOf frmMain.octItem_Click)
                frmMain.mnuGestion.DropDownItems.Add(toolStripMenuItem48)

            End If
        Else
            If Strfse.facfse.ident.avecOct = False And Not frmMain.mnuGestion.DropDownItems("octItem") Is Nothing Then
                frmMain.mnuGestion.DropDownItems.Remove(frmMain.mnuGestion.DropDownItems("octItem"))
            End If
        End If
        Formsoin.FormSoin_Instance.miseAJourOctDre()
    End Sub
    ''' <summary>
    ''' Warns the user, goes back to the first beneficiary (benec 0), asks the form for a new
    ''' document whatever that call returns, and then shows the new-patient screen, so the sheet
    ''' built on the old contract is dropped.
    ''' </summary>
    Public Sub apresModificationConventionContratComplementaire() Implements TransCAM_Library.Formsoin_interface.apresModificationConventionContratComplementaire
        MsgBox("Vous avez modifié des éléments du contrat complémentaire en cours : la feuille de soins va être annulée")
        benec = 0
        If Not Formsoin.FormSoin_Instance.loadnewdoc() Then
        End If
        Formsoin.FormSoin_Instance.affnoupatient()
    End Sub
    ''' <summary>
    ''' The bases are closed first, then the library, then End stops the process at once.
    ''' </summary>
    Public Overloads Sub fermerApplication() Implements TransCAM_Library.Formsoin_interface.fermerApplication
        fermerBasesTransCAM()
        TransCAM_Library.interface_entree_generale_librairie.fermerLibrairie()
        End
    End Sub
    Public Sub gererFSETLA(ByVal identFse As Integer) Implements TransCAM_Library.Formsoin_interface.gererFSETLA
        'rien ici
    End Sub

    ''' <summary>
    ''' Refreshes the IMT button from the service reply held in medecinIMT, using statutIMT_exec and
    ''' statutIMT_result. Each call first resets the display: a new info form, a transparent button,
    ''' a cleared tooltip and white name boxes. No reply shows the error image. An execution status
    ''' of 1 shows the error image with the message. Otherwise the tooltip shows the code and the
    ''' message, and the image depends on the result: 2 gives the question image, 1 the IMT image,
    ''' and any other value the error image.
    ''' </summary>
    Private Sub Formsoin_interface_retourIMT() Implements Formsoin_interface.retourIMT 
        'changer l'image du bouton d'information IMT
        Formsoin.FormSoin_Instance.frmInfosMT = New FrmIMT
        Formsoin.FormSoin_Instance.btnIMT.BackColor = System.Drawing.Color.Transparent
        ' This light purple marks the name boxes that the service filled itself.
        Dim g As Color = System.Drawing.Color.FromArgb(255, 196, 169, 252)
        Formsoin.FormSoin_Instance.tpIMT.RemoveAll()
        Formsoin.FormSoin_Instance.tpIMT.ShowAlways = True
        Formsoin.FormSoin_Instance.tpIMT.Active = True

        Formsoin.FormSoin_Instance.nomoriente.BackColor = System.Drawing.Color.White
        Formsoin.FormSoin_Instance.prenomoriente.BackColor = System.Drawing.Color.White

        If medecinIMT Is Nothing Then
            Formsoin.FormSoin_Instance.tpIMT.SetToolTip(Formsoin.FormSoin_Instance.btnIMT, "Un problème est survenue lors de l'appel du service.")
            Formsoin.FormSoin_Instance.btnIMT.BackgroundImage = My.Resources.imti_error
        Else
            ' ToLocalTime treats a DateTime of unspecified kind as UTC; the result is turned into
            ' text using the current culture.
            Dim testDate As String = "Temps: " & medecinIMT.temps.ToLocalTime()
            If statutIMT_exec = 1 Then
                Formsoin.FormSoin_Instance.btnIMT.BackgroundImage = My.Resources.imti_error
                Formsoin.FormSoin_Instance.tpIMT.SetToolTip(Formsoin.FormSoin_Instance.btnIMT, medecinIMT.message + Environment.NewLine + testDate)
            Else
                Formsoin.FormSoin_Instance.tpIMT.SetToolTip(Formsoin.FormSoin_Instance.btnIMT, medecinIMT.code + "-" + medecinIMT.message + Environment.NewLine + testDate)

                If statutIMT_result = 2 Then
                    Formsoin.FormSoin_Instance.btnIMT.BackgroundImage = My.Resources.IMTi_interrogation
                ElseIf statutIMT_result = 1 Then
                    Formsoin.FormSoin_Instance.btnIMT.BackgroundImage = My.Resources.IMTi
                    ' An empty oriented-doctor box is filled from the reply and highlighted, with
                    ' the button turned purple. A name already typed stays on screen, and the
                    ' reply only goes to the fields kept for the base.
                    If Formsoin.FormSoin_Instance.nomoriente.Text = "" Then
                        'si le champ est vide
                        Formsoin.FormSoin_Instance.btnIMT.BackColor = System.Drawing.Color.MediumPurple
                        Formsoin.FormSoin_Instance.nomoriente.Text = medecinIMT.Nom
                        Formsoin.FormSoin_Instance.prenomoriente.Text = medecinIMT.Prenom
                        Formsoin.FormSoin_Instance.nomoriente.BackColor = g
                        Formsoin.FormSoin_Instance.prenomoriente.BackColor = g
                    Else
                        'on change les champs pour la base  
                        Formsoin.FormSoin_Instance.nom_medecinBD = medecinIMT.Nom
                        Formsoin.FormSoin_Instance.prenom_medecinBD = medecinIMT.Prenom
                    End If

                    ' verification si le résultat est pour nous, si le medecin traitant est un pro de sante
                    Dim pratinfos As infoPraticien
                    pratinfos = New infoPraticien

                    ' The billing identifier is taken from fields 2 and 3 of the card block
                    ' together.
                    pratinfos.identifiantFacturationPs = bloc1cps.Fields(2) + bloc1cps.Fields(3)
                    'recup de l'idFacturation PS puis le transformer en identifiant numérique de praticien


                    Dim x509 As System.Security.Cryptography.X509Certificates.X509Certificate2

                    x509 = CommonServices.factory.getSignatureCertificate

                    Dim classecps As String = LordeRia.cps.CpsUtil.getCardType(x509)

                    ' For a CDE-CPE card, the names come from the practitioner list, found by
                    ' billing identifier through getIndexPraticien. For any other card they come
                    ' from fields 5 and 6 of the card block.
                    If classecps = "CDE-CPE" Then
                        ' The practitioner is looked up by billing identifier alone; empty names
                        ' match any row.
                        Dim recherche As New Interface_entree_cps.infoPraticien
                        recherche.nomPs = ""
                        recherche.prenomPs = ""
                        recherche.identifiantPs = pratinfos.identifiantFacturationPs
                        pratinfos = Teleservices.structures_publiques_generalesVB.teleservices_librairie.getInfosPraticien(CStr(Interface_entree_cps.getIndexPraticien(recherche)))
                    Else
                        pratinfos.nomPs = bloc1cps.Fields(5)
                        pratinfos.prenomPs = bloc1cps.Fields(6)
                    End If


                    ' Both names must match, case ignored, for the treating-doctor box to be
                    ' ticked; a mismatch leaves the box as it was.
                    If pratinfos.nomPs.ToUpper = medecinIMT.Nom.ToUpper And pratinfos.prenomPs.ToUpper = medecinIMT.Prenom.ToUpper Then
                        Formsoin.FormSoin_Instance.Checkjemt.Checked = True
                    End If
                Else
                    Formsoin.FormSoin_Instance.btnIMT.BackgroundImage = My.Resources.imti_error
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The licence library gives the serial number of the installed licence.
    ''' </summary>
    Private Declare Function Flic32c_GetSerialNumber Lib "Flic32c.DLL" (ByVal numero As String) As Integer
    ''' <summary>
    ''' Cache for getSerialNumber, where "" means the number has not been read yet.
    ''' </summary>
    Private serialNumber As String = ""
    Public Function getSerialNumber() As String Implements Formsoin_interface.getSerialNumber
        ' The 50 spaces are a buffer for the DLL to write into, and Trim drops the unused padding.
        ' If the DLL writes nothing, the value trims to "" and the next call asks again. The
        ' return code is not examined.
        If serialNumber = "" Then
            serialNumber = Space(50)
            Dim retour As Integer = Flic32c_GetSerialNumber(serialNumber)
            serialNumber = Trim(serialNumber)
            serialNumber = Microsoft.VisualBasic.Left(serialNumber, serialNumber.Length)
        End If

        Return serialNumber
    End Function
    ''' <summary>
    ''' The answer is the treating-doctor box on the care sheet; Envoyer_FichierCDA_DMP passes it
    ''' when it asks for DMP authorisation.
    ''' </summary>
    Public Function jeSuisMedecinTraitant() As Boolean Implements Formsoin_interface.jeSuisMedecinTraitant
        Return Formsoin.FormSoin_Instance.Checkjemt.Checked
    End Function
    ''' <summary>
    ''' Every FSE is reported valid for transmission, whatever its number.
    ''' </summary>
    Function fseValidePourTransmission(ByVal numFse As Integer) As Boolean Implements Formsoin_interface.fseValidePourTransmission
        Return True
    End Function
    ''' <summary>
    ''' Acts only when the ini has [General] clinadent = 1 and the current patient comes from
    ''' GestionDesPatientsClinadent. The practitioner row is found by that patient's doctor names in
    ''' upper case, with quotes doubled, and its identifiers fill sto_fse. The emitter number is the
    ''' identifier followed by its key. When no row matches, sto_fse is left unchanged.
    ''' </summary>
    Public Sub miseAJourInformationsStockageFSE(ByRef sto_fse As Stockage.descsto) Implements Formsoin_interface.miseAJourInformationsStockageFSE
        'faire passer le contexte ! si clinadent en cours

        If GetPrivateProfileInt("General", "clinadent", 0, structures_publiques_generales.tcecini) = 1 Then
            If GestionDesPatientsClinadent.patientClinadent Then
                'on va chercher les infos generales par défaut de clinadent
                Dim reqPrat As String
                reqPrat = "select * from praticien" & _
                                  " where nomps='" & Replace(UCase(GestionDesPatientsClinadent.infosPatientCourantClinadent.nomMedecin), "'", "''") & "'" & _
                                  " and prenomps='" & Replace(UCase(GestionDesPatientsClinadent.infosPatientCourantClinadent.prenomMedecin), "'", "''") & "'"

                Dim rstInfosPrat As DAO.Recordset

                rstInfosPrat = accesbd32.bdd.OpenRecordset(reqPrat, _
                                                           DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                If Not rstInfosPrat.EOF Then
                    sto_fse.codepraticien = rstInfosPrat.Fields("idps").Value
                    sto_fse.nomprat = UCase(GestionDesPatientsClinadent.infosPatientCourantClinadent.nomMedecin)
                    sto_fse.nositu = rstInfosPrat.Fields("numerosituation").Value
                    sto_fse.identps = rstInfosPrat.Fields("noidentfac").Value
                    sto_fse.cleidentps = rstInfosPrat.Fields("cleidentfac").Value
                    sto_fse.noemetteur = sto_fse.identps & sto_fse.cleidentps
                End If
                rstInfosPrat.Close()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uses the same switch and lookup as miseAJourInformationsStockageFSE and returns the row's
    ''' export options, with Null text fields read as "" and Null numbers as 0. When the switch is
    ''' off, patientClinadent is False, or no row matches, the function ends without Return and
    ''' gives the default value of optionsAg2035.
    ''' </summary>
    Public Function getOptionsPraticienAg2035() As structures_publiques_librairie.optionsAg2035 Implements Formsoin_interface.getOptionsPraticienAg2035
        'on recherche les options clinadent si en cours
        If GetPrivateProfileInt("General", "clinadent", 0, structures_publiques_generales.tcecini) = 1 Then
            'si le dernier patient actif etait clinadent

            If GestionDesPatientsClinadent.patientClinadent Then
                'on va chercher les options par défaut de clinadent
                Dim rq = "select * from praticien" & _
                                  " where nomps='" & Replace(UCase(GestionDesPatientsClinadent.infosPatientCourantClinadent.nomMedecin), "'", "''") & "'" & _
                                  " and prenomps='" & Replace(UCase(GestionDesPatientsClinadent.infosPatientCourantClinadent.prenomMedecin), "'", "''") & "'"


                Dim dynapraticien As DAO.Recordset

                dynapraticien = accesbd32.bdd.OpenRecordset(rq, _
                                                            DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                If Not dynapraticien.EOF Then

                    Dim options As New structures_publiques_librairie.optionsAg2035
                    options.cheminAg2035_Exe = videsinull(dynapraticien.Fields("cheag"))
                    options.cheminLienBanques = videsinull(dynapraticien.Fields("chelien"))
                    options.cheminRecettes = videsinull(dynapraticien.Fields("cherecettes"))
                    options.cheminRetoursNoemie = videsinull(dynapraticien.Fields("chenoemie"))
                    options.compteRecettes = CStr(zerosinull(dynapraticien.Fields("cpterecettese")))
                    options.compteTpAmo = CStr(zerosinull(dynapraticien.Fields("cptetiersamo")))
                    options.compteTpAmc = CStr(zerosinull(dynapraticien.Fields("cptetiersmut")))
                    options.suffixeActes = videsinull(dynapraticien.Fields("prefixe"))

                    options.optionExportActesCCAM = zerosinull(dynapraticien.Fields("agoptccam"))

                    dynapraticien.Close()
                    dynapraticien = Nothing

                    Return options
                End If
                dynapraticien.Close()
                dynapraticien = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' The body is empty, so the caller gets the default value of donnpatass.
    ''' </summary>
    Public Function getInfosPatientBaseTb(ByRef tbPatientLoc As DAO.Recordset) As donnpatass Implements TransCAM_Library.Formsoin_interface.getInfosPatientBaseTb

    End Function
    ''' <summary>
    ''' Empty names come back when there is no patient recordset or when it sits outside its rows
    ''' (EOF or BOF, which includes an empty recordset). Otherwise nomjf gives the family name and
    ''' nom the used name, with Nulls read as "".
    ''' </summary>
    Public Function getInfosPatientCourant() As structures_publiques_cartevitale.infosGeneralesPatient Implements Formsoin_interface.getInfosPatientCourant
        Dim retourInfosPatient As New structures_publiques_cartevitale.infosGeneralesPatient

        If dyna_patient Is Nothing Then
            retourInfosPatient.nomFamille = ""
            retourInfosPatient.nomUsuel = ""

            Return retourInfosPatient
        End If

        If dyna_patient.EOF Or dyna_patient.BOF Then
            retourInfosPatient.nomFamille = ""
            retourInfosPatient.nomUsuel = ""

            Return retourInfosPatient
        End If
        retourInfosPatient.nomFamille = videsinull(dyna_patient.Fields("nomjf"))
        retourInfosPatient.nomUsuel = videsinull(dyna_patient.Fields("nom"))

        Return retourInfosPatient
    End Function
    ''' <summary>
    ''' With [options] lireAutomatiquementVitale = 1, and the care sheet not hidden behind other
    ''' windows, a click on the main form's Vitale button is raised. Invoke runs the click on the
    ''' main form's thread and waits for it, so this callback may come from another thread.
    ''' </summary>
    Public Sub lireVitale_callback() Implements Formsoin_interface.lireVitale_callback
        'si l'écran ou appelle le peripherique est visible 
        'lancer la lecture de la carte vitale

        If GetPrivateProfileInt("options", "lireAutomatiquementVitale", 0, structures_publiques_generales.tcecini) = 1 Then

            If Not IsWindowObscured(Formsoin.FormSoin_Instance) Then

                frmMain.fMainForm.Invoke(Sub() frmMain.fMainForm.entvitale.PerformClick())
            Else
                'ne rien faire si l'ecran est caché
            End If
        End If
    End Sub
    Public Function getRecordsetPatientCourant() As DAO.Recordset Implements Formsoin_interface.getRecordsetPatientCourant

    End Function
    Public Function getMessageRecu(ByVal numMess As Integer) As structures_publiques_generales.messageRecuCommun Implements Formsoin_interface.getMessageRecu

    End Function
    Public Sub printDMTCerfa(ByVal declaration As Structures_publiques_services.DeclarationMT) Implements Formsoin_interface.printDMTCerfa

    End Sub
    Public Sub ajouteLogApplication(ByVal message As String) Implements Formsoin_interface.ajouteLogApplication
        Log(message)
    End Sub
    Public Function getInfosPatientBaseIdent(identPatient As Integer) As structures_publiques_cartevitale.donnpatass Implements Formsoin_interface.getInfosPatientBaseIdent

    End Function
    ''' <summary>
    ''' An empty title becomes nomApplication. The type argument does not change the box, which
    ''' always has a single OK button.
    ''' </summary>
    Public Overloads Sub afficherPopUp(ByVal message As String, _
                                       Optional ByVal type As PopupErreurType = 3, _
                                       Optional ByVal titre As String = "") Implements Formsoin_interface.afficherPopUp
        If titre = "" Then
            titre = nomApplication
        End If
        Windows.Forms.MessageBox.Show(message, titre)
    End Sub
    ''' <summary>
    ''' The signature form is modal and stays on top of all windows. Its bmp is read after the
    ''' dialog returns, and then the form is closed and dropped.
    ''' </summary>
    Public Function getImageSignaturePatient() As Bitmap Implements Formsoin_interface.getImageSignaturePatient
        Dim retourBmp As Bitmap
        Dim formPresentation As New SignaturePatient
        formPresentation.TopMost = True
        formPresentation.ShowDialog()
        retourBmp = formPresentation.bmp
        formPresentation.Close()
        formPresentation = Nothing

        Return retourBmp
    End Function

    Public Sub setLibelleLigne(ByVal ligne As Integer, ByVal libelle As String) Implements Formsoin_interface.setLibelleLigne
        Formsoin.FormSoin_Instance.setLibelleLigne(ligne, libelle)
    End Sub
#Region "Dossier patient et messages des téléservices"

    ' The teleservices' patient file is the program's patients' base (base_patient): patients by
    ' identity, created there, read by identifier. The program keeps no medical document, HPRIM
    ' result or medical summary: the messages' documents are not filed, and its log says so.

    ''' <summary>The practitioner that the received message is for (Communication_Interface.setMedecin).</summary>
    Private medecinMessage As String = ""

    ''' <summary>
    ''' The program's own folder serves as the patients' software folder for the teleservices.
    ''' </summary>
    Public Function getBasePatientSoftwareDirectory() As String Implements Teleservices.Teleservices_interface_dossier_patient.getBasePatientSoftwareDirectory
        Return My.Application.Info.DirectoryPath
    End Function

    ''' <summary>The practitioner's names and identifiers, for the DMP, from the current practitioner's record.</summary>
    Public Sub chargerInformationsMedecinDeIni() Implements Teleservices.Teleservices_interface_dossier_patient.chargerInformationsMedecinDeIni
        Dim praticien As structures_publiques_generales.infoPraticien = Teleservices.teleservices_librairie.getInfosPraticienCourant()
        With DMPLibrary.AuthentificationUtil.AuthentificationUtil_instance
            .nom_Patronymique_medecin = videsinothing(praticien.nomPs)
            .prenom_Usuel_medecin = videsinothing(praticien.prenomPs)
            .identifiant_facturation = videsinothing(praticien.identifiantFacturationPs)
            .vrai_code_specialite = videsinothing(praticien.specialite)
        End With
    End Sub

    ''' <summary>Reads the CPS card's certificates (authentication, signature) and the practitioner they name.</summary>
    Public Function LireCPS_DossierPatient(codePorteur As String) As Boolean Implements Teleservices.Teleservices_interface_dossier_patient.LireCPS_DossierPatient
        Return DMPLibrary.AuthentificationUtil.AuthentificationUtil_instance.loadCertificates(DMPLibrary.ServicesDMP.BaseService.useCPS, True)
    End Function

    ''' <summary>The MSSanté settings ([MsSante]) stand in the program's ini.</summary>
    Public Function getConfigIniMsSante() As String Implements Teleservices.Teleservices_interface_dossier_patient.getConfigIniMsSante
        Return structures_publiques_generales.tcecini
    End Function

    ''' <summary>The patient of this identity (birth or used name, first name, birth date; or NIR), -1 when none.</summary>
    Public Function getNumPatient(nomNaissance As String, nomUtilise As String, prenom As String, dateNaissance As String, nir As String) As Integer Implements Teleservices.Teleservices_interface_dossier_patient.getNumPatient
        ' Finds the patient by NIR, or by names, first name and birth date, with a parameterised
        ' query so that names containing quotes need no escaping. A non-empty NIR equal to secu is
        ' enough on its own. Otherwise the birth name must equal nomjf or nom, or the used name
        ' must equal nom, and prenom and dnaiss must also be equal. A text that is not a date
        ' sends Null for pdnaiss, and a comparison with Null is never true, so then only the NIR
        ' can match. Example: an empty nir with an unreadable date finds nothing. The first row
        ' returned wins, and -1 means none.
        Dim qd As DAO.QueryDef = base_patient.CreateQueryDef("", "PARAMETERS pnomjf Text, pnom Text, pprenom Text, pdnaiss DateTime, pnir Text; " &
            "select identifiant from patient where (secu = [pnir] and [pnir] <> '') or ((nomjf = [pnomjf] or nom = [pnomjf] or nom = [pnom]) and prenom = [pprenom] and dnaiss = [pdnaiss])")
        qd.Parameters("pnomjf").Value = videsinothing(nomNaissance)
        qd.Parameters("pnom").Value = videsinothing(nomUtilise)
        qd.Parameters("pprenom").Value = videsinothing(prenom)
        qd.Parameters("pdnaiss").Value = If(IsDate(dateNaissance), CDate(dateNaissance), Nothing)
        qd.Parameters("pnir").Value = videsinothing(nir)
        Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        getNumPatient = If(rs.EOF, -1, CInt(rs.Fields("identifiant").Value))
        rs.Close()
    End Function

    ''' <summary>A new patient of the patients' base, numbered after the last one; gives its identifier.</summary>
    Public Function CreerPatient(nom As String, prenom As String, dateNaissance As Date, nomUtilise As String, sexe As Integer, dateCreation As Date, dateModification As Date, nir As String) As Integer Implements Teleservices.Teleservices_interface_dossier_patient.CreerPatient
        ' The new identifier is one above the largest in the table; with an empty table MAX gives
        ' Null and numbering starts at 1. Example: a largest identifier of 41 gives 42.
        Dim dernier As DAO.Recordset = base_patient.OpenRecordset("select max (identifiant) as [maxid] from patient", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Dim identifiant As Integer = If(IsDBNull(dernier.Fields("maxid").Value), 1, CInt(dernier.Fields("maxid").Value) + 1)
        dernier.Close()
        Dim rs As DAO.Recordset = base_patient.OpenRecordset("patient", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rs.AddNew()
        rs.Fields("identifiant").Value = identifiant
        rs.Fields("nomjf").Value = nom
        ' With no used name, the birth name fills nom as well.
        rs.Fields("nom").Value = If(videsinothing(nomUtilise).Length > 0, nomUtilise, nom)
        rs.Fields("prenom").Value = prenom
        rs.Fields("dnaiss").Value = dateNaissance
        ' The sexes as the INS gives them (1 man, 2 woman), stored as the card's reading stores them.
        If sexe = 1 Then rs.Fields("sEXE").Value = "H"
        ' A sex value other than 1 or 2 leaves the field unset.
        If sexe = 2 Then rs.Fields("sEXE").Value = "F"
        rs.Fields("secu").Value = nir
        rs.Fields("datecre").Value = dateCreation
        ' datemaj is written as dd/MM/yyyy text, while datecre takes the Date value itself.
        rs.Fields("datemaj").Value = dateModification.ToString("dd/MM/yyyy")
        rs.Update()
        rs.Close()
        Return identifiant
    End Function

    ''' <summary>
    ''' Opens the row for that identifier as a dynaset through a parameterised query; the caller
    ''' closes the recordset.
    ''' </summary>
    Public Function getRecordsetPatient(idPatient As Integer) As DAO.Recordset Implements Teleservices.Teleservices_interface_dossier_patient.getRecordsetPatient
        Dim qd As DAO.QueryDef = base_patient.CreateQueryDef("", "PARAMETERS pident Long; select * from patient where identifiant = [pident]")
        qd.Parameters("pident").Value = idPatient
        Return qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    Public Function getHprimDatabase() As DAO.Database Implements Teleservices.Teleservices_interface_dossier_patient.getHprimDatabase
        Return Nothing
    End Function

    Public Function getHprimDirectory() As String Implements Teleservices.Teleservices_interface_dossier_patient.getHprimDirectory
        Return ""
    End Function

    Public Function getInfosDocument(idTable As Integer, index As Integer) As Teleservices.infosDocument Implements Teleservices.Teleservices_interface_dossier_patient.getInfosDocument
        Return Nothing
    End Function

    Public Function getNomFichierCorrespondance(idCorrespondance As Integer) As String Implements Teleservices.Teleservices_interface_dossier_patient.getNomFichierCorrespondance
        Return ""
    End Function

    ''' <summary>The CIP7 inside a CIP13 (34009, the seven digits, the key).</summary>
    Public Function getCip7FromCip13(cip13 As String) As String Implements Teleservices.Teleservices_interface_dossier_patient.getCip7FromCip13
        ' Mid counts from 1, so characters 6 to 12 are kept and the five-character prefix is
        ' skipped: "3400912345678" gives "1234567". Shorter input gives whatever is there, and
        ' input under six characters gives "".
        Return Mid(cip13, 6, 7)
    End Function

    ''' <summary>No drug base gives the CIS here: the caller keeps the code it has.</summary>
    Public Function getCisFromCip7(cip7 As String) As String Implements Teleservices.Teleservices_interface_dossier_patient.getCisFromCip7
        ' Every call throws, and the exception's message names the CIP7 that was asked for.
        Throw New InvalidOperationException("Pas de base des médicaments pour le code CIS de " & cip7)
    End Function

    Public Sub validerDocumentsRecusPatient(idPatient As String) Implements Teleservices.Teleservices_interface_dossier_patient.validerDocumentsRecusPatient
    End Sub

    Public Sub EnvoyerVSM_DMP_Patient(idPatient As String) Implements Teleservices.Teleservices_interface_dossier_patient.EnvoyerVSM_DMP_Patient
        Log("Pas de synthèse médicale à envoyer au DMP pour le patient " & idPatient)
    End Sub

    ''' <summary>
    ''' Sends a document to the patient's DMP through 003's services: the record must exist, the
    ''' practitioner is authorised on it first if need be, then the file goes as a CDA of its type.
    ''' </summary>
    Public Sub Envoyer_FichierCDA_DMP(fichier As String, titre As String, type As Teleservices.typeDocumentDMP, idDocument As Integer, typeDoc As DMPLibrary.VIHF.Role, idPatient As String) Implements Teleservices.Teleservices_interface_dossier_patient.Envoyer_FichierCDA_DMP
        ' CInt throws when idPatient is not a number, and when no row is found nothing is sent.
        ' The birth date goes into BaseService.date_Naissance as yyyyMMdd; it is shared state that
        ' the DMP service calls read. Any sex other than "F" is sent as "M".
        Dim rs As DAO.Recordset = getRecordsetPatient(CInt(idPatient))
        If rs.EOF Then Exit Sub
        Dim ins As String = videsinull(rs.Fields("secu"))
        DMPLibrary.ServicesDMP.BaseService.date_Naissance = CDate(rs.Fields("dnaiss").Value).ToString("yyyyMMdd")
        ' classeDocument is "12" for Ordonnance, "11" for VSM and "10" for any other type.
        ' instanceDocumentId joins the type's number and the document's number, so type 3 with
        ' document 42 gives "3.42".
        Dim envoi As New DMPLibrary.ServicesDMP.Alimentation With {.patientIns = ins, .nom_Famille = videsinull(rs.Fields("nom")),
            .prenom_Beneficiaire = videsinull(rs.Fields("prenom")), .sexePatient = If(videsinull(rs.Fields("sEXE")) = "F", "F", "M"),
            .instanceLogiciel = "1", .patient_id = idPatient, .titreDocument = titre, .commentaireDocument = "", .codeTypeDocument = typeDoc.code,
            .classeDocument = If(type = Teleservices.typeDocumentDMP.Ordonnance, "12", If(type = Teleservices.typeDocumentDMP.VSM, "11", "10")),
            .documentPath = fichier, .visibiliteDocument = New String() {}, .instanceDocumentId = CInt(type) & "." & idDocument}
        rs.Close()
        ' The VIHF is refreshed for this INS before getInfosPatient, which is given
        ' BaseService.vihfElement.
        DMPLibrary.ServicesDMP.BaseService.rafraichirVIHF(ins)
        Dim etat As DMPLibrary.tInfosDMP = New DMPLibrary.ServicesDMP.CreationPatient With {.patientIns = ins}.getInfosPatient(DMPLibrary.ServicesDMP.BaseService.vihfElement)
        ' The DMP must answer DMPOk and be ACTIF; otherwise a pop-up names the error and nothing
        ' is sent. Without a VALIDE authorisation, one is added first, as treating doctor when the
        ' care sheet's box says so. A failed authorisation request ends the method without any
        ' message.
        If etat.erreur.CodeErreur <> "DMPOk" Or etat.statutDMP <> DMPLibrary.tStatutDMP.ACTIF Then
            afficherPopUp("Pas de DMP actif pour ce patient " & etat.erreur.LibelleErreur)
            Exit Sub
        End If
        If etat.statutAutorisation <> DMPLibrary.tStatutAutorisation.VALIDE Then
            If Not New DMPLibrary.ServicesDMP.SetAuthorization With {.patientIns = ins}.launchExample(DMPLibrary.ServicesDMP.BaseService.useCPS, DMPLibrary.HabilitationService.actionType.AJOUT, jeSuisMedecinTraitant(), False) Then Exit Sub
        End If
        envoi.initialiserVariablesXDS(DMPLibrary.ServicesDMP.BaseService.useCPS)
        ' A single UTC time stamps both the CDA loading and the sending; only an answer other than
        ' DMPOk is shown to the user.
        Dim dateEnvoi As Date = Date.UtcNow
        Dim erreur As DMPLibrary.tErreursDMP = envoi.lancerService(envoi.loadCDADocument(fichier, dateEnvoi), dateEnvoi)
        If erreur.CodeErreur <> "DMPOk" Then afficherPopUp("Envoi au DMP : " & erreur.CodeErreur & " " & erreur.LibelleErreur)
    End Sub

    ''' <summary>
    ''' Kept for the log lines of chargerFichierCDA.
    ''' </summary>
    Public Sub setMedecin(identifiantMedecin As String) Implements Teleservices.Communication_Interface.setMedecin
        medecinMessage = identifiantMedecin
    End Sub

    ''' <summary>
    ''' The document is only logged: annule comes back True and the returned name is empty.
    ''' </summary>
    Public Function chargerFichierCDA(memPJ As IO.MemoryStream, folderPath As String, emetteur As String, ByRef annule As Boolean) As String Implements Teleservices.Communication_Interface.chargerFichierCDA
        Log("Document CDA de " & emetteur & " pour " & medecinMessage & " non classé (" & folderPath & ")")
        annule = True
        Return ""
    End Function

    Public Sub saveVariablesBio(cdaFile As DMPLibrary.Tools.CDAReader.CDAFile, numPatient As Integer) Implements Teleservices.Communication_Interface.saveVariablesBio
        Log("Résultats de biologie non gardés pour le patient " & numPatient)
    End Sub

    Public Sub ajouteHistoriqueCDAPatientInconnu(folderPath As String, objet As String, emetteur As String, infosPatient As Structures_publiques_services.INDIVIDU_INS) Implements Teleservices.Communication_Interface.ajouteHistoriqueCDAPatientInconnu
        Log("Message " & objet & " de " & emetteur & " : patient inconnu " & infosPatient.nom_naissance & " " & infosPatient.prenom & " (" & folderPath & ")")
    End Sub

    Public Sub ajouteHistoriqueCDAPatientInconnuDeCDA(fichier As String) Implements Teleservices.Communication_Interface.ajouteHistoriqueCDAPatientInconnuDeCDA
        Log("Document " & fichier & " : patient inconnu")
    End Sub

    Public Sub majHistoriqueDocument(patientInconnu As String) Implements Teleservices.Communication_Interface.majHistoriqueDocument
        Log("Document du patient " & patientInconnu & " non classé")
    End Sub

    ''' <summary>
    ''' Returns False, telling the caller the attachments were not filed.
    ''' </summary>
    Public Function ajouterPiecesJointesDossierPatient(avecXML As Boolean, pj As Object, identifiantMedecin As String, idPatient As String, nomNaissance As String, nomUtilise As String, prenom As String, dateNaissance As String) As Boolean Implements Teleservices.Communication_Interface.ajouterPiecesJointesDossierPatient
        Log("Pièces jointes pour " & nomNaissance & " " & prenom & " non classées")
        Return False
    End Function

#End Region
#Region "Accès DMP et INS des téléservices"

    ' The teleservices' DMP and INS host (Teleservice_interface_acces_dmp): the base class reads and
    ' keeps the patients' INS statuses (StatutIns of the patients' base, which the start hands it). The
    ' program keeps no DMP document and no MSSanté message: the members that only those need do nothing.

    ''' <summary>The received messages' files stand in the program's folder (recus/).</summary>
    Public Overrides Function getBaseDirectory() As String
        Return My.Application.Info.DirectoryPath
    End Function

    ''' <summary>
    ''' The property and every empty Function below return their type's default value: False for
    ''' Boolean, Nothing for strings, lists and objects, and a zeroed value for structures. The
    ''' empty Subs do nothing.
    ''' </summary>
    Public Overrides ReadOnly Property teleservice As Structures_publiques_services.teleservice
        Get
        End Get
    End Property
    Public Overrides Sub initialiserLeDossierPatient(ByVal idPatient As String, ByVal WithTimeOut As Boolean)
    End Sub
    Public Overrides Function integrerLeDocument(ByVal doc As Teleservices.infosDocument, ByVal idPatient As String, ByVal sansAttendreReponse As Boolean, ByVal miseAJourDmp As Boolean, ByVal masquerAuxProfessionnels As Boolean, ByVal attente As Boolean) As Boolean
    End Function
    Public Overrides Function cacheDocumentAuDMP(ByVal doc As Teleservices.infosDocument) As Boolean
    End Function
    Public Overrides Function testerDossier() As Boolean
    End Function
    Public Overrides Function hasArchivageDocumentAExecuter(ByVal idPatient As String) As Boolean
    End Function
    Public Overrides Function archiveDocumentsDansLeDMP(ByVal idPatient As String, ByVal attendreEtreTermine As Boolean, ByVal ths As Threading.Thread) As Boolean
    End Function
    Public Overrides Function integreDocumentDansLeDMP(ByVal idPatient As String, ByVal occurence As Integer, ByVal sansAttendreReponse As Boolean, ByRef text As String, ByVal attente As Boolean) As Boolean
    End Function
    Public Overrides Function getPatientEtatApresOIDCheck(ByVal idPatient As String) As Structures_publiques_services.DMP_PATIENT_ETAT
    End Function
    Public Overrides Function getDMPInfosLoadOnIDPatient(ByVal idPatient As String) As Teleservices.infosDMPVB
    End Function
    Public Overrides Sub chargerDocuments()
    End Sub
    Public Overrides Sub interrogerDmp(ByVal queryType As String, Optional ByVal ZoneCode As Integer = 0, Optional ByVal Specialite As String = "")
    End Sub
    Public Overrides Function getListeProfessionnels() As List(Of Structures_publiques_services.USER_DMP_PUBLIC)
    End Function
    Public Overrides Function getHDS() As Structures_publiques_services.HDS
    End Function
    Public Overrides Function getListeDocuments() As List(Of Structures_publiques_services.ClasseDocument)
    End Function
    Public Overrides Function getDocument(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String) As String
    End Function
    Public Overrides Function getLastDocument(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String) As Structures_publiques_services.ClasseDocument
    End Function
    Public Overrides Sub majArmoire(ByVal texte As String)
    End Sub
    Public Overrides Sub sauvegarderSonSavoirFaire(ByVal certificat As System.Security.Cryptography.X509Certificates.X509Certificate2)
    End Sub
    Public Overrides Function getPatientEtatSimule() As Teleservices.EtatIns
    End Function
    Public Overrides Sub SimuleEtatINS(ByVal etatINS As Teleservices.EtatIns)
    End Sub
    Public Overrides Function getIdPatientNumeroTeleservice(ByVal numeroPatientTeleservice As String) As String
    End Function
    Public Overrides Sub majPasswordDMP(ByVal newPass As String)
    End Sub
    Public Overrides Sub majMailSupport(ByVal role As String)
    End Sub
    Public Overrides Sub validerDocument(ByVal doc As Teleservices.infosDocument)
    End Sub
    Public Overrides Function getDocuments(ByVal critere As Structures_publiques_services.GET_DOC, ByVal rechercheSurArmoire As Boolean) As List(Of Structures_publiques_services.ClasseDocument)
    End Function
    Public Overrides Sub modifierDateDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, dateManuelle As Date, titre As String, masquerAuxProfessionnels As Boolean)
    End Sub
    Public Overrides Sub modifCentreDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, newIdCentre As Long)
    End Sub
    Public Overrides Sub modifTitreDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titreActuel As String, nouveauTitre As String)
    End Sub
    Public Overrides Sub annulerDepotDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, enAttente As Boolean, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    End Sub
    Public Overrides Sub masquerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, masquerAuxProfessionnels As Boolean, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    End Sub
    Public Overrides Function majPasswordINS() As Boolean
    End Function
    Public Overrides Sub supprimerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    End Sub
    Public Overrides Sub accesDmpBrisGlace(idPatient As String, motifAcces As String, texte As String)
    End Sub
    Public Overrides Sub restaurerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    End Sub
    Public Overrides Sub RazCacheDMP(user As String)
    End Sub
    Public Overrides Function ConsulterDossier(idPatient As Integer) As Boolean
    End Function
    Public Overrides Function recupererDocumentControler(ByVal infos As Structures_publiques_services.ClasseDocument) As String
    End Function
    Public Overrides Function verifierSignatureDmp(ByVal infos As Structures_publiques_services.ClasseDocument) As Boolean
    End Function
    Public Overrides Function verifierSignatureEnregistreeDmp(ByVal infos As Structures_publiques_services.ClasseDocument) As Boolean
    End Function
    Public Overrides Function initRechercheInsIndividu(texteRecherche As String, versAnnuaireSante As Boolean, retourService As Boolean, ByVal dateNaissance As Date, principalementSurPenelopeQualifie As Boolean) As List(Of Structures_publiques_services.INS)
    End Function
    Public Overrides Function getInsActifDansIns(texteAtrouver As String, typeRecherche As Structures_publiques_services.TypeInsTrouver, dateNaissance As Date) As List(Of Structures_publiques_services.INS)
    End Function
    Public Overrides Function purgerDemandeEnCours() As Boolean
    End Function
    Public Overrides Sub effectuerDemandeVerifINS(ByVal idPatient As String, ByVal attendreLaReponse As Boolean, ByVal demandeManuelle As Boolean)
    End Sub
    Public Overrides Sub effectuerDemandeRecuperationINS(ByVal idPatient As String, ByVal attendreLaReponse As Boolean, ByVal demandeManuelle As Boolean)
    End Sub
    Public Overrides Function reverifierDemandeRecuperationINS(idPatient As String) As Boolean
    End Function
    Public Overrides Function analyseINSVerif(ByVal ret As Structures_publiques_services.response, ByVal idPatient As String, ByVal retourService As Boolean, ByVal demandeManuelle As Boolean) As System.Tuple(Of String, Boolean)
    End Function
    Public Overrides Function analyseINSReceive(ByVal ret As Structures_publiques_services.response, ByVal idPatient As String) As String
    End Function
    Public Overrides Function getIdentitePatientMoteur(numero As String) As String
    End Function
    Public Overrides Function getMedecinCorrespondant(idPs As Integer) As String
    End Function
    Public Overrides Sub QuitterDMP()
    End Sub

#End Region
End Class
