Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cps = TransCAM_Library.structures_publiques_cps
Imports cv = structures_publiques_cartevitale
Imports lib_ = TransCAM_Library.structures_publiques_librairie

<Collection("bibliotheque")>
Public Class CarteVitaleTests
    ''' <summary>
    ''' The card in the reader (the stand-in's data file) is read as the care sheet asks for it:
    ''' rights read with the practitioner's card and PIN, blocks loaded, beneficiaries listed for
    ''' the host to choose from.
    ''' </summary>
    <Fact>
    Public Sub VitaleCardIsReadWithItsBeneficiaries()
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
                ' What initialiser_librairie, charger_donnees_initiales and the CPS read set before
                ' the care sheet asks for the card.
                lib_.interface_librairie = CType(hote.GetTransparentProxy(), Formsoin_interface)
                lib_.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
                lib_.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
                Mmain.G_resCPS = "CPS"
                Mmain.G_resVitale = "Log_SV"
                Declarat.codepin = "4321"
                Declarat.lecteurunquarante = True
                vbcartecps.typps = "R"
                cps.situec = 1
                cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
                cps.situcps(1).Fields(13) = "01"
                lib_.date_de_reference_AMO = #1/10/2026#
                For i = 0 To 19
                    cv.patient(i) = New cv.donnpatass()
                Next
                Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()

                Assert.True(interface_entree_vitale.lectureCarteVitale(Nothing, "10/01/2026", False, False, False))
                Assert.Equal("2900613055012", cv.VITALE.assure.Fields(cv.VITALE_NUMERO_IMMAT))
                Dim beneficiaires = interface_entree_vitale.getListBeneficiairesVitale()
                Assert.Equal({"DURAND", "LÉA", "15/06/1990"}, {beneficiaires.Single().nom, beneficiaires.Single().prenom, beneficiaires.Single().dateNaissance})
                Assert.Contains("afficheRelectureVitale", hote.Appels)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
                Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub
End Class
