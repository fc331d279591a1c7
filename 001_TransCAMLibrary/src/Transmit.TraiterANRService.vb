' Handles files received in the transCAM mailboxes. The first function reads an incoming
' notification file and picks the action from the first three letters of its name. It flags the
' lots concerned, raises processing errors and logs the file in RECEPTION_ARL, all inside one DAO
' transaction. The second function scans every mailbox folder under balpath that has an inbox
' subfolder and passes each file, in sorted order, to TransTraiterUnARLouRSP_BALin. It then runs
' EV79TRTRSP, and the optional EV79 export, on each entry left in rsparapprocher.
Option Strict Off
Option Explicit On

Imports accesbd32.General
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library.General_Functions.interface_entree_generale_librairie
Imports TransCAM_Library.General_Types.structures_publiques_fse
Imports TransCAM_Library.General_Types.structures_publiques_librairie
Imports TransCAM_Library.gfi_asav_cam.declare32

Partial Module Transmit
	' TRANSMISSION DES LOTS ASS
	' ========================================================================================================================================================

	Function TransTraiterUnANRouService_BALerr(ByRef pNotif As String, ByRef pCodeBal As String, ByRef pFile As String) As Short

		Dim rsra As DAO.Recordset
		Dim vSQL As String

		Dim vLong As Integer
		Dim vValeur As New VB6.FixedLengthString(255)
		Dim vQuoi As String

		Dim vRejet_Votre As String
		Dim vRsDiag As DAO.Recordset
		Dim vConseil As String
		Dim vInReplyTo As String

		Dim vMsg As String

		On Error GoTo Err_TraiterANR

		' RECEPTION_ARL serves as the register of files already handled, keyed by mailbox code and
		' file name; single quotes are doubled so names containing an apostrophe still match.
		vSQL = "SELECT * From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_CODEBAL)='" & Replace(pCodeBal, "'", "''") & "') AND ((RECEPTION_ARL.REC_NOM_FICHIER)='" & Replace(pNotif, "'", "''") & "'));"
		rsra = base_envoi.OpenRecordset(vSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
		' -->Test pour savoir si la notif traitée a déjà été téléchargée :
		If Not rsra.EOF Then
			' A file that is already registered counts as a success (True becomes -1 as a Short)
			' and is not processed again.
			TransTraiterUnANRouService_BALerr = True
			rsra.Close()
			rsra = Nothing
			Exit Function
		End If

		' The transaction starts only after the duplicate check, so the early exit above needs no
		' commit or rollback.
		DAODBEngine_definst.BeginTrans()

		' Always true here, because a non-empty recordset has already returned.
		If rsra.EOF Then

			' The notification file is itself read as an INI file; InReplyTo is kept for every
			' error raised below.
			vLong = GetPrivateProfileString("TransCAM", "InReplyTo", "", vValeur.Value, 100, pFile)
			If vLong = 0 Then
				vInReplyTo = ""
			Else
				vInReplyTo = Left(vValeur.Value, vLong)
			End If

			' Matching is case-insensitive, so "rem0012.txt" is taken as "REM"; any other prefix
			' inserts nothing, commits and returns True.
			Select Case UCase(Left(pNotif, 3))
				Case "REM"
					vLong = GetPrivateProfileString("Notif1", "Action", "", vValeur.Value, 255, pFile)
					' Only an Action whose first six characters read FAILED counts as a
					' non-delivery; any other report is deleted below without a register row.
					If Trim(UCase(Left(vValeur.Value, 6))) = "FAILED" Then
						vLong = GetPrivateProfileString("Report", "MsgEnvID", "", vValeur.Value, 255, pFile)
						vQuoi = Trim(Left(vValeur.Value, vLong))
						Log("Réception d'un avis de non remise pour le message " & vQuoi)

						' MsgEnvID holds the subject the lot was sent under; only lots in state 3
						' or 6 are affected.
						vSQL = "SELECT DISTINCTROW ENVOI_LOT.* From ENVOI_LOT WHERE ((ENVOI_LOT.ENV_RSS_SUJET='" & Replace(vQuoi, "'", "''") & "') AND (ENVOI_LOT.ENV_ETAT = 3 OR ENVOI_LOT.ENV_ETAT = 6));"
						vRsDiag = base_envoi.OpenRecordset(vSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
						Do While Not vRsDiag.EOF
							' A null NB_TRANS counts as zero. With a limit of 3, a lot sent 3
							' times goes to manual handling and its invoices are refused, while a
							' lot sent 2 times is queued for sending again and counted in
							' trans_nbnotifnr.
							If NullDonneZero(vRsDiag.Fields("NB_TRANS")) >= iNbMaxTransLot Then
								vRsDiag.Edit()
								vRsDiag.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
								vRsDiag.Update()
								vConseil = "Vérifiez que votre caisse a bien reçu ce lot. Si ce n'est pas le cas, vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
								TransGenererErreurTraitement(0, vRsDiag.Fields("ENV_CODE").Value, "Ce lot a reçu un avis de non remise après " & NullDonneZero(vRsDiag.Fields("NB_TRANS")) & " transmissions.", vConseil, DBNull.Value, DBNull.Value, DBNull.Value, "", "", "")
								TransRefuserFSELot(vRsDiag.Fields("ENV_CODE").Value)
							Else
								vRsDiag.Edit()
								trans_nbnotifnr = trans_nbnotifnr + 1
								vRsDiag.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
								vRsDiag.Update()
							End If
							vRsDiag.MoveNext()
						Loop
						vRsDiag.Close()
						vRsDiag = Nothing

						' Registering the file inside the same transaction keeps the lot changes
						' and the register row together.
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					Else
						Mmain.DetruireFichier(pFile)
					End If

				Case "MES"
					' A missing key yields "????", so the label still has a code part, as in "????
					' : <label>. ".
					vLong = GetPrivateProfileString("DIAG", "CODE_REJET", "????", vValeur.Value, 255, pFile)
					vRejet_Votre = Left(vValeur.Value, vLong) & " : "
					vLong = GetPrivateProfileString("DIAG", "LIB_REJET", "Message de service de type 'Message'.", vValeur.Value, 255, pFile)
					vRejet_Votre = vRejet_Votre & Left(vValeur.Value, vLong) & ". "
					vMsg = "Appuyez sur le bouton 'Détail' si vous désirez plus d'informations sur ce message de service de type 'Message'."
					' The label is cut to 100 characters for the error record, while the full text
					' goes to TransTraiterUnService_BALerr.
					TransGenererErreurTraitement(0, 0, Left(vRejet_Votre, 100), vMsg, pCodeBal, pNotif, pFile, vInReplyTo, "", "")
					' The file is registered only if the service handler reports success;
					' otherwise a later pass will meet it again.
					If TransTraiterUnService_BALerr(pCodeBal, pNotif, pFile, vRejet_Votre) Then
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					End If

				Case "FIC"
					vLong = GetPrivateProfileString("DIAG", "CODE_REJET", "????", vValeur.Value, 255, pFile)
					vRejet_Votre = Left(vValeur.Value, vLong) & " : "
					vLong = GetPrivateProfileString("DIAG", "LIB_REJET", "Message de service de type 'Fichier'.", vValeur.Value, 255, pFile)
					vRejet_Votre = vRejet_Votre & Left(vValeur.Value, vLong) & ". "
					vMsg = "Appuyez sur le bouton 'Détail' si vous désirez plus d'informations sur ce message de service de type 'Fichier'."
					TransGenererErreurTraitement(0, 0, Left(vRejet_Votre, 100), vMsg, pCodeBal, pNotif, pFile, vInReplyTo, "", "")
					If TransTraiterUnService_BALerr(pCodeBal, pNotif, pFile, vRejet_Votre) Then
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					End If

				Case "ARP"
					' Unlike MES and FIC, no processing error is raised before the handler is
					' called.
					If TransTraiterUnService_BALerr(pCodeBal, pNotif, pFile, vRejet_Votre) Then
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					End If

				Case "VIR"
					vRejet_Votre = "ATTENTION : Un virus a été détecté dans l'un de vos envois."
					vMsg = "Appuyez sur le bouton 'Détail' si vous désirez plus d'informations sur ce message de service de type 'Virus'. Il est recommandé d'exécuter un logiciel antivirus sur votre machine avant d'effectuer d'autres envois."
					TransGenererErreurTraitement(0, 0, vRejet_Votre, vMsg, pCodeBal, pNotif, pFile, vInReplyTo, "", "")
					If TransTraiterUnService_BALerr(pCodeBal, pNotif, pFile, vRejet_Votre) Then
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					End If

				' An unidentified file raises an error and is registered at once, with no handler
				' involved.
				Case "XXX"
					vRejet_Votre = "Vous avez reçu un fichier que transCAM n'a pas pu identifier."
					vMsg = "Appuyez sur le bouton 'Détail' si vous désirez plus d'informations sur ce fichier."
					TransGenererErreurTraitement(0, 0, vRejet_Votre, vMsg, pCodeBal, pNotif, pFile, vInReplyTo, "", "")
					rsra.AddNew()
					rsra.Fields("REC_CODEBAL").Value = pCodeBal
					rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
					rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
					rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
					rsra.Update()

				Case "OPP"
					' The opposition list is built from the file, and the file is registered only
					' when that succeeds.
					If TransGenererListeOpposition(pFile) Then
						rsra.AddNew()
						rsra.Fields("REC_CODEBAL").Value = pCodeBal
						rsra.Fields("REC_NOM_FICHIER").Value = UCase(pNotif)
						rsra.Fields("REC_CHEMIN_FICHIER").Value = pFile
						rsra.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
						rsra.Update()
					End If
			End Select

		End If
SuppressionDesFichiers:
		' The lot state changes and the register row are committed together.
		DAODBEngine_definst.CommitTrans()

		rsra.Close()
		rsra = Nothing

		TransTraiterUnANRouService_BALerr = True

		Exit Function
Err_TraiterANR:
		' Rollback undoes every lot update and register row from this call; both recordsets are
		' closed if open and 0 is returned.
		DAODBEngine_definst.Rollback()
		If Not vRsDiag Is Nothing Then
			vRsDiag.Close()
			vRsDiag = Nothing
		End If
		If Not rsra Is Nothing Then
			rsra.Close()
			rsra = Nothing
		End If
		TransTraiterUnANRouService_BALerr = False
		Exit Function
	End Function

	Function TransTraiterTousARLetRSP_BALin(ByRef AppelAvantEnvoi As Boolean) As Short
		Dim vLong As Integer
		Dim vValeur As New VB6.FixedLengthString(255)
		Dim vNomRepBal, vRepertoire, vfichier, vCheminRepARLHORSBAL As String
		Dim vNomRepLot() As String
		Dim vFicRepLot() As String
		Dim i As Short
		Dim k, j, x As Integer
		Dim NbFichiers As Integer
		Dim sLibErreurEV79 As String
		Dim iReturnEV79 As Integer
		Dim iCodeErreurEV79 As Integer

		' Cleared on each call, so the loop at the end sees only the entries added during this
		' pass.
		rsparapprocher = Nothing

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		vValeur.Value = ""

		iARLTraites = 0

		' The mailbox root comes from the application INI file, with a trailing backslash forced.
		vLong = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", vValeur.Value, 255, tcecini)
		vNomRepBal = Trim(Left(vValeur.Value, vLong))
		If (Right(vNomRepBal, 1) <> "\") Then vNomRepBal = vNomRepBal & "\"

		vValeur.Value = ""

		' The inbox path is relative to each mailbox folder and defaults to "In\".
		vLong = GetPrivateProfileString("inbox", "balinpath", "In\", vValeur.Value, 255, tcecini)
		vCheminRepARLHORSBAL = Trim(Left(vValeur.Value, vLong))

		If (Right(vCheminRepARLHORSBAL, 1) <> "\") Then vCheminRepARLHORSBAL = vCheminRepARLHORSBAL & "\"

		i = 0
		' With the Directory attribute, Dir lists subfolders as well as files; names starting with
		' "." are skipped.
		vRepertoire = Dir(vNomRepBal & "*.*", FileAttribute.Directory)
		Do While Len(vRepertoire) > 0
			If Left(vRepertoire, 1) <> "." Then
				' Exclut répertoire racine. (Parent)
				i = i + 1
				' The array is 1-based, and slot 0 is never used.
				ReDim Preserve vNomRepLot(i)
				vNomRepLot(i) = vRepertoire
			End If

			vRepertoire = Dir()
		Loop
		For k = 1 To i
			' Entries with no inbox subfolder, including plain files listed above, are blanked so
			' the next loop skips them.
			If Dir(vNomRepBal & vNomRepLot(k) & "\" & vCheminRepARLHORSBAL, FileAttribute.Directory) = "" Then
				vNomRepLot(k) = ""
			End If
		Next

		For k = 1 To i
			If Len(vNomRepLot(k)) > 0 Then
				vfichier = Dir(vNomRepBal & vNomRepLot(k) & "\" & vCheminRepARLHORSBAL & "*.*", FileAttribute.Normal)
				NbFichiers = 0
				' Resets the list to slot 0 only, before the files of this mailbox are collected.
				ReDim vFicRepLot(NbFichiers)
				Do While Len(vfichier) > 0
					NbFichiers = NbFichiers + 1
					ReDim Preserve vFicRepLot(NbFichiers)
					vFicRepLot(NbFichiers) = vfichier
					' DoEvents keeps the window responsive during long scans, and the wait cursor
					' is set again afterwards.
					System.Windows.Forms.Application.DoEvents()
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
					vfichier = Dir()
				Loop
				' In name order, as Windows lists them: a lot's ARL before its RSP.
				Array.Sort(vFicRepLot, 1, NbFichiers, StringComparer.OrdinalIgnoreCase)

				For j = 1 To NbFichiers

					' 0.30.04 number en paramètre, provoquait erreur si alpha
					TransTraiterUnARLouRSP_BALin(AppelAvantEnvoi, vFicRepLot(j), vNomRepLot(k), vNomRepBal & vNomRepLot(k) & "\" & vCheminRepARLHORSBAL & vFicRepLot(j))
					System.Windows.Forms.Application.DoEvents()
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
				Next
			End If
		Next

		If Not rsparapprocher Is Nothing Then

			For x = 0 To UBound(rsparapprocher)
				Try
					' Errors are swallowed, so one failing entry does not stop the rest from being
					' processed.
					EV79TRTRSP(rsparapprocher(x))

				Catch exp As Exception

				End Try

				sLibErreurEV79 = ""
				Try
					' The export runs only when exportev79 equals 1 in the application INI file;
					' its return value and error outputs are not checked here.
					If declare32.GetPrivateProfileint("general", "exportev79", 0, structures_publiques_librairie.tcecini) = 1 Then
						iReturnEV79 = mag2035.ev79exportrsp(rsparapprocher(x), True, False, sLibErreurEV79, iCodeErreurEV79)
					End If
				Catch exp_ev79 As Exception

				End Try

			Next

		End If

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		vFicRepLot = Nothing

		' Returns True (-1) whenever the scan reaches its end.
		TransTraiterTousARLetRSP_BALin = True

		Exit Function

	End Function

End Module
