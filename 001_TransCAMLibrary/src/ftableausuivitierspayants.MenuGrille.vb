' Handles mouse-down on the Listefs grid. A click first makes the clicked cell current. A right
' click then rebuilds and shows ContextMenugrille. Its items depend on the background colours of
' cells 6 to 9, a tooltip on cell 8, and the claim-report state for the row's invoice. Any other
' button fills the detail panels for that invoice. The claim-report checks run only after
' rapportDeReclamationDisponible(nfact) has been called for the same invoice.
Imports TransCAM_Library.RapportDeReclamation
Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    Private Sub Listefs_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Listefs.CellMouseDown
        Dim nfact As Integer
        ' Row index -1 is the column header, so header clicks do nothing at all.
        If (e.RowIndex <> -1) Then
            ' A column index of -1 means the row header was clicked. The current cell then stays
            ' as it was, but the menu or detail loading still goes ahead.
            If e.ColumnIndex <> -1 Then Listefs.CurrentCell = Me.Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex())

            If e.Button = MouseButtons.Right Then

                ' The menu is cleared and rebuilt on every right click, so it only ever offers
                ' actions for the clicked row. "Visualiser la facture" always comes first.
                ContextMenugrille.Items.Clear()
                ContextMenugrille.Items.Add("Visualiser la facture", Nothing, AddressOf visufacture)
                ' Settling is offered when cell 6, 7 or 9 is pink or coral. Cell 8 plays no part
                ' in this test.
                If Me.Listefs.Rows(e.RowIndex).Cells(6).Style.BackColor = ColorLightPink Or Me.Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = ColorLightPink Or Me.Listefs.Rows(e.RowIndex).Cells(9).Style.BackColor = ColorLightPink _
                    Or Me.Listefs.Rows(e.RowIndex).Cells(6).Style.BackColor = colorlightcoral Or Me.Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = colorlightcoral Or Me.Listefs.Rows(e.RowIndex).Cells(9).Style.BackColor = colorlightcoral Then
                    ContextMenugrille.Items.Add("Solder la facture", Nothing, AddressOf solderfacture)
                End If
                ' Clicking column 7 can only add the AMO item, and clicking column 8 only the AMC
                ' item. Any other column tests cells 7 and 8 separately, so it may add both items.
                Select Case e.ColumnIndex
                    Case = 7
                        If (Me.Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = ColorLightPink) Or (Me.Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = colorlightcoral) Then
                            ContextMenugrille.Items.Add("Forcer la part AMO à payée", Nothing, AddressOf forceramopayee)
                        End If
                    Case = 8
                        ' Besides pink or coral, the AMC item also appears when cell 7 is green
                        ' and cell 8's tooltip equals this exact text.
                        If (Me.Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = ColorLightPink) Or (Me.Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = colorlightcoral) Or (Me.Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = colorlightgreen And (Me.Listefs.Rows(e.RowIndex).Cells(8).ToolTipText = "En attente de règlement COMP")) Then
                            ContextMenugrille.Items.Add("Forcer la part AMC à payée", Nothing, AddressOf forceramopayee)
                        End If
                    Case Else
                        If (Me.Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = ColorLightPink) Or (Me.Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = colorlightcoral) Then
                            ContextMenugrille.Items.Add("Forcer la part AMO à payée", Nothing, AddressOf forceramopayee)
                        End If
                        If (Me.Listefs.Rows(e.RowIndex).Cells(8).Style.BackColor = ColorLightPink) Or (Me.Listefs.Rows(e.RowIndex).Cells(8).Style.BackColor = colorlightcoral) Then
                            ContextMenugrille.Items.Add("Forcer la part AMC à payée", Nothing, AddressOf forceramopayee)
                        End If
                End Select
                ' The claim-report items are only considered when grilledonnefacture succeeds for
                ' the row. nfact is used as the invoice number afterwards.
                If grilledonnefacture(Listefs, e.RowIndex, nfact) Then
                    'Verification existance rapport de réclamation
                    rapportDeReclamationDisponible(nfact)
                    selectionEstGestionUnique = estGestionUnique(nfact)
                    'Menu d'envoie des rapports de reclamation
                    If rapportDeReclamationAmoGUDisponible() Then
                        If typeErreurAmo <> RapportDeReclamation.typeErreurPourReclamation.Succes And e.ColumnIndex = 7 Then
                            ContextMenugrille.Items.Add("Envoyer un rapport de réclamation pour la part AMO", Nothing, AddressOf envoyerRapportReclamationAMO)
                        End If
                        ' This AMC check sits inside the AMO availability test. So no AMC report
                        ' item can appear when the AMO report is unavailable.
                        If rapportDeReclamationAmcDisponible() Then
                            If typeErreurAmc <> RapportDeReclamation.typeErreurPourReclamation.Succes And e.ColumnIndex = 8 Then
                                ContextMenugrille.Items.Add("Envoyer un rapport de réclamation pour la part AMC", Nothing, AddressOf envoyerRapportReclamationAMC)
                            End If
                        End If

                        ' With single management, one non-Succes part is enough for the combined
                        ' item. Otherwise both parts must be non-Succes and the AMC report must
                        ' also be available. For example, AMO in error with AMC Succes shows the
                        ' combined item only in single management.
                        If selectionEstGestionUnique Then
                            If (typeErreurAmo <> RapportDeReclamation.typeErreurPourReclamation.Succes Or typeErreurAmc <> RapportDeReclamation.typeErreurPourReclamation.Succes) And (e.ColumnIndex = 7 Or e.ColumnIndex = 8) Then
                                ContextMenugrille.Items.Add("Envoyer un rapport de réclamation pour les parts AMO et AMC", Nothing, AddressOf envoyerRapportReclamationAMOetAMC)
                            End If
                        Else
                            If typeErreurAmo <> RapportDeReclamation.typeErreurPourReclamation.Succes And typeErreurAmc <> RapportDeReclamation.typeErreurPourReclamation.Succes And (e.ColumnIndex = 7 Or e.ColumnIndex = 8) Then
                                If rapportDeReclamationAmcDisponible() Then
                                    ContextMenugrille.Items.Add("Envoyer un rapport de réclamation pour les parts AMO et AMC", Nothing, AddressOf envoyerRapportReclamationAMOetAMC)
                                End If
                            End If
                        End If
                    End If

                End If
                ' The menu opens at the screen pointer position, even when it holds only the view
                ' item.
                ContextMenugrille.Show(Cursor.Position)
            Else
                ' Any non-right click refreshes the detail lists. Rows that give no invoice leave
                ' them unchanged.
                If grilledonnefacture(Listefs, e.RowIndex, nfact) Then
                    remplirreglements(nfact)
                    remplirrejets(nfact)
                    remplirnonrapproches(Listefs.Rows(e.RowIndex).Cells(4).Value)
                    ' Cells 4 and 2 are passed as raw cell values, without any conversion.
                    rempliroperationsponctuelles(Listefs.Rows(e.RowIndex).Cells(4).Value, Listefs, Listefs.Rows(e.RowIndex).Cells(2).Value)
                    'Verification existance rapport de réclamation
                    remplirRapportDeReclamation(nfact)
                End If

            End If
        End If
    End Sub

End Class
