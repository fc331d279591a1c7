Option Compare Text

Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form
	
	Public Sub LoadPraticien()
		Dim sRequest As String
        Dim nbPrat As Short

        comboPrat.Items.Clear()
        ' "(Tous)" holds index 0, so practitioner n in the list is at combo index n.
        comboPrat.Items.Add("(Tous)")
        comboPrat.SelectedIndex = 0
		
		nbPrat = 0
		sRequest = "SELECT nomps, prenomps, idps, noidentnat, noidentfac, cleidentfac  From praticien ORDER BY nomps, prenomps;"
        rsPraticien = bdd.OpenRecordset(sRequest, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        While Not rsPraticien.EOF
            comboPrat.Items.Add(rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")")
            ' Incremented before the comparison so the index matches the item just added.
            nbPrat += 1
            ' A nonzero PraticienDef setting wins over the practitioner on the card; with no match
            ' the combo stays on "(Tous)".
            If lDefaultPrat Then
                If rsPraticien.Fields("idps").Value = lDefaultPrat Then
                    comboPrat.SelectedIndex = nbPrat
                End If
            Else
                If rsPraticien.Fields("idps").Value = vbcartecps.identtableprat Then
                    comboPrat.SelectedIndex = nbPrat
                End If
            End If
            rsPraticien.MoveNext()
        End While
        bSelectChange = 0
        ' The timer reloads only once bSelectChange becomes nonzero.
        Timer1.Enabled = True
		
	End Sub
	
	
	Private Sub ListeFS_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListeFS.CellClick
		Dim i, iRow As Short
		Dim sType As String
		Dim idx As Integer
		
		On Error GoTo L0
		' Header clicks come with RowIndex -1 and are ignored.
		If ListeFS.SelectedCells.Count = 0 Or e.RowIndex = -1 Then
            Exit Sub
        End If
		
		' Only column 7 toggles the selection; a click elsewhere just selects the whole row and
		' updates the buttons.
		If e.ColumnIndex <> 7 Then
			ListeFS.SelectedCells.Item(0).OwningRow.Selected = True
			' Positionner les boutons selon la situation
			i = ListeFS.SelectedRows.Count
            PositionnerBoutons(True)
			Exit Sub
		End If
		
		idx = ListeFS.SelectedCells.Item(0).OwningRow.Index
		idx = e.RowIndex
		iRow = idx
		
		' The loop runs once, over the clicked row only.
		For i = iRow To iRow
			rsfse.MoveFirst()
			' sType stays "NO_UPDATE" when the click changes nothing, so the linked claim below is
			' left as it is.
			sType = "NO_UPDATE"
			'' recherche du code FSE
            rsfse.FindFirst("SDES_CODE=" & Val(ListeFS.Rows(i).Cells(0).Value))
			' The transmission deadline is checked only when deselecting, outside the TLA tab, and
			' only when the autorisejc setting is not 1.
			If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
				If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
                    If GetPrivateProfileint("signfse", "autorisejc", 0, tcecini) = 1 Then
                        ' Pas de délais pour les feuilles d'honoraires
                    Else
                        ' A claim without a readable date can always be deselected.
                        If IsDate(rsfse.Fields("SDES_DATFSE").Value) Then
                            ' afficher le délai à ne pas dépasser en jour.
                            ' TP =8 jours   , Non TP =3 jours
                            If videsinull(rsfse.Fields("SDES_TPAMO")) = "O" Then ''O/N
                                ' DateDiff counts calendar-day boundaries. A claim dated 10 days
                                ' ago gives 10 > 8 and stays selected; at exactly 8 days it can
                                ' still be removed.
                                If DateDiff(DateInterval.Day, CDate(rsfse.Fields("SDES_DATFSE").Value), Now) > 8 Then
                                    MsgBox("Délai de transmission atteint (8 jours pour les feuilles en Tiers payant)" & vbLf & vbCr & "Vous ne pouvez plus désélectionner cette Facture.")
                                    Exit Sub
                                End If
                            Else
                                ' Same rule with a 3-day limit: 4 days old is refused, 3 days is
                                ' allowed.
                                If DateDiff(DateInterval.Day, CDate(rsfse.Fields("SDES_DATFSE").Value), Now) > 3 Then
                                    MsgBox("Délai de transmission atteint (3 jours pour les feuilles en HORS Tiers payant)" & vbLf & vbCr & "Vous ne pouvez plus désélectionner cette Facture.")
                                    Exit Sub
                                End If

                            End If
                        End If
                    End If
                End If
			End If
			'Traitement des Pdts
			If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
                ListeFS.Rows(i).Cells(7).Value = ""
                sType = ""
                ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGray
            Else
                ' On the TLA tab only claims whose SDES_ETAT_TLA is zero can be selected.
                If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) <> 0 And NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then
                    ' SIGNATURE DES FSE POUR l'ALD TLA --> Est-ce une FSE +DRE ou une DRE Seule 
                    ' verif que le TLA permette de signer des DRE ( DRE et FSE+DRE)
                    '   - Si TLA S1.30/40 ça passe:
                    '       - FSE+Dre & FSE Signée & Autre Type de Facture
                    '       - Dre & Autre Type de Facture (pour dre seule il ne doit pas y avoir d'autres type de facture! Gérer avec signfsebat)
                    '   - Si TLA 1.30 ..on ne signe que les factures FSE Simples (sans DRE Associée):
                    '       - FSe & Autre Type de Facture (pour fse seule il ne doit pas y avoir d'autres type de facture! Gérer avec signfsebat)
                    If typeTLA = eConfigTLA.eConfigTLA_130 Then
                        ' si le TLA es Un TLA 1.30 ( FSE V4.3) on ne signe pas les dre)
                        If rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value = 0 Then
                            ListeFS.Rows(i).Cells(7).Value = "Oui"
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                            sType = "Oui"
                        Else
                            ' A 1.3x terminal takes only invoices of type 1 with no associated
                            ' DRE; anything else is refused and stays unselected.
                            MsgBox("Le TLA connecté est un TLA 1.3x et ne permet pas de charger des DRE." & vbCrLf & vbCrLf & "Vous ne pouvez pas sélectionner les FSE+DRE ou les DRE seules.", MsgBoxStyle.Exclamation, "TransCAM")
                            ListeFS.Rows(i).Cells(7).Value = ""
                            sType = ""
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGray
                        End If
                    Else
                        ' si le TLA n'est pas un TLA 1.30 , ( FSE V4.4 ou 4.5) , alors
                        ' on accepte la selection des FSE+DRE OU des FSE ou des DRE
                        If Not rsfse.Fields("SDES_ANNULEE").Value Then
                            ListeFS.Rows(i).Cells(7).Value = "Oui"
                            sType = "Oui"
                            ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                        End If
                    End If
                ElseIf rsfse.Fields("SDES_FSE_SIGNEE").Value And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
                    '' Pas de selection des archives pour les DRE en TLA 1.40 temps la selection de la FSE associée
                    If rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G" Then
                        ' Outside the TLA tab only claims that are signed, not transmitted, not
                        ' requested and not cancelled, with type E, I, S or G, can be selected;
                        ' otherwise the click does nothing.
                        ListeFS.Rows(i).Cells(7).Value = "Oui"
                        sType = "Oui"
                        ListeFS.Rows(i).Cells(7).Style.BackColor = Color.LightGreen
                    End If
                End If

            End If
            If sType <> "NO_UPDATE" Then
                ' on verifie si il s'agit d'une DRE associée à une FSE , si oui, on met à jour son état 
                ' Dans les CApT ,  les archives ne sont plus affichées , 
                ' Si le code de la FSE associé est != de zéro , alors
                ' on selectionne ou desélectionne la fse associé à la DRE
                Dim nocodefsedr As Integer
                nocodefsedr = 0
                ' When both links are set, the associated FSE takes precedence over the associated
                ' DRE.
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    nocodefsedr = NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE"))
                ElseIf NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                    nocodefsedr = NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE"))
                End If
                If nocodefsedr <> 0 Then
                    'on a trouve une archive associée à la fse
                    rsfse.MoveFirst()
                    ' From here rsfse points at the linked claim, not the clicked one.
                    rsfse.FindFirst("SDES_CODE=" & nocodefsedr)
                    If Not rsfse.NoMatch Then
                        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) <> 0 And NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 Then

                            ' On the TLA tab the linked claim's grid row is taken as its recordset
                            ' position plus one.
                            ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Value = sType
                            If ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Value <> "Oui" Then
                                ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Style.BackColor = Color.LightGray
                            Else
                                ListeFS.Rows(rsfse.AbsolutePosition + 1).Cells(7).Style.BackColor = Color.LightGreen
                            End If
                        Else
                            If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
                                ''Pour les DREs on les selectionne que si la fse associée a été signée et pas transmise
                                '' Pas de selection des archives pour les DRE en TLA 1.40 temps la selection de la FSE associée
                                If rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G" Then
                                    'les archives ne sont plus affichés dans les daps version CAPT
                                    If ListeFS.Rows.Count >= rsfse.AbsolutePosition + 1 Then
                                        ' On the other tab the grid row is the recordset position
                                        ' itself.
                                        ListeFS.Rows(rsfse.AbsolutePosition).Cells(7).Value = sType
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
                End If
            End If
		Next i
		' Clearing the selection keeps the next click from acting on a stale row.
		ListeFS.ClearSelection()
		PositionnerBoutons(False)
		Exit Sub
