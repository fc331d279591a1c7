' Enables, disables and relabels the action buttons of the signing form from the selected tab and
' the record chosen in the ListeFS grid. When the tab caption lacks "TLA", all the standard
' buttons are turned on and then narrowed by the record's type, signed, transmission, ARL and
' cancellation flags. Otherwise the TLA buttons are set from the record's TLA state and the
' functions allowed for the practitioner in comboPrat. Both branches move the recordset rsfse to
' the selected row's SDES_CODE before reading fields, and a runtime error jumps to a handler that
' disables that branch's buttons.
Partial Public Class SignFSE
    Inherits Form

    ''' <summary>
    ''' bClickOnListe decides whether rsfse is positioned on the selected row and the per-record
    ''' rules are applied; without it only grid-wide checks run.
    ''' </summary>
    Private Sub PositionnerBoutons(ByRef bClickOnListe)
        Dim i_index As Short, j As Short, iRowMax As Short

        ' With no recordset the buttons keep whatever state they already had.
        If rsfse Is Nothing Then Exit Sub

        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") = 0 Then
            ' Installed inside the branch so a failure here reaches ErrHand, which disables all
            ' eight standard buttons.
            On Error GoTo ErrHand
            ' Every button starts enabled; the rules below only switch buttons off, re-enable them
            ' or relabel them.
            Me.bAuto.Enabled = True
            Me.bRien.Enabled = True
            Me.bSigner.Enabled = True
            Me.bEnvoi.Enabled = True
            Me.bTrans.Enabled = True
            Me.bARL.Enabled = True
            Me.bImpARL.Enabled = True
            Me.bDelete.Enabled = True

            If bClickOnListe Then

                ' An empty recordset exits here, leaving every button enabled and skipping the
                ' selection and "Oui" checks further down.
                If (rsfse.EOF And rsfse.BOF) Then Exit Sub

                i_index = Me.ListeFS.SelectedCells(0).OwningRow.Index
                ' The first cell holds the code, so a cell value of "42" gives the criterion
                ' "SDES_CODE = 42".
                rsfse.FindFirst("SDES_CODE = " & Format(Val(Me.ListeFS.Rows(i_index).Cells(0).Value), "0"))

                If (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") And rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then
                    Me.bDelete.Enabled = True
                End If

                ' A requested or completed transmission, or a received ARL, blocks deletion; the
                ' cancelled branch below can enable the button again.
                If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Or rsfse.Fields("SDES_TRANSMISE").Value Or rsfse.Fields("SDES_ARL").Value Then
                    Me.bDelete.Enabled = False
                End If

                If rsfse.Fields("SDES_ARL").Value = 0 Then
                    Me.bARL.Enabled = True
                    Me.bImpARL.Enabled = False
                End If

                ' Read as Boolean flags, bSigner stays enabled only for an unsigned record of type
                ' E, D, I, S or G, or for a signed type D. For example, a signed type E is
                ' disabled, while an unsigned type X is also disabled.
                If Not (rsfse.Fields("SDES_TYPE_FSE").Value = "D" And rsfse.Fields("SDES_FSE_SIGNEE").Value) AndAlso (rsfse.Fields("SDES_TYPE_FSE").Value <> "E" And rsfse.Fields("SDES_TYPE_FSE").Value <> "D" And rsfse.Fields("SDES_TYPE_FSE").Value <> "I" And rsfse.Fields("SDES_TYPE_FSE").Value <> "S" And rsfse.Fields("SDES_TYPE_FSE").Value <> "G" Or rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0) Then
                    Me.bSigner.Enabled = False
                End If
                ' For a cancelled invoice the button always becomes enabled, and its caption
                ' depends on the manual-treatment flags.
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    If rsfse.Fields("SDES_TRAITEMAN").Value Then
                        Me.bDelete.Text = "Imprimer la facture"
                        Me.bDelete.Enabled = True
                    ElseIf rsfse.Fields("SDES_ATRAITERMAN").Value Then
                        Me.bDelete.Text = "Traitement manuel de la facture"
                        Me.bDelete.Enabled = True
                    Else
                        Me.bDelete.Text = "Restaurer la facture"
                        Me.bDelete.Enabled = True
                    End If
                Else
                    If rsfse.Fields("SDES_FSE_SIGNEE").Value Then
                        ' A signed invoice with an ARL but not accepted, in a batch that
                        ' getEtatLot reports as ETATLOT_ARLRECU, is offered manual treatment.
                        ' Otherwise the caption changes but the enabled state is left as set
                        ' above.
                        If rsfse.Fields("SDES_ARL").Value And Not rsfse.Fields("SDES_ACCEPTEE").Value And getEtatLot(rsfse.Fields("sdes_no_lot").Value) = EtatLot.ETATLOT_ARLRECU Then
                            Me.bDelete.Text = "Traitement manuel de la facture"
                            Me.bDelete.Enabled = True
                        Else
                            Me.bDelete.Text = "Annuler la facture"
                        End If
                    Else
                        Me.bDelete.Text = "Supprimer la facture"
                    End If
                End If

            End If

            ' With no whole row selected, the per-record actions are switched off whatever the
            ' checks above decided.
            If ListeFS.SelectedRows.Count = 0 Then
                bSigner.Enabled = False
                bDelete.Enabled = False
                bARL.Enabled = False
                bImpARL.Enabled = False
            End If

            iRowMax = Me.ListeFS.Rows.Count - 1

            ' When no eighth cell reads "Oui", the loop ends with j equal to Rows.Count. For
            ' example, three rows give j = 3, and an empty grid skips the loop with j = 0.
            For j = 0 To iRowMax
                If Me.ListeFS.Rows(j).Cells(7).Value = "Oui" Then
                    Exit For
                End If
            Next j

            If j < Me.ListeFS.Rows.Count Then
                Me.bEnvoi.Enabled = True
                Me.bTrans.Enabled = True
            Else
                Me.bEnvoi.Enabled = False
                Me.bTrans.Enabled = False
            End If

        Else

            'TLA
            On Error GoTo ErrHand2
            Me.bTLA3.Enabled = True
            Me.bTLA4.Enabled = True
            Me.bTLA5.Enabled = True
            Me.bTLA6.Enabled = True
            Me.bTLA8.Enabled = True

            If bClickOnListe Then
                If (rsfse.EOF And rsfse.BOF) Then Exit Sub
                i_index = Me.ListeFS.SelectedCells(0).OwningRow.Index
                rsfse.FindFirst("SDES_CODE = " & Format(Val(Me.ListeFS.Rows(i_index).Cells(0).Value), "0"))

                ' bTLA8 is enabled only when the TLA state, read through NullDonneZero, is 0.
                If NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then
                    Me.bTLA8.Enabled = True
                Else
                    Me.bTLA8.Enabled = False
                End If
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    Me.bTLA8.Text = "Restaurer la facture"
                    Me.bTLA8.Enabled = True
                Else
                    Me.bTLA8.Text = "Annuler la facture"
                End If
            Else
                ' Without a click on the list there is no positioned record, so bTLA8 stays off.
                Me.bTLA8.Enabled = False
            End If

            If Me.ListeFS.SelectedRows.Count = 0 Then
                Me.bTLA8.Enabled = False
            End If

            iRowMax = Me.ListeFS.Rows.Count - 1
            For j = 0 To iRowMax
                If Me.ListeFS.Rows(j).Cells(7).Value = "Oui" Then
                    Exit For
                End If
            Next j
            ' S'il n' y a rien qui part chez TLA, c'est inutile d'autoriser les fonctions  10, 12/70, 40/70 et 60/70
            If j >= Me.ListeFS.Rows.Count Then
                Me.bTLA4.Enabled = False
                Me.bTLA6.Enabled = False
            End If
            ' Index 0 means no practitioner; the practitioner of the entry one lower is asked.
            If comboPrat.SelectedIndex > 0 Then
                ' A result of 0 disables bTLA3 and bTLA4, and a result of 1 disables only bTLA4;
                ' both enable bTLA5. Any other result, 2 included, leaves the buttons unchanged.
                Select Case TLAmod.TLA_FonctionsAutorisees(getIdentPraticien(comboPrat.SelectedIndex - 1), False, False)
                Case 2 ' Rien
                Case 0 'All
                    Me.bTLA3.Enabled = False
                    Me.bTLA4.Enabled = False
                    Me.bTLA5.Enabled = True
                Case 1 'All except 40 and 43
                    Me.bTLA4.Enabled = False
                    Me.bTLA5.Enabled = True
                End Select
            Else
                Me.bTLA3.Enabled = False
                Me.bTLA4.Enabled = False
                Me.bTLA5.Enabled = False
                Me.bTLA6.Enabled = False
            End If
        End If
        ' Keeps normal flow from falling into the error handlers below.
        Exit Sub
ErrHand:
        Me.bAuto.Enabled = False
        Me.bRien.Enabled = False
        Me.bSigner.Enabled = False
        Me.bEnvoi.Enabled = False
        Me.bTrans.Enabled = False
        Me.bARL.Enabled = False
        Me.bImpARL.Enabled = False
        Me.bDelete.Enabled = False
        Exit Sub
' Disables only bTLA4, bTLA6 and bTLA8, so bTLA3 and bTLA5 keep whatever state they had when the
' error occurred.
ErrHand2:
        Me.bTLA4.Enabled = False
        Me.bTLA6.Enabled = False
        Me.bTLA8.Enabled = False
        Exit Sub
    End Sub

End Class
