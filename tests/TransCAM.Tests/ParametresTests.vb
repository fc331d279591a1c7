Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports TransCAM
Imports Xunit

' Paramètres' conventions, personal tariffs, service centres and reference imports, chosen from the
' main window's menu on a fresh base.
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
            Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select libelleOC from mutregroup where AMC='12345678'")
            Assert.Equal("MUTUELLE DU TEST", rs.Fields(0).Value)
        End Using
    End Sub
End Class
