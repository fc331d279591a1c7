Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class FormcreateacteTests
    ''' <summary>
    ''' The express update of an NGAP act (afficherMiseAJourExpressActeNGAP's window): an act code
    ''' left, a label and a price typed and OK pressed give the act, its price period from today, its
    ''' entry for the CPS's specialty and its defaults (flags, beneficiaries) in the base.
    ''' </summary>
    <Fact>
    Public Sub AnActCreatedFromTheExpressWindowIsWrittenToTheBase()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                PreparerLaSaisie(base)
                Dim prive = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                Using fenetre As New Formcreateacte()
                    fenetre.Show()
                    fenetre.Text1.Text = "ZZA"
                    GetType(Formcreateacte).GetMethod("Text1_Leave", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
                    fenetre.Text2.Text = "Acte d'essai"
                    fenetre.Text3.Text = "12,50"
                    GetType(Formcreateacte).GetMethod("Command1_Click", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
                End Using
                Dim rs = bdd.OpenRecordset("select * from prixprestE where prestation='ZZA'")
                Assert.Equal({12.5, 1.0, 10.0, 1.0}, {CDbl(rs.Fields("prixconv").Value), CDbl(rs.Fields("specia").Value), CDbl(rs.Fields("zonetarif").Value), CDbl(rs.Fields("convention").Value)})
                Assert.Equal(Today, CDate(rs.Fields("debutvalid").Value))
                rs = bdd.OpenRecordset("select * from saisie_actesE where acte_saisi='ZZA'")
                Assert.Equal({"1", "ZZA"}, {CStr(rs.Fields("specialite").Value), CStr(rs.Fields("acte_equiv").Value)})
                rs = bdd.OpenRecordset("select * from prestations where code='ZZA'")
                Assert.Equal({"Acte d'essai", "A"}, {CStr(rs.Fields("libelle").Value), CStr(rs.Fields("forcage").Value)})
                rs = bdd.OpenRecordset("select * from prestadiv where codeprestation='ZZA'")
                Assert.Equal({"O", "N"}, {CStr(rs.Fields("actnatass").Value), CStr(rs.Fields("inddepl").Value)})
                rs = bdd.OpenRecordset("select * from prestaqual where codeprestation='ZZA'")
                Assert.Equal({True, False}, {CBool(rs.Fields("assure").Value), CBool(rs.Fields("entente").Value)})
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A code loaded after one whose prestadiv row has SDSMG set, then saved, is stored without
    ''' SDSMG: loading a code sets the box from its own row, or clears it when it has none.
    ''' </summary>
    <Fact>
    Public Sub TheNextCodeLoadedDoesNotTakeThePreviousCodesSdsmg()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                PreparerLaSaisie(base)
                bdd.Execute("INSERT INTO prestadiv (codeprestation, SDSMG) VALUES ('ZZB', True)")
                Dim prive = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                Using fenetre As New Formcreateacte()
                    fenetre.Show()
                    For Each code In {"ZZB", "ZZA"}
                        fenetre.Text1.Text = code
                        GetType(Formcreateacte).GetMethod("Text1_Leave", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
                    Next
                    fenetre.Text2.Text = "Acte d'essai"
                    fenetre.Text3.Text = "12,50"
                    GetType(Formcreateacte).GetMethod("Command1_Click", prive).Invoke(fenetre, {Nothing, EventArgs.Empty})
                End Using
                Dim rs = bdd.OpenRecordset("select * from prestadiv where codeprestation='ZZA'")
                Assert.False(CBool(rs.Fields("SDSMG").Value))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The state the act window reads: the base's ini file, the CPS's situation (convention 1,
    ''' specialty 01, zone 10), the act list and the euro price tables, as the library's start
    ''' chooses them by default (devisetrans 2).
    ''' </summary>
    Private Shared Sub PreparerLaSaisie(base As BaseDeTest)
        structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
        structures_publiques_cps.situec = 1
        structures_publiques_cps.situcps(1).Fields = New String(20) {}
        structures_publiques_cps.situcps(1).Fields(12) = "1"
        structures_publiques_cps.situcps(1).Fields(13) = "01"
        structures_publiques_cps.situcps(1).Fields(14) = "10"
        SPrestLib.SP_Rs = bdd.OpenRecordset("select * from prestations", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        declare32.posteuro = "e"
    End Sub
End Class
