Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit
Imports cv = structures_publiques_cartevitale
Imports lib_ = TransCAM_Library.structures_publiques_librairie

<Collection("bibliotheque")>
Public Class CarteVitaleTests
    ''' <summary>
    ''' The card in the reader (the stand-in's data file) is read as the care sheet asks for it:
    ''' rights read with the practitioner's card and PIN, blocks loaded, beneficiaries listed; the
    ''' card's only beneficiary goes on the sheet without the host's choice.
    ''' </summary>
    <Fact>
    Public Sub VitaleCardIsReadWithItsBeneficiaries()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Using base As New BaseDeTest()
            Dim hote As New HoteDeTest()
            Try
                Assert.True(LireCarteVitale(base, hote))
                Assert.Equal("2900613055012", cv.VITALE.assure.Fields(cv.VITALE_NUMERO_IMMAT))
                Dim beneficiaires = interface_entree_vitale.getListBeneficiairesVitale()
                Assert.Equal({"DURAND", "LÉA", "15/06/1990"}, {beneficiaires.Single().nom, beneficiaires.Single().prenom, beneficiaires.Single().dateNaissance})
                Assert.Equal(1, CInt(cv.benec))
                Assert.DoesNotContain("afficheRelectureVitale", hote.Appels)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
                Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Paramètres > Lecteur SESAM-Vitale: the file chosen is loaded into the reader; one that does not
    ''' open is refused, its error code kept for the log.
    ''' </summary>
    <Fact>
    Public Sub AnApplicationFileIsLoadedIntoTheReader()
        Dim fichier = Path.GetTempFileName()
        Try
            Assert.True(Interface_entree_librairie.chargementLogicielLecteur(fichier))
            Assert.False(Interface_entree_librairie.chargementLogicielLecteur(fichier & ".absent"))
            Assert.Contains("Erreur SESAM-Vitale F00F", Teleservices.Fisisv32.SSV_LibelleDerniereErreur)
        Finally
            File.Delete(fichier)
        End Try
    End Sub

    ''' <summary>
    ''' A card's work accidents: the second organisation's accident date is read by its own key, not
    ''' by the first one's; a forcing of the family's AMO service that changes only its end date is
    ''' kept, and counted as one forcing.
    ''' </summary>
    <Fact>
    Public Sub TheCardsWorkAccidentsAndAmoServiceForcingAreReadAsEntered()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim accidents = cv.VITALE.accidenttravail
        Dim amoFamille = cv.VITALE.amofamille
        Dim nbForcages = Strfse.facfse.ident.nbforcageFACAMO
        Dim forcages = Strfse.facfse.ident.forcageFACAMO
        Try
            cv.VITALE.accidenttravail.Fields = {"", "", "", "011234567", "01", "240315123", "012345678", "02", "20240410"}
            cv.VITALE.accidenttravail.FieldsCount = 9
            Dim organismes = interface_entree_vitale.getOrganismesAt()
            Assert.Equal({"15/03/2024", "10/04/2024"}, organismes.Select(Function(o) o.dateAt).ToArray())

            cv.VITALE.amofamille.Fields = {"05", "202401010000", "202412310000"}
            cv.VITALE.amofamille.FieldsCount = 3
            Strfse.facfse.ident.nbforcageFACAMO = 0
            interface_entree_vitale.ForcageServicesAMOFamille(5, New Date(2024, 1, 1), New Date(2025, 6, 30))
            Assert.Equal({"05", "202401010000", "202506300000"}, cv.VITALE.amofamille.Fields)
            Assert.Equal(1, CInt(Strfse.facfse.ident.nbforcageFACAMO))
            Assert.Equal("S", Strfse.facfse.ident.forcageFACAMO(1))
        Finally
            cv.VITALE.accidenttravail = accidents
            cv.VITALE.amofamille = amoFamille
            Strfse.facfse.ident.nbforcageFACAMO = nbForcages
            Strfse.facfse.ident.forcageFACAMO = forcages
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A complementary contract typed for a beneficiary whose card holds two contracts, each with
    ''' its period: the contract of the period that holds the date takes the number typed, padded to
    ''' 8 digits, and full guarantees; the other contract keeps its own.
    ''' </summary>
    <Fact>
    Public Sub AContractTypedReplacesTheContractOfItsPeriod()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        If cv.VITALE.cbenef Is Nothing Then cv.VITALE.Initialize()
        Dim beneficiaire = cv.VITALE.cbenef(1)
        Dim modeGestion = Strfse.facfse.ident.cc.modegestion
        Try
            vbcartevitale.chargerconstcompunquarante()
            Strfse.facfse.ident.cc.modegestion = 1
            cv.VITALE.cbenef(1).nbdonneescomp = 0
            cv.VITALE.cbenef(1).nbpermutuelle = 2
            cv.VITALE.cbenef(1).perdmut = {Nothing, New SSVBloc With {.Type = 108, .Fields = {"202401010000", "202412310000"}, .FieldsCount = 2},
                                           New SSVBloc With {.Type = 108, .Fields = {"202501010000", "202512310000"}, .FieldsCount = 2}}
            cv.VITALE.cbenef(1).nbmutuelle = 2
            cv.VITALE.cbenef(1).mutuelle = {Nothing, New SSVBloc With {.Type = 107, .Fields = {"11111111", "NNNNNNNN", "01", "", "", ""}, .FieldsCount = 6},
                                            New SSVBloc With {.Type = 107, .Fields = {"22222222", "NNNNNNNN", "01", "", "", ""}, .FieldsCount = 6}}

            vbcartevitale.forcecontratcomp(New cv.parametresComplementaireStructure With {.index_beneficiaire = 1, .contrat = "1234", .indicateurDeTraitement = "02"}, #6/15/2024#, "")

            Assert.Equal({"00001234", "OOOOOOOO", "02"}, cv.VITALE.cbenef(1).mutuelle(1).Fields.Take(3).ToArray())
            Assert.Equal({"22222222", "NNNNNNNN", "01"}, cv.VITALE.cbenef(1).mutuelle(2).Fields.Take(3).ToArray())
        Finally
            cv.VITALE.cbenef(1) = beneficiaire
            Strfse.facfse.ident.cc.modegestion = modeGestion
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' In approval mode, the XML import's card read refuses a care sheet date that is no date with its
    ''' message, and the card can be read again afterwards.
    ''' </summary>
    <Fact>
    Public Sub TheXmlCardReadRefusesASheetDateThatIsNoDate()
        Dim fermer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler fermer.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList().ForEach(Sub(f) f.Close())
        fermer.Start()
        lib_.encoursagrement = 1
        Try
            trfsexml.lire_carte_vitale_xml(New structures_publiques_xml.parametresExportXMLStr With {.dateFds = "31/02/2026"})
            Assert.False(cv.enlecturevit)
        Finally
            lib_.encoursagrement = 0
            cv.enlecturevit = False
            fermer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The XML import names the beneficiary's rank on the card: a rank past the card's beneficiaries
    ''' (2 on a card of one) takes no beneficiary left from an earlier card; the card's own is sought.
    ''' </summary>
    <Fact>
    Public Sub AnXmlRankPastTheCardsBeneficiariesTakesNoneOfAnEarlierCard()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Using base As New BaseDeTest()
            Dim hote As New HoteDeTest()
            Dim second As SSVBloc = Nothing
            Try
                Assert.True(LireCarteVitale(base, hote))
                second = cv.VITALE.benef(2)
                ' The second beneficiary of an earlier card of two.
                cv.VITALE.benef(2) = New SSVBloc With {.Type = 104, .Fields = CType(cv.VITALE.benef(1).Fields.Clone(), String()), .FieldsCount = cv.VITALE.benef(1).FieldsCount}
                cv.VITALE.benef(2).Fields(cv.VITALE_NOM_PATRO) = "MARTIN"
                ImporterXml(base.Dossier, "<TRFSE><Benef><RangSV>2</RangSV></Benef><IdFse><AccFse>N</AccFse></IdFse></TRFSE>")
                trfsexml.charger_carte_vitale_xml(False, False)
                Assert.Equal(1, CInt(cv.benec))
            Finally
                If cv.VITALE.benef IsNot Nothing Then cv.VITALE.benef(2) = second
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
                Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' An element of the XML import written empty in its short form (&lt;Cp/&gt;) leaves the elements
    ''' after it in their place: the insured's town that follows is read.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyXmlElementLeavesTheNextOnesInPlace()
        Dim dossier = Path.Combine(Path.GetTempPath(), "transcam-xml-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Try
            lib_.tcecini = Path.Combine(dossier, "tcsoin.ini")
            ImporterXml(dossier, "<TRFSE><Patient><Assure><Nom>DURAND</Nom><Cp/><Ville>MARSEILLE</Ville></Assure></Patient></TRFSE>")
            Assert.Equal("MARSEILLE", trfsexml.patientnvxml.assureville)
        Finally
            Directory.Delete(dossier, True)
        End Try
    End Sub

    ' The XML file of an import in the folder, read as the import's timer has it read (gficxml).
    Private Shared Sub ImporterXml(dossier As String, xml As String)
        File.WriteAllText(Path.Combine(dossier, "trfse.xml"), xml)
        Dim courant = Environment.CurrentDirectory
        Environment.CurrentDirectory = dossier
        Try
            trfsexml.fichierxmlg = "trfse.xml"
            trfsexml.gficxml()
        Finally
            Environment.CurrentDirectory = courant
        End Try
    End Sub

    ''' <summary>
    ''' Rights read in the SSV layout: forcing the ALD of a beneficiary whose ALD period holds the
    ''' reference date flags that period's ALD field and leaves its situation code as it is.
    ''' </summary>
    <Fact>
    Public Sub ForcingTheAldFlagsTheAldOfThePeriodThatHoldsTheDate()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        If cv.VITALE.cbenef Is Nothing Then cv.VITALE.Initialize()
        Dim typeLecture = cv.VITALE_TYPE_LECTURE, periodes = cv.VITALE_NOMBRE_PERIODES_DROITS_AMO, regime = cv.VITALE_CODE_REGIME
        Dim beneficiaire = cv.VITALE.benef(1), assure = cv.VITALE.assure
        Dim situec = structures_publiques_cps.situec, situation = structures_publiques_cps.situcps(1), typps = vbcartecps.typps
        Try
            cv.VITALE_TYPE_LECTURE = 1 : cv.VITALE_NOMBRE_PERIODES_DROITS_AMO = 9 : cv.VITALE_CODE_REGIME = 5
            cv.VITALE.assure.Fields = {"", "", "", "", "", "01", "", "", ""}
            structures_publiques_cps.situec = 1
            structures_publiques_cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
            structures_publiques_cps.situcps(1).Fields(13) = "01"
            vbcartecps.typps = "R"
            ' One rights period, no searched period, one ALD period: start, end, ALD, situation.
            cv.VITALE.benef(1).Fields = Enumerable.Repeat("", 9).Concat({"1", "202401010000", "202412310000", "0", "1", "202401010000", "202412310000", "0", "0100"}).ToArray()

            Assert.True(vbcartevitale.forceunald(1, #6/15/2024#, False))
            Assert.Equal({"1", "0100"}, cv.VITALE.benef(1).Fields.Skip(16).ToArray())
        Finally
            cv.VITALE_TYPE_LECTURE = typeLecture : cv.VITALE_NOMBRE_PERIODES_DROITS_AMO = periodes : cv.VITALE_CODE_REGIME = regime
            cv.VITALE.benef(1) = beneficiaire : cv.VITALE.assure = assure
            structures_publiques_cps.situec = situec : structures_publiques_cps.situcps(1) = situation : vbcartecps.typps = typps
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A serial act with no prescription date gives no AMO date, so the situation is taken at
    ''' today's date: on the last day of a coverage period, that period's situation is the one read.
    ''' </summary>
    <Fact>
    Public Sub TheSituationOfAPeriodEndingTodayIsReadWithoutAnAmoDate()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        If cv.VITALE.cbenef Is Nothing Then cv.VITALE.Initialize()
        Dim typeLecture = cv.VITALE_TYPE_LECTURE, regime = cv.VITALE_CODE_REGIME
        Dim beneficiaire = cv.VITALE.cbenef(1), assure = cv.VITALE.assure
        Dim situec = structures_publiques_cps.situec, situation = structures_publiques_cps.situcps(1), typps = vbcartecps.typps
        Dim enSerie = Strfse.facfse.ident.actes_en_serie, datpres = Strfse.facfse.ident.datpres
        Try
            cv.VITALE_TYPE_LECTURE = 2 : cv.VITALE_CODE_REGIME = 5
            cv.VITALE.assure.Fields = {"", "", "", "", "", "01", "", "", ""}
            structures_publiques_cps.situec = 1
            structures_publiques_cps.situcps(1).Fields = Enumerable.Repeat("", 20).ToArray()
            structures_publiques_cps.situcps(1).Fields(13) = "01"
            vbcartecps.typps = "R"
            Strfse.facfse.ident.actes_en_serie = True
            Strfse.facfse.ident.datpres = ""
            cv.VITALE.cbenef(1).nbpercc = 1
            cv.VITALE.cbenef(1).percc = {Nothing, New SSVBloc With {.Type = 106, .Fields = {"202401010000", Today.ToString("yyyyMMdd") & "0000", "0", "0103"}, .FieldsCount = 4}}

            Assert.Equal("0103", vbcartevitale.voirsitu(1, "", Today, Today))
        Finally
            cv.VITALE_TYPE_LECTURE = typeLecture : cv.VITALE_CODE_REGIME = regime
            cv.VITALE.cbenef(1) = beneficiaire : cv.VITALE.assure = assure
            structures_publiques_cps.situec = situec : structures_publiques_cps.situcps(1) = situation : vbcartecps.typps = typps
            Strfse.facfse.ident.actes_en_serie = enSerie : Strfse.facfse.ident.datpres = datpres
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The chosen beneficiary's file for the patient-file program (exportdossiervitale): a card whose
    ''' birth name and usual name differ writes the birth name under its key and the usual name under its own.
    ''' </summary>
    <Fact>
    Public Sub TheExportedBeneficiaryFileGivesEachNameItsOwnKey()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Using base As New BaseDeTest()
            Dim hote As New HoteDeTest()
            Try
                Assert.True(LireCarteVitale(base, hote))
                cv.VITALE.benef(1).Fields(cv.VITALE_NOM_USUEL) = "MARTIN"
                Dim dossier = Path.Combine(base.Dossier, "export")
                Directory.CreateDirectory(dossier)

                donnpatient.exportdossiervitale(base.Dossier & "/", dossier & "/", "vitale.ini", 1)
                Dim lignes = File.ReadAllLines(Directory.GetFiles(dossier).Single())
                Assert.Contains("c_id_nompatronymique=" & donnpatient.tohexasigems("DURAND"), lignes)
                Assert.Contains("c_id_nomusuel=" & donnpatient.tohexasigems("MARTIN"), lignes)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_CARTES", Nothing)
                lib_.interface_librairie = Nothing
                Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub
End Class
