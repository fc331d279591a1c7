' Exchanges files over the RSS messaging layer through the FISISV_RSS* calls, with settings read
' from tcecini and rss.ini. RSSTransferts walks the praticien rows and checks each one's
' credentials in rss.ini. It starts the session once, then logs each practitioner in. For each it
' calls RSSrecevoir and processes the inbound boxes, then calls RSSEnvoyerFichiers, which sends
' one message per ENVOI_LOT group in state 5 and marks that group's rows as sent inside a DAO
' transaction. Every outcome goes into the shared ResultatTransec and ResultatTransecInt before
' TransEcrireResultat is called, and the session must be logged out before it is closed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Public Module RSS
	
	Dim iARLTraites As Short
	
	''' <summary>
	''' Copies the mail settings in rss.ini from section "0"&amp;noidentnat to section
	''' "0"&amp;noRPPS, for example from "0123" to "0456". This happens only when the source has a
	''' Pop3Login, typident is "8" and the target has no Pop3Login yet, so an existing target
	''' section is never overwritten.
	''' </summary>
	Public Sub majspecialrss(ByRef noidentnat As Object, ByRef noRPPS As Object, ByRef typident As Object)
		Dim sRetour As String
		Dim tailleretour As Integer
		
		' GetPrivateProfileString fills a buffer that the caller supplies and returns the number
		' of characters it copied, so the buffer needs room for up to 255 characters and
		' Left(sRetour, tailleretour) extracts the value.
		sRetour = Space(255)
		' With an empty default, a missing or empty key returns length 0.
		tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3Login", "", sRetour, 255, "rss.ini")
		If tailleretour <> 0 Then
			If Left(sRetour, tailleretour) <> "" Then
				If typident = "8" Then
					tailleretour = GetPrivateProfileString("0" & noRPPS, "Pop3Login", "", sRetour, 255, "rss.ini")
					' A zero length means the target section has no login, which is the only case
					' in which anything is copied.
					If tailleretour = 0 Then
						' The lookup just above reused sRetour, so the source login is read again
						' before it is written to the target.
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3Login", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Pop3Login", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3Password", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Pop3Password", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "smtpserver", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "smtpserver", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3Server", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Pop3Server", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "MailAddr", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "MailAddr", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Localhost", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Localhost", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3EncPassword", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Pop3EncPassword", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "Pop3Password", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "Pop3Password", sRetour, "rss.ini")
						tailleretour = GetPrivateProfileString("0" & noidentnat, "typeps", "", sRetour, 255, "rss.ini")
						tailleretour = WritePrivateProfileString("0" & noRPPS, "typeps", sRetour, "rss.ini")
					End If
				End If
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Sends every pending lot group of one emitter and returns True only if all groups were sent
	''' and committed. A failed send or a runtime error returns 0 after the session is logged out
	''' and closed. Groups committed before the failure stay marked as sent.
	''' </summary>
	Public Function RSSEnvoyerFichiers(ByRef nocps As String, ByRef noadeli As String, ByRef bJeCause As Short) As Short
		Dim res As Integer
		Dim enTransaction As Boolean
		Dim adressedest As String
		Dim soussujet As String
		Dim typeflux As String
		Dim typeemetteur As String
		Dim prefix As String
		Dim nblot As Integer
		Dim nbfse As Integer
		Dim nomfichier As String
		
		Dim sRequete As String
		
		' Message d'attente
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		Dim rs As DAO.Recordset
		Dim rs2 As DAO.Recordset
		Dim bal As String
		Dim fic As String
		Dim infocle As String
		
		bal = ""
		fic = ""
		
		' In replacement mode the rows are looked up under the replacement ident plus its key
		' instead of nocps.
		If moderemplacement = 1 Then
			infocle = identremplace & cleidentremplace
		Else
			infocle = nocps
		End If
		' Rows are sorted by ENV_BAL and ENV_FICHIER, so the rows of one pair are adjacent. The
		' bal/fic check below then handles each pair only once. Quotes are doubled so the key
		' cannot break the SQL literal.
		sRequete = "SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DRE_ADRESSE,ENVOI_LOT.ENV_DRE_DOMAINE,ENVOI_LOT.ENV_TYPE_FACTURE, ENVOI_LOT.ENV_TYPE_EMETTEUR, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_NOM_PRAT, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER From ENVOI_LOT Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = '" & Replace(infocle, "'", "''") & "') And ((ENVOI_LOT.ENV_ETAT) = 5)) order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER"
		rs = base_envoi.OpenRecordset(sRequete)
		Do While Not rs.EOF
			' bal and fic start empty, so the first row normally opens a group. A row whose
			' ENV_BAL and ENV_FICHIER are both empty matches those initial values and is passed
			' over.
			If rs.Fields("ENV_BAL").Value <> bal Or rs.Fields("ENV_FICHIER").Value <> fic Then
				bal = rs.Fields("ENV_BAL").Value
				fic = rs.Fields("ENV_FICHIER").Value
				'*******************************************************************************************************
				'* On differencie les FSE (RM=00) des factures (RM=01), des demandes d'accord prealable de transports (RM=02)
				
				If IsDBNull(rs.Fields("ENV_TYPE_FACTURE").Value) OrElse rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
					Dim ccham As String
					Dim cdis As String
					ccham = VB.Mid(rs.Fields("ENV_REGROUP_FIC").Value, 17, 2)
					cdis = VB.Mid(rs.Fields("ENV_REGROUP_FIC").Value, 21, 3)
					adressedest = TransRecupAdressDest(ccham, cdis)
					typeflux = "FSE"
					soussujet = "B2"
				Else
					adressedest = rs.Fields("ENV_DRE_ADRESSE").Value & "@" & rs.Fields("ENV_DRE_DOMAINE").Value
					typeflux = "DRE"
					soussujet = "DR"
				End If
				
				' VB And does not short-circuit, so the ini flag is read even when RSStest is
				' false. When all three conditions hold, the flow is kept real (for example
				' "FSE/B2"). Otherwise character 24 of ENV_REGROUP_FIC, compared in upper case,
				' picks TEST or DEMO, for example "t" gives "FSETEST/B2". When that character is
				' neither, ENV_TYPE_FLUX decides.
				If RSStest And Mid(adressedest, 3, 3) = "349" And GetPrivateProfileint("RSS", "fsereelle", 0, tcecini) <> 0 Then
					typeflux = typeflux & "/" & soussujet
				Else
					Select Case UCase(Mid(rs.Fields("ENV_REGROUP_FIC").Value, 24, 1))
						Case "T"
							typeflux = typeflux & "TEST/" & soussujet
						Case "D"
							typeflux = typeflux & "DEMO/" & soussujet
						Case Else
							If NullDonneVide(rs.Fields("ENV_TYPE_FLUX")) = "D" Then
								typeflux = typeflux & "DEMO/" & soussujet
							Else
								If NullDonneVide(rs.Fields("ENV_TYPE_FLUX")) = "T" Then
									typeflux = typeflux & "TEST/" & soussujet
								Else
									typeflux = typeflux & "/" & soussujet
								End If
							End If
					End Select
				End If
				
				' This loads every row of the BAL/file pair whatever its ENV_ETAT, so all of them
				' are counted and marked below.
				sRequete = "SELECT ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_PREFIXE_SUJET, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_BAL)='" & Replace(bal, "'", "''") & "') AND ((ENVOI_LOT.ENV_FICHIER)='" & Replace(fic, "'", "''") & "'))"
				rs2 = base_envoi.OpenRecordset(sRequete)
				nbfse = 0
				nblot = 0
				prefix = ""
				Do While Not rs2.EOF
					' The lot number and the subject prefix come from the first row returned,
					' while nbfse adds up ENV_NBRE_FSE over all rows of the pair.
					If nblot = 0 Then
						nblot = CInt(rs2.Fields("ENV_CODE").Value)
						prefix = NullDonneVide(rs2.Fields("ENV_PREFIXE_SUJET"))
					End If
					nbfse = nbfse + rs2.Fields("ENV_NBRE_FSE").Value
					rs2.MoveNext()
				Loop 
				
				' Vérifie que le sujet fourni correspond à celui défini dans FISISV32.DLL
				If encoursagrement <> 0 Then
					' Right(Left("SV140700/",8),6) is "140700", so a prefix such as "SV140700"
					' passes. A mismatch only shows a warning, and the send goes ahead.
					If VB.Right(prefix, 6) <> VB.Right(VB.Left("SV140700/", 8), 6) Then
						MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & vbCr & vbLf & "Sujet fourni par les SSV : " & VB.Right(prefix, 6) & vbCr & vbLf & "Sujet défini dans FISISV32.DLL : " & VB.Right(VB.Left("SV140700/", 8), 6))
					End If
				End If
				' This emitter ident becomes the second segment of the subject.
				If moderemplacement = 1 Then
					typeemetteur = "00000" & identremplace & cleidentremplace
				Else
					typeemetteur = rs.Fields("ENV_ARL_EMETTEUR").Value
				End If
				
				' The subject is prefix/emitter/<yyyymmdd><hhnnss><lot:5 digits>/<count:5 digits>.
				' For example, lot 42 with 3 FSE and no prefix on invoice type 1 gives
				' "SV140700/E/<date><time>00042/00003". A Null type uses "SV131000/", and any
				' other type uses "DR" & "140700/".
				If Len(prefix) = 0 Then
					If IsDBNull(rs.Fields("ENV_TYPE_FACTURE").Value) Then
						nomfichier = "SV131000/" & typeemetteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(nblot, "00000") & "/" & VB6.Format(nbfse, "00000")
					Else
						If rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
							nomfichier = "SV140700/" & typeemetteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(nblot, "00000") & "/" & VB6.Format(nbfse, "00000")
						Else
							nomfichier = "DR" & VB.Right("SV140700/", 7) & typeemetteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(nblot, "00000") & "/" & VB6.Format(nbfse, "00000")
						End If
					End If
				Else
					nomfichier = prefix & "/" & typeemetteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(nblot, "00000") & "/" & VB6.Format(nbfse, "00000")
				End If
				
				' Debug switches in tcecini let an operator override the destination or the
				' content type through a prompt that defaults to the computed value.
				If GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", 0, tcecini) Then
					adressedest = InputBox("FORCAGE : entrez le destinataire" & vbCrLf & "[Défaut : " & adressedest & "]", "FORCAGE", adressedest)
				End If
				
				If GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", 0, tcecini) Then
					typeflux = InputBox("FORCAGE : entrez le type de flux" & vbCrLf & "[Défaut : " & typeflux & "]", "FORCAGE", typeflux)
				End If
				
				' The call logs in as "0"&noadeli, appends suffixe_compression to the content type
				' and passes ENV_BAL & ENV_FICHIER as the file to send. Any nonzero result counts
				' as a failure.
				res = FISISV_RSSsend(RecupRSSid(noadeli), Trim(adressedest), nomfichier, typeflux & suffixe_compression, rs.Fields("ENV_BAL").Value & rs.Fields("ENV_FICHIER").Value)
				' On failure the function value stays 0. The current group keeps its state, and
				' the session is ended here.
				If res Then
					ResultatTransec = "Erreur rencontrée pendant l'envoi RSS : " & CStr(res)
					Log("Erreur rencontrée pendant l'envoi RSS : " & CStr(res))
					ResultatTransecInt = 0
					res = FISISV_RSSlogout
					res = FISISV_RSSclose
					rs2.Close()
					rs.Close()
					' Message de fin
					System.Windows.Forms.Cursor.Current = vbnormal
					TransEcrireResultat()
					Exit Function
				End If
				' Only the rows of the group that was just sent are updated, inside their own
				' transaction. Because the handler is armed after BeginTrans, enTransaction tells
				' it whether a rollback is due.
				DAODBEngine_definst.BeginTrans()
				enTransaction = True
				On Error GoTo FSess
				' Rewinds rs2, which the counting loop left at EOF.
				rs2.MoveFirst()
				Do While Not rs2.EOF
					rs2.Edit()
					rs2.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOYE
					' trans_nblots is a shared counter that goes up once per row, not once per
					' message.
					trans_nblots = trans_nblots + 1
					rs2.Fields("ENV_DATE_ENVOI").Value = VB.Today & " " & VB.TimeOfDay
					rs2.Fields("ENV_RSS_SUJET").Value = nomfichier
					rs2.Fields("ENV_RSS_DEST").Value = adressedest
					' A Null NB_TRANS counts as 0, so the first send stores 1.
					rs2.Fields("NB_TRANS").Value = NullDonneZero(rs2.Fields("NB_TRANS")) + 1
					rs2.Update()
					Log("Envoi RSS " & IIf(icompression = 1, "compressé ", "") & "lot=" & rs2.Fields("ENV_CODE").Value & " Numéro envoi=" & rs2.Fields("NB_TRANS").Value & " Praticien=" & nocps & " Message=" & nomfichier & " Destinataire=" & adressedest & " Contenu=" & typeflux & suffixe_compression)
					rs2.MoveNext()
				Loop 
				' The commit is made per group, so a later failure cannot undo groups that were
				' already sent.
				DAODBEngine_definst.CommitTrans()
				enTransaction = False
				rs2.Close()
				rs2 = Nothing
			End If
			rs.MoveNext()
		Loop 
		
		' Message de fin
		System.Windows.Forms.Cursor.Current = vbnormal
		rs.Close()
		rs = Nothing
		ResultatTransec = "Transmission effectuée correctement"
		ResultatTransecInt = True
		TransEcrireResultat()
		RSSEnvoyerFichiers = True
		Exit Function
		
' Any runtime error after the handler is armed ends up here, including errors in later groups. The
' function then returns 0, ends the session and rolls back only an open transaction.
FSess: 
		ResultatTransec = "ERREUR programme : " & ErrorToString
		ResultatTransecInt = 0
		TransEcrireResultat()
		Log("ERREUR programme : " & ErrorToString)
		res = FISISV_RSSlogout
		res = FISISV_RSSclose
		' Message de fin
		System.Windows.Forms.Cursor.Current = vbnormal
		If Not rs2 Is Nothing Then rs2.Close()
		If Not rs Is Nothing Then rs.Close()
		If enTransaction Then DAODBEngine_definst.Rollback()
	End Function
	
	
	''' <summary>
	''' Adds the "0" prefix that matches the rss.ini section names, for example "123" gives "0123".
	''' </summary>
	Public Function RecupRSSid(ByRef pCPS As String) As String
		RecupRSSid = "0" & pCPS
	End Function
	
	
	''' <summary>
	''' Runs receive-then-send for each eligible practitioner. It returns False on the first hard
	''' error or when any InsererCPS_v2 call refuses a practitioner.
	''' </summary>
	Public Function RSSTransferts(ByRef bJeCause As Short) As Short
		Dim bInitRSS As Short
		Dim rs As DAO.Recordset
		Dim nocps, noidentnat As String
		Dim resPop3 As Integer
		Dim resPop3pwd As Integer
		Dim valeurpwd As New VB6.FixedLengthString(255)
		
		' Message d'attente
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		
		Dim res As Integer
		Dim bRetour As Short
		Dim presencecps As Short
		
		bRetour = True
		presencecps = False
		
		' The default 1 limits the run to the current practitioner identtableprat. A value of 0
		' takes every practitioner with a billing ident and key.
		If GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) Then
			rs = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
		Else
			rs = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null")
		End If
		
		Do While Not rs.EOF
			' Message d'attente
			System.Windows.Forms.Application.DoEvents()
			
			' The billing ident joined with its key is the nocps used for mailbox paths and lot
			' lookups.
			nocps = rs.Fields("noidentfac").Value & rs.Fields("cleidentfac").Value
			
			' A single row with a Null noidentnat stops the whole run and returns False.
			If IsDBNull(rs.Fields("noidentnat").Value) Then
				MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & vbCrLf & "Télétransmission IMPOSSIBLE" & vbCrLf & "Contactez le support technique TransCAM", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
				ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
				ResultatTransecInt = 0
				' Message de fin
				System.Windows.Forms.Cursor.Current = vbnormal
				TransEcrireResultat()
				RSSTransferts = False
				rs.Close()
				Exit Function
			End If
			noidentnat = rs.Fields("noidentnat").Value
			
			' Si le praticien a un SMTPLogin différent du NOPS alors on se pose la question de savoir si l'on fait les transferts ou pas
			resPop3 = GetPrivateProfileString("0" & noidentnat, "Pop3Login", "", valeurpwd.Value, 255, "rss.ini")
			resPop3pwd = GetPrivateProfileString("0" & noidentnat, "Pop3Password", "", valeurpwd.Value, 255, "rss.ini")
			
			Select Case True
				Case resPop3 = 0 And resPop3pwd = 0
					resPop3 = GetPrivateProfileString("8" & noidentnat, "Pop3Login", "", valeurpwd.Value, 255, "rss.ini")
					resPop3pwd = GetPrivateProfileString("8" & noidentnat, "Pop3Password", "", valeurpwd.Value, 255, "rss.ini")
			End Select
			
			' A practitioner needs both a login and a password. Without them the row is skipped
			' and does not count toward presencecps.
			If resPop3 <> 0 And resPop3pwd <> 0 Then
				presencecps = True
				' A refusal marks the overall result as False, but the loop goes on to the next
				' practitioner.
				If InsererCPS_v2(noidentnat, rs.Fields("nomps").Value & " " & rs.Fields("prenomps").Value) = True Then
					' The session is opened only once per run. The result -1 is logged and the run
					' carries on, while any other nonzero result aborts it.
					If Not bInitRSS Then
						bInitRSS = True
						res = FISISV_RSSinit()
						If res = -1 Then
							Log("Erreur de connexion, Impossible d'accéder au Réseau Santé Social mais on continue")
						ElseIf res <> 0 Then
							ResultatTransec = "Erreur rencontrée dans RSS_init : " & CStr(res)
							Log("Erreur rencontrée dans RSS_init : " & CStr(res))
							ResultatTransecInt = 0
							' Message de fin
							System.Windows.Forms.Cursor.Current = vbnormal
							TransEcrireResultat()
							RSSTransferts = False
							rs.Close()
							Exit Function
						End If
					End If
					
					' Login uses "0"&noidentnat, while the error text shows the ident built from
					' nocps.
					res = FISISV_RSSlogin(RecupRSSid(noidentnat))
					If res <> 0 Then
						res = FISISV_RSSclose
						ResultatTransec = "Erreur de connexion, login=" & RecupRSSid(nocps)
						ResultatTransecInt = 0
						' Message de fin
						System.Windows.Forms.Cursor.Current = vbnormal
						TransEcrireResultat()
						Log("Erreur de connexion, login=" & RecupRSSid(nocps))
						RSSTransferts = False
						rs.Close()
						Exit Function
					End If
					
					Log("Réception des fichiers : no de cps = " & nocps)
					' The order matters: received acknowledgements and responses are processed
					' before new lots are sent. Lots without an acknowledgement and the files to
					' update are handled afterwards, then the practitioner is logged out.
					If RSSrecevoir(nocps, -1) Then
						Call TransTraiterTousARLetRSP_BALin(True)
						Call TransTraiterTousANRetService_BALerr(True)
						Log("Envoi des fichiers : no de cps = " & nocps)
						' RSSEnvoyerFichiers returns True (-1) only on full success, so anything
						' else is treated as an error.
						If RSSEnvoyerFichiers(nocps, noidentnat, -1) <> True Then
							ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & nocps
							ResultatTransecInt = 0
							' Message de fin
							System.Windows.Forms.Cursor.Current = vbnormal
							TransEcrireResultat()
							Log("Erreur d'envoi des fichiers : no de cps = " & nocps)
							RSSTransferts = False
							res = FISISV_RSSlogout
							If Not bInitRSS Then
								res = FISISV_RSSclose
							End If
							rs.Close()
							Exit Function
						End If
						res = TransTraiterLotsPraticienSansARL(nocps)
					Else
						ResultatTransec = "Erreur de réception des fichiers : no de cps = " & nocps
						ResultatTransecInt = 0
						' Message de fin
						System.Windows.Forms.Cursor.Current = vbnormal
						TransEcrireResultat()
						Log("Erreur de réception des fichiers : no de cps = " & nocps)
						RSSTransferts = False
						res = FISISV_RSSlogout
						If Not bInitRSS Then
							res = FISISV_RSSclose
						End If
						rs.Close()
						Exit Function
					End If
					transvoirfichiersamettreajour()
					
					res = FISISV_RSSlogout
					If Not bInitRSS Then
						res = FISISV_RSSclose
					End If
				Else
					bRetour = False
				End If
			End If
			rs.MoveNext()
		Loop 
		rs.Close()
		rs = Nothing
		
		' Closes the session opened once by the first successful initialization.
		If bInitRSS Then
			res = FISISV_RSSclose
		End If
		
		' Message de fin
		System.Windows.Forms.Cursor.Current = vbnormal
		
		' The warning is shown only to an interactive caller, and only when no practitioner had
		' both credentials.
		If bJeCause Then
			If Not presencecps Then
				MsgBox("L'accès au Réseau Santé Social n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "TransCAM")
			End If
		End If
		
		If bRetour Then
			RSSTransferts = True
		Else
			RSSTransferts = False
		End If
		
	End Function
	
	''' <summary>
	''' Receives this practitioner's files into &lt;balpath&gt;&lt;mailbox root&gt;\&lt;in dir&gt;,
	''' with rejected files going to the matching error directory. For example, base "X\", root "R"
	''' and the default "In\" give "X\R\In\". Returns False only when the receive call fails.
	''' </summary>
	Public Function RSSrecevoir(ByRef nocps As String, ByRef bJeCause As Short) As Short
		Dim res As Integer
		Dim rep As New VB6.FixedLengthString(255)
		Dim valeur As String
		Dim balinpath As String
		Dim balerrpath As String
		Dim tlbin As Integer
		Dim tlbinBAL_path As New VB6.FixedLengthString(255)
		Dim Range As String
		Dim cible As String
		Dim pathcps As String
		
		' Message d'attente
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		
		' Every path read from the ini gets a trailing backslash so that the directory parts can
		' simply be joined.
		tlbin = GetPrivateProfileString("inbox", "balinpath", "In\", rep.Value, 255, tcecini)
		balinpath = Trim(Left(rep.Value, tlbin))
		If VB.Right(balinpath, 1) <> "\" Then
			balinpath = balinpath & "\"
		End If
		
		tlbin = GetPrivateProfileString("RSS", "balerrpath", "Err\", rep.Value, 255, tcecini)
		balerrpath = Trim(Left(rep.Value, tlbin))
		If VB.Right(balerrpath, 1) <> "\" Then
			balerrpath = balerrpath & "\"
		End If
		
		tlbin = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", tlbinBAL_path.Value, 255, tcecini)
		Range = Trim(Left(tlbinBAL_path.Value, tlbin))
		If VB.Right(Range, 1) <> "\" Then
			Range = Range & "\"
		End If
		
		pathcps = TransGetRacineBAL(nocps, 1)
		If VB.Right(pathcps, 1) <> "\" Then
			pathcps = pathcps & "\"
		End If
		
		cible = Range & pathcps & balinpath
		' From here on Range holds the error directory, no longer the base path.
		Range = Range & pathcps & balerrpath
		
		If moderemplacement = 1 Then
			valeur = identremplace & cleidentremplace
			Log("Réception des fichier du PS : " & valeur & " (Mode remplacement)")
		Else
			valeur = nocps
		End If
		
		' The filter is "SV/00000" followed by the practitioner ident, or the replacement ident in
		' replacement mode. Results 0 and -1 both count as success. On any other result the
		' session is logged out and closed here.
		res = FISISV_RSSreceive(cible, Range, "SV/00000" & valeur)
		If res <> 0 And res <> - 1 Then
			res = FISISV_RSSlogout
			res = FISISV_RSSclose
			ResultatTransec = "Erreur de récupération des ARL et RSP"
			ResultatTransecInt = 0
			' Message de fin
			System.Windows.Forms.Cursor.Current = vbnormal
			TransEcrireResultat()
			Log("Erreur de récupération des ARL et RSP")
			RSSrecevoir = False
			Exit Function
		End If
		' Message de fin
		System.Windows.Forms.Cursor.Current = vbnormal
		' This success text is later overwritten by the result of the send step in RSSTransferts.
		ResultatTransec = "Transmission effectuée correctement"
		ResultatTransecInt = True
		TransEcrireResultat()
		RSSrecevoir = True
	End Function
End Module
