Imports System.IO
Imports TransCAM
Imports TransCAM_Library
Imports Xunit

' Outils' forced processing of the returns and special tools, chosen from the main window's menu
' on a fresh base.
<Collection("bibliotheque")>
Public Class OutilsTests
    Private Shared Sub Ajouter(table As String, ParamArray champs() As Object)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset(table)
        rs.AddNew()
        For i = 0 To champs.Length - 1 Step 2
            rs.Fields(CStr(champs(i))).Value = champs(i + 1)
        Next
        rs.Update()
    End Sub

    Private Shared Function Lire(requete As String) As List(Of String)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset(requete)
        Dim valeurs As New List(Of String)
        Do Until rs.EOF
            valeurs.Add(Convert.ToString(rs.Fields(0).Value))
            rs.MoveNext()
        Loop
        Return valeurs
    End Function

    ''' <summary>
    ''' The ARL already processed that are still in a mailbox are processed again: their receptions
    ''' are forgotten; those of the files gone, and the RSP, stay.
    ''' </summary>
    <Fact>
    Public Sub TheArlStillInTheMailboxesAreNoLongerSkipped()
        Using base As New BaseDeTest()
            Dim arl = Path.Combine(base.Dossier, "ARL0001")
            File.WriteAllText(arl, "")
            Ajouter("RECEPTION_ARL", "REC_CODEBAL", "bal", "REC_NOM_FICHIER", "ARL0001", "REC_CHEMIN_FICHIER", arl)
            Ajouter("RECEPTION_ARL", "REC_CODEBAL", "bal", "REC_NOM_FICHIER", "ARL0002", "REC_CHEMIN_FICHIER", Path.Combine(base.Dossier, "ARL0002"))
            Ajouter("RECEPTION_ARL", "REC_CODEBAL", "bal", "REC_NOM_FICHIER", "RSP0003", "REC_CHEMIN_FICHIER", arl)
            Choisir(Sub(f) f.forcerARL.PerformClick())
            Assert.Equal({"ARL0002", "RSP0003"}, Lire("select REC_NOM_FICHIER from RECEPTION_ARL order by REC_NOM_FICHIER"))
        End Using
    End Sub

    ''' <summary>
    ''' The RSP of the range asked are reconciled again (their lines with no invoice are marked "N").
    ''' </summary>
    <Fact>
    Public Sub TheRspOfTheRangeAskedAreProcessedAgain()
        Using base As New BaseDeTest()
            For Each rsp In {7, 8, 9}
                Ajouter("retourpaiements", "identrsp", rsp, "fsecreation", 0)
            Next
            Choisir(Sub(f) f.ForcerRSP.PerformClick(), Saisir("7-8", "OK"))
            Assert.Equal({"N", "N", ""}, Lire("select retourtraite from retourpaiements order by identrsp"))
        End Using
    End Sub

    ''' <summary>
    ''' The invoice numbers move on to the number asked; a number that doesn't follow the last
    ''' invoice is refused.
    ''' </summary>
    <Fact>
    Public Sub TheNextInvoiceTakesTheNumberAsked()
        Using base As New BaseDeTest()
            Dim fse As New TransCAM_Library.Stockage.descsto With {.datfse = #1/10/2026#, .nompatient = "DURAND", .prenompatient = "LÉA", .nosecu = "2900613055012", .typefs = "N", .codepraticien = 1}
            Assert.Equal(1, TransCAM_Library.Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", fse))
            Choisir(Sub(f) f.mdecalage.PerformClick(), Saisir("2", "OK"), Bouton("OK"))
            Assert.Equal(2, TransCAM_Library.Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", fse))
            Choisir(Sub(f) f.mdecalage.PerformClick(), Saisir("1000", "OK"))
            Assert.Equal(1000, TransCAM_Library.Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", fse))
            Assert.Equal({"1", "2", "1000"}, Lire("select SDES_CODE from stockage_DES order by SDES_CODE"))
        End Using
    End Sub

    ''' <summary>
    ''' Past the last invoice number a base takes (999999999), the sheet is refused and no row of it
    ''' stays.
    ''' </summary>
    <Fact>
    Public Sub AnInvoicePastTheLastNumberLeavesNoRow()
        Using base As New BaseDeTest()
            Choisir(Sub(f) f.mdecalage.PerformClick(), Saisir("1000000000", "OK"))
            Dim numero = -1
            Choisir(Sub(f) numero = TransCAM_Library.Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", New TransCAM_Library.Stockage.descsto With {.datfse = #1/10/2026#, .typefs = "N"}), Bouton("OK"))
            Assert.Equal(0, numero)
            Assert.Empty(Lire("select SDES_CODE from stockage_DES"))
        End Using
    End Sub

    ''' <summary>
    ''' Simplifying prixprestE removes the prices that repeat an earlier one and keeps the others.
    ''' </summary>
    <Fact>
    Public Sub TheRepeatedPricesAreRemoved()
        Using base As New BaseDeTest()
            For Each prix In {(1, 25.0), (2, 25.0), (3, 30.0)}
                Ajouter("prixprestE", "numero", prix.Item1, "prestation", "G", "specia", 1, "zonetarif", "24", "convention", 1,
                        "debutvalid", #1/1/2026#, "finvalid", #12/31/2999#, "prixconv", prix.Item2, "prixauto", 0.0, "majornuit", 0.0, "majordjf", 0.0)
            Next
            Choisir(Sub(f) f.SimplifierPrixPrestEToolStripMenuItem.PerformClick())
            Assert.Equal({"1", "3"}, Lire("select numero from prixprestE order by numero"))
        End Using
    End Sub

    ''' <summary>
    ''' Table T2 (Spécialités Actes) is loaded from the file chosen, one act and its specialties a
    ''' line; the titles' line is passed over.
    ''' </summary>
    <Fact>
    Public Sub TheActsSpecialtiesAreLoadedFromTheFileChosen()
        Using base As New BaseDeTest()
            Dim fichier = Path.Combine(base.Dossier, "t2.csv")
            File.WriteAllLines(fichier, {"""code"";""specialites""", """G"";""1-80""", "ZZP;1,21,24-29"})
            Choisir(Sub(f) f.T2SpécialitésActesToolStripMenuItem.PerformClick(), Saisir(fichier, "Open"))
            Assert.Equal({"G 1-80", "ZZP 1,21,24-29"}, Lire("select prestation & ' ' & specialites from PrestaSpecialites order by prestation"))
        End Using
    End Sub

    ''' <summary>
    ''' The test base is a copy of the billing base where the patients have no name, address or
    ''' number left; the billing base keeps them.
    ''' </summary>
    <Fact>
    Public Sub TheTestBaseIsACopyWithoutThePatientsIdentities()
        Using base As New BaseDeTest()
            Ajouter("patient", "identifiant", 7, "nom", "DURAND", "prenom", "LÉA", "secu", "2900613055012", "adresse", "3 RUE NEUVE")
            TransCAM_Library.Stockage.CreerStockage(TransCAM_Library.accesbd32.bdd, "stockage", New TransCAM_Library.Stockage.descsto With {.datfse = #1/10/2026#, .nopatient = 7, .nompatient = "DURAND", .prenompatient = "LÉA", .nosecu = "2900613055012", .typefs = "N", .codepraticien = 1})
            Ajouter("paiements", "identpatient", 7, "patient", "DURAND LÉA", "payeur", "DURAND")
            Ajouter("actes", "idpatient", 7, "patient", "DURAND LÉA")
            Dim copie = Path.Combine(base.Dossier, "tests.mdb")
            Choisir(Sub(f) f.generertest_Click(Nothing, EventArgs.Empty), Saisir(copie, "Save"))

            Dim essai = New DAO.DBEngineClass().OpenDatabase(copie)
            Dim rs = essai.OpenRecordset("select nom, prenom, secu, adresse from patient")
            Assert.Equal({"PATIENT7", "TEST", "", ""}, rs.Fields.Cast(Of DAO.Field)().Select(Function(c) CStr(c.Value)))
            rs = essai.OpenRecordset("select sdes_nompatient, sdes_prenompatient, sdes_nosecu from stockage_DES")
            Assert.Equal({"PATIENT7", "TEST", ""}, rs.Fields.Cast(Of DAO.Field)().Select(Function(c) CStr(c.Value)))
            Assert.Equal("PATIENT7", CStr(essai.OpenRecordset("paiements").Fields("patient").Value))
            Assert.Equal("PATIENT7", CStr(essai.OpenRecordset("actes").Fields("patient").Value))
            essai.Close()
            Assert.Equal({"DURAND"}, Lire("select nom from patient"))
        End Using
    End Sub

    ''' <summary>
    ''' Outils > Visualiser le journal starts the viewer that stands beside the program (FISIpad.exe)
    ''' on the program's log.
    ''' </summary>
    <Fact>
    Public Sub TheLogOpensInTheViewerBesideTheProgram()
        Dim fenetre As New frmMain()
        Try
            ' The journal that the library writes beside the program.
            TransCAM_Library.interface_entree_generale_librairie.Log("Outils > Visualiser le journal")
            fenetre.visujournal_Click(Nothing, EventArgs.Empty)
            Dim journal = Path.GetDirectoryName(GetType(frmMain).Assembly.Location) & "\TransCAM.log"
            Dim visionneuse = Attendre(Function(ligne) ligne.Contains("FISIpad.exe" & vbNullChar & journal))
            Assert.NotNull(visionneuse)
            visionneuse.Kill()
        Finally
            fenetre.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Outils > Spécial > Vidage mémoire de la facture writes the invoice's dump and opens it in Windows'
    ''' Notepad, which the program finds by name on the PATH, where its start puts its folder: the viewer,
    ''' on the dump written in the Log folder beside the program.
    ''' </summary>
    <Fact>
    Public Sub TheInvoiceDumpOpensInNotepad()
        Dim chemins = Environment.GetEnvironmentVariable("PATH")
        Dim dossier = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Environment.SetEnvironmentVariable("PATH", chemins & ":" & dossier)
        Dim fenetre As New frmMain()
        Try
            fenetre.mnuAnalyseMemoire_Click(Nothing, EventArgs.Empty)
            Dim visionneuse = Attendre(Function(ligne) ligne.Contains("notepad.exe" & vbNullChar & dossier & "\Log\TC_dump_"))
            Assert.NotNull(visionneuse)
            visionneuse.Kill()
        Finally
            fenetre.Dispose()
            Environment.SetEnvironmentVariable("PATH", chemins)
        End Try
    End Sub

    ''' <summary>
    ''' Outils > Spécial > Réindexation du référentiel CCAM, the CCAM base missing: its error and the
    ''' menu's are told, and no indexing is tried on the base that did not open.
    ''' </summary>
    <Fact>
    Public Sub TheReindexationWithTheCcamBaseMissingIndexesNothing()
        Using base As New BaseDeTest()
            File.WriteAllLines(Path.Combine(base.Dossier, "tcsoin.ini"), {"[general]", "baseccam=" & Path.Combine(base.Dossier, "absente.mdb")})
            Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", base.Dossier)
            TransCAM_Library.CCAMmod.CCAM_db = Nothing
            Dim titres As New List(Of String)
            Dim noter As Action(Of Windows.Forms.Form) = Sub(f) titres.Add(f.Text)
            Try
                Choisir(Sub(f) f.mnuccamreindex.PerformClick(), noter, noter, noter, noter)
            Finally
                Environment.SetEnvironmentVariable("TRANSCAM_WINDOWS", Nothing)
            End Try
            Assert.Equal({"Gestion de la CCAM", "TransCAM"}, titres)
        End Using
    End Sub

    ''' <summary>The process whose command line fits, once it has started (Nothing after 5 s).</summary>
    Friend Shared Function Attendre(convient As Func(Of String, Boolean)) As Process
        Dim trouve As Process = Nothing
        For i = 1 To 50
            trouve = Process.GetProcesses().FirstOrDefault(Function(p) convient(LigneDeCommande(p)))
            If trouve IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return trouve
    End Function

    Private Shared Function LigneDeCommande(p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline")
        Catch ex As IOException
            Return ""
        End Try
    End Function
End Class
