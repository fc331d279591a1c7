Imports System.Globalization
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cps = structures_publiques_cps
Imports cv = structures_publiques_cartevitale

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

    ''' <summary>
    ''' In detailed entry (pharmacies, laboratories), an act of one letter typed alone is the act
    ''' itself: it is found in the entry acts and kept, with no error marked.
    ''' </summary>
    <Fact>
    Public Sub DetailedEntryKeepsAOneLetterAct()
        Using base As New BaseDeTest()
            Dim rs = accesbd32.bdd.OpenRecordset("saisie_actes", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs.AddNew()
            rs.Fields("specialite").Value = "1"
            rs.Fields("acte_saisi").Value = "G"
            rs.Fields("acte").Value = "G"
            rs.Fields("coef_autorise").Value = False
            rs.Fields("prix_acte").Value = 30.0
            rs.Update()
            rs.Close()
            declare32.posteuro = ""
            cps.situec = 1
            cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
            cps.situcps(1).Fields(13) = "01"
            Assert.True(interface_entree_vitale.initialiserListeSaisieActes())
            structures_publiques_librairie.SP_NdecSais = 0
            structures_publiques_librairie.SP_NbrErr = 0
            declare32.saisiedetaillee = True
            Try
                Interface_entree_librairie.VerifSaisiePrestations(1, 1, 1, 1, "G", 1, 0, 0)
            Finally
                declare32.saisiedetaillee = False
            End Try
            Assert.Equal(0S, structures_publiques_librairie.SP_NbrErr)
            Assert.Equal(1S, structures_publiques_librairie.SP_NdecSais)
            Assert.Equal("G", structures_publiques_librairie.SP_TdecSais(0).acte)
        End Using
    End Sub

    ''' <summary>
    ''' The general rate of an accident's care (tauremb1) comes from the row of that accident
    ''' flag whose service is left empty, whatever the act.
    ''' </summary>
    <Fact>
    Public Sub AccidentRateWithoutServiceAppliesToAnyAct()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                accesbd32.bdd.Execute("INSERT INTO tauremb1 (accident, codecouverture, debutvalid, finvalid, justifexo, numero, regimepat, tauxremb, typeps) " &
                                      "VALUES ('O', '00200', #01/01/2000#, #12/31/2099#, '0', 2, 1, 100, 'R')")
                Dim regime As Object = 1, taux As Single, tauxcom As Object = 0, just As Short
                Assert.Equal(1S, Tauremb.traittgen(regime, "R", "00200", "", "O", #12/21/2024#, "C", 1, taux, tauxcom, just))
                Assert.Equal(100.0F, taux)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' An auxiliary's care under regime 9, at a centre of suffix 0900, for a service that table 8
    ''' lists is refunded in full: the rate is set (status 1), with no reason and no complementary share.
    ''' </summary>
    <Fact>
    Public Sub CentreSuffix0900ServiceOfTable8IsRefundedInFull()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("INSERT INTO T21X (notable, presta) VALUES (8, 'AMI')")
            Dim taux As Object = 0, tauxcom As Object = 0, just As Object = 9
            Assert.Equal(1S, Tauremb.traitt92bis(9, "A", "00900", "", "N", #12/21/2024#, "AMI", 24, taux, tauxcom, just))
            Assert.Equal({100, 0, 0}, {CInt(taux), CInt(tauxcom), CInt(just)})
        End Using
    End Sub

    ''' <summary>
    ''' The surcharge of a care outside the coordinated pathway (MTM hors parcours) is, for a care
    ''' date after January 2009, 20 % of the refund base when that is below 5 euros: a base of 23
    ''' gives 4,60.
    ''' </summary>
    <Fact>
    Public Sub OutOfPathwaySurchargeIsTwentyPercentOfASmallBase()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                accesbd32.bdd.Execute("INSERT INTO T14 (caisse, justifexo, natureassu, regime, tauxhorsparcours) VALUES ('0', '0', 'M', '0', 40)")
                structures_publiques_cartevitale.VITALE.assure.Fields = New String(20) {}
                Strfse.facfse.Initialize()
                Strfse.facfse.ident.tpamo = "N"
                Strfse.facfse.ident.matfse = "N"
                Strfse.facfse.ident.acctfse = "N"
                Strfse.facfse.ident.modulationtaux = True
                Strfse.facfse.prest(1).presta_Renamed = "C"
                Strfse.facfse.prest(1).baseremb = 23
                Strfse.facfse.prest(1).tauxremb = 70
                Strfse.saisiefse(0).Initialize()
                Strfse.saisiefse(0).ald = "N"
                Strfse.saisiefse(0).datesaisie = "15/12/2026"
                Strfse.saisiefse(0).prestfac(0) = 1
                mparcoursdesoins.calculmtmhorsparcours(0, 0)
                Assert.Equal(4.6, Strfse.facfse.prest(1).mtm, 2)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' Kilometre allowances are paid at the rate times the distance, to the cent: 0.61 for 10 km
    ''' gives 6.10 when the charge is higher.
    ''' </summary>
    <Fact>
    Public Sub KilometreAllowanceIsPaidToTheCent()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("insert into PRIXdep (convention, debutvalid, finvalid, prixik, specia, zonetarif) values (1, #01/01/2020#, #12/31/2030#, 0.61, 1, 1)")
            declare32.posteuro = ""
            Dim remb As Object = 0
            Assert.Equal(1S, CShort(Rembkilo.traitF4(#6/1/2024#, 1, 1, 1, "IK", 10, 100.0, remb)))
            Assert.Equal(6.1, CDbl(remb))
        End Using
    End Sub

    ''' <summary>
    ''' A tariff update adds the first price of a prestation to an empty price table, and each
    ''' new period closes the one that starts last, on the day before.
    ''' </summary>
    <Fact>
    Public Sub NewPricePeriodClosesTheLatestOne()
        Using base As New BaseDeTest()
            declare32.posteuro = ""
            For Each debut In {#1/1/2024#, #1/1/2025#, #1/1/2026#}
                majbaseref.majbase_majprixprest("G", False, 1, 0, 25, 0, 1, 0, 0, debut, #12/31/3999#)
            Next
            Assert.Equal(#12/31/2024#, CDate(BaseDeTest.Lire("select finvalid from prixprest where debutvalid=#01/01/2024#")(0)))
            Assert.Equal(#12/31/2025#, CDate(BaseDeTest.Lire("select finvalid from prixprest where debutvalid=#01/01/2025#")(0)))
        End Using
    End Sub

    ''' <summary>
    ''' A tariff update of an entry code whose act differs from it (G priced as C) changes the
    ''' price of the row stored under that code, and adds no second row.
    ''' </summary>
    <Fact>
    Public Sub EntryCodeUpdateChangesItsStoredPrice()
        Using base As New BaseDeTest()
            declare32.posteuro = ""
            majbaseref.majbase_majsaisieactes("C", False, "G", 1, "C", 25, True)
            majbaseref.majbase_majsaisieactes("C", False, "G", 1, "C", 30, True)
            Dim r = BaseDeTest.Lire("select count(*), max(prix_acte) from saisie_actes")
            Assert.Equal({1.0, 30.0}, {CDbl(r(0)), CDbl(r(1))})
        End Using
    End Sub

    ''' <summary>
    ''' A line whose coverage is the same on the reference and entry dates takes the rate lookup's
    ''' justification code (0 for an act the base does not know), and keeps its typed code 3.
    ''' </summary>
    <Fact>
    Public Sub SameCoverageLineTakesTheLookupsJustification()
        Using base As New BaseDeTest()
            PreparerUneLigneC(base)
            Strfse.facfse.wprest(1).wcodjustif = 3
            Strfse.facfse.prest(1).codjustif = 5
            ssvfse.CalculBaseTauxRembW_140_NGAP(1, 0, 0)
            Assert.Equal({0S, 3S}, {Strfse.facfse.prest(1).codjustif, Strfse.facfse.wprest(1).wcodjustif})
        End Using
    End Sub

    ''' <summary>
    ''' A line whose coverage changes between the reference date (prescription of 15/03/2026, centre
    ''' 0900: 75 % and a complementary share of 25) and the entry date (15/12/2026, centre 0901: 100 %
    ''' and no complementary share) takes the entry date's rate and its complementary share too,
    ''' not the share of 40 that the line held before.
    ''' </summary>
    <Fact>
    Public Sub CoverageChangedOnTheEntryDateGivesItsComplementaryShare()
        Dim lecture = cv.VITALE_TYPE_LECTURE
        Using base As New BaseDeTest()
            Try
                accesbd32.bdd.Execute("INSERT INTO prestations (code, libelle) VALUES ('C', 'Consultation')")
                accesbd32.bdd.Execute("INSERT INTO prestadiv (codeprestation, trtheorRGA) VALUES ('C', 70)")
                PreparerUneLigneC(base)
                cv.VITALE_TYPE_LECTURE = 2
                cv.VITALE.assure.Fields(cv.VITALE_CODE_REGIME) = "09"
                cv.VITALE.cbenef(1).nbpercc = 2
                cv.VITALE.cbenef(1).percc = {Nothing,
                    New SSVBloc With {.Type = 106, .Fields = {"202601010000", "202606300000", "0", "0900"}, .FieldsCount = 4},
                    New SSVBloc With {.Type = 106, .Fields = {"202607010000", "", "0", "0901"}, .FieldsCount = 4}}
                structures_publiques_sts.utilisationSTS = True
                Strfse.facfse.ident.datpres = "15/03/2026"
                Strfse.facfse.ident.datfse = "15/12/2026"
                Strfse.facfse.ident.actes_en_serie = True
                Strfse.facfse.ident.fsevalid = "O"
                Strfse.facfse.prest(1).rembcomp = 40
                ssvfse.CalculBaseTauxRembW_140_NGAP(1, 0, 0)
                Assert.Equal("0901", Strfse.saisiefse(0).couvertureligne.situation)
                Assert.Equal({100.0, 0.0}, {CDbl(Strfse.facfse.prest(1).tauxremb), Strfse.facfse.prest(1).rembcomp})
            Finally
                cv.VITALE_TYPE_LECTURE = lecture
                structures_publiques_sts.utilisationSTS = False
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Under a convention other than 0 and 1, with no tariff contract, a CMU/ACS beneficiary
    ''' (type 0) takes the CMU/ACS value of the T2 bis rule, and another beneficiary the other one.
    ''' </summary>
    <Fact>
    Public Sub T2BisRuleOfSector2WithoutContractFollowsTheBeneficiary()
        Declarat.prescont.T2Bis_S2_Contrat_Aucun_BS_CMU_ACS = 1
        Declarat.prescont.T2Bis_S2_Contrat_Aucun_BS_Autres = 2
        Assert.Equal({1, 2}, {ssvfse.VerifierRegleT2Bis(2, 0, 0), ssvfse.VerifierRegleT2Bis(2, 0, 1)})
    End Sub

    ''' <summary>
    ''' A tariff update that removes an association the base does not hold leaves it absent.
    ''' </summary>
    <Fact>
    Public Sub RemovingAnAbsentAssociationAddsNone()
        Using base As New BaseDeTest()
            majbaseref.majbase_majprestaass("MCS", True, "G", 1)
            Assert.Empty(BaseDeTest.Lire("select * from prestaass"))
        End Using
    End Sub

    ''' <summary>
    ''' The correspondents' list asked with neither a name nor a postal code lists every
    ''' correspondent of the base, by postal code.
    ''' </summary>
    <Fact>
    Public Sub CorrespondentsAskedWithoutCriteriaAreAllListed()
        Using base As New BaseDeTest()
            accesbd32.bdd.Execute("INSERT INTO annuaireCSV (nom, [code postal]) VALUES ('MARTIN', '75011')")
            accesbd32.bdd.Execute("INSERT INTO annuaireCSV (nom, [code postal]) VALUES ('BERNARD', '13001')")
            Dim liste = Interface_entree_librairie.getListeCorrespondants("", "")
            Assert.Equal({"BERNARD", "MARTIN"}, liste.Select(Function(c) c.nom))
        End Using
    End Sub

    ''' <summary>
    ''' The card's insured and beneficiary (every field 01), a practitioner of type R, and the care
    ''' sheet's line 0, a C typed on 15/12/2026 (work line 1): a line ready to be rated
    ''' (CalculBaseTauxRembW_140_NGAP).
    ''' </summary>
    Private Shared Sub PreparerUneLigneC(base As BaseDeTest)
        structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
        If cv.VITALE.cbenef Is Nothing Then cv.VITALE.Initialize()
        cv.benec = 1
        cv.VITALE.assure.Fields = Enumerable.Repeat("01", 40).ToArray()
        cv.VITALE.benef(1).Fields = Enumerable.Repeat("01", 40).ToArray()
        cps.situec = 1
        cps.situcps(1).Fields = Enumerable.Repeat("01", 21).ToArray()
        vbcartecps.typps = "R"
        Strfse.facfse.Initialize()
        ReDim Strfse.facfse.wprest(1)
        Strfse.facfse.wprest(1).wnoprestfac = 1
        Strfse.facfse.prest(1).presta_Renamed = "C"
        Strfse.facfse.prest(1).coefficient = 1
        Strfse.facfse.prest(1).diviseur = 1
        Strfse.saisiefse(0).Initialize()
        Strfse.saisiefse(0).datesaisie = "15/12/2026"
        Strfse.saisiefse(0).prestfac(0) = 1
    End Sub
End Class