' Any error ends the click silently, leaving cells as they were at that point.
L0:
	End Sub

	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		' Reloading is done on the timer rather than in the event that set the flag.
		If bSelectChange Then
			ListeFS.ClearSelection()
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadFS()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			ListeFS.ClearSelection()
            PositionnerBoutons(False)
            bSelectChange = 0

            ' Automatic selection runs only after a tab change, and only when iSelectAuto is
            ' nonzero; the tab decides which button's action is used.
            If bTabChanged Then
                bTabChanged = False
                If iSelectAuto <> 0 Then
                    ' Selectionner toutes les cellules concernées par iSelectAuto
                    If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then bAuto_Click(bAuto, New System.EventArgs()) Else bTLA1_Click(bTLA1, New System.EventArgs())
                End If
            End If
            ListeFS.ClearSelection()
            ' LoadOK becomes true after the first completed reload.
            If Not LoadOK Then LoadOK = True
            ModeRechercheLot = False
        End If
    End Sub

	Private Sub Initselect()
		'*********************************************************************************
		If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 And Not pdt_premiereinitok Then
			pdt_premiereinitok = True
			' The integer read from the settings file becomes the CheckState: 0 unchecked, 1
			' checked, 2 indeterminate.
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
		If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) <> 0 And Not tla_premiereinitok Then
			tla_premiereinitok = True
			' The TLA tab uses separate keys with different defaults: only boxes 5 and 6 start
			' checked.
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
        ' Read on every call. 0 means the practitioner on the card is chosen in LoadPraticien.
        lDefaultPrat = GetPrivateProfileint("signfse", "PraticienDef", 0, tcecini)
	End Sub
End Class
