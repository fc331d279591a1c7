Imports System.IO
Imports TransCAM_Library

' A fresh set of databases made from the shipped schemas (004_TransCAM/src/setup/makedb.sh) in a
' temporary folder, opened as the library's factu base through accesbd32's own routine.
Public Class BaseDeTest
    Implements IDisposable

    Public ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "transcam-bd-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim racine = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(racine, "TransCAM.sln"))
            racine = Path.GetDirectoryName(racine.TrimEnd("/"c))
        End While
        Using p = Process.Start(New ProcessStartInfo("sh", Path.Combine(racine, "004_TransCAM/src/setup/makedb.sh") & " " & Dossier) With {.UseShellExecute = False})
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New IOException("makedb.sh: " & p.ExitCode)
        End Using
        TransCAM_Library.accesbd32.bdd = Nothing
        TransCAM_Library.accesbd32.basefactu = Path.Combine(Dossier, "sesam32.mdb")
        TransCAM_Library.accesbd32.open_bddration()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TransCAM_Library.accesbd32.bdd.Close()
        TransCAM_Library.accesbd32.bdd = Nothing
        Directory.Delete(Dossier, True)
    End Sub
End Class
