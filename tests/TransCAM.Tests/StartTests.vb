Imports System.IO
Imports TransCAM
Imports Xunit

Public Class StartTests
    ''' <summary>
    ''' The program started as the README says, on fresh bases where the card's practitioner is known
    ''' (the PIN typed on the reader): frmMain's Load initialises the library and reads the practitioner
    ''' card, which records the card's holder in the ini, and the care sheet opens with no error.
    ''' </summary>
    <Fact>
    Public Sub TheStartReadsThePractitionerCardAndOpensTheCareSheet()
        Dim racine = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(racine, "TransCAM.sln"))
            racine = Path.GetDirectoryName(racine.TrimEnd("/"c))
        End While
        Dim dossier = Path.Combine(Path.GetTempPath(), "transcam-start-" & Guid.NewGuid().ToString("N"))
        Using p = Process.Start(New ProcessStartInfo("sh", Path.Combine(racine, "004_TransCAM/src/setup/makedb.sh") & " " & dossier) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        Dim bd = New DAO.DBEngineClass().OpenDatabase(Path.Combine(dossier, "sesam32.mdb"))
        BaseDeTest.AjouterPraticien(bd)
        bd.Close()
        Dim ini = Path.Combine(dossier, "tcsoin.ini")
        File.WriteAllText(ini, File.ReadAllText(Path.Combine(racine, "004_TransCAM/src/setup/tcsoin.ini")).Replace("004_TransCAM\src\setup\bd", dossier).Replace("[general]", "[general]" & vbLf & "codepinlecteur=1"))

        Dim depart As New ProcessStartInfo("mono", """" & GetType(frmMain).Assembly.Location & """ " & ini) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = racine}
        depart.EnvironmentVariables("LANG") = "fr_FR.UTF-8"
        depart.EnvironmentVariables("MONO_IOMAP") = "all"
        ' The Windows folder, where the program reads the ini files it names without a folder, is the test's.
        depart.EnvironmentVariables("TRANSCAM_WINDOWS") = dossier
        ' The PIN typed on the reader's keypad, which the reader stand-in lacks: the card is already unlocked.
        depart.EnvironmentVariables("TRANSCAM_CPS_DEVERROUILLEE") = "1"
        For Each nom In {"fisisv32.ini", "transcam.ini"}
            File.Copy(Path.Combine(racine, "004_TransCAM/src/setup", nom), Path.Combine(dossier, nom))
        Next
        Using programme = Process.Start(depart)
            Dim limite = Now.AddSeconds(90)
            While Now < limite AndAlso Not File.ReadAllText(ini).Contains("lastcps=DUPONT") AndAlso Not programme.HasExited
                Threading.Thread.Sleep(500)
            End While
            Threading.Thread.Sleep(5000)
            Dim enMarche = Not programme.HasExited
            If enMarche Then programme.Kill()
            Dim sortie = programme.StandardOutput.ReadToEnd() & programme.StandardError.ReadToEnd()
            Assert.True(enMarche, sortie)
            Assert.Contains("lastcps=DUPONT", File.ReadAllText(ini))
            Assert.DoesNotContain("Exception", sortie)
        End Using
        Directory.Delete(dossier, True)
    End Sub
End Class
