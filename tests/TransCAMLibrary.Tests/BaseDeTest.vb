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

    ''' <summary>
    ''' The card's practitioner (cps.txt) known to the base, with its card's holder and situation, so
    ''' that the card matches its record, and a complementary convention of its specialty.
    ''' </summary>
    Public Shared Sub AjouterPraticien(bd As DAO.Database)
        Dim praticien = bd.OpenRecordset("praticien")
        praticien.AddNew()
        For Each champ As String In ("nomps=DUPONT;prenomps=JEANNE;noidentnat=99900012345;typidentnat=8;cleidentnat=6;typcarteps=0;" &
                                     "numerosituation=48;modeexercice=0;statutexercice=1;secteuractivite=31;typidentstruc=4;noidentstruc=999000123;" &
                                     "cleidentstruc=4;raisonsocstruc=CABINET DUPONT;noidentfac=991234567;cleidentfac=8;codconventionnel=1;specialite=01;" &
                                     "zonetarifaire=24;zoneik=00;agrement1=0;agrement2=0;agrement3=0;habfse=1;hablot=1;caisseexecutant=991;optioncoordination=N;Password=secret").Split(";"c)
            praticien.Fields(champ.Split("="c)(0)).Value = champ.Split("="c)(1)
        Next
        praticien.Fields("datepreminstall").Value = Date.FromOADate(0)
        praticien.Fields("dateinstallsm").Value = Date.FromOADate(0)
        praticien.Update()
        Dim mutuelle = bd.OpenRecordset("mutuelles4")
        mutuelle.AddNew()
        mutuelle.Fields("specialite").Value = 1
        mutuelle.Update()
    End Sub

    ''' <summary>The first row of a query on the library's factu base, its fields in order (none when empty).</summary>
    Public Shared Function Lire(sql As String) As Object()
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset(sql)
        If rs.EOF Then Return {}
        Return Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Value).ToArray()
    End Function
End Class
