' Lists the outgoing batches (lots) of care sheets from the ENVOI_LOT table in a grid, and lets
' the user send, defer, delete, retransmit, accept, refuse or manually treat them. LoadLot
' rebuilds the grid and the form-level recordset rsListeLot from the filter checkboxes and text
' boxes. PositionnerBoutons enables the buttons that fit the selected lot's ENV_ETAT value. Most
' actions locate the selected lot in rsListeLot and update ENVOI_LOT, often with its stockage_DES
' rows inside a DBEngine transaction, then call LoadLot and PositionnerBoutons(0). Filter edits
' only raise the bSelectChange flag, which Timer1 polls to reload once per tick. Option Compare
' Text makes the file's string equality tests ignore case.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Form-level state: rsListeLot holds the listed lots, opened by LoadLot ordered by ENV_CODE so
''' that grid row i matches record i. bSelectChange is nonzero when the list must be reloaded on the
''' next Timer1 tick.
''' </summary>
Friend Class OutBox
	Inherits System.Windows.Forms.Form
	
	
	' --------------------------------------------------------------------------------------------
	' - Modifications :
	'   xx/xx/2007  ---   Prise en charge du regroupement de feuilles de soins (RSS + LGO)
	Private bSelectChange As Short

	
	' Liste des lots à envoyer
	Private rsListeLot As DAO.Recordset

	''' <summary>
	''' Rolling buffer of the last 10 characters typed in the grid. Listelot_KeyPress matches it
	''' against keyboard commands that change a lot's state without any dialog.
	''' </summary>
	Private ak As String
	
	Private Sub bDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDetail.Click
		' Opens the detail view of the selected lot by reusing the double-click handler, passing
		' column 0 and the selected row's index.
		Listelot_CellDoubleClick(Listelot, New System.Windows.Forms.DataGridViewCellEventArgs(0, Me.Listelot.SelectedRows.Item(0).Index))
	End Sub
	
	Private Sub bDifférer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDifférer.Click
		On Error GoTo noaction
		Dim bClickOnListe As Short
		If Me.Listelot.SelectedRows.Count = 0 Then Exit Sub
		bClickOnListe = Me.Listelot.SelectedRows.Item(0).Index
		' Cell 0 holds text such as "123/45": the lot code, an optional flux letter, a slash, then
		' a lot number. Val stops at the first non-digit, so the search becomes env_code = 123.
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(bClickOnListe).Cells(0).Value), "0"))
		' Toggles only between state 1 (shown as "A envoyer") and state 2 ("Différé"). A lot in
		' any other state is left unchanged, but the list is still reloaded.
		If rsListeLot.Fields("ENV_ETAT").Value = 1 Then
			rsListeLot.Edit()
			rsListeLot.Fields("ENV_ETAT").Value = 2
			rsListeLot.Update()
			Me.Listelot.Rows(bClickOnListe).Cells(3).Value = "A envoyer"
		Else
			If rsListeLot.Fields("ENV_ETAT").Value = 2 Then
				rsListeLot.Edit()
				rsListeLot.Fields("ENV_ETAT").Value = 1
				rsListeLot.Update()
				Me.Listelot.Rows(bClickOnListe).Cells(3).Value = "Différé"
			End If
		End If
		' The flag is raised before LoadLot, which clears it only at its end. If LoadLot fails
		' partway, the error reaches this handler's label, the flag stays set, and Timer1 retries
		' the reload.
		bSelectChange = -1
		LoadLot()
		Call PositionnerBoutons(0)
		' Any error above jumps to noaction and ends the handler silently, with no message.
		Exit Sub
noaction: 
	End Sub
	
	Private Sub bEnvoyer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bEnvoyer.Click
		Dim ret2 As Integer
		' Only a station whose ini key ParamEnv/posteenvoi is nonzero may transmit. tcecini is the
		' ini file path used for every setting in this form.
		ret2 = GetPrivateProfileint("ParamEnv", "posteenvoi", 0, tcecini)
		If ret2 <> 0 Then
			' The polling timer is stopped during the exchange so a tick cannot call LoadLot and
			' replace rsListeLot while Transmission runs. It is re-enabled below on every path,
			' including when a station is not configured.
			Timer1.Enabled = False
			If MsgBox("Voulez-vous commencer maintenant la télétransmission des feuilles de soins et la récupération des accusés de réception ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes Then
				' The log mode is read after RASconnexion. With logfenetre = 1 this form is hidden
				' during Transmission and shown again afterwards. With 0, the Formattente waiting
				' window and the wait cursor come first. With any other value, Transmission runs
				' with neither.
				RASconnexion(Me)
				If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 1 Then 
                    Me.Hide()
                    Transmission(-1, Me)
                    Me.Show()
                Else
                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        Formattente.Show()
                        Formattente.Labattente.Text = "TransCAM .... Transmission en cours ...."
                        ' DoEvents lets the waiting window paint before the blocking transmission
                        ' starts.
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    Transmission(-1, Me)
                End If
				' Transmission changes lot states, so the grid is rebuilt and the buttons return
				' to their no-selection state.
				bSelectChange = -1
				LoadLot()
				Call PositionnerBoutons(0)
			End If
		Else
			MsgBox("Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille départ est assurée par un autre poste du réseau.", MsgBoxStyle.Exclamation, "TransCAM")
		End If
		Timer1.Enabled = True
		' The news check is skipped when actualites/aucune is 1. It is also skipped when
		' actualites/dejavu is at least the current year-and-week number built by Format(Now,
		' "yyyyww").
		If GetPrivateProfileint("actualites", "aucune", 0, tcecini) = 1 Then
			'Si jamais on doit plus avoir d'actualités
		Else
			If GetPrivateProfileint("actualites", "dejavu", 0, tcecini) >= Val(VB6.Format(Now, "yyyyww")) Then
			Else
				'Vérification des actualités
				coderetourne = False
				' frmalerte.navigate reports through the shared coderetourne flag, which is reset
				' to False just before the call. True closes this form and then the main form.
				frmalerte.navigate(True)
				If coderetourne Then
					Me.Close()
					fMainForm.Close()
				Else
				End If
			End If
		End If
	End Sub
	
	Private Sub bParamètres_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bParamètres.Click
		' Opens the sending parameters modally. Nothing here reloads the list afterwards.
		ParamEnv.ShowDialog()
	End Sub
	
	Private Sub bPurge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bPurge.Click
		' Runs AutoPurge with argument 3, then rebuilds the list and resets the buttons like the
		' other actions.
		AutoPurge(3)
		bSelectChange = -1
		LoadLot()
		Call PositionnerBoutons(0)
	End Sub
	
	Private Sub bRetFichier_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRetFichier.Click
		' Remise any file as if its status didn't change (used for customers that omitted to retrieve the real file in a manual procedure)
		On Error GoTo err_Renamed
		Dim Codelot As Integer
		Dim OldNom As String
		Dim rs As DAO.Recordset
		
		' All lots sharing the selected lot's ENV_RSS_SUJET went into the same sending file, so
		' the whole file is queued again, not just one lot.
		If MsgBox("Voulez-vous vraiment retransmettre le fichier d'envoi contenant ce lot (l'ensemble des lots contenus dans ce fichier seront retransmis) ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Transcam") = MsgBoxResult.No Then Exit Sub
		
		' The selected grid index is used as a record offset. MoveFirst then Move(n) lands on
		' record n because LoadLot adds exactly one row per record, in recordset order. Re-sorting
		' the grid would break this correspondence.
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.MoveFirst()
		rsListeLot.Move(Codelot)
		OldNom = rsListeLot.Fields("ENV_RSS_SUJET").Value
		
		' Renvoi de tous les lots ayant participé au regroupement
		rs = base_envoi.OpenRecordset("SELECT DISTINCTROW ENVOI_LOT.* From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_RSS_SUJET)='" & Replace(OldNom, "'", "''") & "'));")
		' Single quotes in the subject were doubled above so the Jet string literal stays well
		' formed. Each matching lot is set to state 5, which LoadLot displays as "A envoyer".
		Do While Not rs.EOF
			rs.Edit()
			rs.Fields("ENV_ETAT").Value = 5
			rs.Update()
			rs.MoveNext()
		Loop 
		rs.Close()
		bSelectChange = -1
		LoadLot()
		Call PositionnerBoutons(0)
		
		Exit Sub
		
' Any failure in the lookup or the updates shows Err.Description in a critical message box.
err_Renamed: 
		MsgBox("Erreur de renommage du fichier" & Err.Description, MsgBoxStyle.Critical, "Transcam")
	End Sub
	
	Private Sub bRetransmettre_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRetransmettre.Click
		On Error GoTo err_Renamed
		Dim Codelot As Integer
		
		If MsgBox("Voulez-vous vraiment retransmettre ce lot ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Transcam") = MsgBoxResult.No Then
			Exit Sub
		End If
		
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.MoveFirst()
		rsListeLot.Move(Codelot)
		' Retransmission is allowed only for a sent lot awaiting acknowledgement (state 3) or a
		' refused one (state 4 with ENV_ACCEPTE False). Either one goes back to state 1. The
		' record is located by grid index, as in bRetFichier_Click.
		If rsListeLot.Fields("ENV_ETAT").Value = 3 Or (rsListeLot.Fields("ENV_ETAT").Value = 4 And Not rsListeLot.Fields("ENV_ACCEPTE").Value) Then
			rsListeLot.Edit()
			rsListeLot.Fields("ENV_ETAT").Value = 1
			rsListeLot.Update()
			' Only the state cell is rewritten. The list is not reloaded and the buttons keep
			' their current state.
			Me.Listelot.Rows(Codelot).Cells(3).Value = "A envoyer"
		End If
		
		Exit Sub
		
' Errors end the handler silently.
err_Renamed: 
	End Sub
	
	Private Sub bSupprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bSupprimer.Click
		On Error GoTo label_err
		Dim SQL_fse As String
		Dim rsFSE As DAO.Recordset
		Dim sMsg As String
		Dim iRetour As Object
		Dim Codelot As Short
		
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(Codelot).Cells(0).Value), "0"))
		' A lot in state 5 with a non-empty ENV_FICHIER already has its sending file prepared, so
		' deletion is refused before any dialog.
		If rsListeLot.Fields("ENV_ETAT").Value = 5 And Len(NullDonneVide(rsListeLot.Fields("ENV_FICHIER"))) > 0 Then
			MsgBox("TransCAM a déjà préparé la télétransmission de ce lot. Il vous est impossible de le supprimer.", MsgBoxStyle.Exclamation, "TransCAM")
		Else
			
			' Etes-vous sûr ?
			If rsListeLot.Fields("ENV_ETAT").Value = 4 And rsListeLot.Fields("ENV_ACCEPTE").Value = True Then
				' An accepted lot (state 4, ENV_ACCEPTE True) gets a stronger warning, and its
				' care sheets are left untouched below. Any other lot is warned that its sheets go
				' back to the signed state. The singular wording is used only when ENV_NBRE_FSE is
				' exactly 1.
				sMsg = "Vous allez supprimer le lot N° " & rsListeLot.Fields("ENV_CODE").Value
				If rsListeLot.Fields("ENV_NBRE_FSE").Value = 1 Then
					sMsg = sMsg & " qui contient une feuille de soins acceptée par la CAM. "
				Else
					sMsg = sMsg & " qui contient " & rsListeLot.Fields("ENV_NBRE_FSE").Value & " feuilles de soins acceptées par la CAM. "
				End If
				sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
				iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
			Else
				sMsg = "Vous allez supprimer le lot N° " & rsListeLot.Fields("ENV_CODE").Value
				If rsListeLot.Fields("ENV_NBRE_FSE").Value = 1 Then
					sMsg = sMsg & " qui contient une feuille de soins. Cette feuille de soins va revenir à l'état 'Signée' et pourra être réintégrée dans un autre lot. "
				Else
					sMsg = sMsg & " qui contient " & rsListeLot.Fields("ENV_NBRE_FSE").Value & " feuilles de soins. Ces feuilles de soins vont revenir à l'état 'Signées' et pourront être réintégrées dans un autre lot. "
				End If
				sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
				iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
			End If
			' Both dialogs default to No (DefaultButton2), so pressing Enter does not delete.
			If iRetour = MsgBoxResult.Yes Then
				' From here, errors go to label_trans, which rolls the transaction back and
				' reports through erreur. Errors before this point go to label_err and end
				' silently.
				DAODBEngine_definst.BeginTrans()
				On Error GoTo label_trans
				' Réinitialisation des FSE du lot
				If rsListeLot.Fields("ENV_ETAT").Value <> 4 Or rsListeLot.Fields("ENV_ACCEPTE").Value <> True Then
					' For a lot that is not accepted, each stockage_DES row of the lot (read
					' through bdd) is detached. SDES_NO_LOT becomes 0 and the five transmission
					' and acknowledgement flags are cleared, so the sheet can join another lot.
					SQL_fse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"
					rsFSE = bdd.OpenRecordset(SQL_fse)
					Do Until rsFSE.EOF
						rsFSE.Edit()
						rsFSE.Fields("SDES_NO_LOT").Value = 0
						rsFSE.Fields("SDES_TRANS_EN_COURS").Value = False
						rsFSE.Fields("SDES_TRANS_DEMANDEE").Value = False
						rsFSE.Fields("SDES_TRANSMISE").Value = False
						rsFSE.Fields("SDES_ARL").Value = False
						rsFSE.Fields("SDES_ACCEPTEE").Value = False
						' The old lot number is kept only if the lot was transmitted at least
						' once; otherwise SDES_ANCIEN_NO_LOT is set to Null. Example: a lot with
						' NB_TRANS = 2 and ENV_CODE 57 leaves 57 in each sheet's
						' SDES_ANCIEN_NO_LOT.
						If zerosinull(rsListeLot.Fields("NB_TRANS")) > 0 Then
							rsFSE.Fields("SDES_ANCIEN_NO_LOT").Value = rsListeLot.Fields("ENV_CODE").Value
						Else
							rsFSE.Fields("SDES_ANCIEN_NO_LOT").Value = System.DBNull.Value
						End If
						rsFSE.Update()
						rsFSE.MoveNext()
					Loop 
					rsFSE.Close()
					rsFSE = Nothing
				End If
				
				' Suppression du lot
				rsListeLot.Delete()
				' The lot row is deleted after its sheets are detached, and one commit saves both.
				DAODBEngine_definst.CommitTrans()
				bSelectChange = -1
				LoadLot()
				Call PositionnerBoutons(0)
			End If
		End If
		Exit Sub
		
label_trans: 
		' Rollback undoes the sheet updates and the delete. Execution then falls through to
		' label_err, which does nothing more.
		DAODBEngine_definst.Rollback()
		erreur("")
label_err: 
	End Sub
	
	Private Sub BtnAccepter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnAccepter.Click
		On Error GoTo label_err
		Dim SQL_envoi As String
		Dim rsEnvoi As DAO.Recordset
		Dim sMsg As String
		Dim iRetour As Object
		Dim Codelot As Short
        Dim msgtitle As String
        Dim msgstyle As Object
		
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(Codelot).Cells(0).Value), "0"))
		
		' One button serves two purposes, matching PositionnerBoutons, which relabels it "A
		' traiter manuellement" for refused lots. A refused lot (state 4, not accepted) is sent to
		' manual treatment; any other lot is accepted by hand.
		If rsListeLot.Fields("ENV_ETAT").Value = 4 And rsListeLot.Fields("ENV_ACCEPTE").Value = False Then
            msgtitle = "TransCAM"
            msgstyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
            sMsg = "Voulez-vous vraiment traiter manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
            sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Les feuilles de soins constituant ce lot vont rester à l'état 'Refusée' ne pourront plus jamais être retransmises."
            sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Etes-vous sûr de vouloir continuer ?"
            iRetour = MsgBox(sMsg, msgstyle, msgtitle)

            If iRetour = MsgBoxResult.Yes Then
                ' Passage du lot à l'état lot traité manuellement
                On Error GoTo label_err
                ' This branch uses no transaction, so each step is saved as it runs. The lot moves
                ' to state 6, an error entry explaining the manual treatment is recorded for the
                ' lot, and then TransRefuserFSELot is applied to its care sheets.
                rsListeLot.Edit()
                rsListeLot.Fields("ENV_ETAT").Value = 6
                rsListeLot.Update()
                sMsg = "Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                TransGenererErreurTraitement(0, rsListeLot.Fields("ENV_CODE").Value, "Vous avez choisi de traiter ce lot manuellement.", sMsg, System.DBNull.Value, System.DBNull.Value, System.DBNull.Value, "", "", "")
                TransRefuserFSELot((rsListeLot.Fields("ENV_CODE").Value))
                bSelectChange = -1
                LoadLot()
                Call PositionnerBoutons(0)
            End If
        Else
            msgtitle = "TransCAM"
            msgstyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
            ' Demande de confirmation
            sMsg = "Voulez-vous vraiment accepter manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
            sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Les feuilles de soins constituant ce lot seront considérées comme acceptées et ne pourront plus jamais être retransmises. "
            sMsg = sMsg & "N'exécutez pas ce traitement sans l'aval de la CAM ou du support technique TransCAM."
            sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Etes-vous sûr de vouloir continuer ?"
            iRetour = MsgBox(sMsg, msgstyle, msgtitle)

            If iRetour = MsgBoxResult.Yes Then
                ' Mise à jour des FSE du lot
                DAODBEngine_definst.BeginTrans()
                On Error GoTo label_trans
                ' Manual acceptance stores the lot as acknowledged and accepted, with both
                ' acknowledgement dates set to now. It then marks every stockage_DES row of the
                ' lot as acknowledged and accepted, all in one transaction.
                rsListeLot.Edit()
                rsListeLot.Fields("ENV_ETAT").Value = 4
                rsListeLot.Fields("ENV_ACCEPTE").Value = True
                rsListeLot.Fields("ENV_FSE_MAJ").Value = True
                rsListeLot.Fields("ENV_DATE_ARL").Value = Now
                rsListeLot.Fields("ENV_DATE_RECEPT_ARL").Value = Now
                rsListeLot.Update()

                SQL_envoi = "SELECT DISTINCTROW stockage_DES.SDES_ARL, stockage_DES.SDES_DATE_ARL, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_NO_LOT " & "From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & rsListeLot.Fields("ENV_CODE").Value & "));"
                ' Only the four named columns are read, through base_envoi. SDES_NO_LOT is
                ' included because it is the filter column.
                rsEnvoi = base_envoi.OpenRecordset(SQL_envoi)
                Do Until rsEnvoi.EOF
                    rsEnvoi.Edit()
                    rsEnvoi.Fields("SDES_ARL").Value = True
                    rsEnvoi.Fields("SDES_DATE_ARL").Value = Now
                    rsEnvoi.Fields("SDES_ACCEPTEE").Value = True
                    rsEnvoi.Update()
                    rsEnvoi.MoveNext()
                Loop
                rsEnvoi.Close()
                rsEnvoi = Nothing

                DAODBEngine_definst.CommitTrans()
                bSelectChange = -1
                LoadLot()
                Call PositionnerBoutons(0)
            End If
        End If
        Exit Sub

' A failure inside the transaction rolls it back and falls through to label_err. Failures outside
' it, including in the manual-treatment branch, go straight to label_err. Both paths report
' through erreur.
label_trans:
        DAODBEngine_definst.Rollback()
label_err:
        erreur("")
    End Sub
	
	''' <summary>
	''' Marks the selected lot as acknowledged but refused (state 4, ENV_ACCEPTE False) and flags
	''' all its stockage_DES rows as acknowledged and not accepted, in one transaction.
	''' PositionnerBoutons allows deleting a lot in that state, which returns its sheets for another
	''' lot.
	''' </summary>
	Private Sub btnRefuser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnRefuser.Click
		On Error GoTo label_trans
		Dim SQL_envoi As String
		Dim rsEnvoi As DAO.Recordset
		Dim sMsg As String
		Dim iRetour As Object
		Dim Codelot As Short
		Dim msgtitle As String, msgstyle As Object
		
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(Codelot).Cells(0).Value), "0"))
		
		msgtitle = "TransCAM"
		msgstyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
		
		' Demande de confirmation
		sMsg = "Voulez-vous vraiment refuser manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
		sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Les feuilles de soins constituant ce lot seront considérées comme refusées et pourront être retransmises après suppression du lot. "
		sMsg = sMsg & "N'exécutez pas ce traitement sans l'aval de la CAM ou du support technique TransCAM."
		sMsg = sMsg & Chr(Keys.Return) & Chr(Keys.LineFeed) & Chr(Keys.Return) & Chr(Keys.LineFeed) & "Etes-vous sûr de vouloir continuer ?"
		iRetour = MsgBox(sMsg, msgstyle, msgtitle)
		
		If iRetour = MsgBoxResult.Yes Then
			
			' Mise à jour des FSE du lot
			DAODBEngine_definst.BeginTrans()
			
			On Error GoTo label_trans
			rsListeLot.Edit()
			rsListeLot.Fields("ENV_ETAT").Value = 4
			rsListeLot.Fields("ENV_ACCEPTE").Value = False
			rsListeLot.Fields("ENV_FSE_MAJ").Value = True
			rsListeLot.Fields("ENV_DATE_ARL").Value = Now
			rsListeLot.Fields("ENV_DATE_RECEPT_ARL").Value = Now
			rsListeLot.Update()
			
			SQL_envoi = "SELECT DISTINCTROW stockage_DES.SDES_ARL, stockage_DES.SDES_DATE_ARL, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_NO_LOT " & "From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & rsListeLot.Fields("ENV_CODE").Value & "));"
			rsEnvoi = base_envoi.OpenRecordset(SQL_envoi)
			Do Until rsEnvoi.EOF
				rsEnvoi.Edit()
				rsEnvoi.Fields("SDES_ARL").Value = True
				rsEnvoi.Fields("SDES_DATE_ARL").Value = Now
				rsEnvoi.Fields("SDES_ACCEPTEE").Value = False
				rsEnvoi.Update()
				rsEnvoi.MoveNext()
			Loop 
			rsEnvoi.Close()
			rsEnvoi = Nothing
			
			DAODBEngine_definst.CommitTrans()
			bSelectChange = -1
			LoadLot()
			Call PositionnerBoutons(0)
		End If
		
		Exit Sub
		
label_trans: 
		' Rollback undoes both the lot and the sheet updates, then erreur reports the failure.
		DAODBEngine_definst.Rollback()
		erreur("")
	End Sub
	
	Private Sub BtnTraite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnTraite.Click
		Dim iRetour As Object
		Dim SQL_fse As String
		Dim rsFSE As DAO.Recordset
		Dim sMsg As String
		Dim Codelot As Short
		Codelot = Me.Listelot.SelectedRows.Item(0).Index
		
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(Codelot).Cells(0).Value), "0"))
		
		' The manual-treatment printout runs first, whatever state the lot is in. For a state 7
		' lot, where the button reads "Imprimer le lot", that printout is all this handler does.
		TransImpressionTraitementManuel(0, rsListeLot.Fields("ENV_CODE").Value)
		
        
        ' Only a lot in state 6 can be closed; the dialog result must be Yes.
        If rsListeLot.Fields("ENV_ETAT").Value = 6 Then
            
            ' Demande de confirmation
            iRetour = MsgBox("Confirmez-vous que le traitement manuel du lot N° " & rsListeLot.Fields("ENV_CODE").Value & " est terminé ?", 292, "TransCAM")
            If iRetour = MsgBoxResult.Yes Then
                ' In one transaction, the lot moves to state 7 and ENV_DATE_T_MANUEL is stamped.
                ' Every care sheet of the lot (read through bdd) is flagged SDES_TRAITEMAN and
                ' SDES_ANNULEE, and every ERREURS_RSP row of the lot is marked corrected.
                DAODBEngine_definst.BeginTrans()
                ' Mise à jour de l'état du lot
                rsListeLot.Edit()
                rsListeLot.Fields("ENV_ETAT").Value = 7
                rsListeLot.Fields("ENV_DATE_T_MANUEL").Value = Now
                rsListeLot.Update()

                ' Mise à jour des FSE du lot
                SQL_fse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"
                rsFSE = bdd.OpenRecordset(SQL_fse)
                Do Until rsFSE.EOF
                    rsFSE.Edit()
                    rsFSE.Fields("SDES_TRAITEMAN").Value = True
                    rsFSE.Fields("SDES_ANNULEE").Value = True
                    rsFSE.Update()
                    rsFSE.MoveNext()
                Loop
                rsFSE.Close()
                rsFSE = Nothing

                Dim SQL_erreur As String
                ' ERSP_NO_LOT is compared as a quoted text value, as in LoadLot's error lookups.
                ' Now is concatenated as text in the current culture's format.
                SQL_erreur = "UPDATE DISTINCTROW ERREURS_RSP SET ERREURS_RSP.ERSP_CORRIGEE = True, ERREURS_RSP.ERSP_DATE_CORR = '" & Now & "' WHERE (((ERREURS_RSP.ERSP_NO_LOT)='" & rsListeLot.Fields("ENV_CODE").Value & "'));"
                base_envoi.Execute(SQL_erreur)

                DAODBEngine_definst.CommitTrans()

                bSelectChange = -1
                LoadLot()
                Call PositionnerBoutons(0)
            End If
        End If
	End Sub
	
	Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
		Me.Close()
	End Sub
	
	Private Sub bVisuErreur_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bVisuErreur.Click
		Dim frm As New ErreursTrans
		Dim iCodeLot As Short
		
		If Me.Listelot.SelectedRows.Count = 0 Then Exit Sub
		' From here any error is skipped and execution continues with the next line.
		On Error Resume Next
		
		System.Windows.Forms.Application.DoEvents()
		
		' After LoadLot the recordset sits at EOF. It leaves that position only after a FindFirst,
		' such as the one in PositionnerBoutons(-1) on a cell click. Until then this handler
		' returns without opening anything.
		If rsListeLot.EOF Then Exit Sub
		iCodeLot = Me.Listelot.SelectedRows.Item(0).Index
		rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(iCodeLot).Cells(0).Value), "0"))
		' The errors dialog is limited to this lot: CKNCORN unchecked, NoLotInterneUniquement on,
		' the lot code in cLot, and the sheet and date filters emptied. InitGrid runs before
		' LoadErreur so the grid exists before it is filled.
		frm.CKNCORN.CheckState = System.Windows.Forms.CheckState.Unchecked
		frm.NoLotInterneUniquement = True
		frm.cLot.Text = rsListeLot.Fields("ENV_CODE").Value
		frm.cFSE.Text = ""
		frm.cDateErr.Text = ""
		Call frm.InitGrid()
		Call frm.LoadErreur()
		frm.ShowDialog()
		frm = Nothing
	End Sub
	
	''' <summary>
	''' Only raises the reload flag; the reload itself waits for Timer1.
	''' </summary>
	Private Sub ckLot_Click(ByRef Index As Short, ByRef Value As Short)
		' Positionnement du flag de rafraichissement
		bSelectChange = -1
	End Sub
	
	''' <summary>
	''' A right click (VB6 button code 2) opens the selection parameters in CORB_DEPART mode, then
	''' reapplies the checkbox defaults.
	''' </summary>
	Private Sub ckLot_MouseDown(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
		Dim frm As New paramSelections
		' Clic du bouton droit => paramètres de la sélection
		If Button = 2 Then
			frm.Mode = paramSelections.e_Mode.CORB_DEPART
			frm.ShowDialog()
			frm = Nothing
			InitSelection()
		End If
	End Sub
	
    ''' <summary>
    ''' Any change to a filter checkbox only sets the flag, and Timer1 reloads on its next tick.
    ''' </summary>
    Private Sub CkLot1_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CkLot1.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub CkLot1_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkLot1.MouseDown
        ' Dividing the MouseButtons value by &H100000 gives the VB6 button code: Left (&H100000)
        ' gives 1, Right (&H200000) gives 2. ModifierKeys is divided by &H10000 the same way, so
        ' Shift gives 1.
        Dim Button As Short = eventArgs.Button \ &H100000

        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim frm As paramSelections
        frm = New paramSelections()
        ' Clic du bouton droit => paramètres de la sélection
        If Button = 2 Then
            frm.Mode = paramSelections.e_Mode.CORB_DEPART
            frm.ShowDialog()

            ' InitSelection rewrites all five checkboxes from the ini keys Check1Def to Check5Def.
            ' Each box whose state changes fires its CheckStateChanged handler, which raises the
            ' reload flag.
            InitSelection()
        End If

    End Sub

    Private Sub ckLot2_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ckLot2.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot2_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000

        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ' Rebuilds a MouseEventArgs from the VB6-style values (button code times &H100000,
        ' coordinates converted back to pixels) and delegates to CkLot1_MouseDown. All five boxes
        ' share this right-click behaviour.
        Call CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, CInt(VB6.TwipsToPixelsX(X)), CInt(VB6.TwipsToPixelsY(Y)), 0))

    End Sub


    Private Sub ckLot3_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ckLot3.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot3_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot3.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000

        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Call CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, CInt(VB6.TwipsToPixelsX(X)), CInt(VB6.TwipsToPixelsY(Y)), 0))

    End Sub


    Private Sub ckLot4_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ckLot4.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub ckLot4_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot4.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000

        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Call CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, CInt(VB6.TwipsToPixelsX(X)), CInt(VB6.TwipsToPixelsY(Y)), 0))

    End Sub

    Private Sub ckLot5_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ckLot5.CheckStateChanged
        bSelectChange = -1
	End Sub

    Private Sub ckLot5_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckLot5.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000

        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Call CkLot1_MouseDown(CkLot1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, CInt(VB6.TwipsToPixelsX(X)), CInt(VB6.TwipsToPixelsY(Y)), 0))

    End Sub
	
    ''' <summary>
    ''' Each keystroke only raises the flag, so fast typing triggers one reload per Timer1 tick
    ''' instead of one per character.
    ''' </summary>
    Private Sub cNoLot_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
        ' Positionnement du flag de rafraichissement
        bSelectChange = -1
	End Sub

    Private Sub cPrat_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cPrat.TextChanged
        ' Positionnement du flag de rafraichissement
        bSelectChange = -1
	End Sub
	
	''' <summary>
	''' The two shared flags are 0 while this form has focus and -1 after it loses focus.
	''' </summary>
	Private Sub OutBox_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.GotFocus
		oklirevitale = 0
		oklirecps = 0
	End Sub
	
    ''' <summary>
    ''' Order matters: the checkboxes are set before LoadLot reads them to build its filter, and
    ''' InitGrid creates the columns LoadLot fills. PositionnerBoutons(0) then leaves enabled only
    ''' the buttons that need no selection.
    ''' </summary>
    Private Sub OutBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.BackColor = [Formsoin].Labpres.Item(0).BackColor

        ' Size and position are stored in twips under ini section "inbox" and converted to pixels.
        ' The defaults are 629 by 404 twips at the top-left corner.
        Me.Width = VB6.TwipsToPixelsX(GetPrivateProfileint("inbox", "widthn", 629, tcecini))
        Me.Height = VB6.TwipsToPixelsY(GetPrivateProfileint("inbox", "heightn", 404, tcecini))
        Me.Top = VB6.TwipsToPixelsY(GetPrivateProfileint("inbox", "topn", 0, tcecini))
        Me.Left = VB6.TwipsToPixelsX(GetPrivateProfileint("inbox", "leftn", 0, tcecini))

        Me.Listelot.BackColor = [Formsoin].t1.Item(0).BackColor
        ' Polling interval for the reload flag: 1000 ms unless outbox/timer sets another value.
        Timer1.Interval = GetPrivateProfileint("outbox", "timer", 1000, tcecini)
        InitSelection()
        InitGrid()
        bSelectChange = -1
        LoadLot()

        ' LoadLot selects row 0. The selection is cleared so no lot appears chosen while the
        ' buttons are in their no-selection state.
        Me.Listelot.ClearSelection()

        Call PositionnerBoutons(0)
    End Sub
	
    Private Sub OutBox_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.LostFocus
        oklirevitale = -1
        oklirecps = -1
    End Sub
	
    ''' <summary>
    ''' Minimized windows are skipped; otherwise the grid and buttons are laid out from the client
    ''' size.
    ''' </summary>
    Private Sub OutBox_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

		Dim Largeur, Hauteur As Short
		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If
		' The grid fills the width minus 4 pixels and stops 50 pixels above the bottom. The
		' buttons form two rows, with tops at 49 and 25 pixels above the bottom, and btok sits 9
		' pixels from the right edge.
		Largeur = Me.ClientSize.Width
		Hauteur = Me.ClientSize.Height
		' Ajustement de la grille
		Frame1.Width = Largeur - 4
		Listelot.Width = Largeur - 4
		Listelot.Height = Hauteur - Listelot.Top - 50
		' Positionnement des boutons
		Me.bEnvoyer.Top = Hauteur - 49
		Me.bRetFichier.Top = Hauteur - 49
		Me.bVisuErreur.Top = Hauteur - 49
		Me.btnRefuser.Top = Hauteur - 49
		Me.BtnAccepter.Top = Hauteur - 49
		Me.bPurge.Top = Hauteur - 49
		Me.bParamètres.Top = Hauteur - 49
		Me.bDifférer.Top = Hauteur - 25
		Me.bRetransmettre.Top = Hauteur - 25
		Me.BtnTraite.Top = Hauteur - 25
		Me.bSupprimer.Top = Hauteur - 25
		Me.bDetail.Top = Hauteur - 25
		Me.btok.Left = Largeur - btok.Width - 9
		Me.btok.Top = Hauteur - 25
		' When the form is wider than 639 plus btok's width plus 4, bDetail takes the width of
		' bParamètres. Otherwise its width becomes the distance from bParamètres' left edge to
		' btok's left edge.
		If Me.Width > 639 + btok.Width + 4 Then
			Me.bDetail.Width = Me.bParamètres.Width
		Else
			Me.bDetail.Width = btok.Left - bParamètres.Left
		End If
    End Sub

    ''' <summary>
    ''' Geometry is saved only in the Normal state, so a maximized or minimized window does not
    ''' overwrite the last normal values. It is converted back to twips to match what OutBox_Load
    ''' reads. Column widths are saved in every state under the outbox keys that InitGrid reads.
    ''' </summary>
    Private Sub OutBox_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim ret2 As Integer
        Dim wri2, section2 As String
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            wri2 = Trim(Str(VB6.PixelsToTwipsX(Me.Width)))
            section2 = "inbox"
            ret2 = WritePrivateProfileString(section2, "widthn", wri2, tcecini)
            wri2 = Trim(Str(VB6.PixelsToTwipsY(Me.Height)))
            section2 = "inbox"
            ret2 = WritePrivateProfileString(section2, "heightn", wri2, tcecini)
            wri2 = Trim(Str(VB6.PixelsToTwipsY(Me.Top)))
            section2 = "inbox"
            ret2 = WritePrivateProfileString(section2, "topn", wri2, tcecini)
            wri2 = Trim(Str(VB6.PixelsToTwipsX(Me.Left)))
            section2 = "inbox"
            ret2 = WritePrivateProfileString(section2, "leftn", wri2, tcecini)
        End If
        wri2 = Trim(Str(Listelot.Get_Colwidth(0)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col1widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(1)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col2widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(2)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col3widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(3)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col4widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(4)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col5widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(5)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col6widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(6)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col7widthn", wri2, tcecini)
        wri2 = Trim(Str(Listelot.Get_Colwidth(7)))
        section2 = "outbox"
        ret2 = WritePrivateProfileString(section2, "col8widthn", wri2, tcecini)
    End Sub

    Private Sub InitGrid()
        ' Initialisation de la liste (nom des colonnes en
        ' fonction du paramétrage) et chargement des lots
        On Error Resume Next
        ' Errors are skipped, so each remaining column and width step still runs.
        Dim i As Short
        Dim Titre As String

        ' Réinitialisation de la liste
        Me.Listelot.Columns.Clear()
        Me.Listelot.Rows.Clear()

        ' Modification de l'entete de liste en
        ' fonction des options
        i = 0
        ' Columns are named col0 to col7. Their order fixes the cell indexes LoadLot writes and
        ' the handlers read: cell 0 holds the lot text searched with FindFirst, and cell 3 holds
        ' the state text.
        Titre = "N° Lot"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 1
        Titre = "Praticien"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 2
        Titre = "Nbre FSE"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 3
        Titre = "Etat"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 4
        Titre = "Date dernier envoi"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 5
        Titre = "Description du traitement"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 6
        Titre = "Sujet du message"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)
        i = 7
        Titre = "Destinataire"
        Me.Listelot.Columns.Add("col" & Trim(Str(i)), Titre)

        ' Saved widths override the defaults, and OutBox_FormClosed writes them back under the
        ' same keys.
        Me.Listelot.Set_Colwidth(0, GetPrivateProfileint("outbox", "col1widthn", 34, tcecini))
        Me.Listelot.Set_Colwidth(1, GetPrivateProfileint("outbox", "col2widthn", 66, tcecini))
        Me.Listelot.Set_Colwidth(2, GetPrivateProfileint("outbox", "col3widthn", 31, tcecini))
        Me.Listelot.Set_Colwidth(3, GetPrivateProfileint("outbox", "col4widthn", 66, tcecini))
        Me.Listelot.Set_Colwidth(4, GetPrivateProfileint("outbox", "col5widthn", 113, tcecini))
        Me.Listelot.Set_Colwidth(5, GetPrivateProfileint("outbox", "col6widthn", 267, tcecini))
        Me.Listelot.Set_Colwidth(6, GetPrivateProfileint("outbox", "col7widthn", 307, tcecini))
        Me.Listelot.Set_Colwidth(7, GetPrivateProfileint("outbox", "col8widthn", 240, tcecini))

        ' Column 4 receives the raw ENV_DATE_ENVOI value, so this format shows only the day part.
        Me.Listelot.Columns(4).DefaultCellStyle.Format = "dd/MM/yyyy"
    End Sub
	
    ''' <summary>
    ''' Integer values from the ini map onto CheckState (0 unchecked, 1 checked, 2 indeterminate)
    ''' because Option Strict is off. Boxes 1 to 3 default to checked, and 4 and 5 to unchecked.
    ''' LoadLot treats only the value 1 as checked.
    ''' </summary>
    Public Sub InitSelection()
        ' Initialisation des cases à cocher de sélection
        Me.CkLot1.CheckState = GetPrivateProfileint("outbox", "Check1Def", 1, tcecini)
        Me.ckLot2.CheckState = GetPrivateProfileint("outbox", "Check2Def", 1, tcecini)
        Me.ckLot3.CheckState = GetPrivateProfileint("outbox", "Check3Def", 1, tcecini)
        Me.ckLot4.CheckState = GetPrivateProfileint("outbox", "Check4Def", 0, tcecini)
        Me.ckLot5.CheckState = GetPrivateProfileint("outbox", "Check5Def", 0, tcecini)
    End Sub
	
    ''' <summary>
    ''' Clears the grid, builds the query from the filters, replaces rsListeLot and refills the grid
    ''' in recordset order, which the index-based handlers rely on. It ends by clearing
    ''' bSelectChange.
    ''' </summary>
    Public Sub LoadLot()
        ' Initialisation de la liste (nom des colonnes en
        ' fonction du paramétrage) et chargement des lots
        Dim SQLClause, SQLBrut, SQL_filtre1, SQL_filtre2, sWhat As String
        Dim i As Short
        Dim iLigne As Integer
        Dim P1, p2 As Object
        Dim rsERREUR_QUAL, rsERREUR_QUAL2 As DAO.Recordset

        Dim SQLfiltre As String = ""
        Dim SQLordre As String = ""
        Dim sTypeFlux As String

        SQL_filtre1 = ""
        sTypeFlux = ""
        SQL_filtre2 = ""
        ' Réinitialisation de la liste
        Me.Listelot.Rows.Clear()
        Me.Listelot.ClearSelection()
        ' Modification de l'entete de liste en
        ' fonction des options
        SQLBrut = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ARL_PROV, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE  ,ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_NOM_PRAT, ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_FSE_MAJ,ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, " & "ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_DATE_T_MANUEL, ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DESTINATAIRE " & ", ARL.ARL_CODE, ARL.ARL_LIBELLE_TRAIT FROM ENVOI_LOT LEFT JOIN ARL ON ENVOI_LOT.ENV_CODE_ARL = ARL.ARL_CODE "
        ' The LEFT JOIN keeps lots with no ARL row, whose ARL_CODE is then Null. Each checked box
        ' adds an OR term on ENV_ETAT: box 1 state 1, box 2 state 2, box 3 states 3 or 5, box 4
        ' accepted state 4 and state 7, box 5 non-accepted states 4 or 6. Example: boxes 1 and 3
        ' list states 1, 3 and 5.
        If Me.CkLot1.CheckState = 1 Then
            P1 = "OR"
            p2 = "(" & "ENVOI_LOT.ENV_ETAT = " & Fix(1) & ")"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, P1, p2)
        End If
        If Me.ckLot2.CheckState = 1 Then
            p2 = "OR"
            P1 = "(" & "ENVOI_LOT.ENV_ETAT = " & Fix(2) & ")"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)
        End If
        If Me.ckLot3.CheckState = 1 Then
            p2 = "OR"
            P1 = "((ENVOI_LOT.ENV_ETAT = " & Fix(3) & ") OR (ENVOI_LOT.ENV_ETAT = " & Fix(5) & "))"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)
        End If
        If Me.ckLot4.CheckState = 1 Then
            p2 = "OR"
            P1 = "(" & "ENVOI_LOT.ENV_ETAT = " & Fix(4) & " AND ENVOI_LOT.ENV_ACCEPTE = True)"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)
            p2 = "OR"
            P1 = "(ENVOI_LOT.ENV_ETAT = " & Fix(7) & ")"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)
        End If
        If Me.ckLot5.CheckState = 1 Then
            p2 = "OR"
            P1 = "((ENVOI_LOT.ENV_ETAT = " & Fix(4) & " OR ENVOI_LOT.ENV_ETAT = " & Fix(6) & " OR ENVOI_LOT.ENV_ETAT = " & Fix(6) & ") AND ENVOI_LOT.ENV_ACCEPTE = False)"
            SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)
        End If

        ' AddWhereClause is called with a Null operator and term after the last term of this OR
        ' group, and again after the AND group below, before either text is used.
        p2 = System.DBNull.Value
        P1 = System.DBNull.Value
        SQL_filtre1 = AddWhereClause(SQL_filtre1, p2, P1)

        ' The OR group becomes a single AND term, so the practitioner and lot-number tests below
        ' narrow the list instead of widening it.
        If Len(SQL_filtre1) > 0 Then
            p2 = "AND"
            P1 = SQL_filtre1
            SQL_filtre2 = AddWhereClause(SQL_filtre2, p2, P1)
            SQL_filtre1 = P1
        End If
        If Len(Me.cPrat.Text) > 0 Then
            p2 = "AND"
            ' Prefix match on the practitioner name with the Jet wildcard *. Example: typing "DUP"
            ' keeps names starting with DUP.
            P1 = "(ENVOI_LOT.ENV_NOM_PRAT like '" & PrepareForSQL(Me.cPrat.Text) & "*')"
            SQL_filtre2 = AddWhereClause(SQL_filtre2, p2, P1)
        End If
        If Len(Me.cNoLot.Text) > 0 Then
            ' A lot-number text whose Val is 0, such as "AB12", is compared in upper case with
            ' ENV_ARL_NO_LOT_DRE. A numeric text such as "42" matches either ENV_CODE = 42 or
            ' ENV_ARL_NO_LOT = 42.
            If Val(PrepareForSQL(Me.cNoLot.Text)) = 0 Then
                p2 = "AND"
                P1 = "(" & "ENV_ARL_NO_LOT_DRE = " & "'"
                P1 = P1 & UCase(PrepareForSQL(Me.cNoLot.Text))
                P1 = P1 & "'" & ")"
                SQL_filtre2 = AddWhereClause(SQL_filtre2, p2, P1)
            Else
                p2 = "AND"
                P1 = "(" & "ENV_CODE" & " = " & Val(PrepareForSQL(Me.cNoLot.Text)) & " OR ENV_ARL_NO_LOT" & " = " & Val(PrepareForSQL(Me.cNoLot.Text)) & ")"
                SQL_filtre2 = AddWhereClause(SQL_filtre2, p2, P1)
            End If
        End If
        p2 = System.DBNull.Value
        P1 = System.DBNull.Value
        SQL_filtre2 = AddWhereClause(SQL_filtre2, p2, P1)

        If Len(SQL_filtre2) > 0 Then
            SQLClause = SQLBrut & " WHERE " & SQL_filtre2
        Else
            SQLClause = SQLBrut
        End If
        ' Ordering by ENV_CODE fixes the row order that the index-based handlers depend on.
        SQLClause = (SQLClause & " ORDER by ENV_CODE")

        ' On libère le recordset existant
        If Not rsListeLot Is Nothing Then
            ' The previous recordset is closed before reopening, so any position held in it is
            ' lost. Callers locate the lot again afterwards.
            rsListeLot.Close()
            rsListeLot = Nothing
        End If

        ' Chargement des lots
        rsListeLot = base_envoi.OpenRecordset(SQLClause)

        i = 1
        Do While Not rsListeLot.EOF
            ' For each lot, two ERREURS_RSP queries are opened and closed within the loop. The
            ' first, newest ERSP_IDENT first, supplies the latest error label for the description
            ' column.
            rsERREUR_QUAL = base_envoi.OpenRecordset("select ERSP_LIBELLE from ERREURS_RSP " & "where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' " & "ORDER BY ERSP_IDENT DESC")
            rsERREUR_QUAL2 = base_envoi.OpenRecordset("select ERSP_CORRIGEE from ERREURS_RSP " & "where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' " & "AND ERSP_CORRIGEE = False " & "ORDER BY ERSP_IDENT DESC")
            ' Flux letter: the 24th character of ENV_REGROUP_FIC when it is D or T. Otherwise
            ' ENV_TYPE_FLUX when that is D or T, otherwise none. A name shorter than 24 characters
            ' gives an empty Mid and falls through to ENV_TYPE_FLUX.
            Select Case UCase(Mid(NullDonneVide(rsListeLot.Fields("ENV_REGROUP_FIC")), 24, 1))
                Case "D"
                    sTypeFlux = "D"
                Case "T"
                    sTypeFlux = "T"
                Case Else
                    If NullDonneVide(rsListeLot.Fields("ENV_TYPE_FLUX")) = "D" Then
                        sTypeFlux = "D"
                    ElseIf NullDonneVide(rsListeLot.Fields("ENV_TYPE_FLUX")) = "T" Then
                        sTypeFlux = "T"
                    Else
                        sTypeFlux = ""
                    End If
            End Select
            Me.Listelot.Rows.Add()
            iLigne = i - 1
            Dim iCellules As Short = 0
            ' Column 0 is the lot code, the flux letter, a slash, then ENV_ARL_NO_LOT, or
            ' ENV_ARL_NO_LOT_DRE when NullDonneZero gives 0 for ENV_ARL_NO_LOT. Example: code 123,
            ' flux T and ENV_ARL_NO_LOT 45 give "123T/45", and Val in the handlers recovers 123.
            If NullDonneZero(rsListeLot.Fields("ENV_ARL_NO_LOT")) = 0 Then
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsListeLot.Fields("ENV_CODE").Value & sTypeFlux & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT_DRE"))
            Else
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsListeLot.Fields("ENV_CODE").Value & sTypeFlux & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT"))
            End If
            Me.Listelot.Rows(iLigne).Cells(iCellules).Style.BackColor = Color.LightGray
            iCellules = 1
            Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsListeLot.Fields("ENV_NOM_PRAT").Value
            iCellules = 2
            Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsListeLot.Fields("ENV_NBRE_FSE").Value
            iCellules = 3
            ' States 0 and 5 show "A envoyer". State 1 shows "A envoyer", or "A réenvoyer" once
            ' NB_TRANS is not 0. State 3 shows "En attente" while ENV_ARL_PROV is True, else
            ' "Envoyé" for exactly one transmission and "Réenvoyé" otherwise. State 4 depends on
            ' ENV_ACCEPTE. Any unlisted value leaves the cell empty.
            Select Case rsListeLot.Fields("ENV_ETAT").Value
                Case 0
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "A envoyer"   ' En cours de préparation
                Case 1
                    If NullDonneZero(rsListeLot.Fields("NB_TRANS")) = 0 Then
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "A envoyer"
                    Else
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "A réenvoyer"
                    End If
                Case 5
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "A envoyer"
                Case 2
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Différé"     ' Différé
                Case 3
                    If rsListeLot.Fields("ENV_ARL_PROV").Value = True Then
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "En attente"
                    Else
                        If NullDonneZero(rsListeLot.Fields("NB_TRANS")) = 1 Then
                            Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Envoyé"     ' Envoyé ...
                        Else
                            Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Réenvoyé"
                        End If
                    End If
                Case 4
                    If rsListeLot.Fields("ENV_ACCEPTE").Value Then
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Accepté"     ' Accepté
                    Else
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Refusé"     ' Refusé
                    End If
                Case 6
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "A traiter manuellement"   ' A traiter manuellement
                Case 7
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Traité manuellement"      ' Traité manuellement
            End Select
            iCellules = 4
            ' A Null send date gives an empty cell; otherwise column 4's style formats the date.
            If IsDBNull(rsListeLot.Fields("ENV_DATE_ENVOI").Value) Then
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = ""
            Else
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsListeLot.Fields("ENV_DATE_ENVOI").Value
            End If
            iCellules = 5
            ' An acknowledged lot (state 4) with no joined ARL row gets a generated accepted or
            ' refused sentence, with ENV_DATE_ARL in long date form. Otherwise the cell shows the
            ' lowercased ARL treatment label, failing that the newest error label, or stays empty.
            If rsListeLot.Fields("ENV_ETAT").Value = 4 And IsDBNull(rsListeLot.Fields("ARL_CODE").Value) Then

                If rsListeLot.Fields("ENV_ACCEPTE").Value = True Then
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Lot accepté le " & VB6.Format(rsListeLot.Fields("ENV_DATE_ARL").Value, "Long Date")
                Else
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = "Lot refusé le " & VB6.Format(rsListeLot.Fields("ENV_DATE_ARL").Value, "Long Date") & " suite à un message de service (code 3xxx)"
                End If

            Else

                If IsDBNull(rsListeLot.Fields("ARL_LIBELLE_TRAIT").Value) Then
                    If Not rsERREUR_QUAL.EOF Then
                        Me.Listelot.Rows(iLigne).Cells(iCellules).Value = rsERREUR_QUAL.Fields("ERSP_LIBELLE").Value
                    End If
                Else
                    Me.Listelot.Rows(iLigne).Cells(iCellules).Value = LCase(NullDonneVide(rsListeLot.Fields("ARL_LIBELLE_TRAIT")))
                End If
            End If
            iCellules = 6
            Me.Listelot.Rows(iLigne).Cells(iCellules).Value = NullDonneVide(rsListeLot.Fields("ENV_RSS_SUJET"))
            iCellules = 7
            ' Destination column: ENV_RSS_DEST when it is set. Otherwise ENV_DESTINATAIRE plus a
            ' slash when present, followed by ENV_REGROUP_FIC; for example "X" and "F1" give
            ' "X/F1".
            If NullDonneVide(rsListeLot.Fields("ENV_RSS_DEST")) = "" Then
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = IIf(NullDonneVide(rsListeLot.Fields("ENV_DESTINATAIRE")) <> "", NullDonneVide(rsListeLot.Fields("ENV_DESTINATAIRE")) & "/", "") & NullDonneVide(rsListeLot.Fields("ENV_REGROUP_FIC"))
            Else
                Me.Listelot.Rows(iLigne).Cells(iCellules).Value = NullDonneVide(rsListeLot.Fields("ENV_RSS_DEST"))
            End If
            rsListeLot.MoveNext()
            i = i + 1
            rsERREUR_QUAL.Close()
            rsERREUR_QUAL = Nothing
            rsERREUR_QUAL2.Close()
            rsERREUR_QUAL2 = Nothing
        Loop
        ' RecordCount is read after the loop has walked to EOF, so it counts every listed lot. The
        ' title shows that count and row 0 is selected, while the recordset stays at EOF.
        If rsListeLot.RecordCount = 0 Then
            Me.Text = "Corbeille départ [aucun lot]"
        Else
            Me.Listelot.Rows(0).Selected = True
            Me.Text = "Corbeille départ [" & rsListeLot.RecordCount & " lot(s)]"
        End If
        ' Positionnement du flag de rafraichissement
        bSelectChange = 0
    End Sub

    ''' <summary>
    ''' With 0, the value every reload passes, only the defaults apply: nothing lot-specific is
    ''' enabled, and bEnvoyer, bPurge and bParamètres stay on. With any other value, the selected
    ''' lot is found again and its state decides the rest.
    ''' </summary>
    Public Sub PositionnerBoutons(ByRef bClickOnListe As Short)

        ' Positionnement des états des boutons
        On Error GoTo ERR_PositionnerBoutons
        Dim i As Short
        Dim rsERREUR_QUAL2 As DAO.Recordset
        ' Etat par défaut
        Me.bDetail.Enabled = False
        Me.bEnvoyer.Enabled = True
        Me.bDifférer.Enabled = False
        Me.bSupprimer.Enabled = False
        Me.bRetransmettre.Enabled = False
        Me.BtnTraite.Enabled = False
        Me.bRetFichier.Enabled = False

        Me.bPurge.Enabled = True
        Me.bParamètres.Enabled = True
        Me.bDifférer.Text = "Différer l'envoi du lot"
        ' Etat selon l'état du lot (mode rechargement de la liste ou clic sur la liste)
        If encoursagrement = 0 Then
            ' In the default state, btnRefuser is enabled only when the shared encoursagrement
            ' value is nonzero. After a row click it is disabled again further down.
            Me.btnRefuser.Enabled = False
        Else
            ' Fonctionnalité avancée, uniquement en mode sélection manuelle
            Me.btnRefuser.Enabled = True
        End If
        Me.BtnAccepter.Enabled = False
        Me.bVisuErreur.Enabled = False
        If bClickOnListe = 0 Then Exit Sub
        i = Me.Listelot.SelectedRows.Item(0).Index
        ' Same cell-0 lookup as the handlers. It positions rsListeLot on the clicked lot, which
        ' bVisuErreur_Click and Listelot_CellDoubleClick need to get past their EOF check.
        rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows(i).Cells(0).Value), "0"))
        ' bVisuErreur is enabled only when ERREURS_RSP holds at least one row for this lot. A
        ' snapshot suffices because nothing is edited.
        rsERREUR_QUAL2 = base_envoi.OpenRecordset("select ERSP_LIBELLE from ERREURS_RSP " & "where ERSP_NO_LOT = '" & NullDonneZero(rsListeLot.Fields("ENV_CODE")) & "' " & "ORDER BY ERSP_IDENT DESC", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsERREUR_QUAL2.EOF Then
            Me.bVisuErreur.Enabled = False
        Else
            Me.bVisuErreur.Enabled = True
        End If
        rsERREUR_QUAL2.Close()
        rsERREUR_QUAL2 = Nothing
        
        Me.bDetail.Enabled = True
        ' bDifférer doubles as defer (state 1) and reactivate (state 2), matching the toggle in
        ' bDifférer_Click.
        If rsListeLot.Fields("ENV_ETAT").Value = 1 Then
            Me.bDifférer.Text = "Différer l'envoi du lot"
            Me.bDifférer.Enabled = True
        Else
            If rsListeLot.Fields("ENV_ETAT").Value = 2 Then
                Me.bDifférer.Text = "Réactiver l'envoi du lot"
                Me.bDifférer.Enabled = True
            End If
        End If
        Me.BtnAccepter.Text = "Accepter manuellement"
        ' Deletion is allowed for state 0, for states 1, 2 and 5 only while ENV_DATE_ENVOI is
        ' empty, and for state 4. It stays off for states 3, 6 and 7. BtnAccepter is enabled only
        ' for a refused state 4 lot, with the manual-treatment label.
        Select Case rsListeLot.Fields("ENV_ETAT").Value
            Case 0
                ' A envoyer (en cours de préparation)
                Me.bSupprimer.Enabled = True
                Me.BtnAccepter.Enabled = False
            Case 1
                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    ' Envoyé mais pas encore arlé
                    Me.bSupprimer.Enabled = False
                Else
                    ' NB_ENVOI est nul et ENV_DATE_ENVOI est vide, donc lot à envoyer
                    Me.BtnAccepter.Enabled = False
                    Me.bSupprimer.Enabled = True
                End If
            Case 2
                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    ' Envoyé mais pas encore arlé
                    Me.bSupprimer.Enabled = False
                Else
                    ' NB_ENVOI est nul et ENV_DATE_ENVOI est vide, donc lot à envoyer
                    Me.BtnAccepter.Enabled = False
                    Me.bSupprimer.Enabled = True
                End If
            Case 3
                ' Envoyé mais pas encore arlé
                Me.bSupprimer.Enabled = False
            Case 4
                ' ARl réceptionné => accepté ou refusé ?
                Me.bSupprimer.Enabled = True
                Me.BtnAccepter.Enabled = False
                If Not rsListeLot.Fields("ENV_ACCEPTE").Value Then
                    Me.BtnAccepter.Enabled = True
                    Me.BtnAccepter.Text = "A traiter manuellement"
                End If
            Case 6
                ' A traiter manuellement : on a terminé le traitement et on met notre tampon
                Me.bSupprimer.Enabled = False
                Me.BtnAccepter.Enabled = False
            Case 5
                If Len(NullDonneVide(rsListeLot.Fields("ENV_DATE_ENVOI"))) > 0 Then
                    ' Envoyé mais pas encore arlé
                    Me.bSupprimer.Enabled = False
                Else
                    Me.bSupprimer.Enabled = True
                    Me.BtnAccepter.Enabled = False
                End If

        End Select
        Me.btnRefuser.Enabled = False
        If rsListeLot.Fields("ENV_ETAT").Value = 3 Or (rsListeLot.Fields("ENV_ETAT").Value = 4 And Not rsListeLot.Fields("ENV_ACCEPTE").Value) Then
            If encoursagrement <> 0 Then
            End If
        Else
            Me.bRetransmettre.Enabled = False
            Me.bRetFichier.Enabled = False
        End If
        ' Traitement manuel du lot
        Me.BtnTraite.Text = "Traitement manuel du lot"
        ' BtnTraite closes manual treatment for state 6 and only prints for state 7, as
        ' BtnTraite_Click does.
        Select Case rsListeLot.Fields("ENV_ETAT").Value
            Case 6
                Me.BtnTraite.Enabled = True
            Case 7
                Me.BtnTraite.Text = "Imprimer le lot"
                Me.BtnTraite.Enabled = True
            Case Else
                Me.BtnTraite.Enabled = False
        End Select
        Exit Sub

' On error, the main buttons return to their defaults. btnRefuser, BtnAccepter and bVisuErreur
' keep whatever was set before the failure.
ERR_PositionnerBoutons:
        Me.bDetail.Enabled = False
        Me.bEnvoyer.Enabled = True
        Me.bDifférer.Enabled = False
        Me.bSupprimer.Enabled = False
        Me.bRetransmettre.Enabled = False
        Me.BtnTraite.Enabled = False
        Me.bRetFichier.Enabled = False

        Me.bPurge.Enabled = True
        Me.bParamètres.Enabled = True
    End Sub

    Private Sub listeLot_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)


    End Sub

    Private Sub listeLot_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reloads only when a handler raised the flag, with a wait cursor around LoadLot. The buttons
    ''' go back to the no-selection state because the reload reselects row 0 without a click.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Actualisation des boutons si positionnement du flag

        If bSelectChange <> 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            LoadLot()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Call PositionnerBoutons(0)
            bSelectChange = 0
        End If

    End Sub

    ''' <summary>
    ''' Counts the shared attenteconnexion value down once per tick and stops the timer when it
    ''' reaches 0 or below.
    ''' </summary>
    Private Sub Timerconnexion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerconnexion.Tick
        attenteconnexion = attenteconnexion - 1
        If attenteconnexion <= 0 Then
            Timerconnexion.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Header double-clicks (row -1) are ignored. The EOF guard below has the same precondition as
    ''' in bVisuErreur_Click.
    ''' </summary>
    Private Sub Listelot_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listelot.CellDoubleClick
        If e.RowIndex = -1 Then Exit Sub
        On Error Resume Next
        System.Windows.Forms.Application.DoEvents()
        Dim iCodeLot As Short
        If rsListeLot.EOF Then Exit Sub

        iCodeLot = e.RowIndex
        rsListeLot.FindFirst("env_code = " & Format(Val(Me.Listelot.Rows.Item(e.RowIndex).Cells(0).Value), "0"))
        ' Réactivation de la fenêtre de signature en mode recherche
        SignFSE.Show()
        ' The signing form, just shown, is set to lot search mode with this lot's code and the
        ' other search fields emptied. It is then hidden because ShowDialog cannot open an already
        ' visible form. Clearing the default instance afterwards gives the next use a new form.
        SignFSE.ModeRechercheLot = 1
        SignFSE.cNoLot.Text = rsListeLot.Fields("ENV_CODE").Value
        SignFSE.cDateFSE.Text = ""
        SignFSE.cNoFSE.Text = ""
        SignFSE.cNoSS.Text = ""
        SignFSE.cPatient.Text = ""
        SignFSE.Ckfs1.Checked = True
        SignFSE.Hide()
        SignFSE.ShowDialog()

        SignFSE = Nothing
    End Sub

    Private Sub Listelot_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Listelot.KeyPress
        On Error GoTo suite
        Dim Codelot As Short
        If Me.Listelot.SelectedRows.Count = 0 Then Exit Sub
        ' Only the last 10 typed characters are kept, so a command must be the final keys pressed,
        ' in any case. Example: typing "x/differer*" leaves "/differer*" in ak and defers the lot.
        ak = ak & e.KeyChar
        ak = VB.Right(ak, 10)
        ' These commands locate the lot by grid index and write the state directly, with no
        ' dialog, transaction or reload, always clearing ENV_ARL_PROV. The grid shows the old text
        ' until the next reload.
        If UCase(ak) = "/DIFFERER*" Then
            Codelot = Me.Listelot.SelectedRows.Item(0).Index
            rsListeLot.MoveFirst()
            rsListeLot.Move(Codelot)
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = 2
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        If UCase(ak) = "/AENVOYER*" Then
            Codelot = Me.Listelot.SelectedRows.Item(0).Index
            rsListeLot.MoveFirst()
            rsListeLot.Move(Codelot)
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.AENVOYER_1
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        If UCase(ak) = "/ATRAITER*" Then
            Codelot = Me.Listelot.SelectedRows.Item(0).Index
            rsListeLot.MoveFirst()
            rsListeLot.Move(Codelot)
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ATRAITERMAN_6
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        ' "/REFUSER*" has only 9 characters, so only the last 9 of the buffer are compared.
        ' Comparing all 10 would include the preceding key and never match.
        If VB.Right(UCase(ak), 9) = "/REFUSER*" Then
            Codelot = Me.Listelot.SelectedRows.Item(0).Index
            rsListeLot.MoveFirst()
            rsListeLot.Move(Codelot)
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ARLRECU_4
            rsListeLot.Fields("ENV_ACCEPTE").Value = False
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        If UCase(ak) = "/ACCEPTER*" Then
            Codelot = Me.Listelot.SelectedRows.Item(0).Index
            rsListeLot.MoveFirst()
            rsListeLot.Move(Codelot)
            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ARLRECU_4
            rsListeLot.Fields("ENV_ACCEPTE").Value = True
            rsListeLot.Fields("ENV_ARL_PROV").Value = False
            rsListeLot.Update()
        End If
        Exit Sub
' Errors end the handler silently.
suite: 
	End Sub

    Private Sub CkLot1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkLot1.CheckedChanged


    End Sub

    ''' <summary>
    ''' A click selects the row and calls PositionnerBoutons(-1), the only call in this form that
    ''' evaluates the selected lot. Header clicks (row -1) are ignored.
    ''' </summary>
    Private Sub Listelot_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listelot.CellClick
        On Error Resume Next
        If e.RowIndex < 0 Then Exit Sub
        Me.Listelot.Rows(e.RowIndex).Selected = True
        Call PositionnerBoutons(-1)
    End Sub
End Class
