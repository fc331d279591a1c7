Imports System.Globalization
Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Threading
Imports System.Windows.Forms
Imports TransCAM_Library
Imports Xunit
Imports lib_ = TransCAM_Library.structures_publiques_librairie
Imports sfse = TransCAM_Library.Strfse

' A care sheet of the card of stubs/native/cartes (PIN 1234), on fresh bases made from the shipped
' schema: a Vitale card of two beneficiaries (the second chosen), two acts made by the express act
' window and typed on two lines, priced. The sheet itself cannot be built here (it shows the main
' window, whose Load starts the library from the ini named on the process's command line): the test
' makes the start's steps and the hand-overs of the sheet, and calls what the sheet calls.
<Collection("bibliotheque")>
Public Class FeuilleDeSoinsTests
    Implements IDisposable

    ' The library's host: the program's own (Interface_pour_library_transCAM_entree) for the check
    ' of the acts typed, the draft's lines and the payment that the sheet records when it is saved
    ' (reglementPartielFsoin: the amount, mode and payer of the sheet's fields); the print dialog
    ' answered OK (choix_imprimante); the other calls, which would draw on the window, are only noted.
    Private Class HoteDuProgramme
        Inherits HoteDeTest
        Private ReadOnly programme As New TransCAM.Interface_pour_library_transCAM_entree()

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim appel = CType(msg, IMethodCallMessage)
            Select Case appel.MethodName
                Case "verifierSaisie", "mise_a_jour_ligne_prestation_charger_fse_brouillon", "reglementpartiel", "recupereInfosPatientImpression"
                    Dim arguments = appel.Args
                    Dim retour = appel.MethodBase.Invoke(programme, arguments)
                    Return New ReturnMessage(retour, arguments, arguments.Length, appel.LogicalCallContext, appel)
                Case "choix_imprimante"
                    Return New ReturnMessage(CShort(-1), Nothing, 0, appel.LogicalCallContext, appel)
            End Select
            Return MyBase.Invoke(msg)
        End Function
    End Class

    Private ReadOnly culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly base As New BaseDeTest()
    Private ReadOnly hote As New HoteDuProgramme()
    ' The messages shown, closed as their reader closes them; the express act window is filled.
    Private ReadOnly messages As New List(Of String)
    Private ReadOnly minuterie As New Windows.Forms.Timer With {.Interval = 200}
    Private acteAFaire As String()
    Private ReadOnly jour As String = Today.ToString("dd/MM/yyyy")

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim racine = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(racine, "TransCAM.sln"))
            racine = Path.GetDirectoryName(racine.TrimEnd("/"c))
        End While
        File.WriteAllText(Path.Combine(base.Dossier, "tcsoin.ini"), File.ReadAllText(Path.Combine(racine, "004_TransCAM/src/setup/tcsoin.ini")).Replace("004_TransCAM\src\setup\bd", base.Dossier))
        File.Copy(Path.Combine(racine, "004_TransCAM/src/setup/transcam.ini"), Path.Combine(base.Dossier, "transcam.ini"))
        File.WriteAllLines(Path.Combine(base.Dossier, "fisisv32.ini"), {"[Options]", "repdll=" & Path.Combine(racine, "stubs/native/bin/1.40.14")})
        lib_.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
        lib_.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
        structures_publiques_generales.fisisv32ini = Path.Combine(base.Dossier, "fisisv32.ini")
        Directory.CreateDirectory(Path.Combine(base.Dossier, "TLSI"))
        CommonServices.cheminInstanceApplication = base.Dossier
        TransCAM_Library.accesbd32.base_envoi = TransCAM_Library.accesbd32.bdd
        TransCAM_Library.accesbd32.base_brouillon = TransCAM_Library.accesbd32.bdd
        For Each nom In {"cps.txt", "cps-certificat.pem", "cps-cle.pem", "lecteur.txt", "referentiel.txt"}
            File.Copy(Path.Combine(racine, "stubs/native/cartes", nom), Path.Combine(base.Dossier, nom))
        Next
        File.WriteAllLines(Path.Combine(base.Dossier, "vitale.txt"), {
            "101|0|0123456789|20301231||||0|1850375123456|41|01|751|0001|10|",
            "104|MARTIN||PAUL|12 RUE DES LILAS||||75011 PARIS|1850375123456|41||19850317|1|0||||",
            "105|20240101|20301231", "106|20240101|20301231|0|0100",
            "104|MARTIN||CLAIRE|12 RUE DES LILAS||||75011 PARIS||||20120904|1|6||||",
            "105|20240101|20301231", "106|20240101|20301231|0|0100"})
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", base.Dossier)
        BaseDeTest.AjouterPraticien(TransCAM_Library.accesbd32.bdd)
        AddHandler minuterie.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                           If f.GetType().Name = "Formcreateacte" And acteAFaire IsNot Nothing Then
                                               RemplirActe(f)
                                           ElseIf f.GetType().Name <> "rendubloc" And Not f.IsMdiContainer And Not f.IsMdiChild Then
                                               Dim texte = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                               messages.Add(If(texte Is Nothing, f.Text, CStr(texte.GetValue(f))))
                                               f.Close()
                                           End If
                                       Next
                                   End Sub
        minuterie.Start()

        ' The start: the host, what the library's start reads from its ini (the upper-case table,
        ' the euro price tables, the drafts' tables), the CPS card's PIN and read, then what frmMain hands on.
        lib_.interface_librairie = CType(hote.GetTransparentProxy(), Formsoin_interface)
        For i = 0 To 19
            structures_publiques_cartevitale.patient(i) = New structures_publiques_cartevitale.donnpatass()
        Next
        ' No patient of the base opened yet, as at the start (another test's may stand on its closed base).
        Teleservices.Vitale_declaration.dyna_patient = Nothing
        TransCAM_Library.Mmain.G_resCPS = "CPS"
        TransCAM_Library.Mmain.G_resVitale = "Log_SV"
        TransCAM_Library.Declarat.codepin = "1234"
        TransCAM_Library.Declarat.lecteurunquarante = True
        Dim bibliotheque = GetType(Formsoin_interface).Assembly
        bibliotheque.GetType("TransCAM_Library.mmajus").GetMethod("chgconvc").Invoke(Nothing, Nothing)
        bibliotheque.GetType("TransCAM_Library.mbrouillon").GetField("ractable").SetValue(Nothing, "brouillon")
        TransCAM_Library.declare32.devisetarif = 1
        TransCAM_Library.declare32.posteuro = "e"
        Assert.True(Teleservices.ServiceCommon.lireCartePS_CodePin("1234"))
        structures_publiques_cps.cpspresente = 0
        Assert.True(Interface_entree_cps.lire_carte_ps(Nothing, False, False, 0))
        ' The CCAM base as the start opens it: the library reads the tcsoin.ini of the Windows folder first,
        ' which for the program is the ini it was given (setup/), here the test's own.
        Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", base.Dossier)
        CCAMmod.CCAM_db = Nothing
        CCAMmod.CCAM_Init(lib_.tcecini, "general", "baseccam")
        Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", Nothing)
        TransCAM.SPrest.SP_Init()
        ' Paramètres > Création/Mise à jour express d'actes NGAP, twice.
        Assert.True(interface_entree_vitale.initialiserListeSaisieActes())
        acteAFaire = {"C", "Consultation", "26,50"}
        Interface_entree_librairie.afficherMiseAJourExpressActeNGAP()
        acteAFaire = {"V", "Visite", "25,00"}
        Interface_entree_librairie.afficherMiseAJourExpressActeNGAP()
        ' The Vitale card read (Fonction > Lire carte Vitale) and its second beneficiary chosen
        ' (choixbenvit's OK, on the library's side).
        structures_publiques_cartevitale.benec = 0
        structures_publiques_cartevitale.vitale_presente = False
        Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
        Assert.True(interface_entree_vitale.lectureCarteVitale(Nothing, jour, False, False, False))
        structures_publiques_cartevitale.vitale_presente = True
        structures_publiques_cartevitale.benec = 2
        vbcartevitale.charger_donnees_vitale(2)
        ' The sheet's date and its parcours panel shown, as the sheet hands them on; the acts typed.
        sfse.facfse.ident.date_fse_ok = True
        sfse.facfse.ident.datfse = Today
        sfse.facfse.ident.panelParcoursVisible = True
        SaisirActes()
    End Sub

    ' The acts typed on two lines, each checked and priced as its line is left.
    Private Sub SaisirActes()
        For i As Short = 0 To 1
            sfse.saisiefse(i).datesaisie = jour
            sfse.saisiefse(i).prestasaisie = {"C", "V"}(i)
            Assert.False(Interface_entree_librairie.SP_LostFocus_librairie(sfse.saisiefse(i).prestasaisie, i))
            Interface_entree_librairie.chg_det_fds(i)
        Next
        Interface_entree_librairie.recalculMontantsFse(False, False, False)
        Assert.Equal({51.5, 51.5}, {sfse.facfse.ident.mttotal, sfse.facfse.ident.mtdu})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        minuterie.Dispose()
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
        lib_.interface_librairie = Nothing
        base.Dispose()
        Thread.CurrentThread.CurrentCulture = culture
    End Sub

    ' The express act window as its user fills it: code, label, price, then OK.
    Private Sub RemplirActe(fenetre As Form)
        Dim prive = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        For i = 0 To 2
            CType(fenetre.Controls.Find("Text" & (i + 1), True)(0), TextBox).Text = acteAFaire(i)
            If i = 0 Then fenetre.GetType().GetMethod("Text1_Leave", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
        Next
        acteAFaire = Nothing
        fenetre.GetType().GetMethod("Command1_Click", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The payer (Paiement patient) and a mode (Chèque, from the base's payment modes) chosen on the
    ''' sheet, Enregistrer stores the FSE (stockage_DES and its blocks in stockage_FSE) of the
    ''' beneficiary chosen, and its payment of the whole amount; the next sheet of the run, saved
    ''' with Carte bancaire, stores its own mode.
    ''' </summary>
    <Fact>
    Public Sub TheSaveStoresTheFseAndItsPayment()
        Using feuille = NouvelleFeuille()
            Enregistrer(feuille, "Chèque")
            Dim fse = TransCAM_Library.accesbd32.bdd.OpenRecordset("stockage_DES")
            Assert.Equal({"MARTIN", "CLAIRE"}, {fse.Fields("sdes_nompatient").Value, fse.Fields("sdes_prenompatient").Value})
            Assert.Equal(Today, CDate(fse.Fields("sdes_datfse").Value))
            Assert.True(CInt(TransCAM_Library.accesbd32.bdd.OpenRecordset("select count(*) as n from stockage_FSE where SFSE_CODE_STOCK=" & fse.Fields("SDES_CODE").Value).Fields("n").Value) > 0)
            Interface_entree_librairie.fin_enregistrement_fse(False)
            SaisirActes()
            Enregistrer(feuille, "Carte bancaire")
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Empty(messages)
        Dim paiement = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from paiements order by identpaiement")
        Assert.Equal({51.5, 1.0}, {CDbl(paiement.Fields("montantpaye").Value), CDbl(paiement.Fields("modereglement").Value)})
        paiement.MoveNext()
        Assert.Equal({51.5, 3.0}, {CDbl(paiement.Fields("montantpaye").Value), CDbl(paiement.Fields("modereglement").Value)})
    End Sub

    ' Enregistrer as enregreg_Click saves: the sheet's lists and payment state as its Load sets them,
    ' the payer and the mode chosen in the lists, the amount due; then the FSE and its payment.
    Private Sub Enregistrer(feuille As TransCAM.Formsoin, mode As String)
        interface_entree_reglement.chargerDateListeTiersPayantsDefaut()
        interface_entree_reglement.initialiserReglement()
        feuille.chargementreglements()
        feuille.Combotiers.SelectedIndex = 0
        feuille.Comboreglement.SelectedIndex = feuille.Comboreglement.FindStringExact(mode)
        feuille.Text1.Text = "MARTIN CLAIRE"
        feuille.Montantregle.Text = sfse.facfse.ident.mtdu.ToString("0.00")
        feuille.mtpaye.Text = feuille.Montantregle.Text
        sfse.facfse.ident.parcours_de_soins = ParcoursDeSoin.choixnonconcerne
        sfse.facfse.ident.origine_prescription = ""
        Assert.True(Interface_entree_librairie.enregistrement_fse(jour, 1, feuille.mtpaye.Text, Nothing))
        interface_entree_reglement.enregistrerReglement(New lib_.parametresSauvegardeReglement With {
            .typeReglement = "Paiement patient", .nomCompletPatient = "MARTIN CLAIRE", .dateFeuilleDeSoins = jour}, False, False)
    End Sub

    ' A care sheet in the main window, with the date that its Load gives it (the main window's own
    ' Load and close, the start and the end, are the test's).
    Private Function NouvelleFeuille() As TransCAM.Formsoin
        Dim principal = TransCAM.My.MyProject.Forms.frmMain
        RemoveHandler principal.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), principal, "frmMain_Load"), EventHandler)
        RemoveHandler principal.FormClosed, CType([Delegate].CreateDelegate(GetType(FormClosedEventHandler), principal, "frmMain_FormClosed"), FormClosedEventHandler)
        TransCAM.frmMain.fMainForm = principal
        NouvelleFeuille = New TransCAM.Formsoin()
        TransCAM.Formsoin.FormSoin_Instance = NouvelleFeuille
        NouvelleFeuille.datefds.Text = jour
    End Function

    ''' <summary>
    ''' The sheet stored as a draft (its Brouillon button), then a new sheet: Fichier > Ouvrir
    ''' Brouillon lists the draft, and a double click on it puts its acts back on the sheet's lines,
    ''' each priced as the sheet prices a line left (C and V, quantity 1, coefficient 1); Enregistrer
    ''' then stores each act once.
    ''' </summary>
    <Fact>
    Public Sub ADraftIsStoredAndReadBack()
        Assert.Equal(-1, Interface_entree_librairie.stockage_saisie_brouillon())
        Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
        Assert.Equal("", sfse.saisiefse(0).prestasaisie)

        ' The care sheet in the main window, with the date and the two act lines that its Load gives it.
        Using feuille = NouvelleFeuille(), fenetre As New TransCAM.frmMain()
            ReDim feuille.tableaucp(1)
            feuille.ajoutcp(0)
            feuille.datact.Load(1) : feuille.ordo.Load(1) : feuille.prescs.Load(1)
            feuille.ajoutcp(1)
            TransCAM.structures_variables_globales_interface.pfds.premlig = 0
            TransCAM.structures_variables_globales_interface.pfds.nbligs1 = 2
            fenetre.brouillon_lire_Click(fenetre.brouillon_lire, EventArgs.Empty)
            Application.DoEvents()
            Dim liste = Application.OpenForms.OfType(Of TransCAM.rendubloc)().Single()
            Try
                Assert.Equal(1, liste.dbgrid1.Rows.Count)
                Assert.Equal(String.Join("|", {"", "", "1"}), String.Join("|", liste.dbgrid1.Rows(0).Cells.Cast(Of DataGridViewCell)().Take(3).Select(Function(c) c.Value)))
                liste.GetType().GetMethod("dbgrid1_CellDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                    Invoke(liste, {liste.dbgrid1, New DataGridViewCellEventArgs(0, 0)})
            Finally
                liste.Dispose()
            End Try
            Assert.Equal("V", feuille.tableaucp(1).Text)
            ' Saved, the FSE stores each act of the draft once.
            Enregistrer(feuille, "Chèque")
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Equal({"C", "V"}, {sfse.saisiefse(0).prestasaisie, sfse.saisiefse(1).prestasaisie})
        Assert.Equal(jour, sfse.saisiefse(1).datesaisie)
        Dim actes = {sfse.facfse.prest(sfse.saisiefse(0).prestfac(0)), sfse.facfse.prest(sfse.saisiefse(1).prestfac(0))}
        Assert.Equal({"C 1 1 26,5", "V 1 1 25"}, actes.Select(Function(a) String.Join(" ", a.presta_Renamed, a.quantite, a.coefficient, a.prixunitaire)))
        Assert.Empty(messages)
        Dim stockes As New List(Of String)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("actes")
        Do Until rs.EOF
            stockes.Add(String.Join(" ", rs.Fields("prestation").Value, rs.Fields("quantite").Value, rs.Fields("coefficient").Value, rs.Fields("prixacte").Value))
            rs.MoveNext()
        Loop
        Assert.Equal({"C 1 1 26,5", "V 1 1 25"}, stockes)
    End Sub

    ''' <summary>
    ''' Saisie détaillée of the sheet's line: Recherche dans le Référentiel finds the sutures by their key
    ''' word, and the act selected goes on the detail's add row, priced from the referential.
    ''' </summary>
    <Fact>
    Public Sub TheDetailsReferentialSearchAddsTheActSelected()
        ' Choisir answers the windows, which the messages' timer would close; the referential indexed.
        minuterie.Stop()
        interface_entree_CCAM.indexerCCAM(False, True)
        ' The care sheet in the main window, whose Load the test's steps stand for.
        Dim ajout = ""
        Using feuille = NouvelleFeuille()
            Choisir(Sub(f) TransCAM.My.MyProject.Forms.frmdetailCCAM.ShowDialog(),
                    Sub(f)
                        ' The window enlarged, which lays its frames out (the search's among them).
                        f.Size = New Drawing.Size(1000, 900)
                        DirectCast(f, TransCAM.frmdetailCCAM).Command5.PerformClick()
                        ajout = sfse.facfse.wprestCCAM(1).wacteCCAM & " " & DirectCast(f, TransCAM.frmdetailCCAM).puccam(0).Text
                    End Sub,
                    Sub(f)
                        Dim recherche = DirectCast(f, TransCAM.CCAMrecherche)
                        recherche.rlibelle.Text = "SUTURE"
                        recherche.cmdRechercher.PerformClick()
                        recherche.Listeactes.SelectedIndex = 1
                        recherche.cmdSelection.PerformClick()
                    End Sub)
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Equal("QZJA001 41,00", ajout)
    End Sub

    ''' <summary>
    ''' Saisie détaillée with the CCAM tariffs compared (the practitioner's TARIFSSECU parameter): the
    ''' frequent acts (Fréq) list a suture stored at 30,00, whose referential tariff is 41,00; Yes to
    ''' the change asked stores the new tariff for that act.
    ''' </summary>
    <Fact>
    Public Sub AFrequentActsNewTariffAcceptedIsStored()
        ' Choisir answers the windows, which the messages' timer would close.
        minuterie.Stop()
        interface_entree_generale_librairie.EcrireParametre(TransCAM_Library.accesbd32.bdd, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(8) & "TARIFSSECU", "1")
        CCAMmod.CCAM_db.Execute("insert into CCAM_Praticien(acteperso, activite, code_acte, frequence, idps, libelle, montant, phase) values(0, '1', 'QZJA001', 3, " & structures_publiques_cps.identtableprat & ", 'SUTURE', 30, '0')")
        ' A new detail window, as the menu makes one each time and drops it once closed.
        TransCAM.My.MyProject.Forms.frmdetailCCAM = Nothing
        Using feuille = NouvelleFeuille()
            Choisir(Sub(f) TransCAM.My.MyProject.Forms.frmdetailCCAM.ShowDialog(),
                    Sub(f)
                        Dim detail = DirectCast(f, TransCAM.frmdetailCCAM)
                        f.Size = New Drawing.Size(1000, 900)
                        ' Fréq chosen: its search runs on the search timer's tick.
                        detail.Optionrccam(4).Checked = True
                        Do While detail.TimerRechCCAM.Enabled
                            Application.DoEvents()
                        Loop
                    End Sub,
                    Bouton("Yes"))
        End Using
        TransCAM.My.MyProject.Forms.frmdetailCCAM = Nothing
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Equal(41.0, CDbl(CCAMmod.CCAM_db.OpenRecordset("select montant from CCAM_Praticien where code_acte = 'QZJA001'").Fields("montant").Value))
    End Sub

    ''' <summary>
    ''' Imprimer feuille, with the automatic print option (no dialog): the sheet goes to this machine's
    ''' default printer (CUPS's PDF queue), and the page printed, read back from its PDF, shows the
    ''' sheet's date, the insured's number and regime, the patient, the insured, each act with its
    ''' date and amount, and the total, each on its line of the shipped layout (transcam.ini's fse01).
    ''' </summary>
    <Fact>
    Public Sub ImprimerFeuillePrintsTheSheetOnItsLayout()
        ' The printed forms' sections of the card's specialty, as the start sets them after the CPS read.
        Interface_entree_librairie.initialisationParametresFeuilleDeSoins()
        declare32.WritePrivateProfileString("options", "xmlimprimauto", "1", lib_.tcecini)
        ' The insured's name, as the sheet hands it on before the print (set_parametres_reimpression_fse).
        sfse.facfse.ident.nom_assure = "MARTIN" : sfse.facfse.ident.prenom_assure = "PAUL"
        Dim avant = Travaux().DefaultIfEmpty(0).Max()
        interface_entree_Transmission.impressionNouvelleFeuilleLib()
        Dim page As String = Nothing
        For essai = 1 To 120
            page = Travaux().Where(Function(n) n > avant).Select(AddressOf TexteImprime).FirstOrDefault(Function(t) t.Contains("MARTIN CLAIRE"))
            If page IsNot Nothing Then Exit For
            Thread.Sleep(500)
        Next
        Assert.NotNull(page)
        Dim lignes = page.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) Text.RegularExpressions.Regex.Replace(l.Trim(), " +", " ")).Where(Function(l) l <> "")
        Dim jour8 = jour.Replace("/", "")
        Assert.Equal({jour, "1850375123456 41 01 751 0001", "MARTIN CLAIRE", "MARTIN PAUL", jour8 & " C 26,50", jour8 & " V 25,00", "Total 51,50"}, lignes)
    End Sub

    ''' <summary>
    ''' The copy of the stored sheet (imprimerFeuilleDeSoins, as the claims' management reprints it):
    ''' the page printed shows the sheet's number after its label (transcam.ini's libellenofacture).
    ''' </summary>
    <Fact>
    Public Sub TheCopyOfAStoredSheetShowsItsNumber()
        ' The printed forms' sections and the patients' base (here the factu base), as the start sets them.
        Interface_entree_librairie.initialisationParametresFeuilleDeSoins()
        TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
        Dim avant = Travaux().DefaultIfEmpty(0).Max()
        Dim numero As Integer
        Using feuille = NouvelleFeuille()
            Enregistrer(feuille, "Chèque")
            numero = CInt(TransCAM_Library.accesbd32.bdd.OpenRecordset("stockage_DES").Fields("SDES_CODE").Value)
            Call New TransCAM.Interface_pour_library_transCAM_entree().imprimerFeuilleDeSoins(numero)
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Dim page As String = Nothing
        For essai = 1 To 120
            page = Travaux().Where(Function(n) n > avant).Select(AddressOf TexteImprime).FirstOrDefault(Function(t) t.Contains("Facture"))
            If page IsNot Nothing Then Exit For
            Thread.Sleep(500)
        Next
        Assert.Matches("Facture n\S* " & numero.ToString("000000000"), page)
    End Sub

    ''' <summary>
    ''' The copy of a stored sheet whose line is a CCAM act (ADC, its detail QZJA001, 41,00) and a
    ''' travel allowance (IK, 10 km, 6,10): the allowance's kilometres and amount are printed in
    ''' their columns, and the amount received is the act's alone.
    ''' </summary>
    <Fact>
    Public Sub TheCopyPrintsTheTravelAllowanceOfACcamLineInItsColumns()
        Interface_entree_librairie.initialisationParametresFeuilleDeSoins()
        TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
        ' The sheet as stored: its header, the insured's group, each act's group (1610) and the CCAM
        ' act's detail (2100).
        TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO stockage_DES (SDES_NOSECU, SDES_NOMPATIENT, SDES_PRENOMPATIENT, SDES_NOPATIENT, SDES_TYPE_FACTURE) VALUES ('1850375123456', 'MARTIN', 'PAUL', 1, 1)")
        Dim numero = CInt(TransCAM_Library.accesbd32.bdd.OpenRecordset("select max(SDES_CODE) as n from stockage_DES").Fields("n").Value)
        For Each bloc In {({"001110", "99123456", "8", "20261215"}),
                          ({"001610", "0001", "20261215", "", "ADC", "", "4100", "", "100", "1", "", "4100"}),
                          ({"002100", "0001", "QZJA001", "1", "0", "", "", "", "", "", "", ""}),
                          ({"001610", "0001", "20261215", "", "IK", "", "610", "", "100", "10", "", "61"})}
            TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO stockage_FSE (SFSE_CODE_STOCK, SFSE_SIGNEE, SFSE_SSVBLOC) VALUES (" & numero & ", False, '" & String.Join(InterfaceSSV.FISISV_SEPAR, bloc) & InterfaceSSV.FISISV_SEPAR & "')")
        Next
        Dim avant = Travaux().DefaultIfEmpty(0).Max()
        Using feuille = NouvelleFeuille()
            Call New TransCAM.Interface_pour_library_transCAM_entree().imprimerFeuilleDeSoins(numero)
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Dim page As String = Nothing
        For essai = 1 To 120
            page = Travaux().Where(Function(n) n > avant).Select(AddressOf TexteImprime).FirstOrDefault(Function(t) t.Contains("QZJA001"))
            If page IsNot Nothing Then Exit For
            Thread.Sleep(500)
        Next
        Assert.NotNull(page)
        Dim ligne = page.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) Text.RegularExpressions.Regex.Replace(l.Trim(), " +", " ")).Single(Function(l) l.Contains("QZJA001"))
        Assert.Equal("15122026 QZJA001 10 6,10 41,00", ligne)
    End Sub

    ''' <summary>
    ''' Urgence chosen in the sheet's situation list after Hors parcours, with no emergency act: the
    ''' reduced refund of the hors parcours choice no longer applies.
    ''' </summary>
    <Fact>
    Public Sub UrgenceAfterHorsParcoursDropsTheReducedRefund()
        Using feuille = NouvelleFeuille()
            feuille.gereaffichageparcours(0)
            feuille.listmt.SelectedItem = mparcoursdesoins.PCS_HORS_PARCOURS
            feuille.geretopparcours()
            Assert.True(sfse.facfse.ident.modulationtaux)
            feuille.listmt.SelectedItem = mparcoursdesoins.PCS_URGENCE
            feuille.geretopparcours()
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Equal("U", sfse.facfse.ident.IPS)
        Assert.False(sfse.facfse.ident.modulationtaux)
    End Sub

    ''' <summary>
    ''' A part paid by the next patient (the payers' last item, whose identifier is 99) recorded on the
    ''' sheet: the payments' window (Règlements) lists it.
    ''' </summary>
    <Fact>
    Public Sub ThePaymentsWindowListsAPartPaidByTheNextPatient()
        Using feuille = NouvelleFeuille()
            interface_entree_reglement.chargerDateListeTiersPayantsDefaut()
            interface_entree_reglement.initialiserReglement()
            feuille.chargementreglements()
            feuille.Combotiers.SelectedIndex = 6
            feuille.Comboreglement.SelectedIndex = feuille.Comboreglement.FindStringExact("Chèque")
            feuille.Montantregle.Text = "10,00"
            feuille.mtpaye.Text = "51,50"
            Assert.Equal(0, feuille.reglementPartielFsoin())
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Using fenetre As New TransCAM.frmreg()
            fenetre.Show()
            Assert.StartsWith("99  ", CStr(fenetre.List1.Items(0)))
        End Using
    End Sub

    ''' <summary>The jobs that CUPS has printed (lpstat lists them as PDF-n).</summary>
    Private Shared Function Travaux() As IEnumerable(Of Integer)
        Return Executer("lpstat", "-W all -o").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) CInt(l.Split(" "c)(0).Split("-"c).Last()))
    End Function

    ''' <summary>The text of the PDF that cups-pdf made of a job in ~/PDF, once it is there.</summary>
    Private Shared Function TexteImprime(travail As Integer) As String
        Dim dossier = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim pdf = If(Directory.Exists(dossier), Directory.GetFiles(dossier, "*-job_" & travail & ".pdf").FirstOrDefault(), Nothing)
        Return If(pdf Is Nothing, "", Executer("pdftotext", "-layout """ & pdf & """ -"))
    End Function

    Private Shared Function Executer(programme As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(programme, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim sortie = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return sortie
        End Using
    End Function

    ''' <summary>
    ''' Part complémentaire with the STS on (the options' default): each act gets its complementary
    ''' part from the STS rules (stubs/native/cartes/sts.txt, the ticket modérateur for an insurer with
    ''' no rule of its own), which frmSTS's Valider keeps in the invoice.
    ''' </summary>
    <Fact>
    Public Sub TheStsComputesTheComplementaryPart()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/native/cartes/sts.txt"), Path.Combine(base.Dossier, "sts.txt"))
        sfse.facfse.ident.parcours_de_soins = ParcoursDeSoin.choixnonconcerne
        sfse.facfse.ident.origine_prescription = ""
        structures_publiques_sts.utilisationSTS = True
        Assert.True(Interface_entree_complementaire.definitionPartComplementaireSTS())
        STS.STS_SauvegarderResultatsDansFacture()
        Assert.Equal({7.95, 7.5}, {sfse.facfse.prest(sfse.saisiefse(0).prestfac(0)).rembcomp, sfse.facfse.prest(sfse.saisiefse(1).prestfac(0)).rembcomp})
    End Sub

    ''' <summary>
    ''' The AMO part of the first act (C, which has its own forcing, A, from the express act window)
    ''' forced in Saisie détaillée > Informations complémentaires (forcing 5): the FSE that
    ''' Enregistrer stores carries one group 2000 for each of the act's forcings.
    ''' </summary>
    <Fact>
    Public Sub EachForcingOfAnActGoesInTheStoredFse()
        ' The line's detail as its window loads it, then the AMO part forced at 10,00.
        lib_.indc = 0
        interface_entree_vitale.DET_ChargementTravail("", -1, 0)
        interface_entree_tarifs.forcageMontantPresta(True, "10", lib_.eTypePresta.ModeNGAP, sfse.facfse.wprest(1).wnoprestfac, 1, 0)
        Interface_entree_librairie.recalculMontantsFse(False, False, False)
        Using feuille = NouvelleFeuille()
            Enregistrer(feuille, "Chèque")
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Empty(messages)
        Dim forcages As New List(Of String)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select SFSE_SSVBLOC from stockage_FSE order by SFSE_CODE")
        Do Until rs.EOF
            Dim bloc = Teleservices.Vitale_function.SSVBuffer2Bloc(rs.Fields("SFSE_SSVBLOC").Value)
            If bloc.Type = 2000 Then forcages.Add(bloc.Fields(0) & " " & bloc.Fields(1))
            rs.MoveNext()
        Loop
        Assert.Equal({"0001 A", "0001 5", "0002 A"}, forcages)
    End Sub

    ''' <summary>
    ''' A saved entry of the card's practitioner (a C, on a list of his), the card's second situation
    ''' chosen: the act list, opened on that list's tab (a right click on an act opens it), shows the
    ''' entry, priced for its practitioner, and the situation chosen stays the current one.
    ''' </summary>
    <Fact>
    Public Sub TheActListShowsTheSavedEntriesAndKeepsTheSituationChosen()
        Dim idps = structures_publiques_cps.identtableprat
        For Each requete In {"insert into CCAM_InfosPraticien(idps, nomprenom) values(" & idps & ", 'DUPONT JEANNE')",
                             "insert into CCAM_Liste(libelle) values('Mes saisies')",
                             "insert into CCAM_Saisie(codeacte, idliste, idps, libelle) values('C', 1, " & idps & ", 'Consultation')",
                             "insert into CCAM_SaisieLigne(acte, idligne, idsaisie, montantpaye) values('C', 1, 1, 26.5)"}
            CCAMmod.CCAM_db.Execute(requete)
        Next
        File.AppendAllLines(lib_.tcecini, {"[ListeActes]", "tabstrip=2"})
        structures_publiques_cps.situcps(2) = structures_publiques_cps.situcps(1)
        structures_publiques_cps.situec = 2
        TransCAM.structures_variables_globales_interface.pfds.ligec = 0
        Using liste As New TransCAM.ListeActes()
            liste.Show()
            Assert.Equal("Consultation", liste.FGsaisies.Rows(0).Cells(1).Value)
        End Using
        Assert.Equal(2, structures_publiques_cps.situec)
    End Sub

    ''' <summary>
    ''' The beneficiary chosen (the insured's daughter) made a patient of the base, as the program does
    ''' it for the library: she is not given the sex of the insured's number.
    ''' </summary>
    <Fact>
    Public Sub TheBeneficiaryMadeAPatientIsNotGivenTheInsuredsSex()
        TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
        Teleservices.Vitale_declaration.dyna_patient = TransCAM_Library.accesbd32.bdd.OpenRecordset("patient", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Call New TransCAM.Interface_pour_library_transCAM_entree().creer_patient(2)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select prenom, sEXE from patient")
        Assert.Equal({"Claire", ""}, {CStr(rs.Fields("prenom").Value), Teleservices.fonctionsCommunes.videsinull(rs.Fields("sEXE"))})
    End Sub

    ''' <summary>
    ''' On a line's act field, opened as the sheet opens it on focus ("C"), V typed then Backspace
    ''' with the cursor at the end: only the V goes.
    ''' </summary>
    <Fact>
    Public Sub BackspaceAtTheEndOfTheActsTypedErasesTheLastCharacter()
        Using feuille = NouvelleFeuille()
            ReDim feuille.tableaucp(0)
            feuille.ajoutcp(0)
            TransCAM.structures_variables_globales_interface.pfds.ligec = 0
            TransCAM.saisiePrestation.SP_Gotfocus(feuille.tableaucp(0), sfse.saisiefse(0).prestasaisie, 0)
            For Each touche In {"V"c, ChrW(8)}
                feuille.cp_KeyPress(feuille.tableaucp(0), New KeyPressEventArgs(touche))
            Next
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
        Assert.Equal("C", sfse.saisiefse(0).prestasaisie)
    End Sub
End Class
