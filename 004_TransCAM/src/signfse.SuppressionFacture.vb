' Handles the action buttons of the invoice-sheet form: cancelling, restoring and deleting a
' sheet, sending, signing, printing an ARL, and clearing a grid column. Handlers that act on one
' sheet first move the shared rsfse recordset to the record whose SDES_CODE matches the first cell
' of the selected ListeFS row. They then read and edit flags on that record. A sheet may be paired
' with another one through SDES_NO_FSE_ASSOCIEE or SDES_NO_DRE_ASSOCIEE, and cancel, restore and
' delete apply the same change to that partner. After a change, handlers reset bSelectChange to 0,
' reload the grid with LoadFS, clear the selection and call PositionnerBoutons(False). Option
' Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sheet's flags pick one of four outcomes: confirming manual handling of a cancelled
    ''' sheet, restoring a cancelled sheet, cancelling a signed sheet while keeping its storage row,
    ''' or deleting an unsigned sheet and its storage. Each question uses MsgBox, and only a Yes
    ''' answer changes data.
    ''' </summary>
    Private Sub bDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDelete.Click
        Dim msg As Object
        Dim reponse As Object
        Dim NoFact As Integer
        Dim lignes As Object
        Dim titre As Object
        ' erreur receives the return code of each deletion helper; every call overwrites it and
        ' nothing tests it.
        Dim erreur As Short
        Dim rstock As DAO.Recordset
        ' Any runtime error jumps to the handler, which logs NoFact and resets the selection. This
        ' includes an empty grid selection during the lookup below.
        On Error GoTo bDelete_Click_Error
        'et sa FSE/DRE associée
        If rsfse.RecordCount = 0 Then
            Exit Sub
        End If
        ' Val followed by Format "0" turns the grid cell into an integer literal for the
        ' criterion. For example, cell "1042" gives "SDES_CODE = 1042", and a non-numeric cell
        ' gives Val 0 and so "SDES_CODE = 0".
        rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows.Item(ListeFS.SelectedRows.Item(0).Index).Cells.Item(0).Value), "0"))
        ' NoFact is used only for the error log; it stays 0 when the recordset is empty at both
        ' ends.
        If Not (rsfse.EOF And rsfse.BOF) Then NoFact = CInt(rsfse.Fields("SDES_CODE").Value)

        'Si ce n'est pas déjà annulée, la feuille est annulée
        If rsfse.Fields("SDES_ARL").Value And Not rsfse.Fields("SDES_ANNULEE").Value And Not rsfse.Fields("SDES_ACCEPTEE").Value And Not rsfse.Fields("SDES_ATRAITERMAN").Value And Not rsfse.Fields("SDES_TRAITEMAN").Value And Transmit.RecupEtatLot(bdd, rsfse.Fields("sdes_no_lot").Value) = Transmit.EtatLot.ARLRECU_4 Then
            ' This block runs only when the sheet has an ARL, is not cancelled, accepted or
            ' flagged for manual handling, and Transmit.RecupEtatLot returns ARLRECU_4 for its
            ' lot. The sheet is then cancelled and flagged for manual handling, so the branch
            ' below treats it as pending manual work in this same click.
            rsfse.Edit()
            rsfse.Fields("SDES_ANNULEE").Value = True
            rsfse.Fields("SDES_ATRAITERMAN").Value = True
            rsfse.Update()
        End If


        ' The flag is read after the possible update above, so a sheet cancelled at that step
        ' falls into this branch.
        If rsfse.Fields("SDES_ANNULEE").Value Then
            '- SI FACTURE ANNULEE
            If rsfse.Fields("SDES_TRAITEMAN").Value Then
                ' Manual handling is already done, so only the manual-treatment print runs, with
                ' no question and no change.
                TransCAM.Transmit.TransImpressionTraitementManuel(rsfse.Fields("SDES_CODE").Value, 0)
            Else
                ' Manual handling is pending: the document is printed, then the user confirms the
                ' work is finished. A Yes sets SDES_TRAITEMAN, so a later click on this sheet only
                ' reprints.
                If rsfse.Fields("SDES_ATRAITERMAN").Value Then
                    ' - si à traiter manuellement
                    TransCAM.Transmit.TransImpressionTraitementManuel(rsfse.Fields("SDES_CODE").Value, 0)
                    'Confirmer Suppression
                    titre = "TransCAM"
                    ' 292 is the MsgBox style sum 4 + 32 + 256: Yes/No buttons, a question icon,
                    ' and No as the default button, so pressing Enter declines.
                    lignes = 292
                    msg = "Confirmez-vous que le traitement manuel de la facture N° " & rsfse.Fields("SDES_CODE").Value & " est terminé ?"
                    reponse = MsgBox(msg, lignes, titre)
                    If reponse = MsgBoxResult.Yes Then
                        rsfse.Edit()
                        rsfse.Fields("SDES_TRAITEMAN").Value = True
                        rsfse.Update()
                        ' PositionnerBoutons(True) is followed by the reset at the end of the
                        ' handler, which calls it again with False.
                        LoadFS()
                        PositionnerBoutons(True)
                    End If
                Else
                    '- si pas à traiter man :
                    'demander confirmation :
                    titre = "TransCAM"
                    lignes = 292
                    ' A non-zero SDES_NO_FSE_ASSOCIEE marks a DRE paired with an FSE, and a
                    ' non-zero SDES_NO_DRE_ASSOCIEE marks an FSE paired with a DRE. Only the
                    ' message text depends on which one is set, and the first test wins if both
                    ' are.
                    If rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value <> 0 Then
                        'FSE associée => Dre annulée : remettre feuille+ FSE associée = non annulées
                        msg = "Vous allez restaurer la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                    ElseIf rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value <> 0 Then
                        'DRE associée => Fse annulée : remettre feuille+ DRE associée = non annulées
                        msg = "Vous allez restaurer la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                    Else
                        'Sinon remettre juste la feuille : non annulée :
                        msg = "Vous allez restaurer la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                    End If
                    reponse = MsgBox(msg, lignes, titre)
                    If reponse = MsgBoxResult.Yes Then
                        rsfse.Edit()
                        ' Restoring only clears SDES_ANNULEE; settlement and act data removed at
                        ' cancellation are not recreated, as the message warns.
                        rsfse.Fields("SDES_ANNULEE").Value = False
                        rsfse.Update()
                        bSelectChange = 0
                        'la feuille associée (mêmeNumero)
                        If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                            rstock = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            If rstock.EOF = False Then
                                rstock.Edit()
                                rstock.Fields("SDES_ANNULEE").Value = False
                                rstock.Update()
                            End If
                            rstock.Close()
                        ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                            'la feuille associee (mêmeNumero)
                            rstock = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            If rstock.EOF = False Then
                                rstock.Edit()
                                rstock.Fields("SDES_ANNULEE").Value = False
                                rstock.Update()
                            End If
                            rstock.Close()
                        End If
                        LoadFS()
                        ListeFS.ClearSelection()
                        PositionnerBoutons(False)
                    End If
                End If
            End If
        Else
            ' Si pas déja annulée
            '- Confirmer Suppression
            titre = "TransCAM"
            lignes = 292
            ' Signed sheets (SDES_FSE_SIGNEE non-zero) are only cancelled and can be restored
            ' later. Unsigned ones are deleted for good, hence "annuler" versus "supprimer" in the
            ' text.
            If zerosinull(rsfse.Fields("SDES_FSE_SIGNEE")) <> 0 Then
                'demander confirmation :
                If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    msg = "Vous allez annuler la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                    msg = "Vous allez annuler la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                Else
                    msg = "Vous allez annuler la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                End If
            Else
                'vraiment une annulation si pas encore signée
                If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    msg = "Vous allez supprimer la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                ElseIf rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value <> 0 Then
                    msg = "Vous allez supprimer la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                Else
                    msg = "Vous allez supprimer la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                End If
            End If
            reponse = MsgBox(msg, lignes, titre)
            If reponse = MsgBoxResult.Yes Then
                ' This repeats the signed test: a signed record is marked cancelled and its
                ' storage row is kept.
                If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then ' FSE
                    rsfse.Edit()
                    rsfse.Fields("SDES_ANNULEE").Value = True
                    rsfse.Update()
                    titre = "TransCAM"
                    lignes = 292
                    msg = "Voulez-vous supprimer les informations de réglement et de paiement concernant cette facture ?"
                    ' A second question decides whether settlement and act data are removed too.
                    ' Its answer replaces reponse, and the partner handling below tests this same
                    ' answer.
                    reponse = MsgBox(msg, lignes, titre)
                    If reponse = MsgBoxResult.Yes Then
                        erreur = mreglement.supprimerreglement(bdd, rsfse.Fields("SDES_CODE").Value)
                        erreur = mreglement.supprimeractes(bdd, rsfse.Fields("SDES_CODE").Value)
                        'Suppression automatique sur fse supprimée (données 2035)
                        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                            ' When the ini key lienag2035 under general is 1, the linked 2035 data
                            ' is removed as well. It is keyed by SDES_NO_FACT_TLA when that is
                            ' positive, otherwise by the sheet code; for example, NO_FACT_TLA 0
                            ' with code 1042 removes entry 1042.
                            If rsfse.Fields("SDES_NO_FACT_TLA").Value > 0 Then
                                delfseag2035(rsfse.Fields("SDES_NO_FACT_TLA").Value)
                            Else
                                delfseag2035(rsfse.Fields("SDES_CODE").Value)
                            End If
                        End If
                    End If
                    ' The partner is always marked cancelled, but its settlement, act and 2035
                    ' data are removed only after a Yes to the second question.
                    If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                        'la feuille associée (mêmeNumero)
                        rstock = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                        If rstock.EOF = False Then
                            rstock.Edit()
                            rstock.Fields("SDES_ANNULEE").Value = True
                            rstock.Update()
                            'On supprime aussi la FSE associee
                            If reponse = MsgBoxResult.Yes Then
                                erreur = mreglement.supprimerreglement(bdd, rstock.Fields("SDES_CODE").Value)
                                erreur = mreglement.supprimeractes(bdd, rstock.Fields("SDES_CODE").Value)
                                'Suppression automatique sur fse supprimée (données 2035)
                                If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                                    ' Partner 2035 data is keyed by the partner's code only,
                                    ' without the SDES_NO_FACT_TLA choice used for the main sheet.
                                    delfseag2035(rstock.Fields("SDES_CODE").Value)
                                End If
                            End If
                        End If
                        rstock.Close()
                    ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        'la feuille associee (mêmeNumero)
                        rstock = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                        If Not rstock.EOF Then
                            rstock.Edit()
                            rstock.Fields("SDES_ANNULEE").Value = True
                            rstock.Update()
                            'On supprime aussi la dre associee
                            If reponse = MsgBoxResult.Yes Then
                                erreur = mreglement.supprimerreglement(bdd, rstock.Fields("SDES_CODE").Value)
                                erreur = mreglement.supprimeractes(bdd, rstock.Fields("SDES_CODE").Value)
                                'Suppression automatique sur fse supprimée (données 2035)
                                If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                                    delfseag2035(rstock.Fields("SDES_CODE").Value)
                                End If
                            End If
                        End If
                        rstock.Close()
                    End If
                    bSelectChange = 0
                    LoadFS()
                    ListeFS.ClearSelection()
                    PositionnerBoutons(False)
                Else ' SI PAS FSE :
                    ' For an unsigned sheet, the settlement, act and 2035 data of the sheet and
                    ' its partner are deleted without a second question, and then their storage
                    ' rows.
                    erreur = mreglement.supprimerreglement(bdd, rsfse.Fields("SDES_CODE").Value)
                    erreur = mreglement.supprimeractes(bdd, rsfse.Fields("SDES_CODE").Value)
                    'Suppression automatique sur fse supprimée (données 2035)
                    If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                        delfseag2035(rsfse.Fields("SDES_CODE").Value)
                    End If
                    ' Partner codes are read from rsfse before the sheet's own storage row is
                    ' removed at the end of this branch.
                    If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                        erreur = mreglement.supprimerreglement(bdd, rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
                        erreur = mreglement.supprimeractes(bdd, rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
                        'Suppression automatique sur fse supprimée (données 2035)
                        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                            delfseag2035(rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
                        End If
                        ' ajout suppression stock fse associée
                        erreur = Stockage.SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
                    ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        erreur = mreglement.supprimerreglement(bdd, rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
                        erreur = mreglement.supprimeractes(bdd, rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
                        'Suppression automatique sur fse supprimée (données 2035)
                        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                            delfseag2035(rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
                        End If
                        ' ajout suppression stock fse associée
                        erreur = Stockage.SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
                    End If
                    ' The sheet's own storage row is removed last, after every rsfse field needed
                    ' above has been read.
                    erreur = Stockage.SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_CODE").Value)
                End If
                ' bSelectChange is cleared before reloading, the same reset that follows each
                ' change in this form.
                bSelectChange = 0
                LoadFS()
                ListeFS.ClearSelection()
                PositionnerBoutons(False)
            End If
        End If
        ' This runs on every normal exit, so even a No answer leaves the grid with no selection
        ' and the buttons in their unselected state.
        ListeFS.ClearSelection()
        PositionnerBoutons(False)
        Exit Sub
' On error, the handler logs the invoice number (0 if the lookup never set it) and resets the
' selection without rethrowing. Any updates already made before the error stay in place.
bDelete_Click_Error:
        Log("Erreur durant la suppression d'une facture : " & Trim(Str(NoFact)))
        ListeFS.ClearSelection()
        PositionnerBoutons(False)
    End Sub
    ''' <summary>
    ''' The send button and Timer1 are disabled while sending. Both are re-enabled on each exit
    ''' path, including the early return when the card check fails.
    ''' </summary>
    Private Sub bEnvoi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bEnvoi.Click
        Dim Erreur As Short
        Dim sect As String
        Dim PrensecDebug As Boolean
        Dim SzLog As String

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        bEnvoi.Enabled = False
        Timer1.Enabled = False

        sect = "options"
        ' When debuglog under options in the ini file is 1, progress lines are added to the log.
        ' The key is read again before the send call.
        PrensecDebug = (GetPrivateProfileint(sect, "debuglog", 0, tcecini) = 1)
        If PrensecDebug Then
            SzLog = "Vérification de la CPS en cours"
            Log(SzLog)
        End If
        ' CPSCS_EstOK must succeed before anything is sent. On failure, the form is put back as it
        ' was and the grid is not reloaded.
        If Not CPSCS_EstOK() Then
            Timer1.Enabled = True
            bEnvoi.Enabled = True
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Exit Sub
        End If

        sect = "options"
        PrensecDebug = (GetPrivateProfileint(sect, "debuglog", 0, tcecini) = 1)
        If PrensecDebug Then
            SzLog = "Appel Envoyerfseselection"
            Log(SzLog)
        End If
        ' The result of EnvoyerFSESelection is stored but not examined; the grid is reloaded
        ' whatever it returns.
        Erreur = EnvoyerFSESelection
        bSelectChange = 0
        LoadFS()
        ListeFS.ClearSelection()
        PositionnerBoutons(False)
        Timer1.Enabled = True
        bEnvoi.Enabled = True
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
    Private Sub bImpARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bImpARL.Click
        ' EOF and BOF both true means the recordset has no rows. Otherwise, the selected row's
        ' code moves rsfse before ImprimerARL runs. There is no error handler here, so an empty
        ' selection raises an exception.
        If rsfse.EOF And rsfse.BOF Then Exit Sub
        rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows.Item(ListeFS.SelectedRows.Item(0).Index).Cells.Item(0).Value), "0"))
        ImprimerARL(rsfse.Fields("SDES_CODE").Value)
    End Sub
    Private Sub bRien_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRien.Click
        Dim i As Short
        ' Column index 7 of every row is cleared and greyed. On an empty grid the loop runs zero
        ' times, and the Short counter limits it to 32767 rows.
        For i = 0 To ListeFS.Rows.Count - 1
            ListeFS.Rows.Item(i).Cells(7).Value = ""
            ListeFS.Rows.Item(i).Cells(7).Style.BackColor = System.Drawing.Color.LightGray
        Next
        ListeFS.ClearSelection()
        PositionnerBoutons(False)
    End Sub
    Private Sub bSigner_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bSigner.Click
        ' bSelectChange becomes -1 only when SignerFSEUnique returns -1; any other result leaves
        ' it unchanged.
        If SignerFSEUnique = -1 Then
            bSelectChange = -1
        End If
    End Sub
End Class
