Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cps = TransCAM_Library.structures_publiques_cps
Imports cv = structures_publiques_cartevitale
Imports lib_ = TransCAM_Library.structures_publiques_librairie

Public Class VitaleTests
    ''' <summary>
    ''' The card the library reads is the card the program shows: the program's choice of beneficiary
    ''' lists the beneficiaries of the card that the library read.
    ''' </summary>
    <Fact>
    Public Sub TheBeneficiaryChoiceListsTheCardTheLibraryRead()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Using base As New BaseDeTest()
            File.WriteAllLines(Path.Combine(base.Dossier, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE"})
            File.WriteAllLines(Path.Combine(base.Dossier, "vitale.txt"), {
                "101|0|0123456789|20301231||||0|2900613055012|11|01|131|0002|10|",
                "104|DURAND||LÉA|3 RUE NEUVE||||13001 MARSEILLE|2900613055012|11||19900615|1|0||||",
                "105|20250101|20271231"})
            Environment.SetEnvironmentVariable("TRANSCAM_CARTES", base.Dossier)
            Dim hote As New HoteDeTest()
            Try
                lib_.interface_librairie = CType(hote.GetTransparentProxy(), Formsoin_interface)
                lib_.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
                lib_.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
                TransCAM_Library.Mmain.G_resCPS = "CPS"
                TransCAM_Library.Mmain.G_resVitale = "Log_SV"
                TransCAM_Library.Declarat.codepin = "4321"
                TransCAM_Library.Declarat.lecteurunquarante = True
                GetType(TransCAM_Library.Mmain).Assembly.GetType("TransCAM_Library.vbcartecps").GetField("typps").SetValue(Nothing, "R")
                cps.situec = 1
                cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
                cps.situcps(1).Fields(13) = "01"
                lib_.date_de_reference_AMO = #1/10/2026#
                For i = 0 To 19
                    cv.patient(i) = New cv.donnpatass()
                Next
                Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
                Assert.True(interface_entree_vitale.lectureCarteVitale(Nothing, "10/01/2026", False, False, False))

                Using choix As New TransCAM.choixbenvit()
                    choix.Show()
                    Assert.Equal("DURAND LÉA  15/06/1990", choix.Listebenef.Items.Cast(Of Object)().Single().ToString())
                End Using
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
                Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub
End Class
