' Handles the TLA buttons of the SignFSE form: marking every eligible invoice in the ListeFS grid,
' clearing the marks, loading marked invoices into the connected TLA, and running the return-visit
' and beneficiary-unloading procedures for the praticien picked in comboPrat. Grid rows are paired
' with rsfse records by position, since every loop moves rsfse one record per row, so row i must
' be the i-th record of rsfse. The praticien record is reached by moving rsPraticien to
' comboPrat.SelectedIndex - 1, so combo index 0 runs no TLA operation. typeTLA is set by the load
' handler and read by the select-all and return-visit handlers. Loading copies stored signed
' blocks into the TLA and appends the blocks returned by FISISV_RecupStruct to stockage_fse.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Marks "Oui" in column 7 with a green background for each record whose SDES_ETAT_TLA is 0 and
	''' SDES_ANNULEE is not set. Records are not removed from the grid; the row counter simply
	''' advances with rsfse.
	''' </summary>
	Private Sub bTLA1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA1.Click
		'"Tout sélectionner"
		Dim comptefse As Short

		' BOF and EOF both true means an empty recordset, where MoveFirst would raise an error.
		If rsfse.EOF And rsfse.BOF Then PositionnerBoutons(False) : Exit Sub

		rsfse.MoveFirst()

		comptefse = 0
		Do While Not rsfse.EOF
			If NullDonneZero(rsfse.Fields("SDES_ETAT_TLA")) = 0 And Not rsfse.Fields("SDES_ANNULEE").Value Then
				' With a 1.30 TLA, a type 1 record whose DRE number is 0 is marked, while a type 2
				' record or one with DRE number 57 stays unmarked.
				If typeTLA = eConfigTLA.eConfigTLA_130 Then
					If (rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0) Then
						ListeFS.Rows(comptefse).Cells(7).Value = "Oui"
						ListeFS.Rows(comptefse).Cells(7).Style.BackColor = Color.LightGreen
					End If
				Else
					ListeFS.Rows(comptefse).Cells(7).Value = "Oui"
					ListeFS.Rows(comptefse).Cells(7).Style.BackColor = Color.LightGreen
				End If
			End If


			rsfse.MoveNext()
			' The counter advances for skipped records too, keeping row index and record position
			' equal.
			comptefse = comptefse + 1
		Loop

		' Only the grid highlight is cleared; the "Oui" marks in column 7 stay.
		ListeFS.ClearSelection()

		PositionnerBoutons(False)
	End Sub

	''' <summary>
	''' Reuses the bRien handler, passing bRien as sender.
	''' </summary>
	Private Sub bTLA2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA2.Click
		'"Aucune"
		bRien_Click(bRien, New System.EventArgs())

	End Sub

	''' <summary>
	''' Checks the CPS and the TLA rights, asks for confirmation, runs TLA_RetourVisite for the
	''' chosen praticien and reloads the grid.
	''' </summary>
	Private Sub bTLA3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA3.Click

		'"RETOUR VISITE"
		Dim ss, identtla, S As String
		Dim rs As DAO.Recordset
		Dim codeiv As Short

		Dim resultatechangecps As Short

		IdentTLAconnecte = Nothing

		bTLA1.Enabled = False
		bTLA2.Enabled = False
		bTLA3.Enabled = False
		bTLA5.Enabled = False
		bTLA7.Enabled = False

		If comboPrat.SelectedIndex > 0 Then

			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

			rsPraticien.MoveFirst()
			' Combo index 3 gives MoveFirst then Move(2), the third praticien record.
			rsPraticien.Move(comboPrat.SelectedIndex - 1)
			'On revérifie lidentifiant du praticien courant dans lequel on se trouve
			rs = bdd.OpenRecordset("select * from praticien where idps = " & CStr(identtableprat), DAO.RecordsetTypeEnum.dbOpenSnapshot)


			' rs is opened just before this point, so every early exit below closes it before
			' PositionnerBoutons and Exit Sub.
			resultatechangecps = EchangeCPSok()
			' Only -1 and -2 abort; any other result continues.
			Select Case resultatechangecps
				Case -1
					MsgBox("Vous devez insérer votre CPS avant de lancer ce traitement", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
					rs.Close()
					rs = Nothing
					PositionnerBoutons(False)
					Exit Sub
				Case -2
					MsgBox("Impossible de prendre en compte le changement de CPS :" & vbNewLine & "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
					rs.Close()
					rs = Nothing
					PositionnerBoutons(False)
					Exit Sub
			End Select

			'V1.16 : on vérifie que le TLA permet de lire le praticien courant
			If TLA_FonctionsAutorisees(rsPraticien.Fields("idps").Value, True, True) < 1 Then
				' Reached when the rights check for the combo praticien returns less than 1;
				' loading in bTLA4 demands at least 2.
				MsgBox("Le TLA connecté ne permet pas d'effectuer cette opération.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
				rs.Close()
				rs = Nothing
				PositionnerBoutons(False)
				Exit Sub
			End If
			'Sauf si v1.3x, on vérifie que le praticien connecté permet d'accéder aux données du praticien demandé
			If TLA_FonctionsAutorisees(rs.Fields("idps").Value, False, True) = 2 Then
				' The second rights check uses the praticien from identtableprat through rs; a
				' result of 2 only warns, and only for a 1.30 TLA, where No aborts.
				If typeTLA = eConfigTLA.eConfigTLA_130 Then
					ss = "ATTENTION : le TLA connecté est en version 1.3x" & vbNewLine & vbNewLine
					ss = ss & "Si votre TLA contient des FSE partiellement sécurisées," & vbNewLine
					ss = ss & "elles ne pourront pas être déchargées et risquent d'être" & vbNewLine
					ss = ss & "rechargées de nouveau dans le TLA." & vbNewLine & vbNewLine
					ss = ss & "Vous devez certifier entièrement ces FSE sur le TLA" & vbNewLine
					ss = ss & "en mode 'déconnecté' avant de continuer." & vbNewLine & vbNewLine
					ss = ss & "Voulez-vous continuer ?"
					If MsgBox(ss, vbQuestion + vbYesNo, "TransCAM") = vbNo Then
						rs.Close()
						rs = Nothing
						PositionnerBoutons(False)
						Exit Sub
					End If
				End If
			End If
			rs.Close()
			rs = Nothing

			identtla = TLA_RecupererNoSerie() 'on récupère le numéro de série du TLA
			S = "Voulez-vous commencer la procédure de retour de visite" & vbNewLine & "pour le praticien " & _
					   VB6.GetItemString(comboPrat, comboPrat.SelectedIndex) & " ?" & vbNewLine & vbNewLine & "Numéro de série du TLA connecté : " & identtla
			' vbDefaultButton2 makes No the default answer, so pressing Enter does not start the
			' procedure.
			If MsgBox(S, vbYesNo + vbQuestion + vbDefaultButton2, "TransCAM") = vbYes Then
				' The second argument joins noidentfac and cleidentfac into one string.
				TLA_RetourVisite(rsPraticien.Fields("idps").Value, CStr(rsPraticien.Fields("noidentfac").Value & rsPraticien.Fields("cleidentfac").Value), identtla, True)
				bSelectChange = 0
				' bSelectChange is reset to 0 first; LoadFS refills the grid so rows and rsfse
				' line up again.
				LoadFS()
				ListeFS.ClearSelection()
			End If
			Cursor.Current = System.Windows.Forms.Cursors.Default
		Else
			Cursor.Current = System.Windows.Forms.Cursors.Default
		End If

		PositionnerBoutons(False)

	End Sub

	''' <summary>
	''' Loads each row marked "Oui" into the TLA, first rejecting DRE rows for a 1.30 TLA, then
	''' sending stored signed blocks and recording TLA state, serial and load count on success. This
	''' handler does not call PositionnerBoutons.
	''' </summary>
	Private Sub bTLA4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA4.Click
		'"CHARGER UN TLA"
		Dim valeurchamp As Integer
		Dim parcoursfse As Integer
		Dim res As Integer
		Dim buffer, identtla As String
		Dim val0, val1, val2 As DAO.Recordset
		Dim groupesv As New GroupeSV

		' Starting at Nothing lets the checks after the loop tell whether val1 and val2 are still
		' open.
		val0 = Nothing
		val1 = Nothing
		val2 = Nothing

		IdentTLAconnecte = Nothing

		bTLA4.Enabled = False
		bTLA6.Enabled = False

		' DoEvents lets the disabled buttons repaint before the long TLA calls.
		System.Windows.Forms.Application.DoEvents()


		rsfse.MoveFirst() 'on remet le pointeur au début des factures

		If comboPrat.SelectedIndex > 0 Then

			rsPraticien.MoveFirst()
			rsPraticien.Move(comboPrat.SelectedIndex - 1)

			valeurchamp = TLA_IdentifierCourant()
			' typeTLA is form state; bTLA1 and bTLA3 later read the value set here.
			typeTLA = TLA_ConfigTLA(valeurchamp) 'on teste le type de TLA : 1.30+ ?

			If typeTLA = eConfigTLA.eConfigTLA_130 Then
				For parcoursfse = 0 To ListeFS.Rows.Count - 1 Step 1 'on scanne les factures choisies
					If ListeFS.Rows(parcoursfse).Cells(7).Value = "Oui" Then 'pour chaque facture  sélectionnée
						' A marked row that is type 2, or carries a DRE number, cancels the whole
						' load before anything is sent.
						If rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 Or NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then 'l'électeur a choisi une DRE
							MsgBox("Le TLA connecté est un TLA 1.3x et ne permet pas de charger des DRE." & vbNewLine & vbNewLine & "Vous devez désélectionner les FSE+DRE et les DRE seules pour effectuer le chargement.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
							Exit Sub
						End If
					End If
					rsfse.MoveNext()
				Next
				' Rewinds because the first pass moved rsfse once per row.
				rsfse.MoveFirst() 'on remet le pointeur au début de la table des factures
			End If
			If TLA_FonctionsAutorisees(rsPraticien.Fields("idps").Value, True, True) < 2 Then
				MsgBox("Le TLA connecté ne permet pas d'effectuer cette opération.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
				Exit Sub
			End If

			identtla = TLA_RecupererNoSerie() 'on récupère le numéro de série du TLA
			' An empty serial aborts, since it would be written into SDES_NO_SERIE_TLA.
			If Len(identtla) = 0 Then MsgBox("Impossible d'effectuer cette opération : une erreur s'est produite pendant la lecture du numéro de série du TLA.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM") : Exit Sub
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			For parcoursfse = 0 To ListeFS.Rows.Count - 1 Step 1 'on scanne les factures choisies
				If ListeFS.Rows(parcoursfse).Cells(7).Value = "Oui" Then 'pour chaque facture  sélectionnée
					'chargement des DRE associées G_resVitale

					If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then 'si l'ASSURE a demand'e la cr'ation d'une DRE+FSE

						' val0 holds the signed blocks of this invoice, val1 the associated DRE
						' record and val2 that DRE's signed blocks, all ordered by sfse_code.
						val0 = base_envoi.OpenRecordset("select * from stockage_fse" & _
										 " where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & _
										 " and sfse_signee = true order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)
						val1 = base_envoi.OpenRecordset("select * from stockage_des" & _
										 " where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
						val2 = base_envoi.OpenRecordset("select * from stockage_fse" & _
										 " where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value & _
										 " and sfse_signee = true  order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)


						' If any of the three is empty nothing is sent, but the three recordsets
						' are still closed below.
						If Not val0.EOF And Not val2.EOF And Not val1.EOF Then


							' The entry zone receives the invoice block first, then the DRE block,
							' before the single load call.
							res = FISISV_TLA_CommencerZoneEntree
							groupesv.SupprimerChamps()
							groupesv.Buffer = val0.Fields("SFSE_SSVBLOC").Value
							res = FISISV_TLA_CompleterZoneEntree(groupesv.Buffer, groupesv.Taillebuffer)
							groupesv.SupprimerChamps()
							groupesv.Buffer = val2.Fields("SFSE_SSVBLOC").Value
							res = FISISV_TLA_CompleterZoneEntree(groupesv.Buffer, groupesv.Taillebuffer)

							' In replacement mode the emitter sent is identremplacant joined with
							' cleidentremplacant instead of SDES_NO_EMETTEUR.
							If moderemplacement Then
								res = FISISV_TLA_ChargerFacturesPdT(G_resVitale, identremplacant & cleidentremplacant)
							Else
								res = FISISV_TLA_ChargerFacturesPdT(G_resVitale, rsfse.Fields("SDES_NO_EMETTEUR").Value)
							End If

							TrapSSVError(res)
							Wait(tempsattentelongapreslecteur)
							If res = 0 Then 'pas d'erreur: on procède à la mise à jour de la FSE
								'scanner de FSE

								rsfse.Edit()
								' State 1 is what excludes the record from later select-all passes
								' in bTLA1.
								rsfse.Fields("SDES_ETAT_TLA").Value = 1
								rsfse.Fields("SDES_NO_SERIE_TLA").Value = identtla
								rsfse.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) + 1

								' The buffer is pre-filled with 32000 spaces for
								' FISISV_RecupStruct to write into; Trim strips the unused padding
								' before storage.
								buffer = New String(" "c, 32000)
								res = FISISV_RecupStruct(0, buffer, 32000)

								' Index 0 retrieves the invoice structure; a new signed row is
								' appended only when the call returns 156, yet the invoice state
								' is saved either way.
								If res = 156 Then
									val0.AddNew()
									val0.Fields("SFSE_CODE_STOCK").Value = rsfse.Fields("SDES_CODE").Value
									val0.Fields("SFSE_SIGNEE").Value = True
									val0.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
									val0.Update(, False)
								End If
								rsfse.Update(, False)

								'DRE
								val1.Edit() 'on rappele val1
								val1.Fields("SDES_ETAT_TLA").Value = 1
								val1.Fields("SDES_NO_SERIE_TLA").Value = identtla
								val1.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(val1.Fields("SDES_NB_CHARG_TLA")) + 1

								buffer = New String(" "c, 32000)
								res = FISISV_RecupStruct(1, buffer, 32000)

								' Index 1 retrieves the DRE structure; its row goes through val0
								' but carries the DRE's SDES_CODE.
								If res = 166 Then
									val0.AddNew()
									val0.Fields("SFSE_CODE_STOCK").Value = val1.Fields("SDES_CODE").Value
									val0.Fields("SFSE_SIGNEE").Value = True
									val0.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
									val0.Update(, False)
								End If

								val1.Update(, False)
							End If

						End If
						val0.Close()
						val0 = Nothing
						val1.Close()
						val1 = Nothing
						val2.Close()
						val2 = Nothing

					ElseIf (rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0) _
						Or _
						(rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 And NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) = 0) _
						Then

						' Simple invoice or simple DRE: only its own signed blocks are read.
						val0 = base_envoi.OpenRecordset("select * from stockage_fse" & _
											 " where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & _
											 " and sfse_signee = true order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)


						If Not val0.EOF Then
							'cas ordinaire
							'on charge que les factures simples et les factures + DRE associ'es
							'on ne charge pas les 'CESSION' . Elles n'auraient pas de sens

							'lecture de la facture normale

							groupesv.SupprimerChamps()
							groupesv.Buffer = val0.Fields("SFSE_SSVBLOC").Value

							res = FISISV_TLA_CommencerZoneEntree
							res = FISISV_TLA_CompleterZoneEntree(groupesv.Buffer, groupesv.Taillebuffer)

							' Unlike the FSE+DRE branch, moderemplacement is not consulted here.
							res = FISISV_TLA_ChargerFacturesPdT(G_resVitale, rsfse.Fields("SDES_NO_EMETTEUR").Value)

							TrapSSVError(res)
							If res = 0 Then

								buffer = New String(" "c, 32000)
								res = FISISV_RecupStruct(0, buffer, 32000)

								' Here the record state changes only when retrieval returns 156 or
								' 166, so a failed retrieval leaves the invoice unmarked as
								' loaded.
								If res = 156 Or res = 166 Then

									rsfse.Edit()
									rsfse.Fields("SDES_ETAT_TLA").Value = 1
									rsfse.Fields("SDES_NO_SERIE_TLA").Value = identtla
									rsfse.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) + 1

									val0.AddNew()
									val0.Fields("SFSE_CODE_STOCK").Value = rsfse.Fields("SDES_CODE").Value
									val0.Fields("SFSE_SIGNEE").Value = True
									val0.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
									val0.Update(, False)
									rsfse.Update(, False)
								End If
							End If

						End If
						val0.Close()
						val0 = Nothing
					End If
				End If
				' rsfse moves for every row, marked or not, to keep position alignment.
				rsfse.MoveNext()
			Next

			If Not val1 Is Nothing Then
				val1.Close()
				val1 = Nothing
			End If
			If Not val2 Is Nothing Then
				val2.Close()
				val2 = Nothing
			End If
			Me.Cursor = System.Windows.Forms.Cursors.Default

			' A 1.30 TLA always gets this warning after the loop.
			If typeTLA = eConfigTLA.eConfigTLA_130 Then
				MsgBox("ATTENTION : Le TLA connecté est un TLA 1.3x : " & vbNewLine & vbNewLine & "Le chargement s'est effectué correctement mais certaines données confidentielles n'ont pas pu être chiffrées.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
			End If

			' Sets bSelectChange to -1, whereas the other procedures reset it to 0.
			bSelectChange = -1
		End If

	End Sub

	''' <summary>
	''' Follows the same steps as bTLA3 without the TLA rights checks or the wait cursor, then calls
	''' TLA_DechargementBeneficiaires and reloads the grid.
	''' </summary>
	Private Sub bTLA5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA5.Click

		'"DECHARGER LES BENEFICIAIRES"
		Dim ss, identtla, S As String
		Dim codeiv As Short

		Dim resultatechangecps As Short

		IdentTLAconnecte = Nothing

		bTLA1.Enabled = False
		bTLA2.Enabled = False
		bTLA3.Enabled = False
		bTLA5.Enabled = False
		bTLA7.Enabled = False

		If comboPrat.SelectedIndex > 0 Then

			rsPraticien.MoveFirst()
			rsPraticien.Move(comboPrat.SelectedIndex - 1)

			resultatechangecps = EchangeCPSok()
			Select Case resultatechangecps
				Case -1
					MsgBox("Vous devez insérer votre CPS avant de lancer ce traitement", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
					PositionnerBoutons(False)
					Exit Sub
				Case -2
					MsgBox("Impossible de prendre en compte le changement de CPS :" & vbNewLine & "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "TransCAM")
					PositionnerBoutons(False)
					Exit Sub
			End Select

			' Label for the confirmation text: name, first name and noidentfac in parentheses.
			S = CStr(rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")")

			identtla = TLA_RecupererNoSerie() 'on récupère le numéro de série du TLA
			ss = "Voulez-vous commencer la procédure de déchargement des bénéficiaires" & vbNewLine & "pour le praticien " & S & " ?" & vbNewLine & vbNewLine & "Numéro de série du TLA connecté : " & identtla
			' No is the default button, as in bTLA3.
			If MsgBox(ss, vbYesNo + vbQuestion + vbDefaultButton2, "TransCAM") = vbYes Then

				Call TLA_DechargementBeneficiaires(rsPraticien.Fields("idps").Value, CStr(rsPraticien.Fields("noidentfac").Value & rsPraticien.Fields("cleidentfac").Value), identtla, True)

				bSelectChange = 0
				LoadFS()
				ListeFS.ClearSelection()
				PositionnerBoutons(False)

			End If

			' Only the cursor is reset here; PositionnerBoutons runs again below for every path,
			' including combo index 0.
			Cursor.Current = System.Windows.Forms.Cursors.Default
		End If

		PositionnerBoutons(False)

	End Sub

End Class
