Imports System.Globalization
Imports System.Threading
Imports TransCAM
Imports Xunit

' Paramètres' conventions and personal tariffs, chosen from the main window's menu on a fresh base.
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
    ''' the screen says so) and saved for the specialty chosen.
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
                            tarifs.List1.SetSelected(0, True)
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
End Class
