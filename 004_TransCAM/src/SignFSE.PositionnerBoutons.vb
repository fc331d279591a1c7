' Sets the enabled state and captions of the action buttons on the SignFSE form from the selected
' tab, the selected list row and its rsfse record. When the selected tab's title contains "TLA",
' only the bTLA buttons are handled; otherwise the general signing and transmission buttons are.
' Each branch first enables its buttons, then disables them as the record's fields, the column-7
' "Oui" flags and, for TLA, the chosen practitioner require. A runtime error jumps to a
' branch-specific handler that disables buttons. Option Compare Text makes the string comparisons
' here case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Partial Class SignFSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bClickOnListe is untyped and only tested for truth; when false, rsfse is not relocated,
    ''' bTLA8 is disabled and the general captions stay as last set.
    ''' </summary>
    Private Sub PositionnerBoutons(ByRef bClickOnListe)
        ' Without a recordset nothing is touched, so the buttons keep their previous state.
        If rsfse Is Nothing Then Exit Sub

        Dim i As Short
        Dim a As Short

        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 Then

            ' From here any runtime error, such as having no selected cell at Item(0), jumps to
            ' DEBUTTLA.
            On Error GoTo DEBUTTLA
            bTLA3.Enabled = True
            bTLA4.Enabled = True
            bTLA5.Enabled = True
            bTLA6.Enabled = True
            bTLA8.Enabled = True

            If bClickOnListe Then

                ' An empty recordset leaves all five TLA buttons enabled as set above.
                If rsfse.EOF And rsfse.BOF Then
                    'demander un tri pour afficher
                    Exit Sub
                End If
                i = ListeFS.SelectedCells.Item(0).OwningRow.Index
                ' Val then Format "0" turn column 0 into an integer literal, e.g. a cell "123"
                ' gives the criterion "SDES_CODE = 123", moving rsfse to that invoice.
                rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(i).Cells(0).Value), "0"))

                ' bTLA8 is offered only while the TLA state, passed through Mmain.NullDonneZero,
                ' is 0, but an annulled invoice re-enables it below as a restore action.
                If Mmain.NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then
                    bTLA8.Enabled = True
                Else
                    bTLA8.Enabled = False
                End If
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    bTLA8.Text = "Restaurer la facture"
                    bTLA8.Enabled = True
                Else
                    bTLA8.Text = "Annuler la facture"
                End If
            Else
                bTLA8.Enabled = False
            End If
            If ListeFS.SelectedRows.Count = 0 Then bTLA8.Enabled = False

            ' After the loop, a equals Rows.Count only when no row has "Oui" in column 7, and then
            ' bTLA4 and bTLA6 are disabled.
            For a = 0 To ListeFS.Rows.Count - 1
                If ListeFS.Rows(a).Cells(7).Value = "Oui" Then

                    Exit For
                End If
            Next a
            If a < ListeFS.Rows.Count Then
            Else
                bTLA4.Enabled = False
                bTLA6.Enabled = False
            End If

            ' Combo entry 0 stands for no practitioner; entry n maps to record n-1 of rsPraticien,
            ' e.g. index 3 moves two records past the first.
            If comboPrat.SelectedIndex > 0 Then
                rsPraticien.MoveFirst()
                rsPraticien.Move(comboPrat.SelectedIndex - 1)
                ' Result 0 disables bTLA3 and bTLA4, 1 disables only bTLA4, and 2 keeps the states
                ' set so far.
                Select Case TLA_FonctionsAutorisees(rsPraticien.Fields("idps").Value, False, False)
                    Case 0
                        bTLA3.Enabled = False
                        bTLA4.Enabled = False
                        bTLA5.Enabled = True
                    Case 1
                        bTLA4.Enabled = False
                        bTLA5.Enabled = True
                    Case 2
                End Select
            Else
                bTLA3.Enabled = False
                bTLA4.Enabled = False
                bTLA5.Enabled = False
                bTLA6.Enabled = False
            End If

        Else

            On Error GoTo DEBUTG

            bAuto.Enabled = True
            bRien.Enabled = True
            bSigner.Enabled = True
            bEnvoi.Enabled = True
            bTrans.Enabled = True
            bARL.Enabled = True
            bImpARL.Enabled = True
            bDelete.Enabled = True

            If bClickOnListe Then
                If rsfse.EOF And rsfse.BOF Then
                    'demander un tri pour afficher
                    Exit Sub
                End If
                ' Same row lookup as the TLA branch; an error here goes to DEBUTG.
                i = ListeFS.SelectedCells.Item(0).OwningRow.Index
                rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(i).Cells(0).Value), "0"))

                If (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") And rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then
                    bDelete.Enabled = True
                End If
                ' A requested or completed transmission, or an ARL, blocks deletion whatever the
                ' type check above decided.
                If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Or rsfse.Fields("SDES_TRANSMISE").Value Or rsfse.Fields("SDES_ARL").Value Then bDelete.Enabled = False
                If rsfse.Fields("SDES_ARL").Value = 0 Then
                    bARL.Enabled = True
                    bImpARL.Enabled = False
                End If

                ' And binds tighter than Or, so bSigner is disabled when the type is outside E, D,
                ' I, S, G or the invoice is signed; a signed type D invoice skips the test and
                ' keeps bSigner enabled.
                If Not (rsfse.Fields("SDES_TYPE_FSE").Value = "D" And rsfse.Fields("SDES_FSE_SIGNEE").Value) Then
                    If rsfse.Fields("SDES_TYPE_FSE").Value <> "E" And rsfse.Fields("SDES_TYPE_FSE").Value <> "D" And rsfse.Fields("SDES_TYPE_FSE").Value <> "I" And rsfse.Fields("SDES_TYPE_FSE").Value <> "S" And rsfse.Fields("SDES_TYPE_FSE").Value <> "G" Or rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then bSigner.Enabled = False
                End If

                ' bDelete changes role: for an annulled invoice it prints, offers manual handling
                ' or restores, depending on the two manual-processing flags.
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    If rsfse.Fields("SDES_TRAITEMAN").Value Then
                        bDelete.Text = "Imprimer la facture"
                        bDelete.Enabled = True
                    Else
                        If rsfse.Fields("SDES_ATRAITERMAN").Value Then
                            bDelete.Text = "Traitement manuel de la facture"
                            bDelete.Enabled = True
                        Else
                            bDelete.Text = "Restaurer la facture"
                            bDelete.Enabled = True
                        End If
                    End If
                Else
                    If rsfse.Fields("SDES_FSE_SIGNEE").Value Then
                        ' A signed invoice whose ARL was not accepted, in a lot in state
                        ' ARLRECU_4, goes to manual processing; other signed invoices get the
                        ' annul caption with the enabled state computed above.
                        If rsfse.Fields("SDES_ARL").Value And Not rsfse.Fields("SDES_ACCEPTEE").Value And RecupEtatLot(bdd, rsfse.Fields("sdes_no_lot").Value) = EtatLot.ARLRECU_4 Then
                            bDelete.Text = "Traitement manuel de la facture"
                            bDelete.Enabled = True
                        Else
                            bDelete.Text = "Annuler la facture"
                        End If
                    Else
                        bDelete.Text = "Supprimer la facture"
                    End If
                End If

            End If

            ' With no selected row, row-specific actions are disabled even after a list click.
            If ListeFS.SelectedRows.Count = 0 Then
                bSigner.Enabled = False
                bDelete.Enabled = False
                bARL.Enabled = False
                bImpARL.Enabled = False
            End If
            ' As in the TLA branch, i reaching Rows.Count means no "Oui" row, so sending and
            ' transmission are disabled.
            For i = 0 To ListeFS.Rows.Count - 1

                If ListeFS.Rows(i).Cells(7).Value = "Oui" Then

                    Exit For
                End If
            Next i
            If i < ListeFS.Rows.Count Then
            Else
                bEnvoi.Enabled = False
                bTrans.Enabled = False
            End If

        End If

        ' Keeps normal flow from falling into the error handlers.
        Exit Sub
DEBUTG:
        bAuto.Enabled = False
        bRien.Enabled = False
        bSigner.Enabled = False
        bEnvoi.Enabled = False
        bTrans.Enabled = False
        bARL.Enabled = False
        bImpARL.Enabled = False
        bDelete.Enabled = False
        Exit Sub
' Only bTLA4, bTLA6 and bTLA8 are disabled; bTLA3 and bTLA5 keep whatever state they had when the
' error occurred.
DEBUTTLA:
        bTLA4.Enabled = False
        bTLA6.Enabled = False
        bTLA8.Enabled = False

    End Sub
End Class
