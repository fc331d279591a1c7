Imports Teleservices
Imports Xunit

' Each online service through 002's own code, as the program reaches it, against the insurer's
' services stand-in (stubs/ServicesAssurance), signed in with the test CPS card.
Public Class ServicesEnLigneTests
    Implements IDisposable

    Private ReadOnly services As New ServicesEnLigne

    Public Sub Dispose() Implements IDisposable.Dispose
        services.Dispose()
    End Sub

    ' Gestion > Historique des remboursements: the form asks the last twelve months of the card's
    ' beneficiary as it opens, and lists the care that the service reimbursed in them.
    <Fact>
    Public Sub TheHistoryListsTheBeneficiarysReimbursements()
        Using historique As New HRForm
            historique.Show()
            Dim lignes = historique.List_Histo.Items.Cast(Of String)().ToList()
            Assert.True(lignes.Count = 5, String.Join(vbLf, lignes.Concat(services.Hote.Appels)))
            Assert.Contains("PRE " & Date.Today.AddDays(-20).ToString("dd/MM/yyyy") & " G  CONSULTATION", lignes)
            Assert.Contains("PRE " & Date.Today.AddDays(-20).ToString("dd/MM/yyyy") & " DCI  PARACETAMOL", lignes)
        End Using
    End Sub
End Class
