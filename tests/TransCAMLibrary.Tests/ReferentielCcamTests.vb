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
End Class
