Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class MmajusTests
    <Fact>
    Public Sub UpperCaseTableFoldsAccentsAndPunctuation()
        mmajus.chgconvc()
        ' Letters become capitals, the digit stays, and the colon turns into a space, so the
        ' length stays four.
        Assert.Equal("AB9 ", interface_entree_generale_librairie.ucasejc("ab9:"))
        Assert.Equal("EEAC", interface_entree_generale_librairie.ucasejc("éèàç"))
    End Sub
End Class
