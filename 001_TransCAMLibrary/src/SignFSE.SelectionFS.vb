' Lets the user mark rows of the ListeFS grid for sending by toggling column 7 between "Oui" and
' empty, reloads that grid from a timer tick, and loads the filter checkbox defaults from the
' tcecini profile file. Every path branches on whether the selected tab's text contains "TLA", and
' that choice sets both the selection rules and the profile keys used. The click handler keeps the
' rsfse recordset and the grid in step. It finds records through the code shown in column 0 and
' maps found records back to grid rows by recordset position. The timer works only after
' bSelectChange has been set elsewhere, then clears it, so each change causes one reload.
Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A click outside column 7 only selects the whole row and enables the buttons. A click in
    ''' column 7 toggles that row's "Oui" mark under the rules below, then copies the new mark onto
    ''' the linked FSE or DRE row if there is one.
    ''' </summary>
    Private Sub ListeFS_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListeFS.CellClick
        On Error GoTo ListeFS_CellClick_Err

        ' The column header row has index -1, so header clicks are ignored.
        If ListeFS.SelectedCells.Count = 0 Or e.RowIndex = -1 Then Exit Sub
        Dim i As Short
        If e.ColumnIndex <> 7 Then
            ListeFS.SelectedCells(0).OwningRow.Selected = True
            i = ListeFS.SelectedRows.Count
            PositionnerBoutons(True)

        Else

            Dim iCol As Integer

            iCol = ListeFS.SelectedCells(0).OwningRow.Index


            ' The loop runs exactly once, for the clicked row.
            For i = e.RowIndex To e.RowIndex

                rsfse.MoveFirst()
                ' S holds the outcome. "NO_UPDATE" means no rule changed the row, so the
                ' linked-row step is skipped. "" means unmarked and "Oui" means marked.
                Dim S As String = "NO_UPDATE"
                ' The grid row is matched to its record through the code held in column 0.
                rsfse.FindFirst("SDES_CODE=" & Val(ListeFS.Rows(i).Cells(0).Value))
                'On essaie de déselection
                If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
                    ' Deselection time limits apply only outside the TLA tab and only when the
                    ' profile key autorisejc is not 1. A record whose SDES_DATFSE is not a date
                    ' skips them.
                    If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") = 0 Then
                        'Mode PC & TP
                        If GetPrivateProfileint("signfse", "autorisejc", 0, tcecini) <> 1 Then
                            If IsDate(rsfse.Fields("SDES_DATFSE").Value) = True Then
                                'si Tiers payant
                                If videsinull(rsfse.Fields("SDES_TPAMO")) = "O" Then
                                    ' Days are counted from SDES_DATFSE to now. With tiers payant,
                                    ' a sheet dated 8 days ago gives 8 and may still be unmarked,
                                    ' while 9 days gives 9 > 8 and is refused, leaving both this
                                    ' row and its linked row unchanged.
                                    If DateDiff(DateInterval.Day, CDate(rsfse.Fields("SDES_DATFSE").Value), Now) > 8 Then
                                        MsgBox("Délai de transmission atteint (8 jours pour les feuilles en Tiers payant)" & vbLf & vbCr & "Vous ne pouvez plus désélectionner cette Facture.")
                                        Exit Sub
                                    End If
                                Else
                                    ' Without tiers payant the limit is 3 days: a sheet 3 days old
                                    ' passes, while one 4 days old is refused.
                                    If DateDiff(DateInterval.Day, CDate(rsfse.Fields("SDES_DATFSE").Value), Now) > 3 Then
                                        MsgBox("Délai de transmission atteint (3 jours pour les feuilles en HORS Tiers payant)" & vbLf & vbCr & "Vous ne pouvez plus désélectionner cette Facture.")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                    '1er cas le click est un double click, on change l'etat
                    ListeFS.Rows(i).Cells(7).Value = ""
                    S = ""
                    ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGray
                    'Cas 1, lot TLA pas encore émis
                ElseIf InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 And NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then

                    'TLA pas encore émis
                    If TLA_130() Then
                        'Controle final
                        If rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value = 0 Then
                            'Facture seule
                            ListeFS.Rows(i).Cells(7).Value = "Oui"
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                            S = "Oui"
                        Else
                            'Non , message d'erreur bloquant
                            MsgBox("Le TLA connecté est un TLA 1.3x et ne permet pas de charger des DRE." & vbCrLf & vbCrLf & "Vous ne pouvez pas sélectionner les FSE+DRE ou les DRE seules.", MsgBoxStyle.Exclamation, "TransCAM")
                            ' When TLA_130 is true, only a lone invoice (type 1 with no linked
                            ' DRE) may be marked. Anything else is forced back to unmarked with S
                            ' set to "", so its linked row is cleared as well.
                            ListeFS.Rows(i).Cells(7).Value = ""
                            S = ""
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGray
                        End If
                    Else
                        ' When TLA_130 is false, any record that is not cancelled can be marked. A
                        ' cancelled one leaves S as "NO_UPDATE", so nothing changes.
                        If Not rsfse.Fields("SDES_ANNULEE").Value Then
                            ListeFS.Rows(i).Cells(7).Value = "Oui"
                            S = "Oui"
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                        End If
                    End If
                    'Cas 2 , lot pas transmis et actif 
                ElseIf rsfse.Fields("SDES_FSE_SIGNEE").Value And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
                    ' Outside the TLA branch, a row can be marked only if it is signed, neither
                    ' transmitted nor requested, not cancelled, and of FSE type E, I, S or G.
                    ' Otherwise S stays "NO_UPDATE".
                    If rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G" Then
                        ListeFS.Rows(i).Cells(7).Value = "Oui"
                        S = "Oui"
                        ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                    End If
                End If
                'Si S <> NO_Update, Alors il y a eu un click
                If S <> "NO_UPDATE" Then
                    'Passage du lot suivi sur meme ligne
                    Dim lCodeFS As Integer = 0
                    ' An associated FSE takes priority over an associated DRE. When both are zero
                    ' or null, no linked row is touched.
                    If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                        lCodeFS = (NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")))
                    ElseIf NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        lCodeFS = (NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")))
                    End If
                    If lCodeFS <> 0 Then
                        ' This second search moves the recordset off the clicked record, so every
                        ' field read after it belongs to the linked record.
                        rsfse.MoveFirst()
                        rsfse.FindFirst("SDES_CODE=" & lCodeFS)
                        If rsfse.NoMatch = False Then
                            ' The linked row gets the same mark S without the date checks applied
                            ' to the clicked row. In the TLA case its grid row is the recordset
                            ' position plus one. In the other case it is the position itself, and
                            ' it is written only after the row count check passes.
                            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 And NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then
                                'Cas du TLA
                                ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Value = S
                                If ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Value <> "Oui" Then
                                    ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Style.BackColor = Color.LightGray
                                Else
                                    ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Style.BackColor = Color.LightGreen
                                End If
                            ElseIf rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
                                'Les autres cas
                                If (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") AndAlso ListeFS.Rows.Count >= rsfse.AbsolutePosition + 1 Then
                                    ListeFS.Rows(rsfse.AbsolutePosition).Cells(7).Value = S

                                    If ListeFS.Rows(rsfse.AbsolutePosition).Cells(7).Value <> "Oui" Then
                                        ListeFS.Rows(rsfse.AbsolutePosition).Cells(7).Style.BackColor = Color.LightGray
                                    Else
                                        ListeFS.Rows(rsfse.AbsolutePosition).Cells(7).Style.BackColor = Color.LightGreen
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Next i
            ' Clearing the selection and disabling the buttons after a toggle keeps a click in
            ' column 7 from leaving a row selected.
            ListeFS.ClearSelection()
            PositionnerBoutons(False)
        End If


ListeFS_CellClick_End:
        Exit Sub
' Any runtime error ends the click with a message. The clicked row may already have changed while its
' linked sheet has not.
ListeFS_CellClick_Err:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "TransCAM")
        Resume ListeFS_CellClick_End

    End Sub

    ''' <summary>
    ''' The handler does nothing until bSelectChange is set. Then it reloads the grid once under a
    ''' wait cursor, leaves no row selected and the buttons disabled, and clears the flag.
    ''' </summary>
    Private Sub Timer1_Tick(eventSender As System.Object, eventArgs As System.EventArgs) Handles Timer1.Tick
        If bSelectChange = 0 Then
            Exit Sub
        End If

        ' ETAPE 1 : Déselectionner toutes les lignes
        ' --------
        ListeFS.ClearSelection()

        ' ETAPE 2 : Mettre le curseur de la souris en mode Attente Occupé
        ' --------
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' ETAPE 3 : Charger les données de la grille d'affichage
        ' --------
        LoadFS()

        ' ETAPE 4 : Retirer le curseur de la souris en mode Attente Occupé
        ' --------
        Cursor = System.Windows.Forms.Cursors.Default

        ' ETAPE 5 : S'assurer qu'aucune ligne n'est selectionnée
        ' --------
        ListeFS.ClearSelection()
        PositionnerBoutons(False)

        ' ETAPE 6 : Positionner l'indicateur de select a FALSE
        ' --------
        bSelectChange = 0

        ' After a tab change, if iSelectAuto is set, the automatic selection for the new tab runs
        ' on the freshly loaded grid: bAuto for non-TLA tabs and bTLA1 for TLA tabs. bTabChanged
        ' is reset first, so this happens once per tab change.
        If bTabChanged = True Then
            bTabChanged = False
            If iSelectAuto Then
                If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") = 0 Then
                    bAuto_Click(bAuto, New System.EventArgs())
                Else
                    bTLA1_Click(bTLA1, New System.EventArgs())
                End If
            End If
        End If
        ListeFS.ClearSelection()
        ' LoadOK becomes True after the first completed reload and is never reset here.
        If LoadOK = False Then
            LoadOK = True
        End If
        ModeRechercheLot = 0

    End Sub

    ''' <summary>
    ''' Each mode loads its checkbox defaults from the signfse section only on its first call,
    ''' guarded by its own flag, so later tab switches keep the boxes as the user left them. When
    ''' the profile has no entry, the TLA keys mostly default to 0 and the PC keys mostly to 1.
    ''' </summary>
    Private Sub Initselect()

        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") = 0 And pdt_premiereinitok = False Then
            pdt_premiereinitok = True
            ' The profile integer is used directly as a CheckState: 0 is unchecked, 1 is checked
            ' and 2 is indeterminate.
            Ckfs1.CheckState = GetPrivateProfileint("signfse", "Check1Def", 0, tcecini)
            CkFS2.CheckState = GetPrivateProfileint("signfse", "Check2Def", 1, tcecini)
            CkFS3.CheckState = GetPrivateProfileint("signfse", "Check3Def", 1, tcecini)
            CkFS4.CheckState = GetPrivateProfileint("signfse", "Check4Def", 1, tcecini)
            ckFS5.CheckState = GetPrivateProfileint("signfse", "Check5Def", 1, tcecini)
            Ckfs6.CheckState = GetPrivateProfileint("signfse", "Check6Def", 1, tcecini)
            CkFS7.CheckState = GetPrivateProfileint("signfse", "Check7Def", 0, tcecini)
            CkFS8.CheckState = GetPrivateProfileint("signfse", "Check8Def", 0, tcecini)
            CkFS9.CheckState = GetPrivateProfileint("signfse", "Check9Def", 1, tcecini)
        End If
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 And tla_premiereinitok = False Then
            tla_premiereinitok = True
            Ckfs1.CheckState = GetPrivateProfileint("signfse", "TLACheck1Def", 0, tcecini)
            CkFS2.CheckState = GetPrivateProfileint("signfse", "TLACheck2Def", 0, tcecini)
            CkFS3.CheckState = GetPrivateProfileint("signfse", "TLACheck3Def", 0, tcecini)
            CkFS4.CheckState = GetPrivateProfileint("signfse", "TLACheck4Def", 0, tcecini)
            ckFS5.CheckState = GetPrivateProfileint("signfse", "TLACheck5Def", 1, tcecini)
            Ckfs6.CheckState = GetPrivateProfileint("signfse", "TLACheck6Def", 1, tcecini)
            CkFS7.CheckState = GetPrivateProfileint("signfse", "TLACheck7Def", 0, tcecini)
            CkFS8.CheckState = GetPrivateProfileint("signfse", "TLACheck8Def", 0, tcecini)
            CkFS9.CheckState = GetPrivateProfileint("signfse", "TLACheck9Def", 0, tcecini)
        End If
        ' Unlike the checkboxes, the default practitioner is re-read on every call.
        lDefaultPrat = GetPrivateProfileint("signfse", "PraticienDef", 0, tcecini)

    End Sub

End Class
