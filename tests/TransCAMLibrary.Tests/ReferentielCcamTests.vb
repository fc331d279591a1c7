Imports TransCAM_Library
Imports Xunit
Imports cps = TransCAM_Library.structures_publiques_cps

<Collection("bibliotheque")>
Public Class ReferentielCcamTests
    ''' <summary>
    ''' A CCAM line is priced by the referential's C-Pu rule (the BC1 check of the act
    ''' recalculation); the stand-in's referential holds no rule, so the act is accepted and keeps
    ''' the unit price it has.
    ''' </summary>
    <Fact>
    Public Sub CcamLineIsAcceptedWhenNoRuleApplies()
        cps.situec = 1
        cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
        cps.situcps(1).Fields(12) = "0"
        cps.situcps(1).Fields(13) = "01"
        ReDim Strfse.facfse.wprestCCAM(1)
        Strfse.facfse.wprestCCAM(1).wacteCCAM = "HBQK002"
        Strfse.facfse.wprestCCAM(1).wactiviteCCAM = "1"
        Strfse.facfse.wprestCCAM(1).wphasetraitementCCAM = "0"
        Strfse.facfse.wprestCCAM(1).wprixunitaire = 19.2
        Assert.True(interface_entree_CCAM.CalculMontantPrestation("1", 1, #1/10/2026#))
        Assert.Equal(19.2, Strfse.facfse.wprestCCAM(1).wprixunitaire)
    End Sub
End Class
