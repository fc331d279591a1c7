Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM_Library

''' <summary>
''' The last menu handlers: the deposit at the bank and the acts' statistics of Gestion; the
''' conventions, AMC groupings, service centres and personal tariffs of Paramètres; Outils' forced
''' processing of the returns and its special tools (invoice numbers, prices, annex tables, test base).
''' </summary>
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Gestion"

    Public Sub gremiseenbanque_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gremiseenbanque.Click
        If Not interface_entree_reglement.ouvrirRemiseEnBanque() Then
            MsgBox("Aucune banque du praticien n'est enregistrée (Paramètres > Comptabilité > Banque médecin)", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim f As New fremiseenbanque
        f.ShowDialog()
        f = Nothing
    End Sub

    Public Sub gstatactes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gstatactes.Click
        Dim f As New fstatactes
        f.ShowDialog()
        f = Nothing
    End Sub

#End Region

#Region "Paramètres"

    Public Sub majconv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majconv.Click
        ' The convention of the contract number typed in.
        Dim f As New fmajcomp
        f.ShowDialog()
        f = Nothing
    End Sub

    Public Sub majtrmuti_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtrmuti.Click
        importerBaseReference(21)
    End Sub

    Public Sub majtcsm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtcsm.Click
        ouvrirTableReference(30)
    End Sub

    Public Sub impcsgie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles impcsgie.Click
        Dim fichier As String = choisirFichierGIE("Table des centres de service du GIE")
        If fichier <> "" Then Interface_entree_librairie.chargerFichierCentresService(fichier)
    End Sub

    Public Sub majtarperso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles majtarperso.Click
        ' majtar opens on its first tab; the personal acts' tab is chosen once its Load has run.
        AddHandler majtar.Load, Sub() majtar.SSTab1.SelectedIndex = 2
        majtar.ShowDialog()
        majtar = Nothing
    End Sub

#End Region

#Region "Outils"

    Public Sub forcerARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles forcerARL.Click
        ' The ARL files still in the mailboxes are read again: their receptions are forgotten, which
        ' is what skips a file already processed.
        Dim receptions As DAO.Recordset = base_envoi.OpenRecordset("SELECT * FROM RECEPTION_ARL WHERE REC_NOM_FICHIER LIKE 'ARL*'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do Until receptions.EOF
            If System.IO.File.Exists(videsinull(receptions.Fields("REC_CHEMIN_FICHIER"))) Then receptions.Delete()
            receptions.MoveNext()
        Loop
        receptions.Close()
        TransTraiterTousARLetRSP_BALin(False)
    End Sub

    Public Sub ForcerRSP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ForcerRSP.Click
        interface_entree_Transmission.traitementRSP()
    End Sub

    Public Sub mdecalage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mdecalage.Click
        ' The invoice numbers are stockage_DES' counter (CreerStockage): a row numbered just before
        ' the number asked, put in and taken out again, moves the counter on to it.
        Dim numero As String = InputBox("Numéro de la prochaine facture", "Décalage numéro de facture")
        If Not IsNumeric(numero) Then Exit Sub
        Dim dernier As DAO.Recordset = bdd.OpenRecordset("SELECT MAX(SDES_CODE) AS [maxcode] FROM stockage_DES", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If CLng(numero) <= zerorsinull(dernier.Fields("maxcode")) + 1 Then
            MsgBox("Le numéro doit suivre la dernière facture (" & zerorsinull(dernier.Fields("maxcode")) & ")", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        For Each requete As String In {"INSERT INTO stockage_DES (SDES_CODE) VALUES ([pcode])", "DELETE FROM stockage_DES WHERE SDES_CODE = [pcode]"}
            Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pcode Long; " & requete)
            qd.Parameters("pcode").Value = CLng(numero) - 1
            qd.Execute()
        Next
    End Sub

    Private Sub SimplifierPrixPrestEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SimplifierPrixPrestEToolStripMenuItem.Click
        ' Of the prices that repeat one another (same act, specialty, zone, convention, period and
        ' amounts), the first numero stays.
        bdd.Execute("DELETE FROM prixprestE WHERE EXISTS (SELECT * FROM prixprestE AS p WHERE p.prestation = prixprestE.prestation AND p.specia = prixprestE.specia AND p.zonetarif = prixprestE.zonetarif AND p.convention = prixprestE.convention AND p.debutvalid = prixprestE.debutvalid AND p.finvalid = prixprestE.finvalid AND p.prixconv = prixprestE.prixconv AND p.prixauto = prixprestE.prixauto AND p.majornuit = prixprestE.majornuit AND p.majordjf = prixprestE.majordjf AND p.numero < prixprestE.numero)")
    End Sub

    Private Sub T4TerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles T4TerToolStripMenuItem.Click
        ' The reimbursement rates (tauremb1) from the reference base.
        importerBaseReference(5)
    End Sub

    Private Sub T2SpécialitésActesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles T2SpécialitésActesToolStripMenuItem.Click
        ' The specialties that may bill each act, one act a line: "act;specialties" ("1-80",
        ' "1,21,24-29"); the titles' line gives no specialty and is passed over.
        Dim fichier As String = choisirFichierGIE("Table T2 (Spécialités Actes)")
        If fichier = "" Then Exit Sub
        For Each ligne As String In System.IO.File.ReadAllLines(fichier, System.Text.Encoding.Default)
            Dim champs() As String = ligne.Split(";"c)
            If champs.Length > 1 AndAlso IsNumeric(Microsoft.VisualBasic.Left(enlevequotes(champs(1)), 1)) Then majbaseref.majbase_majPrestaSpecialites(Trim(enlevequotes(champs(0))), Trim(enlevequotes(champs(1))))
        Next
    End Sub

    Public Sub generertest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles generertest.Click
        ' A copy of the billing base whose patients have lost their names, addresses and numbers.
        With Me.dlgCommonDialogSave
            .Title = "Base de tests"
            .FileName = ""
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FileCopy(basefactu, .FileName)
            Dim base As DAO.Database = DAODBEngine_definst.OpenDatabase(.FileName)
            base.Execute("UPDATE patient SET nom = 'PATIENT' & identifiant, prenom = 'TEST', nomjf = '', nomassu = 'ASSURE' & identifiant, prenomassu = 'TEST', adresse = '', adresseassu = '', secu = '', secuassu = ''")
            base.Execute("UPDATE stockage_DES SET SDES_NOMPATIENT = 'PATIENT' & SDES_NOPATIENT, SDES_PRENOMPATIENT = 'TEST', SDES_NOSECU = ''")
            base.Execute("UPDATE paiements SET patient = 'PATIENT' & identpatient, payeur = ''")
            base.Execute("UPDATE actes SET patient = 'PATIENT' & idpatient")
            base.Close()
        End With
    End Sub

#End Region

End Class
