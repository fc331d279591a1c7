Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit

''' <summary>
''' Tests in the bibliotheque collection do not run in parallel with one another, so setting the
''' library's shared fields (mag2035, Strfse.facfse, the ini paths) here cannot race with another
''' test of that collection.
''' </summary>
<Collection("bibliotheque")>
Public Class Ag2035Tests
    ''' <summary>
    ''' A care sheet saved with a patient's cheque writes its receipt line to ag2035.ag, beside the
    ''' Ag2035 base that the practitioner's options name: date, client account, cheque, amount,
    ''' patient, the invoice's reference and the act.
    ''' </summary>
    <Fact>
    Public Sub SaveWritesTheReceiptLineBesideTheAg2035Base()
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' The expected receipt line's date depends on the French short date form; the Finally
        ' block puts the caller's culture back.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim dossier = Path.Combine(Path.GetTempPath(), "ag2035-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Try
            structures_publiques_librairie.tcecini = Path.Combine(dossier, "tcsoin.ini")
            ' Only the base's path is given and varag2035c is left empty, so the assertion checks
            ' that ag2035.ag lands in the base's folder, the temporary one.
            mag2035.varag2035b = Path.Combine(dossier, "ag2035.mdb")
            mag2035.varag2035c = ""
            mag2035.qteact2035 = 1
            mag2035.qtepai2035 = 0
            mag2035.ag_optccam2035 = 0
            mag2035.ag_prf2035 = ""
            ' This account code is the eleventh field of the expected line, "411".
            mag2035.ag_comptee2035 = "411"
            ' A one-act sheet: number 1 gives the reference "FSE1" and the act "G" gives the ninth
            ' field; quantity, coefficient and divisor of 1 keep the act at a single unit.
            Strfse.facfse.Initialize()
            Strfse.facfse.ident.nofse(1) = 1
            Strfse.facfse.prest(0).presta_Renamed = "G"
            Strfse.facfse.prest(0).quantite = 1
            Strfse.facfse.prest(0).coefficient = 1
            Strfse.facfse.prest(0).diviseur = 1
            Strfse.saisiefse(0).Initialize()
            Strfse.saisiefse(0).prestfac(0) = 0
            interface_entree_reglement.initialiserReglement()
            ' One payment of 30 in euros; the expected line shows it as 30.00, with a dot even
            ' under fr-FR.
            mreglement.ereglement.nbpai = 1
            mreglement.ereglement.pai(1).montantpaye = 30
            mreglement.ereglement.pai(1).modereg = 1
            mreglement.ereglement.pai(1).monnaie = "E"
            Dim params As New structures_publiques_librairie.parametresSauvegardeReglement With {
                .nomCompletPatient = "MARTIN PAUL", .typeReglement = "Paiement patient",
                .dateFeuilleDeSoins = "15/12/2026", .reference = "", .libelleBanque = ""}

            ' The test takes any non-zero Short from savag2035 as a successful save.
            Assert.NotEqual(0S, mag2035.savag2035(params, 0S))
            ' Single requires exactly one line in the file, and only its first 11 comma-separated
            ' fields are compared; 15/12/2026 is expected as "15/12/26".
            Assert.Equal({"""15/12/26"",""01"",""6"",30.00,100,""MARTIN PAUL"",""FSE1"",""A"",""G"",0.00,""411"""},
                         {String.Join(",", File.ReadAllLines(Path.Combine(dossier, "ag2035.ag")).Single().Split(","c).Take(11))})
        Finally
            Thread.CurrentThread.CurrentCulture = culture
            Directory.Delete(dossier, True)
        End Try
    End Sub

    ''' <summary>
    ''' Taking a care sheet out of ag2035.ag (delfseag2035) drops its lines only: those of sheet 123,
    ''' whose reference starts with the same digits as sheet 12's, stay.
    ''' </summary>
    <Fact>
    Public Sub TakingASheetOutOfTheAg2035FileKeepsTheOtherSheetsLines()
        Dim dossier = Path.Combine(Path.GetTempPath(), "ag2035-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Try
            mag2035.varag2035b = Path.Combine(dossier, "ag2035.mdb")
            mag2035.varag2035c = Path.Combine(dossier, "ag2035.ag")
            Dim ligne123 = """15/12/26"",""01"",""6"",25.00,100,""DURAND LEA"",""FSE123"",""A"",""G"",0.00,""411"""
            ' Sheet 12's reference "FSE12" is a prefix of "FSE123", so a prefix match on the
            ' number would drop both lines.
            File.WriteAllText(mag2035.varag2035c, """15/12/26"",""01"",""6"",30.00,100,""MARTIN PAUL"",""FSE12"",""A"",""G"",0.00,""411""" & vbCrLf & ligne123 & vbCrLf)

            mag2035.delfseag2035(12)
            ' Only sheet 123's line may remain, unchanged and in place.
            Assert.Equal({ligne123}, File.ReadAllLines(mag2035.varag2035c))
        Finally
            Directory.Delete(dossier, True)
        End Try
    End Sub

    ''' <summary>
    ''' A payment return whose accounting date is not given is exported to Ag2035 (ev79exportrsp)
    ''' with its care date in its place.
    ''' </summary>
    <Fact>
    Public Sub AReturnWithNoAccountingDateIsExportedAtItsCareDate()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                structures_publiques_librairie.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
                ' The ini is rewritten to hold only the Ag2035 link switch, so nothing else from
                ' the base's ini reaches the export.
                File.WriteAllText(structures_publiques_librairie.tcecini, "[general]" & vbCrLf & "lienag2035=1" & vbCrLf)
                structures_publiques_librairie.varag2035n = Path.Combine(base.Dossier, "export.ag")
                mag2035.ag_comptee2035 = "411"
                ' The row gets no accounting date column, leaving only datedessoins to supply the
                ' exported dates.
                accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, montantact, datedessoins, nompatient, prenompatient, payeur) VALUES (7, 12, 18.55, '15/12/2026', 'MARTIN', 'PAUL', 'CPAM')")
                Dim message As String = ""
                Dim lignes As Integer = 0

                Assert.True(mag2035.ev79exportrsp(7, True, False, message, lignes))
                Dim champs = File.ReadAllLines(structures_publiques_librairie.varag2035n).Single().Split(","c)
                ' Fields 0 and 19 both carry the care date 15/12/2026, standing in for the missing
                ' accounting date, and field 3 carries the amount 18.55 with a dot decimal.
                Assert.Equal({"15/12/2026", "18.55", "15/12/2026"}, {champs(0), champs(3), champs(19)})
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
