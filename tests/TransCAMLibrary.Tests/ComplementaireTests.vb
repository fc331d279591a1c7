Imports TransCAM_Library
Imports Xunit

' The complementary insurer's part of a care sheet: the STS routing code of its contract and the
' limit of its refund.
<Collection("bibliotheque")>
Public Class ComplementaireTests
    ''' <summary>
    ''' A paper attestation presented, with no card data and no convention: its routing code is
    ''' kept, marked as the paper's (-1).
    ''' </summary>
    <Fact>
    Public Sub APaperAttestationWithoutConventionKeepsItsRouting()
        Dim retour As String = Nothing
        Assert.Equal(-1S, Mutuelles.traiteaiguillagests(1, False, True, 0, "", "ABC", "", 0, retour, Nothing))
        Assert.Equal("ABC", retour)
    End Sub

    ''' <summary>
    ''' Limitation strategy 6, a rate on the compulsory refund: at 80 %, a base of 30 refunded at
    ''' 70 % (21) limits the complementary refund to 16.8.
    ''' </summary>
    <Fact>
    Public Sub StrategySixLimitsTheRefundToItsRateOfTheCompulsoryRefund()
        Dim limite As Object = 0
        Mutuelles.voirlimite(50, 30, 70, 1, 1, 6, 80, 0, 0, limite)
        Assert.Equal(16.8, CDbl(limite), 6)
    End Sub

    ''' <summary>
    ''' A convention's secondary criterion "0?7510000" stands for any regime 0x of caisse 751,
    ''' centre 0000: regime 01 meets it.
    ''' </summary>
    <Fact>
    Public Sub AQuestionMarkInTheCriterionsRegimeMatchesAnyDigit()
        Assert.True(Mutuelles.okcorreg("01", "751", "0000", "0?7510000"))
    End Sub
End Class
