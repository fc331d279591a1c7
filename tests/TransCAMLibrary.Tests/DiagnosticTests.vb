Imports TransCAM_Library
Imports Xunit

Public Class DiagnosticTests
    ''' <summary>
    ''' The diagnostic's disk test measures the drive of a folder by the folder's first letter, as it
    ''' does for the bases' folder (004_TransCAM\… gives "0:\"): it finds the space of the folder that
    ''' holds it, not 0 Mo.
    ''' </summary>
    <Fact>
    Public Sub TheDiskTestMeasuresTheBasesFolder()
        Dim kLibre, mLibre, gLibre, kTotal, mTotal, gTotal As Double
        Assert.True(mDiagnostic.CalculerEspaceLibre("0", kLibre, mLibre, gLibre, kTotal, mTotal, gTotal))
        Assert.InRange(mLibre, 1, mTotal)
    End Sub
End Class
