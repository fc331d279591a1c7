Imports System.IO
Imports TransCAM_Library
Imports Xunit
Imports cps = TransCAM_Library.structures_publiques_cps
Imports lib_ = TransCAM_Library.structures_publiques_librairie

' A stored care sheet goes the way of a lot through the library's own calls: signed with the CPS
' (Stockage.SignerFSEStockee), put in a lot (EnvoyerFSE), sent to the insurer's stand-in
' (stubs/Assureur, started on free ports) by a transmission, whose next run reads its returns.
<Collection("bibliotheque")>
Public Class TransmissionTests
    Implements IDisposable
    Const No As Integer = 42
    ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>Closes the questions the transmission asks (the error list to show), as a user who answers no.</summary>
    ReadOnly reponse As New Windows.Forms.Timer With {.Interval = 300}

    ''' <summary>The library reads its dates day first, as on a French system.</summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        AddHandler reponse.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList().ForEach(Sub(f) f.Close())
        reponse.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reponse.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    <Fact>
    Public Sub FseIsSignedSentAndItsReturnsRead()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
            Preparer(base, assureur)
            Assert.Equal(-1S, Stockage.SignerFSEStockee(accesbd32.bdd, "stockage", No))
            Assert.True(Lire("select SDES_FSE_SIGNEE from stockage_DES")(0))
            Assert.True(MettreEnLot())
            Transmit.Transmission(0)
            Assert.Equal(CInt(structures_publiques_fse.EtatLot.ETATLOT_ENVOYE), Lire("select ENV_ETAT from ENVOI_LOT")(0))
            assureur.AttendreRetours()
            Transmit.Transmission(0)

            Dim lot = Lire("select ENV_ETAT, ENV_ACCEPTE from ENVOI_LOT")
            Assert.Equal(CInt(structures_publiques_fse.EtatLot.ETATLOT_ARLRECU), lot(0))
            Assert.True(lot(1))
            Assert.True(Lire("select SDES_ACCEPTEE from stockage_DES")(0))
            Dim paiement = Lire("select fsecreation, montantact, retourtraite from retourpaiements")
            Assert.Equal({No, 17.5, "P"}, {paiement(0), paiement(1), paiement(2)})
        End Using
    End Sub

    ''' <summary>A lot from a practitioner in opposition comes back refused (3002): its invoice is cancelled.</summary>
    <Fact>
    Public Sub LotOfAPractitionerInOppositionIsRefused()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier, "991234567")
            Preparer(base, assureur)
            Stockage.SignerFSEStockee(accesbd32.bdd, "stockage", No)
            MettreEnLot()
            Transmit.Transmission(0)
            assureur.AttendreRetours()
            Transmit.Transmission(0)

            Assert.False(Lire("select ENV_ACCEPTE from ENVOI_LOT")(0))
            Assert.Equal({"3002", "000000042 CPS en opposition"}, Lire("select ARL_CODE_TRAIT, ARL_LIBELLE_TRAIT from ARL").Cast(Of String))
            Assert.True(Lire("select SDES_ANNULEE from stockage_DES")(0))
            Assert.Empty(Lire("select fsecreation from retourpaiements"))
        End Using
    End Sub

    Private Shared Function Lire(sql As String) As Object()
        Dim rs = accesbd32.bdd.OpenRecordset(sql)
        If rs.EOF Then Return {}
        Return Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Value).ToArray()
    End Function

    ''' <summary>The FSE waiting for its lot, as the signing screen marks it, goes in a lot.</summary>
    Private Shared Function MettreEnLot() As Boolean
        accesbd32.bdd.Execute("update stockage_DES set SDES_TRANS_EN_COURS = True")
        Return interface_entree_Transmission.EnvoyerFSE(accesbd32.bdd.OpenRecordset(
            "SELECT DISTINCTROW * FROM stockage_DES LEFT JOIN stockage_FSE ON stockage_DES.SDES_CODE = stockage_FSE.SFSE_CODE_STOCK " &
            "Where (((stockage_DES.SDES_NO_LOT) = 0) And ((stockage_DES.SDES_TRANS_EN_COURS) = Yes) And ((stockage_FSE.SFSE_SIGNEE) = Yes)) ORDER BY stockage_DES.SDES_REGROUP_LOT, SDES_ANCIEN_NO_LOT, stockage_DES.SDES_CODE;",
            DAO.RecordsetTypeEnum.dbOpenDynaset))
    End Function

    ''' <summary>
    ''' The practitioner's card (with its situation, allowed to sign invoices and lots) and its key,
    ''' the settings of the transmission (Internet, mailboxes in the test's folder, the mail settings
    ''' of its invoicing number pointing at the stand-in), and one FSE stored with its CPAM payment.
    ''' </summary>
    Private Shared Sub Preparer(base As BaseDeTest, assureur As AssureurDeTest)
        Dim d = base.Dossier
        File.WriteAllLines(Path.Combine(d, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE",
            "2|01|0|1|31|4|999000123|4|CABINET DUPONT|991234567|8|||1|01|24|00|0|0|0|1|1"})
        File.Copy(Path.Combine(assureur.Racine, "stubs/native/cartes/cps-cle.pem"), Path.Combine(d, "cps-cle.pem"))
        File.WriteAllLines(Path.Combine(d, "tcsoin.ini"), {"[ParamEnv]", "protocole=2", "[general]", "balpath=" & Path.Combine(d, "bal") & "\", "newPop=1"})
        File.WriteAllLines(Path.Combine(d, "fisisv32.ini"), {"[09912345678]", "SmtpServer=127.0.0.1", "Smtpport=" & assureur.PortSmtp,
            "MailAddr=ps@localhost", "Pop3Server=127.0.0.1", "Pop3ServerPort=" & assureur.PortPop, "Pop3Login=ps@localhost", "Pop3Password=x"})
        Environment.SetEnvironmentVariable("TRANSCAM_CARTES", d)
        Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", d)
        lib_.interface_librairie = CType(New HoteDeTest().GetTransparentProxy(), Formsoin_interface)
        lib_.tcecini = Path.Combine(d, "tcsoin.ini")
        lib_.iprotocole = 2
        ssvfse.domainedefaut = "rss.fr"
        Transmit.iDelaiRetransSiPasARL = 2
        Transmit.iNbMaxTransLot = 2
        accesbd32.baseenvoi = accesbd32.basefactu
        accesbd32.base_envoi = accesbd32.bdd
        TransCAM_Library.Mmain.G_resCPS = "CPS"
        TransCAM_Library.Mmain.G_resVitale = "Log_SV"
        TransCAM_Library.Declarat.codepin = "4321"
        TransCAM_Library.Declarat.codepinFSE = "4321"
        Dim porteur = cps.bloc1cps
        porteur.Fields = {"0", "8", "99900012345", "6", "22", "DUPONT", "JEANNE"}
        cps.bloc1cps = porteur
        cps.situec = 1
        cps.situcps(1).Fields = Enumerable.Repeat("", 21).ToArray()
        cps.situcps(1).Fields(8) = "991234567"
        cps.situcps(1).Fields(9) = "8"

        accesbd32.bdd.Execute("insert into praticien (noidentfac, cleidentfac, noidentnat, nomps) values ('991234567', '8', '99900012345', 'DUPONT')")
        cps.identtableprat = Lire("select IdPS from praticien")(0)
        accesbd32.bdd.Execute("insert into paiements (identpaiement, nofse, typetierspayant, montantdu) values (1, " & No & ", 'CPAM', 17.5)")
        Dim ds As New Stockage.descsto With {.datfse = Today, .nompatient = "DURAND", .prenompatient = "LÉA", .nosecu = "2900613055012",
            .typefs = "E", .type_facture = "1", .codepraticien = cps.identtableprat, .identps = "991234567", .cleidentps = "8",
            .noemetteur = "9912345678", .nomprat = "DUPONT"}
        Dim blocs(4) As SSVBloc
        blocs(0) = New SSVBloc With {.Type = 1110, .Fields = {Format(No, "000000000"), "1", Format(Today, "yyyyMMdd") & "0000"}, .FieldsCount = 3}
        blocs(1) = New SSVBloc With {.Type = 101, .Fields = {"0", "0123456789", "20301231", "", "", "", "0", "2900613055012", "11", "01", "131", "0002"}, .FieldsCount = 12}
        blocs(2) = New SSVBloc With {.Type = 1610, .Fields = {"0001", "", "", "C", "", "2500", "", "100", "01", "01", "2500", "2500", "70", "1750"}, .FieldsCount = 14}
        Stockage.Stocker(accesbd32.bdd, "stockage", Stockage.CreerStockage(accesbd32.bdd, "stockage", ds), blocs)
        accesbd32.bdd.Execute("update stockage_DES set SDES_CODE = " & No)
        accesbd32.bdd.Execute("update stockage_FSE set SFSE_CODE_STOCK = " & No)
    End Sub
End Class

''' <summary>The insurer's stand-in (stubs/Assureur), started on free ports with its mailboxes in the test's folder.</summary>
Public Class AssureurDeTest
    Implements IDisposable

    Public ReadOnly Racine As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly PortSmtp As Integer = PortLibre(), PortPop As Integer = PortLibre()
    ReadOnly boites As String
    ReadOnly processus As Process

    Public Sub New(dossier As String, Optional opposition As String = "")
        While Not File.Exists(Path.Combine(Racine, "TransCAM.sln"))
            Racine = Path.GetDirectoryName(Racine.TrimEnd("/"c))
        End While
        boites = Path.Combine(dossier, "assureur")
        Dim dll = Directory.GetFiles(Path.Combine(Racine, "stubs/Assureur/bin"), "Assureur.dll", SearchOption.AllDirectories).First()
        processus = Process.Start(New ProcessStartInfo("dotnet", String.Join(" ", {dll, "--smtp", PortSmtp, "--pop3", PortPop, "--dossier", boites, "--opposition", If(opposition = "", "-", opposition)})) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        processus.StandardOutput.ReadLine()
    End Sub

    Private Shared Function PortLibre() As Integer
        Dim ecoute As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ecoute.Start()
        PortLibre = CType(ecoute.LocalEndpoint, Net.IPEndPoint).Port
        ecoute.Stop()
    End Function

    ''' <summary>The insurer answers each lot it received by a message in the sender's mailbox.</summary>
    Public Sub AttendreRetours()
        Dim fin = Now.AddSeconds(30)
        While Now < fin AndAlso Not (Directory.Exists(boites) AndAlso Directory.GetFiles(boites, "*.eml", SearchOption.AllDirectories).Any())
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        processus.Kill()
        processus.WaitForExit()
    End Sub
End Class
