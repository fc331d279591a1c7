Imports TransCAM_Library
Imports Xunit
Imports cps = structures_publiques_cps

' The CCAM referential the reader's library consults is the shipped one
' (stubs/native/cartes/referentiel.txt).
<Collection("bibliotheque")>
Public Class ReferentielCcamTests
    Private Shared ReadOnly Jour As Date = #12/15/2026#

    Private Shared Sub Praticien()
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
        cps.situec = 1
        cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
        cps.situcps(1).Fields(12) = "1"
        cps.situcps(1).Fields(13) = "01"
    End Sub

    Private Shared Sub LigneCCAM(ligne As Integer, acte As String)
        Strfse.facfse.wprestCCAM(ligne).Initialize()
        Strfse.facfse.wprestCCAM(ligne).wacteCCAM = acte
        Strfse.facfse.wprestCCAM(ligne).wactiviteCCAM = "1"
        Strfse.facfse.wprestCCAM(ligne).wphasetraitementCCAM = "0"
    End Sub

    ''' <summary>
    ''' The detailed entry's pricing of a line: a CCAM act of the referential is found and gets its
    ''' price from the referential's C-Pu rule; a code that the referential lacks is not found.
    ''' </summary>
    <Fact>
    Public Sub CcamActIsFoundAndPricedAndAnUnknownCodeIsNot()
        Praticien()
        Assert.True(interface_entree_CCAM.CCAM_ActeExiste(Jour, "DEQP003"))
        Assert.False(interface_entree_CCAM.CCAM_ActeExiste(Jour, "ABCD123"))
        ReDim Strfse.facfse.wprestCCAM(1)
        LigneCCAM(1, "DEQP003")
        Assert.True(interface_entree_CCAM.CalculMontantPrestation("1", 1, Jour))
        Assert.Equal(14.26, Strfse.facfse.wprestCCAM(1).wprixunitaire)
    End Sub

    ''' <summary>
    ''' The CCAM data window's public holiday line, asked for a fund and a reference date: a working
    ''' day is answered as no public holiday.
    ''' </summary>
    <Fact>
    Public Sub AWorkingDayIsNoPublicHoliday()
        Praticien()
        Dim erreur As Boolean
        interface_entree_CCAM.setDonneesGenerales("991", Jour)
        Assert.False(interface_entree_CCAM.estJourFerie("15/12/2026", erreur))
    End Sub

    ''' <summary>
    ''' Two CCAM acts on one line with no association code typed: the association check, for which
    ''' each of them needs a code, fails and asks for the code of each.
    ''' </summary>
    <Fact>
    Public Sub TwoActsWithoutAssociationCodeFailTheAssociationCheck()
        Praticien()
        ReDim Strfse.facfse.wprestCCAM(2)
        LigneCCAM(1, "DEQP003")
        LigneCCAM(2, "JKHD001")
        Strfse.facfse.wprestCCAM(1).wassociationCCAM = ""
        Strfse.facfse.wprestCCAM(2).wassociationCCAM = ""
        structures_publiques_librairie.wmaxLignCCAM = 2
        Strfse.saisiefse(structures_publiques_librairie.indc).Initialize()
        mControlesCCAM.nForcages = 0
        Assert.False(mControlesCCAM.CC1(Jour, Jour))
        Assert.Equal(2, mControlesCCAM.nForcages)
    End Sub

    ''' <summary>
    ''' The detail of a line whose CCAM act the referential lacks, its forcing left unaccepted in the
    ''' choice shown: the detail is refused, so its window stays open.
    ''' </summary>
    <Fact>
    Public Sub AnUnacceptedForcingRefusesTheDetail()
        Praticien()
        ReDim Strfse.facfse.wprestCCAM(1)
        LigneCCAM(1, "ABCD123")
        Strfse.facfse.wprestCCAM(1).wmodCCAM.modAMO = {"", "", "", "", ""}
        mControlesCCAM.InitTableauControlesDansWork(1, False)
        structures_publiques_librairie.wmaxLignCCAM = 1
        structures_publiques_librairie.wmaxlign = 0
        Strfse.saisiefse(structures_publiques_librairie.indc).Initialize()
        Dim hote As New HoteDeTest()
        Using base As New BaseDeTest()
            structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
            structures_publiques_librairie.interface_librairie = CType(hote.GetTransparentProxy(), Formsoin_interface)
            Try
                Assert.False(Interface_entree_librairie.validerDetail(Jour, True, "", "", New Strfse.executant, -1))
                Assert.Contains("afficheChoixForcage", hote.Appels)
            Finally
                structures_publiques_librairie.interface_librairie = Nothing
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The off-practice CCAM entry's scan of a CCAM file: an act that the referential lacks, whose
    ''' price line comes with no grouping line dated before today, is listed with its label and price.
    ''' </summary>
    <Fact>
    Public Sub AnActWithoutAPastGroupingIsListedWithItsPrice()
        Praticien()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Dim fichier = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllLines(fichier, {"1010101ABCD123      " & "ACTE D'ESSAI".PadRight(50), "3100101" & New String(" "c, 36) & "001250"})
            Using f As New CCAMhorscab()
                f.lecturefichier(fichier, "", "")
                Assert.Equal(1, f.ListView1.Items.Count)
                Assert.Equal({"ABCD123", "ACTE D'ESSAI", "", "12,50"}, f.ListView1.Items(0).SubItems.Cast(Of Windows.Forms.ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray())
            End Using
        Finally
            IO.File.Delete(fichier)
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
