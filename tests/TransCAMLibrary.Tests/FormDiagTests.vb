Imports TransCAM_Library
Imports Xunit

Public Class FormDiagTests
    ''' <summary>
    ''' The diagnostic screen's designer gathers its lights into control arrays: a click on one light raises
    ''' the array's Click with that light as sender, and GetIndex gives back its index.
    ''' </summary>
    <Fact>
    Public Sub LightArraysRaiseClickWithTheLightIndex()
        Using f As New FormDiag()
            Dim index As Short = -1
            AddHandler f.vert.Click, Sub(sender, e) index = f.vert.GetIndex(sender)
            f.Show()
            f._vert_2.PerformClick()
            Assert.Equal(2S, index)
            Assert.Equal(3S, f.vert.UBound)
        End Using
    End Sub
End Class
