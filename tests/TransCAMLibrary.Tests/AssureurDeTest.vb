Imports System.IO
Imports TransCAM_Library
Imports cps = structures_publiques_cps
Imports lib_ = TransCAM_Library.structures_publiques_librairie

''' <summary>The insurer's stand-in (stubs/Assureur), started on free ports with its mailboxes in the test's folder.</summary>
Public Class AssureurDeTest
    Implements IDisposable

    ''' <summary>
    ''' Starts at the test binary's folder; the constructor walks up from it to the folder that
    ''' holds TransCAM.sln.
    ''' </summary>
    Public ReadOnly Racine As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly PortSmtp As Integer = PortLibre(), PortPop As Integer = PortLibre()
    ReadOnly dossier As String
    ''' <summary>The stand-in's mailboxes, one folder an address.</summary>
    Public ReadOnly Boites As String
    ''' <summary>
    ''' Stays running until Dispose kills it.
    ''' </summary>
    ReadOnly processus As Process
    ' The cards' and Windows folders as they were before the test's.
    ReadOnly environnement As New Dictionary(Of String, String)

    Public Sub New(dossier As String, Optional opposition As String = "")
        ' TrimEnd drops a trailing slash so GetDirectoryName yields the parent: "/a/b/bin/"
        ' becomes "/a/b/bin", then "/a/b".
        While Not File.Exists(Path.Combine(Racine, "TransCAM.sln"))
            Racine = Path.GetDirectoryName(Racine.TrimEnd("/"c))
        End While
        Me.dossier = dossier
        Boites = Path.Combine(dossier, "assureur")
        ' Searches every build configuration under stubs/Assureur/bin; First throws when no
        ' Assureur.dll has been built.
        Dim dll = Directory.GetFiles(Path.Combine(Racine, "stubs/Assureur/bin"), "Assureur.dll", SearchOption.AllDirectories).First()
        ' An empty opposition is passed as "-" so each option keeps its value.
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

    ''' <summary>
    ''' The practitioner's card (with its situation, allowed to sign invoices and lots) and its key,
    ''' the settings of the transmission (Internet, mailboxes in the test's folder, the mail settings
    ''' of its invoicing number pointing at the stand-in), and one FSE stored with its CPAM payment.
    ''' </summary>
    Public Sub Preparer(NoFse As Integer)
        Dim d = dossier
        ' The card's data file, found through TRANSCAM_CARTES, which is set to this folder below.
        File.WriteAllLines(Path.Combine(d, "cps.txt"), {"code=4321", "1|0|8|99900012345|6|22|DUPONT|JEANNE",
            "2|01|0|1|31|4|999000123|4|CABINET DUPONT|991234567|8|||1|01|24|00|0|0|0|1|1"})
        File.Copy(Path.Combine(Racine, "stubs/native/cartes/cps-cle.pem"), Path.Combine(d, "cps-cle.pem"))
        File.WriteAllLines(Path.Combine(d, "tcsoin.ini"), {"[ParamEnv]", "protocole=2", "posteenvoi=1", "[general]", "balpath=" & Path.Combine(d, "bal") & "\", "newPop=1"})
        File.WriteAllLines(Path.Combine(d, "fisisv32.ini"), {"[09912345678]", "SmtpServer=127.0.0.1", "Smtpport=" & PortSmtp,
            "MailAddr=ps@localhost", "Pop3Server=127.0.0.1", "Pop3ServerPort=" & PortPop, "Pop3Login=ps@localhost", "Pop3Password=x"})
        ' Each variable's earlier value, which may be Nothing, is kept so Dispose can put it back.
        For Each nom In {"TRANSCAM_CARTES", "TRANSCAM_WINDOWS"}
            environnement(nom) = Environment.GetEnvironmentVariable(nom)
            Environment.SetEnvironmentVariable(nom, d)
        Next
        lib_.interface_librairie = CType(New HoteDeTest().GetTransparentProxy(), Formsoin_interface)
        lib_.tcecini = Path.Combine(d, "tcsoin.ini")
        lib_.iprotocole = 2
        ' The teleservices' mail (the sending protocol, the mail settings) reads them as the program's start hands them on.
        structures_publiques_generales.tcecini = lib_.tcecini
        structures_publiques_generales.fisisv32ini = Path.Combine(d, "fisisv32.ini")
        TransCAM_Library.ssvfse.domainedefaut = "rss.fr"
        Transmit.iDelaiRetransSiPasARL = 2
        Transmit.iNbMaxTransLot = 2
        ' Sending uses the same base and database object as invoicing.
        TransCAM_Library.accesbd32.baseenvoi = TransCAM_Library.accesbd32.basefactu
        TransCAM_Library.accesbd32.base_envoi = TransCAM_Library.accesbd32.bdd
        TransCAM_Library.Mmain.G_resCPS = "CPS"
        TransCAM_Library.Mmain.G_resVitale = "Log_SV"
        TransCAM_Library.Declarat.codepin = "4321"
        TransCAM_Library.Declarat.codepinFSE = "4321"
        ' The block is read, changed and assigned back, which works even when the block is a value
        ' type.
        Dim porteur = cps.bloc1cps
        porteur.Fields = {"0", "8", "99900012345", "6", "22", "DUPONT", "JEANNE"}
        cps.bloc1cps = porteur
        cps.situec = 1
        ' Fields 8 and 9 carry the invoicing number and key given to the praticien row below.
        cps.situcps(1).Fields = Enumerable.Repeat("", 21).ToArray()
        cps.situcps(1).Fields(8) = "991234567"
        cps.situcps(1).Fields(9) = "8"

        TransCAM_Library.accesbd32.bdd.Execute("insert into praticien (noidentfac, cleidentfac, noidentnat, nomps) values ('991234567', '8', '99900012345', 'DUPONT')")
        ' The base is fresh, so the first IdPS is the row just inserted.
        cps.identtableprat = TransCAM_Library.accesbd32.bdd.OpenRecordset("select IdPS from praticien").Fields(0).Value
        ' 17.5 due out of 25 matches block 1610 below: 2500 at 70 gives 1750, that is 17.50 of
        ' 25.00.
        TransCAM_Library.accesbd32.bdd.Execute("insert into paiements (identpaiement, nofse, typetierspayant, montantdu, montanttotal) values (1, " & NoFse & ", 'CPAM', 17.5, 25)")
        Dim ds As New Stockage.descsto With {.datfse = Today, .nompatient = "DURAND", .prenompatient = "LÉA", .nosecu = "2900613055012",
            .typefs = "E", .type_facture = "1", .codepraticien = cps.identtableprat, .identps = "991234567", .cleidentps = "8",
            .noemetteur = "9912345678", .nomprat = "DUPONT"}
        Dim blocs(4) As SSVBloc
        ' The FSE number is padded to nine digits (7 gives "000000007"), and the date takes "0000"
        ' after yyyyMMdd.
        blocs(0) = New SSVBloc With {.Type = 1110, .Fields = {Format(NoFse, "000000000"), "1", Format(Today, "yyyyMMdd") & "0000"}, .FieldsCount = 3}
        blocs(1) = New SSVBloc With {.Type = 101, .Fields = {"0", "0123456789", "20301231", "", "", "", "0", "2900613055012", "11", "01", "751", "0001"}, .FieldsCount = 12}
        blocs(2) = New SSVBloc With {.Type = 1610, .Fields = {"0001", "", "", "C", "", "2500", "", "100", "01", "01", "2500", "2500", "70", "1750"}, .FieldsCount = 14}
        Stockage.Stocker(TransCAM_Library.accesbd32.bdd, "stockage", Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", ds), blocs)
        ' Once stored, both codes are overwritten with NoFse so the stored sheet answers to that
        ' number.
        TransCAM_Library.accesbd32.bdd.Execute("update stockage_DES set SDES_CODE = " & NoFse)
        TransCAM_Library.accesbd32.bdd.Execute("update stockage_FSE set SFSE_CODE_STOCK = " & NoFse)
    End Sub

    ''' <summary>The insurer answers each lot it received by a message in the sender's mailbox.</summary>
    Public Sub AttendreRetours()
        ' Polls every 100 ms for up to 30 seconds and returns without error on timeout. The folder
        ' check comes first because the mailboxes may not exist yet.
        Dim fin = Now.AddSeconds(30)
        While Now < fin AndAlso Not (Directory.Exists(boites) AndAlso Directory.GetFiles(boites, "*.eml", SearchOption.AllDirectories).Any())
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit after Kill makes sure the process has ended before the test's folder is
        ' removed.
        processus.Kill()
        processus.WaitForExit()
        ' The dictionary is empty when Preparer was never called, so nothing is restored.
        For Each nom In environnement.Keys
            Environment.SetEnvironmentVariable(nom, environnement(nom))
        Next
    End Sub
End Class
