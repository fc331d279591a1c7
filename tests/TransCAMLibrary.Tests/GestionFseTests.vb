Imports System.Windows.Forms
Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class GestionFseTests
    ''' <summary>
    ''' The extended search of the claims' management (Recherche Avancée) by the beneficiary's NIR
    ''' keeps the stored claims whose beneficiary has that NIR, and only those.
    ''' </summary>
    <Fact>
    Public Sub TheSearchByTheBeneficiarysNirKeepsHisClaims()
        Using base As New BaseDeTest()
            Dim blocs = accesbd32.bdd.OpenRecordset("stockage_FSE")
            For Each bloc In {(1, "001110", {"99123456", "8", "000042"}), (1, "001160", {"1850375123456", "41"}),
                              (2, "001110", {"99123456", "8", "000043"}), (2, "001160", {"2120975123456", "12"}),
                              (3, "001160", {"1850375123456", "41"})}
                blocs.AddNew()
                blocs.Fields("SFSE_CODE_STOCK").Value = bloc.Item1
                blocs.Fields("SFSE_SIGNEE").Value = False
                blocs.Fields("SFSE_SSVBLOC").Value = bloc.Item2 & FISISV_SEPAR & String.Join(FISISV_SEPAR, bloc.Item3) & FISISV_SEPAR
                blocs.Update()
            Next
            Dim params As New structures_publiques_fse.parametresAvancesRecherche With {
                .nirBenef = "185037512345641", .regime = "", .caisse = "", .centre = ""}

            Assert.Equal({1, 3}, Interface_entree_transmission.filtreRechercheConvention2016(params))
        End Using
    End Sub

    ''' <summary>
    ''' Two acts of the care pathway typed for a patient whom the pathway does not concern (under
    ''' AME), on one line of the same cover, make one FSE.
    ''' </summary>
    <Fact>
    Public Sub ActsOfAPatientOutsideThePathwayMakeOneFse()
        Strfse.facfse.Initialize()
        Strfse.facfse.ident.en_AME = True
        Array.Clear(Strfse.saisiefse, 0, Strfse.saisiefse.Length)
        Strfse.saisiefse(0).Initialize()
        Strfse.saisiefse(0).prestasaisie = "C+V"
        Strfse.saisiefse(0).datesaisie = "15/12/2026"
        Strfse.saisiefse(0).couvertureligne.ald = "0"
        Strfse.saisiefse(0).couvertureligne.situation = "0100"
        For i As Short = 1 To 2
            Strfse.facfse.prest(i).presta_Renamed = {"C", "V"}(i - 1)
            Strfse.facfse.prest(i).soumisparcours = True
            Strfse.saisiefse(0).prestfac(i - 1) = i
        Next
        ssvfse.calcul_nombre_fse(False)
        Strfse.facfse.ident.en_AME = False
        Assert.Equal(1S, ssvfse.nombrefse)
    End Sub

    ''' <summary>
    ''' A general practitioner (situation 01) bills C then SCM with its tooth on one line: the
    ''' FSE's line of the SCM carries its detail group (1860).
    ''' </summary>
    <Fact>
    Public Sub TheToothOfAnScmGoesInTheFse()
        Using base As New BaseDeTest()
            TaperUneLigne("01", "", "C+SCM", "15/12/2026", "C", "SCM")
            Strfse.facfse.prest(1).montantpaye = 26.5
            Strfse.facfse.prest(2).montantpaye = 26.5
            Strfse.facfse.prest(2).detaildent = "36"
            For Each acte As Short In {0, 1}
                ssvfse.indfse2 = acte
                Assert.Equal(1S, ssvfse.mise_en_forme_ligne_fse_NGAP(False))
            Next
            Assert.Equal("36", Strfse.fsessv.Single(Function(b) b.Type = 1860).Fields(1))
        End Using
    End Sub

    ''' <summary>
    ''' An act typed with its hour (C on 15/12/2026 10:30) and stored the same way in an unsigned
    ''' FSE of the patient is seen as billed already: the user is asked, and answering no stops
    ''' the sheet before its checks.
    ''' </summary>
    <Fact>
    Public Sub AnActStoredWithItsHourIsSeenAsBilledAlready()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("INSERT INTO stockage_DES (SDES_NOSECU, SDES_PRENOMPATIENT, SDES_ACTES_FACTURE) VALUES ('01', '01', 'C')")
            accesbd32.bdd.Execute("INSERT INTO stockage_FSE (SFSE_CODE_STOCK, SFSE_SIGNEE, SFSE_SSVBLOC) VALUES (1, False, '" &
                                  String.Join(FISISV_SEPAR, {"001610", "0001", "202612151030", "", "C", ""}) & "')")
            If structures_publiques_cartevitale.VITALE.cbenef Is Nothing Then structures_publiques_cartevitale.VITALE.Initialize()
            structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
            structures_publiques_cartevitale.benec = 1
            structures_publiques_cartevitale.VITALE.assure.Fields = Enumerable.Repeat("01", 40).ToArray()
            structures_publiques_cartevitale.VITALE.benef(1).Fields = Enumerable.Repeat("01", 40).ToArray()
            Strfse.facfse.Initialize()
            Array.Clear(Strfse.saisiefse, 0, Strfse.saisiefse.Length)
            Strfse.saisiefse(0).Initialize()
            Strfse.saisiefse(0).prestasaisie = "C"
            Strfse.saisiefse(0).datesaisie = "15/12/2026 10:30"
            Strfse.saisiefse(0).prestfac(0) = 1
            Strfse.facfse.prest(1).presta_Renamed = "C"
            ssvfse.controleprov = False
            Dim reponse As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler reponse.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = DialogResult.No)
            Assert.False(ssvfse.verifier_fse_avant_mise_en_forme(Nothing, ""))
            reponse.Dispose()
            Assert.False(ssvfse.controleprov)
        End Using
    End Sub

    ''' <summary>
    ''' A deposit-deduction forcing (T) with the OPTAM forcing (W) gives the sheet's indicator T.
    ''' </summary>
    <Fact>
    Public Sub DepositDeductionWithOptamGivesIndicatorT()
        Strfse.facfse.Initialize()
        Strfse.facfse.ident.nbforcageFACAMO = 2
        Strfse.facfse.ident.forcageFACAMO = {"", "T", "W"}
        Assert.Equal("T", ssvfse.determineindicateur14401())
    End Sub

    ''' <summary>
    ''' A practitioner of type R bills a Z line with its appliance chosen: the FSE's line carries
    ''' the appliance's group (1830).
    ''' </summary>
    <Fact>
    Public Sub TheApplianceOfAZLineGoesInTheFse()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("INSERT INTO appareils (discipline, modetraitement, identification, Dateinstallation) VALUES ('1', '2', 123, #01/01/2020#)")
            TaperUneLigne("01", "R", "Z5", "15/12/2026", "Z")
            Strfse.saisiefse(0).appasaisi = 1
            Strfse.facfse.prest(1).coefficient = 5
            Assert.Equal(1S, ssvfse.mise_en_forme_ligne_fse_NGAP(False))
            Assert.Equal("123", Strfse.fsessv.Single(Function(b) b.Type = 1830).Fields(3))
        End Using
    End Sub

    ''' <summary>
    ''' A practitioner of specialty 27 bills an LPP line typed with its hour (15/12/2026 10:30): the
    ''' line's LPP group (1730) carries the date and hour of the act, as its act group (1610) does.
    ''' </summary>
    <Fact>
    Public Sub TheLppGroupCarriesTheHourOfTheAct()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("INSERT INTO prestations (code, typenomenclature) VALUES ('PAI', 'LPP')")
            TaperUneLigne("27", "", "PAI", "15/12/2026 10:30", "PAI")
            Strfse.facfse.prest(1).detaildent = "1234567"
            Strfse.facfse.prest(1).prixunitaire = 12.5
            Strfse.facfse.prest(1).montantpaye = 12.5
            Assert.Equal(1S, ssvfse.mise_en_forme_ligne_fse_NGAP(False))
            Assert.Equal({"202612151030", "202612151030"},
                         {Strfse.fsessv.Single(Function(b) b.Type = 1610).Fields(1), Strfse.fsessv.Single(Function(b) b.Type = 1730).Fields(4)})
        End Using
    End Sub

    ''' <summary>
    ''' The care sheet's line 0 (saisie, typed on datesaisie) by a practitioner of that specialty
    ''' and type, its acts the prestations 1, 2… (each of coefficient 1, quantity 1): the line ready
    ''' for its FSE's groups (mise_en_forme_ligne_fse_NGAP), from its first act.
    ''' </summary>
    Private Shared Sub TaperUneLigne(specialite As String, typePs As String, saisie As String, datesaisie As String, ParamArray actes() As String)
        structures_publiques_cps.situec = 1
        structures_publiques_cps.situcps(1).Fields = Enumerable.Repeat("", 21).ToArray()
        structures_publiques_cps.situcps(1).Fields(13) = specialite
        vbcartecps.typps = typePs
        declare32.soinsdentaires = False
        Strfse.facfse.Initialize()
        Array.Clear(Strfse.saisiefse, 0, Strfse.saisiefse.Length)
        Strfse.saisiefse(0).Initialize()
        Strfse.saisiefse(0).prestasaisie = saisie
        Strfse.saisiefse(0).datesaisie = datesaisie
        For i As Short = 1 To CShort(actes.Length)
            Strfse.facfse.prest(i).Initialize()
            Strfse.facfse.prest(i).presta_Renamed = actes(i - 1)
            Strfse.facfse.prest(i).coefficient = 1
            Strfse.facfse.prest(i).diviseur = 1
            Strfse.facfse.prest(i).quantite = 1
            Strfse.saisiefse(0).prestfac(i - 1) = i
        Next
        ssvfse.indfsessv = -1
        ReDim Strfse.fsessv(0)
        ssvfse.indfse1 = 0
        ssvfse.indfse2 = 0
    End Sub
End Class
