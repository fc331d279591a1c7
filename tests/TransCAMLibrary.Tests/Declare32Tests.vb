Imports TransCAM_Library
Imports Xunit

' The settings are read and written through declare32's kernel32 functions (the stand-in in
' stubs/native); a file named without a folder, or under c:\windows, is in the folder that
' TRANSCAM_WINDOWS names.
Public Class Declare32Tests
    <Fact>
    Public Sub SettingsAreWrittenAndReadBack()
        Dim dossier = IO.Path.Combine(IO.Path.GetTempPath(), "transcam-windows-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dossier)
        IO.File.WriteAllText(IO.Path.Combine(dossier, "TCSOIN.INI"), "[General]" & vbCrLf & "rescps = ""CPS2""" & vbCrLf & "; paslect=1" & vbCrLf)
        Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", dossier)
        Try
            Dim chaine As String = Space(255)
            Dim lon = GetPrivateProfileString("general", "RESCPS", "CPS", chaine, 255, "tcsoin.ini")
            Assert.Equal("CPS2", Left(chaine, lon))
            Assert.Equal(0, GetPrivateProfileint("general", "paslect", 0, "tcsoin.ini"))

            Assert.NotEqual(0, WritePrivateProfileString("general", "paslect", "1", "c:\windows\tcsoin.ini"))
            Assert.NotEqual(0, WritePrivateProfileString("Purge", "datemini", "01/01/2007", "c:\transcam\tcsoin.ini"))
            Assert.NotEqual(0, WritePrivateProfileString("general", "rescps", vbNullString, "tcsoin.ini"))
            Assert.Equal(1, GetPrivateProfileint("GENERAL", "paslect", 0, "tcsoin.ini"))
            chaine = Space(255)
            lon = GetPrivateProfileString("general", "rescps", "CPS", chaine, 255, "tcsoin.ini")
            Assert.Equal("CPS", Left(chaine, lon))
            lon = GetPrivateProfileString("purge", "datemini", "", chaine, 5, "tcsoin.ini")
            Assert.Equal("01/0", Left(chaine, lon))
            Assert.Equal({"[General]", "; paslect=1", "paslect=1", "[Purge]", "datemini=01/01/2007"},
                         IO.File.ReadAllLines(IO.Path.Combine(dossier, "TCSOIN.INI")))
        Finally
            Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", Nothing)
            IO.Directory.Delete(dossier, True)
        End Try
    End Sub
End Class
