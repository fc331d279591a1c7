Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports TransCAM_Library
Imports Xunit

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
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim dossier = Path.Combine(Path.GetTempPath(), "ag2035-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Try
            structures_publiques_librairie.tcecini = Path.Combine(dossier, "tcsoin.ini")
            mag2035.varag2035b = Path.Combine(dossier, "ag2035.mdb")
            mag2035.varag2035c = ""
            mag2035.qteact2035 = 1
            mag2035.qtepai2035 = 0
            mag2035.ag_optccam2035 = 0
            mag2035.ag_prf2035 = ""
            mag2035.ag_comptee2035 = "411"
            Strfse.facfse.Initialize()
            Strfse.facfse.ident.nofse(1) = 1
            Strfse.facfse.prest(0).presta_Renamed = "G"
            Strfse.facfse.prest(0).quantite = 1
            Strfse.facfse.prest(0).coefficient = 1
            Strfse.facfse.prest(0).diviseur = 1
            Strfse.saisiefse(0).Initialize()
            Strfse.saisiefse(0).prestfac(0) = 0
            interface_entree_reglement.initialiserReglement()
            mreglement.ereglement.nbpai = 1
            mreglement.ereglement.pai(1).montantpaye = 30
            mreglement.ereglement.pai(1).modereg = 1
            mreglement.ereglement.pai(1).monnaie = "E"
            Dim params As New structures_publiques_librairie.parametresSauvegardeReglement With {
                .nomCompletPatient = "MARTIN PAUL", .typeReglement = "Paiement patient",
                .dateFeuilleDeSoins = "15/12/2026", .reference = "", .libelleBanque = ""}

            Assert.NotEqual(0S, mag2035.savag2035(params, 0S))
            Assert.Equal({"""15/12/26"",""01"",""6"",30.00,100,""MARTIN PAUL"",""FSE1"",""A"",""G"",0.00,""411"""},
                         {String.Join(",", File.ReadAllLines(Path.Combine(dossier, "ag2035.ag")).Single().Split(","c).Take(11))})
        Finally
            Thread.CurrentThread.CurrentCulture = culture
            Directory.Delete(dossier, True)
        End Try
    End Sub
End Class
