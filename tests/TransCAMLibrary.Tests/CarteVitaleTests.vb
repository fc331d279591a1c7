Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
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
            Dim hote As New HoteDeTest()
            Try
                Assert.True(LireCarteVitale(base, hote))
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

    ''' <summary>
    ''' Paramètres > Lecteur SESAM-Vitale: the file chosen is loaded into the reader; one that does not
    ''' open is refused, its error code kept for the log.
    ''' </summary>
    <Fact>
    Public Sub AnApplicationFileIsLoadedIntoTheReader()
        Dim fichier = Path.GetTempFileName()
        Try
            Assert.True(Interface_entree_librairie.chargementLogicielLecteur(fichier))
            Assert.False(Interface_entree_librairie.chargementLogicielLecteur(fichier & ".absent"))
            Assert.Contains("Erreur SESAM-Vitale F00F", Teleservices.Fisisv32.SSV_LibelleDerniereErreur)
        Finally
            File.Delete(fichier)
        End Try
    End Sub
End Class
