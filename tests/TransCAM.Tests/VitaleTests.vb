Imports System.Globalization
Imports System.Threading
Imports Xunit
Imports lib_ = TransCAM_Library.structures_publiques_librairie

<Collection("bibliotheque")>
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
            Dim hote As New HoteDeTest()
            Try
                Assert.True(LireCarteVitale(base, hote))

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

    ''' <summary>
    ''' The card timer (frmMain) reads the card while the sheet's flag lets it, and the library's
    ''' read clears that flag, so the polling stops; the beneficiary that the program's choice loads
    ''' gives the insured's number that the library compares at its next read, which therefore does
    ''' not load the card again nor reopen the choice.
    ''' </summary>
    <Fact>
    Public Sub TheCardReadStopsThePollingAndTheChoiceMakesItTheCardOnTheSheet()
        Using base As New BaseDeTest()
            Dim hote As New HoteDeTest()
            Try
                Teleservices.Vitale_declaration.oklirevitale = -1
                Assert.True(LireCarteVitale(base, hote))
                Assert.Equal(0S, Teleservices.Vitale_declaration.oklirevitale)

                TransCAM_Library.vbcartevitale.charger_donnees_vitale(1)
                Assert.Equal("2900613055012", TransCAM_Library.vbcartevitale.identvit)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
            End Try
        End Using
    End Sub
End Class
