Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class StockageTests
    ''' <summary>
    ''' A care sheet is stored as the program stores it: its header row, then its blocks, in the
    ''' database made from the shipped schema; reading it back gives the same blocks in order.
    ''' </summary>
    <Fact>
    Public Sub FseIsStoredAndReadBack()
        Using base As New BaseDeTest()
            Dim ds As New Stockage.descsto With {.datfse = #1/10/2026#, .nompatient = "DURAND", .prenompatient = "LÉA",
                                                 .nosecu = "2900613055012", .typefs = "N", .codepraticien = 1}
            Dim no = Stockage.CreerStockage(accesbd32.bdd, "stockage", ds)
            Assert.True(no > 0)
            Dim blocs(2) As SSVBloc
            blocs(0) = New SSVBloc With {.Type = 1101, .Fields = {"0001", "20260110"}, .FieldsCount = 2}
            blocs(1) = New SSVBloc With {.Type = 1201, .Fields = {"C", "1", "26.50"}, .FieldsCount = 3}
            Assert.Equal(-1S, Stockage.Stocker(accesbd32.bdd, "stockage", no, blocs))

            Dim lus(3) As SSVBloc
            Assert.Equal(-1S, Stockage.RecupererStockage(accesbd32.bdd, "stockage", no, lus))
            Assert.Equal({1101, 1201, 0}, {lus(0).Type, lus(1).Type, lus(2).Type})
            Assert.Equal({"C", "1", "26.50"}, lus(1).Fields.Take(lus(1).FieldsCount))
            Dim rs = accesbd32.bdd.OpenRecordset("stockage_DES")
            Assert.Equal(no, rs.Fields("SDES_CODE").Value)
            Assert.Equal("DURAND", rs.Fields("sdes_nompatient").Value)
            Assert.Equal(#1/10/2026#, rs.Fields("sdes_datfse").Value)
        End Using
    End Sub
End Class
