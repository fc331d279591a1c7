Imports TransCAM
Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class RetoursTests
    ''' <summary>
    ''' Gestion > Tiers payants: the transfers' table lists the transfer received (its return file and
    ''' label) and, the transfer chosen, the care sheet it pays; Retours TP lists the returns by care
    ''' sheet. A return of last week, paid by transfer VIR CPAM in return file RSP007.
    ''' </summary>
    <Fact>
    Public Sub TheTransfersTableListsTheTransfersAndTheirCareSheets()
        Using base As New BaseDeTest()
            Dim jour = Today.AddDays(-7).ToString("MM\/dd\/yyyy")
            TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO reception_arl (rec_code, rec_nom_fichier, rec_date_recept) VALUES (7, 'RSP007', #" & jour & "#)")
            TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, nompatient, prenompatient, datedessoins, dernieredate, " &
                                  "montantact, montantsup, mtcomp, mtalsace, tcalsace, depense, regimeemetteur, caisseemetteur, libellevir1, destinataire) " &
                                  "VALUES (7, 12, 'DURAND', 'LÉA', '01/12/2026', #" & jour & "#, 30, 0, 0, 0, 0, 30, '01', '131', 'VIR CPAM', '000991234567000')")
            declare32.retoursreglement = True
            Using tableau As New ftableaudesvirements()
                tableau.Show()
                Assert.Equal(1, tableau.Listevirements.Items.Count)
                Assert.Contains("RSP007" & vbTab & "VIR CPAM", CStr(tableau.Listevirements.Items(0)))
                tableau.Listevirements.SelectedIndex = 0
                Assert.Contains(tableau.Listedetail.Items.Cast(Of String)(), Function(l) l.Contains("DURAND LÉA" & vbTab & "FSE 12"))
            End Using
            declare32.retoursreglement = False
            Using tableau As New ftableaudesvirements()
                tableau.Show()
                Assert.Contains("DURAND LÉA" & vbTab & "FSE 12", CStr(tableau.Listevirements.Items(0)))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Gestion > Tiers payants by transfer, the period ending yesterday: the two transfers received in
    ''' it are each named by their paying fund (regime 01, fund 751: CPAM de test), and the one
    ''' received today, stored with its date alone, is left out.
    ''' </summary>
    <Fact>
    Public Sub TheTransfersTableKeepsToItsPeriodAndNamesEachPayer()
        Using base As New BaseDeTest()
            Dim decalages = {-7, -3, 0}
            For i = 0 To 2
                Dim jour = Today.AddDays(decalages(i)).ToString("MM\/dd\/yyyy")
                TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO reception_arl (rec_code, rec_nom_fichier, rec_date_recept) VALUES (" & (7 + i) & ", 'RSP00" & (7 + i) & "', #" & jour & "#)")
                TransCAM_Library.accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, nompatient, prenompatient, datedessoins, dernieredate, " &
                                      "montantact, montantsup, mtcomp, mtalsace, tcalsace, depense, regimeemetteur, caisseemetteur, libellevir1, destinataire) " &
                                      "VALUES (" & (7 + i) & ", " & (12 + i) & ", 'DURAND', 'LÉA', '01/12/2026', #" & jour & "#, 30, 0, 0, 0, 0, 30, '01', '751', 'VIR CPAM', '000991234567000')")
            Next
            declare32.retoursreglement = True
            Using tableau As New ftableaudesvirements()
                tableau.Show()
                tableau.dateFin.Value = Today.AddDays(-1)
                Dim lignes = tableau.Listevirements.Items.Cast(Of String)().ToList()
                Assert.Equal(2, lignes.Count)
                Assert.All(lignes, Sub(l) Assert.Contains(vbTab & "CPAM CPAM de test" & vbTab, l))
            End Using
            declare32.retoursreglement = False
        End Using
    End Sub
End Class
