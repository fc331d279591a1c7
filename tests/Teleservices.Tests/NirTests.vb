Imports Teleservices
Imports Xunit

Public Class NirTests

    ' The insured's NIR is checked against its key (97 minus the NIR modulo 97) before a patient is
    ' searched or a teleservice is called; a wrong key gives -1 and hands back the right one.
    <Fact>
    Public Sub KeyMatchesOrIsHandedBack()
        Dim cle As Short = 91
        Assert.Equal(0S, fonctionsCommunes.controlecleassure("1850578006084", cle))
        cle = 12
        Assert.Equal(-1S, fonctionsCommunes.controlecleassure("1850578006084", cle))
        Assert.Equal(91S, cle)
    End Sub

    ' Corsica's departments 2A and 2B count as 19 and 18 in the key; other letters, or a short NIR,
    ' are refused.
    <Fact>
    Public Sub CorsicanDepartmentsAndMalformedNumbers()
        Assert.Equal(0S, fonctionsCommunes.controlecleassure("269052A012345", 37S))
        Assert.Equal(0S, fonctionsCommunes.controlecleassure("269052B012345", 64S))
        Assert.Equal(-1S, fonctionsCommunes.controlecleassure("269052C012345", 37S))
        Assert.Equal(-1S, fonctionsCommunes.controlecleassure("185057800608", 91S))
    End Sub
End Class
