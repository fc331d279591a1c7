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

    ' Fonction > Lire QR Vitale: the QR code of the beneficiary's Vitale card application opens a
    ' context whose profile stands as the card read; Récupérer Contexte APCV gives that context back,
    ' and the care sheet's invoice is signed in it.
    <Fact>
    Public Sub TheApCVQrCodeOpensAContextThatIsGivenBackAndSigns()
        accesAPCV.appelAUTH_APCV("PB83N8QZ4KM7XW1T")
        Dim contexte = ApcvService.lastContextAPCV
        Assert.True(contexte IsNot Nothing, String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("MARTIN", structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_NOM_PATRO))
        Assert.Equal(2, Vitale_declaration.indbvit)

        ApcvService.lastContextAPCV = Nothing
        accesAPCV.appelAUTH_APCV("", Nothing, Nothing, False, True)
        Assert.Equal(contexte.Identifiant, ApcvService.lastContextAPCV.Identifiant)

        Dim signature = accesAPCV.appel_signatureAPCV(Date.Today, 30D, 30D, 1, "", {1, 2, 3}, Nothing, New List(Of Tuple(Of String, Double, Date)) From {Tuple.Create("G", 30.0, Date.Today)})
        Assert.NotEmpty(signature.SignatureFSE)
    End Sub
End Class
