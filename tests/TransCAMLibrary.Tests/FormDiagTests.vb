Imports System.IO
Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class FormDiagTests
    ''' <summary>
    ''' The diagnostic screen gathers its lights into control arrays: a click on the third green light
    ''' reaches the form's own handler with that light's index, which opens the card reader's log in
    ''' the viewer (here a "notepad" on the PATH that notes what it was given).
    ''' </summary>
    <Fact>
    Public Sub GreenLightOpensTheLogOfItsTest()
        Dim dossier = Path.Combine(Path.GetTempPath(), "diag-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Dim note = Path.Combine(dossier, "ouvert.txt")
        File.WriteAllText(Path.Combine(dossier, "notepad"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & note & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dossier, "notepad")).WaitForExit()
        Dim ancien = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", dossier & ":" & ancien)
        Try
            Using f As New FormDiag()
                f.Show()
                f._vert_2.PerformClick()
                For i = 1 To 50
                    If File.Exists(note) Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.EndsWith("LECTEUR.log", File.ReadAllText(note).Trim())
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", ancien)
            Directory.Delete(dossier, True)
        End Try
    End Sub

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
