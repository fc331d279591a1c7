Imports System.IO
Imports TransCAM
Imports Xunit

<Collection("bibliotheque")>
Public Class TablesTests
    ''' <summary>
    ''' Paramètres > Spécialités: the table editor shows the table's rows from the base; a row changed
    ''' and a row added are saved by OK (read back through the DAO stand-in as the program reads them),
    ''' and the editor opened again shows them.
    ''' </summary>
    <Fact>
    Public Sub TheTableEditorSavesTheSpecialties()
        Using base As New BaseDeTest()
            TransCAM_Library.accesbd32.basefactu = Path.Combine(base.Dossier, "sesam32.mdb")
            TransCAM_Library.structures_publiques_librairie.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
            TransCAM_Library.declare32.typpar = 0
            Using editeur As New frmpartab()
                editeur.Show()
                Dim table = CType(editeur.dbgrid1.DataSource, DataTable)
                Assert.Equal({"Médecine générale"}, table.Rows.Cast(Of DataRow).Select(Function(r) r("libelle")))
                table.Rows(0)("libelle") = "Médecine générale et familiale"
                Dim ligne = table.NewRow()
                ligne("code") = 2
                ligne("libelle") = "Anesthésie"
                ligne("excluparc") = True
                table.Rows.Add(ligne)
                editeur.Command1.PerformClick()
            End Using
            Dim specialites = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from specialites order by code")
            Assert.Equal("Médecine générale et familiale", specialites.Fields("libelle").Value)
            specialites.MoveNext()
            Assert.Equal("Anesthésie", specialites.Fields("libelle").Value)
            Assert.True(specialites.Fields("excluparc").Value)
            Using editeur As New frmpartab()
                editeur.Show()
                Assert.Equal(2, CType(editeur.dbgrid1.DataSource, DataTable).Rows.Count)
                editeur.Btannuler.PerformClick()
            End Using
        End Using
    End Sub
End Class
