Imports System.IO
Imports Teleservices
Imports Xunit

Public Class DataUtilTests
    Public Class Fiche
        <VBFixedString(5)> Public nom As String
        Public age As Short
        <VBFixedArray(2)> Public montants() As Double
    End Class

    <Fact>
    Public Sub StructSavedToFileReadsBackPaddedAndCut()
        Dim chemin = Path.GetTempFileName()
        Dim f As New Fiche With {.nom = "DUPONTEL", .age = 42, .montants = {1.5, 2.5}}
        DataUtil.sauverStructToFile(chemin, f)
        Assert.Equal(5 + 2 + 3 * 8, CInt(New FileInfo(chemin).Length))
        Dim lu = DataUtil.ReadStructFromFile(Of Fiche)(chemin)
        Assert.Equal("DUPON", lu.nom)
        Assert.Equal(42S, lu.age)
        Assert.Equal({1.5, 2.5, 0.0}, lu.montants)
        File.Delete(chemin)
    End Sub
End Class
