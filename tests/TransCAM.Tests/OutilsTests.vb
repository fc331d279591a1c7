Imports System.IO
Imports TransCAM
Imports Xunit

Public Class OutilsTests
    ''' <summary>
    ''' Outils > Visualiser le journal starts the viewer that stands beside the program (FISIpad.exe)
    ''' on the program's log.
    ''' </summary>
    <Fact>
    Public Sub TheLogOpensInTheViewerBesideTheProgram()
        Dim fenetre As New frmMain()
        Try
            fenetre.visujournal_Click(Nothing, EventArgs.Empty)
            Dim journal = Path.GetDirectoryName(GetType(frmMain).Assembly.Location) & "\TransCAM.log"
            Dim visionneuse As Process = Nothing
            For i = 1 To 50
                visionneuse = Process.GetProcesses().FirstOrDefault(Function(p) LigneDeCommande(p).Contains("FISIpad.exe" & vbNullChar & journal))
                If visionneuse IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.NotNull(visionneuse)
            visionneuse.Kill()
        Finally
            fenetre.Dispose()
        End Try
    End Sub

    Private Shared Function LigneDeCommande(p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline")
        Catch ex As IOException
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The diagnostic's disk test measures the drive of a folder by the folder's first letter, as it
    ''' does for the bases' folder (004_TransCAM\… gives "0:\"): it finds the space of the folder that
    ''' holds it, not 0 Mo.
    ''' </summary>
    <Fact>
    Public Sub TheDiskTestMeasuresTheBasesFolder()
        Dim kLibre, mLibre, gLibre, kTotal, mTotal, gTotal As Double
        Assert.True(ModuleDiag.CalculerEspaceLibre("0", kLibre, mLibre, gLibre, kTotal, mTotal, gTotal))
        Assert.InRange(mLibre, 1, mTotal)
    End Sub
End Class
