Imports System.IO
Imports TransCAM_Library
Imports Xunit
Imports cps = structures_publiques_cps
Imports lib_ = TransCAM_Library.structures_publiques_librairie

' A stored care sheet goes the way of a lot through the library's own calls: signed with the CPS
' (Stockage.SignerFSEStockee), put in a lot (EnvoyerFSE), sent to the insurer's stand-in
' (stubs/Assureur, started on free ports) by a transmission, whose next run reads its returns. The
' lot's way, accepted or refused, is the program's menus' (TransCAM.Tests' TransmissionTests); here, the
' complaint report on it.
<Collection("bibliotheque")>
Public Class TransmissionTests
    Implements IDisposable
    Const NoFse As Integer = 42
    ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>Closes the questions the transmission asks (the error list to show), as a user who answers no.</summary>
    ReadOnly reponse As New Windows.Forms.Timer With {.Interval = 300}

    ''' <summary>The library reads its dates day first, as on a French system.</summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' The program's folder (OpenSsl, where the lots are encrypted), as the program's start names it.
        CommonServices.cheminInstanceApplication = AppDomain.CurrentDomain.BaseDirectory
        AddHandler reponse.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList().ForEach(Sub(f) f.Close())
        reponse.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reponse.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    ''' <summary>
    ''' The complaint report on an invoice sent (the follow-up's Envoyer un rapport de réclamation) goes to the
    ''' insurer gzipped and encrypted, which reads it: its sending is recorded. The follow-up offers it for a part
    ''' still unpaid, before any return (en cours), as for one returned.
    ''' </summary>
    <Fact>
    Public Sub ComplaintReportIsSent()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
            assureur.Preparer(NoFse)
            Stockage.SignerFSEStockee(accesbd32.bdd, "stockage", NoFse)
            MettreEnLot()
            Transmit.Transmission(0)
            Reclamer("Part AMO non reçue")
            Assert.Equal({"cesi.test@cesi.rss.fr", "Part AMO non reçue"}, BaseDeTest.Lire("select ENV_RSS_DEST, ENV_BLOC from ENVOI_RR").Cast(Of String))
            assureur.AttendreRetours()
            Transmit.Transmission(0)
            Reclamer("Part AMO contestée")
            Assert.Equal(2, CInt(BaseDeTest.Lire("select count(*) from ENVOI_RR")(0)))
            ' An invoice under single management (group 1410's management type 4), its complementary part returned
            ' on a return of its own: its report concerns the GU part, with that return's amount.
            Stockage.Stocker(accesbd32.bdd, "stockage", NoFse, {New SSVBloc With {.Type = 1410, .Fields = {"4"}, .FieldsCount = 1}})
            accesbd32.bdd.Execute("INSERT INTO retourpaiements (fsecreation, typefacturePS, montantact, mtcomp, retourtraite) VALUES (" & NoFse & ", 'D', 0, 7.5, 'P')")
            Dim rapport As New clRapportDeReclamation With {.noFse = NoFse, .partAmo = True, .reclamationTxt = "Part GU non reçue"}
            Assert.Equal("", rapport.genererRapportDeReclamation())
            Dim xml As New Xml.XmlDocument()
            xml.Load(Path.Combine(My.Application.Info.DirectoryPath, "rapportDeReclamation.xml"))
            Assert.Equal("GU", xml.GetElementsByTagName("PartConcernee")(0).InnerText)
            Assert.Equal("00000750P", xml.GetElementsByTagName("MontantRC")(0).InnerText)
        End Using
    End Sub

    ''' <summary>
    ''' A payment return (RSP) whose total line is the sum of its invoices' rows, in cents (18.55
    ''' and 16.10, total 34.65), is found whole: no correcting row is written.
    ''' </summary>
    <Fact>
    Public Sub AReturnWhoseRowsAddUpToItsTotalIsLeftAsItIs()
        Using base As New BaseDeTest()
            accesbd32.base_envoi = accesbd32.bdd
            accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, montantact, montantsup, mtcomp, mtalsace) VALUES (7, 12, 18.55, 0, 0, 0)")
            accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, montantact, montantsup, mtcomp, mtalsace) VALUES (7, 13, 16.1, 0, 0, 0)")
            RSP.updbdtotal(7, CStr(34.65))
            Assert.Equal(2, CInt(BaseDeTest.Lire("select count(*) from retourpaiements where identrsp = 7")(0)))
        End Using
    End Sub

    ''' <summary>
    ''' A payment return whose rows (18.55) fall short of its total line (34.65) gets a correcting row
    ''' of the difference, 16.10, so that its rows add up to the total.
    ''' </summary>
    <Fact>
    Public Sub AReturnShortOfItsTotalGetsTheDifferenceAsACorrectingRow()
        Using base As New BaseDeTest()
            accesbd32.base_envoi = accesbd32.bdd
            accesbd32.bdd.Execute("INSERT INTO retourpaiements (identrsp, fsecreation, montantact, montantsup, mtcomp, mtalsace) VALUES (7, 12, 18.55, 0, 0, 0)")
            RSP.updbdtotal(7, CStr(34.65))
            Assert.Equal(16.1, CDbl(BaseDeTest.Lire("select montantact from retourpaiements where identrsp = 7 and fsecreation = 0")(0)), 2)
        End Using
    End Sub

    ''' <summary>
    ''' Two images dropped together on an invoice's attachments (frmPJScor) and given one type are
    ''' each converted, under a name of its own, in the invoice's SCOR folder.
    ''' </summary>
    <Fact>
    Public Sub FilesDroppedTogetherAreEachAttached()
        Using base As New BaseDeTest()
            lib_.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
            File.WriteAllText(lib_.tcecini, "[general]" & vbCrLf & "balpath=" & Path.Combine(base.Dossier, "bal") & vbCrLf)
            BaseDeTest.AjouterPraticien(accesbd32.bdd)
            Dim hoteTeleservices = Teleservices.structures_publiques_generalesVB.teleservices_librairie
            Teleservices.structures_publiques_generalesVB.teleservices_librairie = New Interface_teleservices_entree()
            Try
                accesbd32.bdd.Execute("INSERT INTO stockage_DES (SDES_CODE, SDES_NO_EMETTEUR, SDES_CODE_PRATICIEN, SDES_TYPE_FSE) VALUES (42, '991234567', 1, 'E')")
                Dim images = {Path.Combine(base.Dossier, "page1.png"), Path.Combine(base.Dossier, "page2.png")}
                For Each image In images
                    Using bitmap As New Drawing.Bitmap(20, 20)
                        bitmap.Save(image, Drawing.Imaging.ImageFormat.Png)
                    End Using
                Next
                Using pj As New frmPJScor(42)
                    GetType(Windows.Forms.Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pj.ListView1,
                        {New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject(Windows.Forms.DataFormats.FileDrop, images), 0, 0, 0, Windows.Forms.DragDropEffects.Copy, Windows.Forms.DragDropEffects.Copy)})
                    pj.AjouteFichierScorDeType("ORDN")
                End Using
                Assert.Equal(2, Directory.GetFiles(mSCOR.getBalScor(42)).Length)
            Finally
                Teleservices.structures_publiques_generalesVB.teleservices_librairie = hoteTeleservices
            End Try
        End Using
    End Sub

    ''' <summary>The report's screen on the invoice's AMO part, its object typed, sent.</summary>
    Private Shared Sub Reclamer(objet As String)
        Dim rapport As New RapportDeReclamation With {.noFse = NoFse, .partAmo = True}
        rapport.Show()
        rapport.reclamationText.Text = objet
        rapport.btEnvoyer.PerformClick()
    End Sub

    ''' <summary>The FSE waiting for its lot, as the signing screen marks it, goes in a lot.</summary>
    Private Shared Function MettreEnLot() As Boolean
        accesbd32.bdd.Execute("update stockage_DES set SDES_TRANS_EN_COURS = True")
        Return interface_entree_Transmission.EnvoyerFSE(accesbd32.bdd.OpenRecordset(
            "SELECT DISTINCTROW * FROM stockage_DES LEFT JOIN stockage_FSE ON stockage_DES.SDES_CODE = stockage_FSE.SFSE_CODE_STOCK " &
            "Where (((stockage_DES.SDES_NO_LOT) = 0) And ((stockage_DES.SDES_TRANS_EN_COURS) = Yes) And ((stockage_FSE.SFSE_SIGNEE) = Yes)) ORDER BY stockage_DES.SDES_REGROUP_LOT, SDES_ANCIEN_NO_LOT, stockage_DES.SDES_CODE;",
            DAO.RecordsetTypeEnum.dbOpenDynaset))
    End Function
End Class
