' Saves the care sheet and its payment, loads the care-sheet form, and handles a few of the form's
' state changes. A click on the save button checks the payment entry and formats the sheet, then
' asks the library to record it. Only after a successful save does it record the payment, update
' the prescriber, bank and treating-doctor data, and reset the form for the next sheet. Load
' builds the label and control-array elements, fills the lists, and sets the shared inload flag so
' that Resize does no layout meanwhile. It also wires the QR-code and card-reader callbacks. Sheet
' state lives in shared structures such as Strfse and the Vitale_declaration flags, which both
' this form and the library read and write.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library
Imports Teleservices
Partial Friend Class Formsoin
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The index of this list follows the library's prescriber list. Its text is what the save
    ''' handler stores when modifcomboprescripteur is set.
    ''' </summary>
    Public WithEvents _combosaiprescripteur_1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The button is disabled and DoEvents is pumped before the library save, so the disabled state
    ''' shows and the button cannot be clicked again during the save. A failed save re-enables the
    ''' button and puts the sheet number and date back.
    ''' </summary>
    Public Sub enregreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enregreg.Click
        ' With Option Strict Off the text is converted to a number here. A zero or empty amount
        ' skips the payment-mode check; any other amount needs a mode selected before anything is saved.
        If Montantregle.Text = "" OrElse Montantregle.Text = 0 Then
        ElseIf Comboreglement.SelectedIndex = -1 Then
            MsgBox("Choisissez un mode de règlement")
            Exit Sub
        End If
        '------mise en forme de la fse-----
        set_parametres_mise_en_forme_fse()
        ' Formatting is redone with DRE checked only when every condition holds and the routing is
        ' not "RO". The conditions are: tpcomp is "O", management mode is 2, the sheet is not
        ' coordinated, it has no DRE yet, the complementary total is positive and the sheet is not
        ' enriched. The second formatting call makes the sheet reflect the box just checked.
        If Strfse.facfse.ident.tpcomp = "O" And Strfse.facfse.ident.cc.modegestion = 2 And Strfse.facfse.ident.tpcoordonne = False And _
               Strfse.facfse.ident.en_dreSsFse = False And Strfse.totalcompfac > 0 And ssvfse.fseEnrichie = False Then
            If Strfse.facfse.ident.cc.Routage <> "RO" Then
                DRE.Checked = True
                set_parametres_mise_en_forme_fse()
            End If
        End If
        set_parametres_rtf()
        enregreg.Focus()
        enregreg.Enabled = False
        System.Windows.Forms.Application.DoEvents()
        ' The sheet number is kept here because the failure branch writes it back into datact(0).
        Dim numRc As String = datact(0).Text
        Dim parametresReglement As TransCAM_Library.structures_publiques_librairie.parametresSauvegardeReglement = getParametresSauvegardeReglement()
        ' The result of enregistrement_fse decides the path. True runs every follow-up update and
        ' the reset for a new sheet. False leaves the entered sheet on screen.
        If TransCAM_Library.Interface_entree_librairie.enregistrement_fse(numRc, pfds.oligec, mtpaye.Text, frmMain.fMainForm.timervitale) Then
            If TransCAM_Library.Interface_entree_cps.ps_concerne_parcours() Then
                ' The current practitioner is recorded as treating doctor unless _signature140_2
                ' is checked. A named other treating doctor is recorded from the oriented name and
                ' first name.
                If Strfse.facfse.ident.jeSuisMedecinTraitant And Not _signature140_2.Checked Then
                    TransCAM_Library.patient_base.majjesuismt()
                End If
                If Strfse.facfse.ident.autreMedecinTraitant Then
                    TransCAM_Library.patient_base.majautremt(Strfse.facfse.ident.nomOriente, Strfse.facfse.ident.prenomOriente)
                End If
            End If
            ' An edited prescriber is saved with Val of its number field, so non-numeric text
            ' gives 0. The list is then reloaded so that the stored entry appears in it.
            If modifcomboprescripteur = True Then
                TransCAM_Library.Interface_entree_cps.miseAJourPrescripteur(_combosaiprescripteur_1.Text, Val(_saiprescripteur_2.Text))
                chargerComboPrescripteurs()
            End If
            ' There are two payment paths, chosen by lienag2035. When it is 1, the mode-choice
            ' dialog opens first if reglementapresvitale is set and the mode is 10, and the
            ' payment is recorded with CheckAg2035's state. Otherwise the payment is recorded with
            ' False, and an edited bank is stored and the bank list reloaded.
            If GetPrivateProfileInt("general", "lienag2035", 0, tcecini) = 1 Then
                If GetPrivateProfileInt("options", "reglementapresvitale", 0, tcecini) <> 0 Then
                    If TransCAM_Library.interface_entree_reglement.getModeReglement() = 10 Then
                        choixmodereg.ShowDialog()
                        choixmodereg = Nothing
                    End If
                End If
                TransCAM_Library.interface_entree_reglement.enregistrerReglement(parametresReglement, CheckAg2035.Checked, False)
            Else
                TransCAM_Library.interface_entree_reglement.enregistrerReglement(parametresReglement, False, False)
                If Vitale_declaration.modifcombobanques Then
                    TransCAM_Library.interface_entree_reglement.miseAJourBanque(Combobanque.Text)
                    chargementbanques()
                End If
            End If
            ' When that ini option is 1 and the current patient came from that patient list, the
            ' patient's entry is deleted once the sheet is saved.
            If GetPrivateProfileInt("General", "clinadent", 0, tcecini) = 1 Then
                If GestionDesPatientsClinadent.patientClinadent Then
                    GestionDesPatientsClinadent.supprimerPatient(GestionDesPatientsClinadent.infosPatientCourantClinadent.identifiant)
                End If
            End If
            ' The form goes back to its empty state: the verso, then the recto, the payment state,
            ' the amounts, the attack-victim flags and the read flag.
            btversoclick()
            loadrecto()
            TransCAM_Library.interface_entree_reglement.initialiserReglement()
            Montantregle.Text = ""
            mtpaye.Text = ""
            tierspay.Text = ""
            c(5).Text = "0.00"
            Strfse.facfse.ident.victimeAttentat = False
            Strfse.facfse.ident.fseAnonyme = -1
            UtiliseAttentatText.Visible = False
            casParticuliersFrm.victimeAttentat = False
            casParticuliersFrm.OriginePrescription = ""
            Vitale_declaration.oklirevitale = -1
            Cursor.Current = Cursors.Default
            modifcomboprescripteur = False
            structures_publiques_xml.encoursxml = False
            ' Tab index 1 is the one Load labels "Facture".
            optfds.SelectedIndex = 1
            Dim affnpat As Boolean = False
            ' The new-patient screen opens when any condition holds. Example: noupatient, tpmut
            ' and avecdre are all 0, the patient was not abandoned, and mdfse(2) is checked, so
            ' the screen is shown and affnpat is True. Whatever the case, affnpat is passed on to
            ' fin_enregistrement_fse.
            If GetPrivateProfileInt("options", "noupatient", 0, tcecini) = 1 Or _
            Strfse.facfse.ident.abandonpatient Or _
            GetPrivateProfileInt("options", "tpmut", 0, tcecini) = 1 Or _
            GetPrivateProfileInt("options", "avecdre", 0, tcecini) = 1 Or _
            (mdfse(2).Checked And GetPrivateProfileInt("options", "noupatient", 0, tcecini) = 0) Then
                affnoupatient()
                affnpat = True
            End If
            Interface_entree_librairie.fin_enregistrement_fse(affnpat)
            retourControleChampsFse()
        Else
            enregreg.Enabled = True
            datact(0).Text = numRc
            ' The date is put back from the sheet structure, in the same dd/MM/yyyy form that Load
            ' uses.
            datefds.Text = Strfse.facfse.ident.datfse.ToString("dd/MM/yyyy")
            retourControleChampsFse()
        End If
    End Sub
    Private Sub Formsoin_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        ' On gaining focus both read flags return to -1. LostFocus sets them to False instead.
        Vitale_declaration.oklirevitale = -1
        Vitale_declaration.oklirecps = -1
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Fills the prescriber list with the prescribers of the base, in the library's order, so that
    ''' an index of the list is an index of the library's prescriber identifiers.
    ''' </summary>
    Public Sub chargerComboPrescripteurs()
        _combosaiprescripteur_1.Items.Clear()
        For Each nom As String In TransCAM_Library.Interface_entree_cps.getListePrescripteurs()
            _combosaiprescripteur_1.Items.Add(nom)
        Next
    End Sub

    ''' <summary>
    ''' Fills the prescriber specialty list (SNCF/RATP sheets) with the specialties' labels.
    ''' </summary>
    Public Sub chargerComboSpecialitePrescripteursSNCF()
        speciaprescrip.Items.Clear()
        For Each libelle As String In TransCAM_Library.Interface_entree_cps.getListeSpecialitePrescripteursSNCF()
            speciaprescrip.Items.Add(libelle)
        Next
    End Sub

    ''' <summary>
    ''' Reads every row of the banque table as a DAO snapshot. When EOF and BOF are both true the
    ''' table is empty and the list stays empty. Each name goes through fonctionsCommunes.videsinull
    ''' before it is added.
    ''' </summary>
    Public Sub chargementbanques()   'chargement des banques
        Combobanque.Items.Clear()
        Dim rs As DAO.Recordset
        Dim sql As String = "select * from banque"
        rs = accesbd32.bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If rs.EOF And rs.BOF Then
        Else
            Do While Not rs.EOF
                Combobanque.Items.Add(fonctionsCommunes.videsinull(rs.Fields("nom")))
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Each payment label carries its position i as item data, so an item's data matches its index
    ''' in the library list. The default mode is applied only when the list has items.
    ''' </summary>
    Public Sub chargementreglements()
        Comboreglement.Items.Clear()
        Dim listeReglement As List(Of String) = TransCAM_Library.interface_entree_reglement.chargerListeReglement()
        If listeReglement.Count > 0 Then
            For i = 0 To listeReglement.Count - 1
                Comboreglement.Items.Add(New Compatibility.VB6.ListBoxItem(listeReglement(i), i))
            Next
            setDefaultReglement()
        End If
    End Sub
    ''' <summary>
    ''' Fills the list the same way as the payment modes, with index item data, but applies no
    ''' default selection.
    ''' </summary>
    Public Sub chargementtierspayants()
        Combotiers.Items.Clear()
        Dim listeTP As List(Of String) = TransCAM_Library.interface_entree_reglement.chargerListeTiersPayants()
        For i = 0 To listeTP.Count - 1
            Combotiers.Items.Add(New Compatibility.VB6.ListBoxItem(listeTP(i), i))
        Next
    End Sub
    ''' <summary>
    ''' encoursgp stays True for the whole reselection and is cleared at the end, even when the Try
    ''' swallows an exception.
    ''' </summary>
    Public Sub remettreliste(ByRef valactuelle As String, ByRef reinit As Integer)
        Dim cpte As Integer
        encoursgp = True
        Try
            listmt.SelectedIndex = -1
            ' With reinit 1 or an empty value, the first item is chosen.
            If reinit = 1 Or valactuelle = "" Then
                listmt.SelectedIndex = 0
            Else
                ' Otherwise every item is compared and the loop does not stop, so with duplicates
                ' the last match stays selected. Example: items A, B, A and value "A" give index
                ' 2. No match in a non-empty list falls back to index 0.
                For cpte = 0 To listmt.Items.Count - 1
                    System.Windows.Forms.Application.DoEvents()
                    If listmt.GetItemText(listmt.Items(cpte)) = valactuelle Then
                        listmt.SelectedIndex = cpte
                    End If
                Next
                If listmt.SelectedIndex = -1 Then
                    If listmt.Items.Count > 0 Then
                        listmt.SelectedIndex = 0
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        encoursgp = False
    End Sub
    ''' <summary>
    ''' Reads defautreglement from the ini into a 255-space buffer; n is the number of characters
    ''' copied, so Left(buf, n) keeps only the value. Example: with four modes, "2" selects index 2,
    ''' while "5" or a non-numeric value leaves nothing selected.
    ''' </summary>
    Public Sub setDefaultReglement()
        Dim buf As String
        Dim n As Integer
        Dim defaut As String
        buf = Space(255)
        n = declare32.GetPrivateProfileString("options", "defautreglement", "", buf, 250, tcecini)
        defaut = VB.Left(buf, n)
        If IsNumeric(defaut) Then
            If CDbl(defaut) <= Comboreglement.Items.Count - 1 Then
                Comboreglement.SelectedIndex = defaut
            Else
                Comboreglement.SelectedIndex = -1
            End If
        Else
            Comboreglement.SelectedIndex = -1
        End If
    End Sub

    Private Sub Formsoin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The ADR and attack-victim labels are created in code on the verso panel and hidden.
        ' Saving hides the victim label again.
        SSPanelverso.Controls.Add(UtiliseAdrText)
        UtiliseAdrText.BackColor = System.Drawing.Color.Transparent
        UtiliseAdrText.ForeColor = System.Drawing.SystemColors.ControlText
        UtiliseAdrText.Location = New System.Drawing.Point(2, 0)
        UtiliseAdrText.Name = "UtiliseAdrText"
        UtiliseAdrText.AutoSize = True
        UtiliseAdrText.Size = New System.Drawing.Size(308, 13)
        UtiliseAdrText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UtiliseAdrText.Text = "Le service ADR est utilisé pour la réalisation d'une facture"
        UtiliseAdrText.Visible = False
        UtiliseAdrText.BringToFront()

        SSPanelverso.Controls.Add(UtiliseAttentatText)
        UtiliseAttentatText.BackColor = System.Drawing.Color.Transparent
        UtiliseAttentatText.ForeColor = System.Drawing.Color.Red
        UtiliseAttentatText.Location = New System.Drawing.Point(500, 0)
        UtiliseAttentatText.Name = "VictimeAttentat"
        UtiliseAttentatText.AutoSize = True
        UtiliseAttentatText.Size = New System.Drawing.Size(308, 13)
        UtiliseAttentatText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UtiliseAttentatText.Text = "Victime d'attentat"
        UtiliseAttentatText.Visible = False
        UtiliseAttentatText.BringToFront()

        ' The sheet date can be edited only when autoriserdatedifferente is 1.
        If GetPrivateProfileInt("general", "autoriserdatedifferente", 0, tcecini) = 1 Then
        Else
            datefds.Enabled = False
        End If
        Dim L As Short
        ' A missing suggestionsListes key counts as 1, so autocomplete is on unless the option is
        ' explicitly set to something else.
        If GetPrivateProfileInt("options", "suggestionsListes", 1, tcecini) = 1 Then
            _combosaiprescripteur_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
            Dim l1 As List(Of String) = patient_base.getListeOriente("")
            Dim liste As New AutoCompleteStringCollection()
            liste.AddRange(l1.ToArray())
            nomoriente.AutoCompleteCustomSource = liste
            nomoriente.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Else
            _combosaiprescripteur_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
            nomoriente.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        End If
        TransCAM_Library.interface_entree_reglement.chargerDateListeTiersPayantsDefaut()
        ' The first sheet's payment state, as each save resets it for the next one.
        TransCAM_Library.interface_entree_reglement.initialiserReglement()
        ' tableaucp gets indexes 0 to 14, and element 0 of each control array already exists. The
        ' loop loads elements 1 to 13, giving 14 rows.
        ReDim tableaucp(14)
        Call ajoutcp(0)
        For L = 1 To 13
            datact.Load(L)
            Call ajoutcp(L)
            ordo.Load(L)
            prescs.Load(L)
            sigpres.Load(L)
            BTA.Load(L)
        Next L
        ' The tooltip loop below runs from 0 to maxieligec, so pfds.nbligs1 must not exceed the 14
        ' BTA elements loaded here.
        maxieligec = pfds.nbligs1 - 1
        ' inload stays True until the end of the setup, so that the Resize handler does no layout
        ' while sizes and controls change.
        structures_publiques_librairie.inload = True
        datefds.Text = Now.ToString("dd/MM/yyyy")
        modifcomboprescripteur = False
        chargerComboSpecialitePrescripteursSNCF()
        chargerComboPrescripteurs()
        chargementreglements()
        chgfds = True    'on force la mise a jour des coordonnees patients
        Dim TmpNouvellefds As Object
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.Top = 0
        Me.Left = 0
        ' The stored form size is in twips and is converted to pixels.
        Me.Width = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(largeurrfsoin))
        Me.Height = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(hauteurrfsoin))
        Strfse.indpfse = 0
        Strfse.facfse.ident.montanttotalregle = 0
        TmpNouvellefds = 0
        If Declare32Struct.gestiontopm = True Then
            TopM.Visible = True
        Else
            TopM.Visible = False
        End If
        If Declarat.gestionCMU Then
            CMU.Visible = True
        Else
            CMU.Visible = False
        End If
        ' The library is set up for a new sheet before the verso and recto are loaded from it.
        Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
        Loadverso()
        loadrecto()
        optfds.SelectedIndex = 1
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' chargementreglements already applied the default when the list had items. This applies
        ' it again once the recto and verso are loaded.
        setDefaultReglement()

        ' The "Carte Vitale" entry carries 4 as its item data.
        Combonpj.Items.Add(New Compatibility.VB6.ListBoxItem("Carte Vitale", 4))

        noadh.Enabled = False


        ' Frame17 takes Frame15's place and height, and Frame18 takes frame11's position; the
        ' original frames are hidden. TopM ends hidden whatever the gestiontopm check above set.
        CASAME.Visible = True
        TopM.Visible = False
        Frame17.Top = Frame15.Top
        Frame17.Left = Frame15.Left
        Frame17.Height = Frame15.Height
        Frame15.Visible = False
        Frame18.Top = frame11.Top
        Frame18.Left = frame11.Left
        frame11.Visible = False

        If Declarat.modeTLA Then
            mdfse(4).Visible = True
        Else
            mdfse(4).Visible = False
        End If
        checkPrevention.Visible = True
        checkActeExonerant.Visible = True
        optfds.TabPages(0).Text = "Divers"
        CheckSMG.Visible = True
        optfds.TabPages(1).Text = "Facture"
        optfds.TabPages(2).Text = "Prat."
        Frame10.Text = "Date facture"
        Label21.Visible = False

        btrecto.Visible = False
        btverso.Visible = False

        Dim texte As String = ""
        ' The tooltip of each act button follows actionboutonacte (0, 1 or 2). Any other value
        ' leaves the tooltip empty.
        Select Case GetPrivateProfileInt("options", "actionboutonacte", 0, tcecini)
            Case 0
                texte = "Cliquez sur ce bouton pour recopier les prestations à une autre date"
            Case 1
                texte = "Cliquez sur ce bouton pour accéder à votre liste d'actes personnels"
            Case 2
                texte = "Cliquez sur ce bouton pour accéder à la saisie détaillée"
        End Select
        For L = 0 To maxieligec
            ToolTip1.SetToolTip(BTA(L), texte)
        Next L

        If GetPrivateProfileInt("options", "curseurclignotant", 0, tcecini) = 1 Then
            Timercurseur.Enabled = True
        Else
            Timercurseur.Enabled = False
        End If
        structures_publiques_librairie.inload = False
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        If GetPrivateProfileInt("options", "afficherBoutonHP", 0, tcecini) = 1 Then
            lblHP.Visible = True
            SScheckHP.Visible = True
        End If

        '--------lecture qr code---------------------------------------------
        LordeRia.LectQrCode.lectQrCode_Instance = New LordeRia.LectQrCode
        LordeRia.LectQrCode.lectQrCode_Instance.type = LordeRia.LectQrCode.typeLecture.generique
        Teleservices.frmLectQrCode.frmQrCode = New Teleservices.frmLectQrCode()
        Teleservices.frmLectQrCode.frmQrCode.locSync = Me
        Teleservices.frmLectQrCode.frmQrCode.majIdPrescIdentite = AddressOf retour_qr_code_INS
        Teleservices.frmLectQrCode.frmQrCode.majIdPresc = AddressOf retour_qr_code
        LordeRia.LectQrCode.lectQrCode_Instance.cip = ""
        Teleservices.frmLectQrCode.frmQrCode.majIdPrescAPCV = AddressOf accesAPCV.appelAUTH_APCV
        LordeRia.LectQrCode.lectQrCode_Instance.tokenVitale = ""
        Teleservices.ApcvService.frmSync = Me
        ' An ApCV authenticated from its QR code shows its beneficiaries to choose from, as a card read does.
        Teleservices.ApcvService.retourAPCV = AddressOf My.Forms.frmMain.callback_retourAPCV
        Teleservices.frmLectQrCode.initialiserCallBacks()
        LordeRia.LectQrCode.lectQrCode_Instance.InitialiserGestionQrCode(AddressOf My.Forms.frmMain.rafraichirImageQrCode)
        rafraichirQrCode()

        '-------lecture carte Vitale---------
        If CommonServices.factory IsNot Nothing Then
            If CommonServices.factory.cardReader IsNot Nothing Then
                CommonServices.factory.cardReader.lireVitale = New LordeRia.NFCReader.CallBack_LireVitale(AddressOf TransCAM_Library.structures_publiques_librairie.interface_librairie.lireVitale_callback)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts listening with the reader's current type and refreshes the QR image on the main form.
    ''' </summary>
    Public Sub rafraichirQrCode()
        LordeRia.LectQrCode.lectQrCode_Instance.EcouterLecteurQrCode(LordeRia.LectQrCode.lectQrCode_Instance.type)
        My.Forms.frmMain.rafraichirImageQrCode()
    End Sub
    ''' <summary>
    ''' Flags the complementary form to load its data from the QR code and checks tpcomp on
    ''' FormSoin_Instance.
    ''' </summary>
    Public Sub retour_qr_code()
        frmcompmanuel.chargerComplementaireQrCode = True
        FormSoin_Instance.tpcomp.Checked = True
    End Sub
    Public Sub retour_qr_code_INS()
        ' A non-empty INS opens the patient form modally with the read identity. Otherwise the
        ' code is treated as a prescription code. After On Error Resume Next, errors in the
        ' patient-form steps are skipped.
        If LordeRia.LectQrCode.lectQrCode_Instance.infosIdentite.ins.Length > 0 Then
            gmanuelle.typrpat = 0
            On Error Resume Next
            patFrm = My.Forms.frmpatient
            patFrm.isLoadingPatientInfos = True
            patFrm.Hide()
            patFrm.infosPatient = LordeRia.LectQrCode.lectQrCode_Instance.infosIdentite
            patFrm.ShowDialog()
            patFrm = Nothing
        Else
            retour_qr_code()
            Exit Sub
        End If
    End Sub
    Public Sub miseAJourOctDre()
        ' An enriched sheet unchecks and hides both DRE boxes. Otherwise the boxes are shown and
        ' their check state is left unchanged.
        If Interface_entree_librairie.utiliserFseEnrichie Then
            DRE.Checked = False
            DRE.Visible = False
            dressfse.Checked = False
            dressfse.Visible = False
        Else
            DRE.Visible = True
            dressfse.Visible = True
        End If
    End Sub
    Private Sub Formsoin_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        ' oklirecps is cleared only when loginec is False; oklirevitale is always cleared.
        If Not structures_publiques_librairie.loginec Then Vitale_declaration.oklirecps = False
        Vitale_declaration.oklirevitale = False
    End Sub

    Private Sub Formsoin_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub Formsoin_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        With Me
            Dim originalTop As Integer
            Dim originalLeft As Integer
            ' Skipped while loading. The form is moved to 0,0 before the layout is recalculated
            ' and moved back afterwards.
            If Not structures_publiques_librairie.inload Then
                originalTop = Me.Top
                originalLeft = Me.Left
                Me.Top = 0 ' Set top of form to zero to reduce calculation error.
                Me.Left = 0 ' Set left of form to zero to reduce calculation error.
                initialisation_feuille_de_soins()
                Me.Top = originalTop
                Me.Left = originalLeft
                Me.Refresh()
            End If
        End With
    End Sub
    Private Sub Formsoin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Load sets chgfds to True; closing the form clears it.
        chgfds = False
    End Sub
    Private Sub fsessvitale_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fsessvitale.CheckStateChanged
        ' Unchecking the without-Vitale box hides it, puts fsevalid in front and clears the
        ' sheet's fsesansvitale flag.
        If fsessvitale.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            fsessvitale.Visible = False
            fsevalid.BringToFront()
            Strfse.facfse.ident.fsesansvitale = False
        End If
    End Sub

    Private Sub gereFseSansVitale(ByVal gereXML As Boolean)
        ' With no CPS present or benec at 0, the sheet is marked not valid, the meffse menu is
        ' disabled and no dialog opens.
        If Not cpspresente Or benec = 0 Then
            Strfse.facfse.ident.fsevalid = "N"
            frmMain.fMainForm.meffse.Enabled = False
            fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            '-------on regarde si le titulaire de la cps actuelle est interlocuteur ou pas-----
            If Interface_entree_cps.getTypeCpsActuelle() = typeCps.cps_titulaire_accessoire Then
                repssvitale = 1    ' le chef de cabinet est présent
            Else
                repssvitale = 0
            End If
            ' During XML processing, a numeric situationssvitaleXML puts the sheet into the
            ' without-Vitale state directly, without the dialog.
            If gereXML And structures_publiques_xml.encoursxml Then
                If IsNumeric(Strfse.facfse.ident.situationssvitaleXML) Then
                    Strfse.facfse.ident.fsevalid = "N"
                    Strfse.facfse.ident.fsesansvitale = True
                    fsessvitale.Visible = True
                    fsessvitale.BringToFront()
                    frmMain.fMainForm.meffse.Enabled = False
                    ' fsessvitale is checked before fsevalid is unchecked. The fsevalid handler
                    ' then sees it checked and leaves fsesansvitale True.
                    fsessvitale.CheckState = System.Windows.Forms.CheckState.Checked
                    fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Exit Sub
                End If
            End If
            ' repssvitale is read after the dialog closes. Only 6 gives the without-Vitale state;
            ' 7 and every other value only mark the sheet not valid.
            frmchoixssvitale.ShowDialog()
            frmchoixssvitale = Nothing
            Select Case repssvitale
                Case 6
                    Strfse.facfse.ident.fsevalid = "N"
                    Strfse.facfse.ident.fsesansvitale = True
                    fsessvitale.Visible = True
                    fsessvitale.BringToFront()
                    frmMain.fMainForm.meffse.Enabled = False
                    fsessvitale.CheckState = System.Windows.Forms.CheckState.Checked
                    fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
                Case 7
                    Strfse.facfse.ident.fsevalid = "N"
                    frmMain.fMainForm.meffse.Enabled = False
                    fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
                Case Else
                    Strfse.facfse.ident.fsevalid = "N"
                    frmMain.fMainForm.meffse.Enabled = False
                    fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
        End If
    End Sub
    Private Sub fsevalid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fsevalid.CheckStateChanged

        ' A checked box with Vitale, CPS and benec above 0 does nothing here. Any missing part
        ' sends the case to gereFseSansVitale without XML handling.
        If fsevalid.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            If vitale_presente And cpspresente And benec > 0 Then
                '------on traite au changement de patient--------------
            Else
                gereFseSansVitale(False)
            End If
        Else
            ' Unchecking marks the sheet not valid. fsesansvitale is cleared only while the
            ' without-Vitale box is unchecked too.
            Strfse.facfse.ident.fsevalid = "N"
            frmMain.fMainForm.meffse.Enabled = False
            If fsessvitale.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                Strfse.facfse.ident.fsesansvitale = False
            End If
        End If
    End Sub
    Private Sub labnomprenom_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles labnomprenom.DoubleClick
    End Sub

    Private Sub Labpres_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Labpres.Click
        Dim Index As Short = Labpres.GetIndex(eventSender)


        ' Any label of the Labpres array hides List1, whichever one was clicked.
        List1.Visible = False

    End Sub
    Public Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
    End Sub


End Class
