Imports System.Globalization
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cps = structures_publiques_cps

<Collection("bibliotheque")>
Public Class TarifsTests
    ''' <summary>
    ''' An act typed on the care sheet is priced from the entry acts of the practitioner's
    ''' specialty (saisie_actes): the former price up to its end date, the current price after it.
    ''' </summary>
    <Fact>
    Public Sub ActIsPricedOnTheDateOfItsEntry()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                Dim rs = accesbd32.bdd.OpenRecordset("saisie_actes", DAO.RecordsetTypeEnum.dbOpenDynaset)
                rs.AddNew()
                rs.Fields("specialite").Value = "1"
                rs.Fields("acte_saisi").Value = "G"
                rs.Fields("acte").Value = "G"
                rs.Fields("acte_equiv").Value = "C"
                rs.Fields("coef_autorise").Value = False
                rs.Fields("prix_acte").Value = 30.0
                rs.Fields("ancien_prix_acte").Value = 26.5
                rs.Fields("ANCIEN_PRIX_DATE_FIN").Value = #12/21/2024#
                rs.Update()
                rs.Close()
                declare32.posteuro = ""
                cps.situec = 1
                cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
                cps.situcps(1).Fields(13) = "01"
                Assert.True(interface_entree_vitale.initialiserListeSaisieActes())

                Dim equiv = "", prix As Double, complement = "", qualif = ""
                Strfse.saisiefse(0).datesaisie = "21/12/2024"
                Assert.Equal(1S, Interface_entree_librairie.RechercheActeSimple("G", 1, 0, equiv, prix, complement, qualif))
                Assert.Equal({"C", " ", " "}, {equiv, complement, qualif})
                Assert.Equal(26.5, prix)
                Strfse.saisiefse(0).datesaisie = "22/12/2024"
                Interface_entree_librairie.RechercheActeSimple("G", 1, 0, equiv, prix, complement, qualif)
                Assert.Equal(30.0, prix)
                Assert.Equal(0S, Interface_entree_librairie.RechercheActeSimple("V", 1, 0, equiv, prix, complement, qualif))
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
