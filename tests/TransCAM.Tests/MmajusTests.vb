Imports TransCAM
Imports Xunit

Public Class MmajusTests
    <Fact>
    Public Sub UpperCaseTableFoldsAccentsAndPunctuation()
        mmajus.chgconvc()
        Assert.Equal("AB9 ", mmajus.ucasejc("ab9:"))
        Assert.Equal("EEAC", mmajus.ucasejc("éèàç"))
    End Sub
End Class
