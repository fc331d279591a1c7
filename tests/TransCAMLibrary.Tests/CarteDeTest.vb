Imports System.IO
Imports TransCAM_Library
Imports cps = structures_publiques_cps
Imports cv = structures_publiques_cartevitale
Imports lib_ = TransCAM_Library.structures_publiques_librairie

' A test's Vitale card (DURAND LÉA) in the reader, read by the library as the care sheet asks for it,
' after what initialiser_librairie, charger_donnees_initiales and the CPS read set.
Public Module CarteDeTest
    Public Function LireCarteVitale(base As BaseDeTest, hote As HoteDeTest) As Boolean
        File.WriteAllLines(Path.Combine(base.Dossier, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE"})
        File.WriteAllLines(Path.Combine(base.Dossier, "vitale.txt"), {
            "101|0|0123456789|20301231||||0|2900613055012|11|01|131|0002|10|",
            "104|DURAND||LÉA|3 RUE NEUVE||||13001 MARSEILLE|2900613055012|11||19900615|1|0||||",
            "105|20250101|20271231"})
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", base.Dossier)
        lib_.interface_librairie = CType(hote.GetTransparentProxy(), Formsoin_interface)
        lib_.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
        lib_.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
        TransCAM_Library.Mmain.G_resCPS = "CPS"
        TransCAM_Library.Mmain.G_resVitale = "Log_SV"
        TransCAM_Library.Declarat.codepin = "4321"
        TransCAM_Library.Declarat.lecteurunquarante = True
        GetType(TransCAM_Library.Mmain).Assembly.GetType("TransCAM_Library.vbcartecps").GetField("typps").SetValue(Nothing, "R")
        cps.situec = 1
        cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
        cps.situcps(1).Fields(13) = "01"
        lib_.date_de_reference_AMO = #1/10/2026#
        For i = 0 To 19
            cv.patient(i) = New cv.donnpatass()
        Next
        ' No card read yet, as at a start (an earlier test's card is not this one).
        cv.benec = 0
        cv.vitale_presente = False
        TransCAM_Library.Interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()
        Return TransCAM_Library.interface_entree_vitale.lectureCarteVitale(Nothing, "10/01/2026", False, False, False)
    End Function
End Module
