Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports TransCAM
Imports Xunit

' Paramètres' conventions, personal tariffs, service centres and reference imports, chosen from the
' main window's menu on a fresh base.
<Collection("bibliotheque")>
Public Class ParametresTests
    ''' <summary>
    ''' The conventions' update creates the convention of the contract number typed in.
    ''' </summary>
    <Fact>
    Public Sub TheConventionOfTheContractTypedInIsCreated()
        Using base As New BaseDeTest()
            Choisir(Sub(f) f.majconv.PerformClick(),
                    Sub(f)
                        Dim convention = DirectCast(f, fmajcomp)
                        convention.Text1.Text = "12345678"
                        convention.Text2.Text = "MUTUELLE DU TEST"
                        convention.Text6.Text = "TP"
                        convention.cmdOK.PerformClick()
                    End Sub)
            Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from mutuelles4 where numcontrat='12345678'")
            Assert.Equal({"MUTUELLE DU TEST", "TP"}, {CStr(rs.Fields("libelleorganisme").Value), CStr(rs.Fields("typeconvention").Value)})
        End Using
    End Sub

    ''' <summary>
    ''' The personal tariffs' update opens on the personal acts' tab, where an act is read (it is new:
    ''' the screen says so) and saved for the specialty chosen in the list in front.
    ''' </summary>
    <Fact>
    Public Sub ThePersonalTariffsOpenOnThePersonalActsTab()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                TransCAM_Library.declare32.posteuro = "e"
                Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("specialites")
                rs.AddNew()
                rs.Fields("code").Value = 1
                rs.Fields("libelle").Value = "Médecine générale"
                rs.Update()
                Dim onglet = -1
                Choisir(Sub(f) f.majtarperso.PerformClick(),
                        Sub(f)
                            Dim tarifs = DirectCast(f, majtar)
                            onglet = tarifs.SSTab1.SelectedIndex
                            ' The specialty is chosen in the list the user sees at its place.
                            DirectCast(tarifs.Frame2.GetChildAtPoint(tarifs.List1.Location + New Drawing.Size(5, 5)), ListBox).SetSelected(0, True)
                            tarifs.Text8.Text = "ZZP"
                            tarifs.Command9.PerformClick()
                            tarifs.Text9.Text = "ZZP"
                            tarifs.Text11.Text = "12,50"
                            tarifs.Command7.PerformClick()
                        End Sub,
                        Bouton("OK"))
                Assert.Equal(2, onglet)
                rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from saisie_actesE where acte_saisi='ZZP'")
                Assert.Equal({"1", "12.5"}, {CStr(rs.Fields("specialite").Value), CDbl(rs.Fields("prix_acte").Value).ToString(CultureInfo.InvariantCulture)})
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The act prices' update deletes the price of the act read for the zone chosen, of that zone's
    ''' convention: the surgeons' zone 30 (CHL) leaves the price of the other convention's zone 30 (C).
    ''' </summary>
    <Fact>
    Public Sub TheDeletedActPriceIsTheOneOfTheZonesConvention()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                TransCAM_Library.declare32.posteuro = "e"
                Dim bd = TransCAM_Library.accesbd32.bdd
                bd.Execute("insert into specialites (code, libelle) values (1, 'Médecine générale')")
                bd.Execute("insert into prixprestE (numero, specia, prestation, zonetarif, convention, prixconv, prixauto, majornuit, majordjf, debutvalid, finvalid) values (1, 1, 'C', '30', 1, 25, 25, 0, 0, #01/01/2020#, #12/31/2999#)")
                bd.Execute("insert into prixprestE (numero, specia, prestation, zonetarif, convention, prixconv, prixauto, majornuit, majordjf, debutvalid, finvalid) values (2, 1, 'C', '30', 3, 30, 30, 0, 0, #01/01/2020#, #12/31/2999#)")
                Choisir(Sub(f) f.majtarss.PerformClick(),
                        Sub(f)
                            Dim tarifs = DirectCast(f, majtar)
                            tarifs.List1.SetSelected(0, True)
                            tarifs.List2.SetSelected(tarifs.List2.FindStringExact("30 CHL Zone B sans ID"), True)
                            tarifs.Text1.Text = "C"
                            tarifs.Command3.PerformClick()
                            tarifs.Command2.PerformClick()
                        End Sub,
                        Bouton("Yes"))
                Dim rs = bd.OpenRecordset("select convention from prixprestE where prestation='C'")
                Dim conventions As New List(Of Integer)
                While Not rs.EOF
                    conventions.Add(CInt(rs.Fields(0).Value))
                    rs.MoveNext()
                End While
                Assert.Equal({1}, conventions)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The service centres: the GIE's file chosen fills their table (its titles' line passed over), which
    ''' their update then shows in the table editor, after its two warnings.
    ''' </summary>
    <Fact>
    Public Sub TheServiceCentresOfTheGieFileAreShownInTheirTable()
        Using base As New BaseDeTest()
            Dim fichier = Path.Combine(base.Dossier, "centres.csv")
            File.WriteAllLines(fichier, {"""code régime"";""caisse"";""centre"";""libellé""", """01"";""751"";""0001"";""CENTRE DE PARIS""", "02;131;0002;CENTRE DE MARSEILLE"})
            Choisir(Sub(f) f.impcsgie.PerformClick(), Saisir(fichier, "Open"), Bouton("OK"))
            Choisir(Sub(f) f.majtcsm.PerformClick(), Bouton("Yes"), Bouton("Yes"))
            Dim editeur = Application.OpenForms.OfType(Of frmpartab)().Single()
            Dim lignes = CType(editeur.dbgrid1.DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", {"regime", "caisse", "centre", "libelle"}.Select(Function(c) r(c)))).ToList()
            editeur.Btannuler.PerformClick()
            Assert.Equal({"01 751 0001 CENTRE DE PARIS", "02 131 0002 CENTRE DE MARSEILLE"}, lignes)
        End Using
    End Sub

    ''' <summary>
    ''' The GIE's receiving bodies (orgadest.csv) replace the table's rows, the shipped one emptied first.
    ''' </summary>
    <Fact>
    Public Sub TheReceivingBodiesOfTheGieFileReplaceTheTable()
        Using base As New BaseDeTest()
            Dim fichier = Path.Combine(base.Dossier, "orgadest.csv")
            File.WriteAllLines(fichier, {"""code régime"";""caisse"";""centre"";""libellé"";""dest"";""destfse""", "01;131;0002;CPAM DE MARSEILLE;131;131", "02;751;0001;MSA DE PARIS;751;751"})
            Choisir(Sub(f) f.importorgadest.PerformClick(), Saisir(fichier, "Open"), Bouton("OK"))
            Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select regime, caisse, centre, libelle from orgadest order by regime")
            Dim lignes As New List(Of String)
            While Not rs.EOF
                lignes.Add(String.Join(" ", Enumerable.Range(0, 4).Select(Function(i) rs.Fields(i).Value)))
                rs.MoveNext()
            End While
            Assert.Equal({"1 131 0002 CPAM DE MARSEILLE", "2 751 0001 MSA DE PARIS"}, lignes)
        End Using
    End Sub

    ''' <summary>
    ''' An import from the reference base that a menu asks for, the AMC groupings (Paramètres): majref
    ''' names the table, and its start copies the rows.
    ''' </summary>
    <Fact>
    Public Sub TheReferenceImportOfTheMenuCopiesTheRows()
        Using base As New BaseDeTest()
            Dim reference = New DAO.DBEngineClass().OpenDatabase(Path.Combine(base.Dossier, "ref", "sesam32rf.mdb"))
            reference.Execute("insert into mutregroup (AMC, typconv, orgsignataire, libelleOC) values ('12345678', 'TP', '99', 'MUTUELLE DU TEST')")
            reference.Close()
            Dim titre = ""
            Choisir(Sub(f) f.majtrmuti.PerformClick(),
                    Sub(f)
                        Dim fenetre = DirectCast(f, majref)
                        titre = fenetre.Label3.Text
                        fenetre.Text1.Text = Path.Combine(base.Dossier, "ref", "sesam32rf.mdb")
                        fenetre.Command2.PerformClick()
                    End Sub,
                    Bouton("OK"))
            Assert.Equal("Mettre à jour la table : Regroupements mutuelles", titre)
            Assert.Equal("MUTUELLE DU TEST", TransCAM_Library.accesbd32.bdd.OpenRecordset("select libelleOC from mutregroup where AMC='12345678'").Fields(0).Value)
        End Using
    End Sub

    ''' <summary>
    ''' Référentiel CCAM searches the referential (the shipped referentiel.txt, indexed in the CCAM base):
    ''' by a code's first letters and by a key word typed as the label; Détail shows the act chosen.
    ''' </summary>
    <Fact>
    Public Sub TheReferentialSearchFindsTheActsByCodeAndKeyWord()
        Using base As New BaseDeTest()
            ' The CCAM base that the library reads from the tcsoin.ini of the Windows folder.
            File.WriteAllLines(Path.Combine(base.Dossier, "tcsoin.ini"), {"[general]", "baseccam=" & Path.Combine(base.Dossier, "CCAM.mdb")})
            Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", base.Dossier)
            TransCAM_Library.CCAMmod.CCAM_db = Nothing
            Try
                TransCAM_Library.structures_publiques_librairie.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
                Assert.True(TransCAM_Library.interface_entree_CCAM.initialiserCCAM())
                TransCAM_Library.interface_entree_CCAM.indexerCCAM(False, True)
                ' The sheet's date, the search's reference date.
                TransCAM_Library.Strfse.facfse.ident.datfse = Today
                ' The card's situation that prices the acts (conventioned, general practice), as its read sets it.
                structures_publiques_cps.situec = 1
                structures_publiques_cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
                structures_publiques_cps.situcps(1).Fields(12) = "1" : structures_publiques_cps.situcps(1).Fields(13) = "01"
                Dim listes As New List(Of String)
                Dim detail = ""
                Dim chercher = Sub(recherche As CCAMrecherche, code As String, motCle As String)
                                   recherche.rcodeacte.Text = code
                                   recherche.rlibelle.Text = motCle
                                   recherche.cmdRechercher.PerformClick()
                                   listes.Add(String.Join(" | ", recherche.Listeactes.Items.Cast(Of String)()))
                               End Sub
                Choisir(Sub(f) f.mnuCCAM.PerformClick(),
                        Sub(f)
                            chercher(DirectCast(f, CCAMrecherche), "DEQP", "")
                            chercher(DirectCast(f, CCAMrecherche), "", "SUTURE")
                            DirectCast(f, CCAMrecherche).Listeactes.SelectedIndex = 0
                            DirectCast(f, CCAMrecherche).cmdDetail.PerformClick()
                        End Sub,
                        Sub(f)
                            Dim lignes = DirectCast(f, CCAMdetail).Grid.Rows.Cast(Of DataGridViewRow)()
                            For i = 1 To 100
                                detail = f.Text & ": " & String.Join(" | ", lignes.Where(Function(r) {"CCAM-8", "CCAM-37"}.Contains(CStr(r.Cells(0).Value))).Select(Function(r) CStr(r.Cells(2).Value)))
                                If detail.EndsWith("2569") Then Exit For
                                Application.DoEvents()
                                Thread.Sleep(20)
                            Next
                        End Sub)
                Assert.Equal({"DEQP003  ECG sur au moins 12 dérivations", "QZJA002  Suture de plaie superficielle < 3 cm | QZJA001  Suture de plaie superficielle 3 à 10 cm"}, listes)
                Assert.Equal("Détail de l'acte 'QZJA002': Parage et/ou suture de plaie superficielle de la peau de moins de 3 cm de grand axe, en dehors de la face | 2569", detail)
            Finally
                TransCAM_Library.CCAMmod.CCAM_db = Nothing
                Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Options...: the options changed (Tiers payant AMO by default, the overrun allowed, no town
    ''' participation amount) and OK are kept in the ini, where the options opened again read them back.
    ''' </summary>
    <Fact>
    Public Sub TheOptionsChangedAreKeptInTheIniAndReadBack()
        ' The care sheet, which the options refresh, in the main window, whose Load the test's steps stand for.
        Dim principal = TransCAM.My.MyProject.Forms.frmMain
        RemoveHandler principal.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), principal, "frmMain_Load"), EventHandler)
        Using base As New BaseDeTest(), feuille As New Formsoin()
            ' The card's practitioner and situation, as the start reads them.
            BaseDeTest.AjouterPraticien(TransCAM_Library.accesbd32.bdd)
            structures_publiques_cps.identtableprat = 1
            structures_publiques_cps.situec = 1
            structures_publiques_cps.situcps(1).Fields = "01|0|1|31|4|999000123|4|CABINET DUPONT|991234567|8|||1|01|24|00|0|0|0|1|1".Split("|"c)
            Formsoin.FormSoin_Instance = feuille
            ' The layouts (transcam.ini) in the test's Windows folder, those of the card's specialty.
            TransCAM_Library.structures_publiques_librairie.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
            TransCAM_Library.donfds.initparfds()
            Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", base.Dossier)
            Try
                Choisir(Sub(f) f.mnuViewOptions.PerformClick(),
                        Sub(f)
                            DirectCast(f, frmOptions).tpamo.Checked = True
                            DirectCast(f, frmOptions).depass.Text = "150"
                            DirectCast(f, frmOptions).montantPAV.Text = ""
                            DirectCast(f, frmOptions).cmdOK.PerformClick()
                        End Sub)
                Dim relues = ""
                Choisir(Sub(f) f.mnuViewOptions.PerformClick(),
                        Sub(f) relues = DirectCast(f, frmOptions).tpamo.Checked & " " & DirectCast(f, frmOptions).depass.Text)
                Assert.Equal({"depass=150", "tpamo=1"}, File.ReadAllLines(Path.Combine(base.Dossier, "tcsoin.ini")).Where(Function(l) l.StartsWith("depass=") Or l.StartsWith("tpamo=")))
                Assert.Contains("montantPAV=", File.ReadAllLines(Path.Combine(base.Dossier, "tcsoin.ini")))
                Assert.Equal("True 150", relues)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", Nothing)
            End Try
        End Using
        TransCAM.My.MyProject.Forms.frmMain = Nothing
    End Sub

    ''' <summary>
    ''' Fichier > Praticiens: a new practitioner typed in (Nouveau) and ticked as deactivated on this
    ''' workstation is saved, and the deactivation written in the ini is his, not the card's practitioner's.
    ''' </summary>
    <Fact>
    Public Sub ANewPractitionerDeactivatedOnThisWorkstationIsSaved()
        ' The care sheet, whose pathway the save clears, in the main window, whose Load the test stands for.
        Dim principal = TransCAM.My.MyProject.Forms.frmMain
        RemoveHandler principal.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), principal, "frmMain_Load"), EventHandler)
        Using base As New BaseDeTest(), feuille As New Formsoin()
            Formsoin.FormSoin_Instance = feuille
            BaseDeTest.AjouterPraticien(TransCAM_Library.accesbd32.bdd)
            structures_publiques_cps.bloc1cps.Fields = "0|8|99900012345|6|22|DUPONT|JEANNE".Split("|"c)
            Choisir(Sub(f) f.gprati.PerformClick(),
                    Sub(f)
                        Dim ecran = DirectCast(f, frmps)
                        ecran.cmdNouveau.PerformClick()
                        For Each saisie In {(ecran.nomps, "MARTIN"), (ecran.prenomps, "PAUL"), (ecran.codecivilite, "21"), (ecran.noidentfac, "12345678"),
                                            (ecran.cleidentfac, "2"), (ecran.codconvention, "1"), (ecran.specialite, "01"), (ecran.zonetarifaire, "24"),
                                            (ecran.zoneik, "00"), (ecran.agrement1, "0")}
                            saisie.Item1.Text = saisie.Item2
                        Next
                        ecran.Checkdesactive.Checked = True
                        ecran.cmdOK.PerformClick()
                    End Sub)
            Assert.Equal({"MARTIN", "PAUL"}, BaseDeTest.Lire("select nomps, prenomps from praticien where noidentfac='12345678'"))
            Assert.Equal({"12345678desactivee=1"}, File.ReadAllLines(Path.Combine(base.Dossier, "tcsoin.ini")).Where(Function(l) l.Contains("desactivee=")))
        End Using
        TransCAM.My.MyProject.Forms.frmps = Nothing
        TransCAM.My.MyProject.Forms.frmMain = Nothing
    End Sub
End Class
