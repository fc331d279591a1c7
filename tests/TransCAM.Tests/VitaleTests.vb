Imports System.Globalization
Imports System.Threading
Imports Xunit
Imports lib_ = TransCAM_Library.structures_publiques_librairie
Imports cv = structures_publiques_cartevitale
Imports sfse = TransCAM_Library.Strfse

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

    ''' <summary>
    ''' A complementary contract typed by hand (OK of the hand entry) for a beneficiary whose card
    ''' holds two rights periods and one contract, the second period holding the sheet's date: the
    ''' contract typed is recorded on the card data.
    ''' </summary>
    <Fact>
    Public Sub AContractTypedByHandIsRecordedWhenTheCardHasMorePeriodsThanContracts()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        If cv.VITALE.cbenef Is Nothing Then cv.VITALE.Initialize()
        Dim beneficiaire = cv.VITALE.cbenef(1), benec = cv.benec, contrat = TransCAM_Library.structures_publiques_sts.wcontratcompm
        Dim cc = sfse.facfse.ident.cc, datfse = sfse.facfse.ident.datfse
        Try
            TransCAM_Library.vbcartevitale.chargerconstcompunquarante()
            sfse.facfse.ident.cc.modegestion = 1
            sfse.facfse.ident.datfse = #6/15/2025#
            cv.benec = 1
            cv.VITALE.cbenef(1).nbdonneescomp = 0
            cv.VITALE.cbenef(1).nbpermutuelle = 2
            cv.VITALE.cbenef(1).perdmut = {Nothing, New SSVBloc With {.Type = 108, .Fields = {"202401010000", "202412310000"}, .FieldsCount = 2},
                                           New SSVBloc With {.Type = 108, .Fields = {"202501010000", "202512310000"}, .FieldsCount = 2}}
            cv.VITALE.cbenef(1).nbmutuelle = 1
            cv.VITALE.cbenef(1).mutuelle = {Nothing, New SSVBloc With {.Type = 107, .Fields = {"11111111", "NNNNNNNN", "01", "", "", ""}, .FieldsCount = 6}}

            Using saisie As New TransCAM.frmcompmanuel()
                saisie.Show()
                saisie.Text2.Text = "1234"
                saisie.Text5.Text = "02"
                saisie.cmdOK.PerformClick()
            End Using

            Assert.Equal({"00001234", "OOOOOOOO", "02"}, cv.VITALE.cbenef(1).mutuelle(1).Fields.Take(3).ToArray())
        Finally
            cv.VITALE.cbenef(1) = beneficiaire : cv.benec = benec : TransCAM_Library.structures_publiques_sts.wcontratcompm = contrat
            sfse.facfse.ident.cc = cc : sfse.facfse.ident.datfse = datfse
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
