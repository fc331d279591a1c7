Imports TransCAM
Imports TransCAM_Library
Imports Xunit

' The reader stand-in (stubs/native) reads its cards from the folder named by TRANSCAM_CARTES;
' these tests write their own cards there.
Public Class Fisisv32Tests
    Implements IDisposable

    Private ReadOnly cartes As String = IO.Path.Combine(IO.Path.GetTempPath(), "transcam-cartes-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(cartes)
        IO.File.WriteAllLines(IO.Path.Combine(cartes, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE"})
        IO.File.WriteAllLines(IO.Path.Combine(cartes, "vitale.txt"), {
            "101|0|0123456789|20301231||||0|2900613055012|11|01|131|0002|10|",
            "104|DURAND||LÉA|3 RUE NEUVE||||13001 MARSEILLE|2900613055012|11||19900615|1|0||||",
            "105|20250101|20271231"})
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", cartes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
        IO.Directory.Delete(cartes, True)
    End Sub

    ' The card's blocks are read through the library's own reading code in TransCAMLibrary.Tests
    ' (CarteVitaleTests); here, the codes vbcartevitale.controle_erreur_lecture_vitale handles:
    ' wrong PIN, no card, no practitioner card.
    <Fact>
    Public Sub ReadingAnswersTheCodesOfAMissingCardOrAWrongPin()
        Dim tbv As String = New String(" "c, 64000)
        Assert.Equal(61443, Fisisv32.FISISV_LireDroitsVitale("CPS", "Log_SV", "1111", "20260110"))
        Assert.True(Fisisv32.FISISV_RecupStruct(0, tbv, 64000) < 0)
        IO.File.Delete(IO.Path.Combine(cartes, "vitale.txt"))
        Assert.Equal(61457, Fisisv32.FISISV_LireDroitsVitale("CPS", "Log_SV", "4321", "20260110"))
        IO.File.Delete(IO.Path.Combine(cartes, "cps.txt"))
        Assert.Equal(61441, Fisisv32.FISISV_LireDroitsVitale("CPS", "Log_SV", "4321", "20260110"))
    End Sub

    ' What Mmain.charger_donnees_initiales and VerificationSysteme ask at the start, on the shipped
    ' reader configuration (stubs/native/cartes) and settings (004_TransCAM/src/setup).
    <Fact>
    Public Sub StartGetsPastItsDllCalls()
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
        Dim chaine As String = Space(255)
        Dim lon = declare32.GetPrivateProfileString("Options", "repdll", "", chaine, 255, "c:\windows\fisisv32.ini")
        Assert.NotEqual(0, lon)
        lon = declare32.GetPrivateProfileString("Options", "sesamini2", "", chaine, 255, "fisisv32.ini")
        Assert.Equal("sesam.ini", Left(chaine, lon))

        Assert.True(Fisisv32.FISISV_VersionNumber() >= 33370)
        Assert.Equal(54784, Fisisv32.FISISV_SRT_InitLIB(0))
        Assert.Equal(54896, Fisisv32.FISISV_STS_InitLIB())
        Assert.Equal(0, Fisisv32.FISISV_LireConfiguration())
        Dim sbuffer As String = New String(" "c, 32000)
        Assert.Equal(60, Fisisv32.FISISV_RecupStruct(0, sbuffer, 32000))
        Dim poste = InterfaceSSV.SSVBuffer2Bloc(sbuffer)
        Assert.True(Val(poste.Fields(0)) >= 711 AndAlso Val(poste.Fields(1)) >= 343 AndAlso Val(poste.Fields(2)) >= 325)
        sbuffer = New String(" "c, 32000)
        Assert.Equal(61, Fisisv32.FISISV_RecupStruct(1, sbuffer, 32000))
        Assert.True(Val(InterfaceSSV.SSVBuffer2Bloc(sbuffer).Fields(6)) > 299)
    End Sub
End Class
