Imports System.Globalization
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cps = structures_publiques_cps

' The practitioner's card (vbcartecps): what its situation and the parameter tables make of it.
<Collection("bibliotheque")>
Public Class CarteCpsTests
    ''' <summary>
    ''' Table t18 holds the period after a first installation (context 1) and the period in an
    ''' under-served area (context 2): a practitioner installed 36 months before the sheet, with 24
    ''' months in context 1 and 60 months in context 2 for the specialty, is no longer recently
    ''' installed.
    ''' </summary>
    <Fact>
    Public Sub RecentInstallationIsReadFromItsOwnContext()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                Dim t18 = accesbd32.bdd.OpenRecordset("T18", DAO.RecordsetTypeEnum.dbOpenDynaset)
                For Each ligne In {(1, 0, 24.0), (2, 1, 60.0)}
                    t18.AddNew()
                    t18.Fields("contexte").Value = ligne.Item1
                    t18.Fields("specialite").Value = ligne.Item2
                    t18.Fields("durval").Value = ligne.Item3
                    t18.Update()
                Next
                t18.Close()
                cps.situec = 1
                cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
                cps.situcps(1).Fields(13) = "01"
                vbcartecps.datepreminstall.Value = "15/01/2023"
                vbcartecps.dateinstallsm.Value = "15/01/2023"

                Assert.False(vbcartecps.recemmentinstalle("15/01/2026"))
                Assert.True(vbcartecps.sousmedicalisee("15/01/2026"))
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A practitioner's number is checked on its key: a letter past I, which stands for no digit,
    ''' makes it invalid even where the key fits the other digits.
    ''' </summary>
    <Fact>
    Public Sub APractitionerNumberWithALetterPastIIsRefused()
        Assert.Equal(0, CInt(Interface_entree_cps.controlecle("123456782")))
        Assert.Equal(-1, CInt(Interface_entree_cps.controlecle("12J456781")))
    End Sub

    ''' <summary>
    ''' A practitioner taken without a card (found by his name and password, then loaded by
    ''' gmanuelle.charger_cps_manuelle) keeps his own third approval in his situation.
    ''' </summary>
    <Fact>
    Public Sub APractitionerWithoutACardKeepsHisThirdApproval()
        Using base As New BaseDeTest()
            BaseDeTest.AjouterPraticien(accesbd32.bdd)
            accesbd32.bdd.Execute("update praticien set agrement3 = '2'")
            structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
            accesbd32.recherche_ps_manuel("DUPONT", "secret")
            gmanuelle.charger_cps_manuelle(1)

            Assert.Equal("2", cps.situcps(1).Fields(18))
        End Using
    End Sub

    ''' <summary>
    ''' The second practitioner's card read with a PIN that the card refuses is read again with the
    ''' PIN cleared, which the card refuses too: the read gives up after its attempts instead of
    ''' holding the program.
    ''' </summary>
    <Fact>
    Public Sub ASecondCardThatRefusesItsPinEndsItsRead()
        Dim dossier = IO.Path.Combine(IO.Path.GetTempPath(), "transcam-cps2-" & Guid.NewGuid().ToString("N"))
        Dim deverrouillee = Environment.GetEnvironmentVariable("TRANSCAM_CPS_DEVERROUILLEE")
        IO.Directory.CreateDirectory(dossier)
        IO.File.WriteAllLines(IO.Path.Combine(dossier, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE"})
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", dossier)
        Declarat.pasdelecteur = 0
        Declarat.codepin2 = "1111"
        Mmain.G_resCPS2 = "CPS2"
        Mmain.G_resVitale = "Log_SV"
        Try
            Dim nouvelle As Boolean = True
            Dim lecture = Threading.Tasks.Task.Run(Sub() Interface_entree_cps.lire_carte_ps2(Nothing, nouvelle))
            Assert.True(lecture.Wait(20000))
            Assert.False(nouvelle)
            Assert.Equal(0, CInt(cps.enlecturecps2))
        Finally
            Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
            Environment.SetEnvironmentVariable("TRANSCAM_CPS_DEVERROUILLEE", deverrouillee)
            IO.Directory.Delete(dossier, True)
        End Try
    End Sub

    ''' <summary>
    ''' A locum's replacement allowed every day up to today's date (datesremplacement: the seven
    ''' days, then its first and last day as yyyymmdd) is allowed all of today, not only at midnight.
    ''' </summary>
    <Fact>
    Public Sub AReplacementIsAllowedAllOfItsLastDay()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Assert.True(vbcartecps.remplacementautoriseunjour("OOOOOOO" & Today.AddDays(-7).ToString("yyyyMMdd") & Today.ToString("yyyyMMdd")))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
