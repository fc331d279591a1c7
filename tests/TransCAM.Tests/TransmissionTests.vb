Imports System.Runtime.Remoting.Messaging
Imports System.Windows.Forms
Imports TransCAM
Imports TransCAM_Library
Imports Xunit

' The program's menus take a stored care sheet the way of a lot: Transmission > Préparation des
' feuilles de soins signs it and puts it in a lot, Transmettre maintenant sends the lot to the
' insurer's stand-in (stubs/Assureur, on free ports) and, chosen again, reads its returns: the lot
' acknowledged, the invoice's AMO part paid (what Corbeille Arrivée and the third-party follow-up
' list).
<Collection("bibliotheque")>
Public Class TransmissionTests
    Implements IDisposable
    Const NoFse As Integer = 42
    Private ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' The program's folder (OpenSsl, where the lots are encrypted), as the program's start names it.
        CommonServices.cheminInstanceApplication = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    ''' <summary>
    ''' The sheet's row clicked once enables Signer la facture; signed, marked for sending and
    ''' prepared (the CPS PIN asked), it goes in a lot that Transmettre maintenant sends; the next
    ''' one reads its ARL (the lot and its invoice accepted) and its RSP (the AMO part paid, the invoice
    ''' reconciled).
    ''' </summary>
    <Fact>
    Public Sub TheMenusSignSendAndReadTheReturnsOfAStoredFse()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
            Assert.True(EnvoyerEtLireLesRetours(base, assureur))

            Dim lot = BaseDeTest.Lire("select ENV_ETAT, ENV_ACCEPTE from ENVOI_LOT")
            Assert.Equal({CInt(structures_publiques_fse.EtatLot.ETATLOT_ARLRECU), True}, {CInt(lot(0)), CBool(lot(1))})
            Assert.True(BaseDeTest.Lire("select SDES_ACCEPTEE from stockage_DES")(0))
            Dim paiement = BaseDeTest.Lire("select fsecreation, montantact, retourtraite from retourpaiements")
            Assert.Equal({NoFse, 17.5, "P"}, {paiement(0), paiement(1), paiement(2)})
        End Using
    End Sub

    ''' <summary>
    ''' A lot of a practitioner in opposition comes back refused: Transmission > Erreurs de Traitement,
    ''' its invoice's row, Détail de l'erreur shows the ARL received for it (3002), the return's file.
    ''' The invoice is cancelled and no payment comes back for it.
    ''' </summary>
    <Fact>
    Public Sub TheErrorDetailShowsTheArlOfTheRefusedLot()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier, "991234567")
            EnvoyerEtLireLesRetours(base, assureur)
            structures_publiques_librairie.interface_librairie = CType(New HoteDesArl().GetTransparentProxy(), Formsoin_interface)
            Dim arl As String = Nothing
            Choisir(Sub(f) f.trErrTrans.PerformClick(),
                    Sub(f)
                        Dim erreurs = DirectCast(f, ErreursTrans).Listeerreur
                        Cliquer(erreurs, erreurs.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value).EndsWith("[" & NoFse & "]")).Index, 0)
                        DirectCast(f, ErreursTrans).bARL.PerformClick()
                    End Sub,
                    Sub(f) arl = String.Concat(DirectCast(f, visuarl).Listearl.Items.Cast(Of String)()))
            Assert.Contains(";R;3002;000000042 CPS en opposition", arl)
            Assert.True(BaseDeTest.Lire("select SDES_ANNULEE from stockage_DES")(0))
            Assert.Empty(BaseDeTest.Lire("select fsecreation from retourpaiements"))
        End Using
    End Sub

    ''' <summary>
    ''' Impression ARL of an invoice whose practitioner the base no longer holds writes its report
    ''' with the practitioner's lines, blank, and opens it in the viewer beside the program.
    ''' </summary>
    <Fact>
    Public Sub TheArlReportKeepsThePractitionerLinesOfAnInvoiceWithoutOne()
        Using base As New BaseDeTest(), ecran As New SignFSE()
            Dim no = Stockage.CreerStockage(accesbd32.bdd, "stockage", New Stockage.descsto With {.datfse = #1/10/2026#, .nompatient = "DURAND", .typefs = "E"})
            ecran.ImprimerARL(no)
            Dim dossier = IO.Path.GetDirectoryName(GetType(SignFSE).Assembly.Location)
            Dim visionneuse = OutilsTests.Attendre(Function(ligne) ligne.Contains("FISIpad.exe" & vbNullChar & dossier & "\Log\ARL_" & no.ToString("00000000") & ".log"))
            Assert.NotNull(visionneuse)
            visionneuse.Kill()
            Assert.Contains("No de facturation praticien : " & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(dossier, "Log", "ARL_" & no.ToString("00000000") & ".log")))
        End Using
    End Sub

    ' The library's host: the program's own for the ARL's screen; the other calls are only noted.
    Private Class HoteDesArl
        Inherits HoteDeTest
        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If CType(msg, IMethodCallMessage).MethodName = "visualiser_ARL" Then Call New Interface_pour_library_transCAM_entree().visualiser_ARL()
            Return MyBase.Invoke(msg)
        End Function
    End Class

    ''' <summary>
    ''' The stored FSE signed, marked for sending and prepared (the CPS PIN asked) from Préparation
    ''' des feuilles de soins, the lot sent by Transmettre maintenant and its returns read by the next
    ''' one. True when the sheet's row, clicked once, enabled Signer la facture.
    ''' </summary>
    Private Shared Function EnvoyerEtLireLesRetours(base As BaseDeTest, assureur As AssureurDeTest) As Boolean
        assureur.Preparer(NoFse)
        structures_publiques_librairie.fisisoinini = IO.Path.Combine(base.Dossier, "transcam.ini")
        Choisir(Sub(f) f.trSign.PerformClick(),
                Sub(f)
                    Dim ecran = DirectCast(f, SignFSE)
                    ' Non signées ticked: the list reloaded with no row selected, as its timer does it.
                    ecran.ckFS5.Checked = True
                    ecran.LoadFS()
                    ecran.ListeFS.ClearSelection()
                    Cliquer(ecran.ListeFS, 0, 1)
                    EnvoyerEtLireLesRetours = ecran.bSigner.Enabled
                    ecran.bSigner.PerformClick()
                    ecran.LoadFS()
                    Cliquer(ecran.ListeFS, 0, 7)
                    ecran.bEnvoi.PerformClick()
                End Sub,
                Saisir("4321", "OK"))
        Choisir(Sub(f) f.mnuTransfert.PerformClick(), Bouton("Yes"))
        assureur.AttendreRetours()
        Choisir(Sub(f) f.mnuTransfert.PerformClick(), Bouton("Yes"))
    End Function

    ''' <summary>The user's press of the mouse on the grid's cell.</summary>
    Private Shared Sub Cliquer(grille As DataGridView, ligne As Integer, colonne As Integer)
        Dim r = grille.GetCellDisplayRectangle(colonne, ligne, False)
        GetType(DataGridView).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(grille, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)})
    End Sub

    ''' <summary>
    ''' Gestion > Tiers payants > Tableau de suivi des facturations en tiers payants lists the sheet stored
    ''' in tiers payant with its AMO part, paid once its lot is sent and its RSP read.
    ''' </summary>
    <Fact>
    Public Sub TheFollowUpShowsTheAmoPartPaidOnceItsRspIsRead()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
            EnvoyerEtLireLesRetours(base, assureur)
            Dim ligne = ""
            Dim suivi As ftableausuivitierspayants = Nothing
            Choisir(Sub(f) f.TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem.PerformClick(),
                    Sub(f)
                        ' Rapprochées ticked, the list loaded as its timer does it.
                        suivi = DirectCast(f, ftableausuivitierspayants)
                        suivi.RBrapprochees.Checked = True
                        suivi.LoadFS()
                        Dim cellules = suivi.Listefs.Rows(0).Cells
                        ligne = String.Join(" | ", cellules(3).Value, cellules(7).Value, cellules(7).ToolTipText)
                    End Sub)
            ' Answered and closed during its Load, which then starts its timer: disposed with it.
            suivi.Dispose()
            Assert.Equal("DURAND LÉA | 17,50 | Part AMO payée", ligne)
        End Using
    End Sub

    ''' <summary>
    ''' The secure mail reply (002's FrmMail, with the program's classes as the teleservices' hosts, as its
    ''' start hands them on; the library's host notes the popups) goes through the SMTP of the card's mail
    ''' settings, the insurer's stand-in, which leaves it in its recipient's box: from the card's address,
    ''' with its subject, its typed text and its priority.
    ''' </summary>
    <Fact>
    Public Sub TheSecureMailReplyIsLeftInItsRecipientsBox()
        Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
            assureur.Preparer(NoFse)
            Dim hote As New Interface_pour_library_transCAM_entree()
            Teleservices.structures_publiques_generalesVB.teleservices_librairie = New Interface_teleservices_entree()
            Teleservices.structures_publiques_generalesVB.teleservices_dossier_patient = hote
            Teleservices.interface_entree_TLSI.initialiser_acces_dmp(hote)
            Using mail As New Teleservices.FrmMail With {.mailOrigine = "praticien.test@medecin.mssante.example", .objetOrigine = "Compte rendu"}
                mail.Show()
                mail.Controls.Find("RichTextBox2", True).Single().Text = "Bien recu, merci"
                DirectCast(mail.Controls.Find("cbPrioritaire", True).Single(), CheckBox).Checked = True
                DirectCast(mail.Controls.Find("btEnvoyer", True).Single(), Button).PerformClick()
                Assert.True(mail.IsDisposed)
            End Using
            Dim recu = IO.File.ReadAllText(IO.Directory.GetFiles(IO.Path.Combine(assureur.Boites, "praticien.test@medecin.mssante.example")).Single())
            For Each attendu In {"From: ps@localhost", "Subject: Compte rendu", "Importance: high", "Bien recu, merci"}
                Assert.Contains(attendu, recu)
            Next
        End Using
    End Sub
End Class
