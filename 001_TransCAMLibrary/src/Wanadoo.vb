Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module Wanadoo
	
	'Rôle : Envoi de la FSE à Wanadoo Santé
	'Entrée : numéro du CPS + BAL + FICHIER
	'Sortie : True si l'envoi s'est bien passé, 0 sinon
	'Appelé par : WANADOOTransferts
	Public Function WANADOOEnvoyerFichiers(ByRef nocps As String, ByRef bJeCause As Short) As Short
		
		' Sends one file per BAL+FICHIER pair of this practitioner's lots and marks every row of
		' the pair as sent in a transaction. Returns True, or 0 on the first failure.
		Dim retour As Integer
		Dim EnvLot As DAO.Recordset
		Dim EnvLotMessageFSE As DAO.Recordset
		Dim sql As String
		Dim ligne As String
		Dim sujetFic As String
		Dim contenu As String
		' Variables de sauvegarde servant à rompre la transaction quand la BAL et le Fichier
		' change d'un enregistrement des lotes à l'autre
		Dim baldavant As String
		Dim fichierdavant As String
		Dim sujetFichier As String
		
		Dim destinataire As String
		Dim cleidentems As String
		Dim cleidentnat As String
		Dim noidentnat As String
		Dim ARL_emis As String
		'
		Dim i As Integer
		Dim nbtouteenvoi As Integer
		'
		Dim RC As Short
		Dim lot_ide_app As String
		Dim ress_contenu As String
		Dim baldest2 As String
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		baldavant = ""
		fichierdavant = ""
		
		If moderemplacement = 1 Then
			cleidentems = vbcartecps.identremplace & vbcartecps.cleidentremplace
		Else
			cleidentems = nocps
		End If
		
		' Quotes are doubled so the identifier can sit inside the SQL literal. Only rows at state
		' 5 for this emitter are selected.
		sql = "SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, " & "ENVOI_LOT.ENV_TYPE_FLUX, " & "ENVOI_LOT.ENV_DRE_ADRESSE," & "ENVOI_LOT.ENV_DRE_DOMAINE," & "ENVOI_LOT.ENV_TYPE_FACTURE, " & "ENVOI_LOT.ENV_TYPE_EMETTEUR, " & "ENVOI_LOT.ENV_ARL_EMETTEUR, " & "ENVOI_LOT.ENV_NOM_PRAT, " & "ENVOI_LOT.ENV_REGROUP_FIC, " & "ENVOI_LOT.ENV_BAL, " & "ENVOI_LOT.ENV_FICHIER " & "From ENVOI_LOT " & "Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = '" & Replace(cleidentems, "'", "''") & "') " & "And ((ENVOI_LOT.ENV_ETAT) = 5)) " & "order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER "
		
		EnvLot = base_envoi.OpenRecordset(sql)
		
		Do While Not EnvLot.EOF
			' The query is ordered by ENV_BAL then ENV_FICHIER, and DISTINCT can still return
			' several rows for the same pair (they differ in another selected column). Only the
			' first row of each BAL+FICHIER pair is acted on, so each file is sent once.
			If (EnvLot.Fields("ENV_BAL").Value <> baldavant) Or (EnvLot.Fields("ENV_FICHIER").Value <> fichierdavant) Then
				baldavant = EnvLot.Fields("ENV_BAL").Value
				fichierdavant = EnvLot.Fields("ENV_FICHIER").Value
				
				If (EnvLot.Fields("ENV_TYPE_FACTURE").Value = 1) Or (IsDBNull(EnvLot.Fields("ENV_TYPE_FACTURE").Value)) Then
					' Characters 17-18 and 21-23 of ENV_REGROUP_FIC select the recipient. A null
					' invoice type is handled as type 1.
					destinataire = TransRecupAdressDest(Mid(EnvLot.Fields("ENV_REGROUP_FIC").Value, 17, 2), Mid(EnvLot.Fields("ENV_REGROUP_FIC").Value, 21, 3))
					
					lot_ide_app = "FSE"
					ress_contenu = "B2"
				Else
					destinataire = EnvLot.Fields("ENV_DRE_ADRESSE").Value & "@" & EnvLot.Fields("ENV_DRE_DOMAINE").Value
					
					lot_ide_app = "DRE"
					ress_contenu = "DR"
				End If
				
				'Recopie du code de l'envoi SIL 20140618
				' sauf RSS test.
				If (RSStest And Mid(destinataire, 3, 3) = "349" And declare32.GetPrivateProfileint("RSS", "fsereelle", 0, tcecini) <> 0) Then
					baldest2 = lot_ide_app & "/" & ress_contenu
				Else
					'DSA006
					
					Select Case UCase(Mid(EnvLot.Fields("ENV_REGROUP_FIC").Value, 24, 1))
						Case "T"
							baldest2 = lot_ide_app & "TEST/" & ress_contenu
						Case "D"
							baldest2 = lot_ide_app & "DEMO/" & ress_contenu
						Case Else
							If NullDonneVide(EnvLot.Fields("ENV_TYPE_FLUX")) = "D" Then
								baldest2 = lot_ide_app & "DEMO/" & ress_contenu
							ElseIf NullDonneVide(EnvLot.Fields("ENV_TYPE_FLUX")) = "T" Then 
								baldest2 = lot_ide_app & "TEST/" & ress_contenu
							Else
								baldest2 = lot_ide_app & "/" & ress_contenu
							End If
					End Select
				End If
				'Fin de la modification SIL 20140618
				
				'Préparation des lots d'envoi FSE
				'Récupération des Messages FSE/DRE concernés par une BAL+FICHIER (associés à un lot)
				sql = "SELECT ENVOI_LOT.ENV_CODE, " & "ENVOI_LOT.ENV_PREFIXE_SUJET, " & "ENVOI_LOT.NB_TRANS, " & "ENVOI_LOT.ENV_BAL, " & "ENVOI_LOT.ENV_FICHIER, " & "ENVOI_LOT.ENV_NBRE_FSE, " & "ENVOI_LOT.ENV_ETAT, " & "ENVOI_LOT.ENV_DATE_ENVOI, " & "ENVOI_LOT.ENV_RSS_SUJET, " & "ENVOI_LOT.ENV_RSS_DEST " & "From ENVOI_LOT " & "WHERE (((ENVOI_LOT.ENV_BAL)='" & Replace(EnvLot.Fields("ENV_BAL").Value, "'", "''") & "') " & "AND ((ENVOI_LOT.ENV_FICHIER)='" & Replace(EnvLot.Fields("ENV_FICHIER").Value, "'", "''") & "'))"
				' This picks up every ENVOI_LOT row sharing this BAL and FICHIER, whatever its
				' emitter or state. All of them are counted, sent as one file and marked together
				' below.
				EnvLotMessageFSE = base_envoi.OpenRecordset(sql)
				
				' il faut boucler pour calculer le nombre total de fse
				' et récupérer le numéro d'envoi
				'
				nbtouteenvoi = 0
				i = 0
				sujetFichier = ""
				
				Do While Not EnvLotMessageFSE.EOF
					' i takes the ENV_CODE of the first row returned. If that code is 0, the next
					' row's code and prefix replace it.
					If (i = 0) Then
						i = EnvLotMessageFSE.Fields("ENV_CODE").Value
						sujetFichier = NullDonneVide(EnvLotMessageFSE.Fields("ENV_PREFIXE_SUJET"))
					End If
					nbtouteenvoi = nbtouteenvoi + EnvLotMessageFSE.Fields("ENV_NBRE_FSE").Value
					EnvLotMessageFSE.MoveNext()
				Loop 
				
				If encoursagrement <> False Then
					' Right(Left("SV140700/", 8), 6) is "140700". A mismatch only warns; the send
					' still goes ahead with the stored prefix.
					If Right(sujetFichier, 6) <> Right(Left("SV140700/", 8), 6) Then
						MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & vbCrLf & "Sujet fourni par les SSV : " & Right(sujetFichier, 6) & vbCrLf & "Sujet défini dans FISISV32.DLL : " & Right(Left("SV140700/", 8), 6))
					End If
				End If
				
				' ----------------------------------------------------------------------------
				' Envoi du fichier ; rq : qd on est en remplacement, le contenu du fichier
				' pointe sur le PS qui va permettre de décrypter ; on ne peut pas partir de
				' EnvLot.Fields("ENV_NO_EMETTEUR").Value car ils sont identiques entre les 4 pos
				' -----------------------------------------------------------------------------
				If moderemplacement = 1 Then
					' In replacement mode the emitter comes from the replacement card, because
					' ENV_ARL_EMETTEUR is the same for all the stations.
					ARL_emis = "00000" & vbcartecps.identremplace & vbcartecps.cleidentremplace
				Else
					ARL_emis = EnvLot.Fields("ENV_ARL_EMETTEUR").Value
				End If
				
				' En mode FSE ou DRE 'classique' ; FSE/identifiant FACTURANT
				If Len(sujetFichier) = 0 Then
					' l'enveloppe SOAP est suffisante (pas de préfixe dans le sujet)
					If IsDBNull(EnvLot.Fields("ENV_TYPE_FACTURE").Value) Then
						' Subject layout is prefix/ARL_emis/yyyymmddhhnnss plus i on 5
						' digits/total on 5 digits. For example, i = 71 and 3 FSE end in
						' "...00071/00003". Format "00000" pads but does not truncate, so values
						' above 99999 widen the field.
						sujetFic = "SV131000/" & ARL_emis & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(i, "00000") & "/" & VB6.Format(nbtouteenvoi, "00000")
					ElseIf EnvLot.Fields("ENV_TYPE_FACTURE").Value = 1 Then 
						sujetFic = "SV140700/" & ARL_emis & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(i, "00000") & "/" & VB6.Format(nbtouteenvoi, "00000")
					Else
						' "DR" followed by Right("SV140700/", 7) gives "DR140700/".
						sujetFic = "DR" & Right("SV140700/", 7) & ARL_emis & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(i, "00000") & "/" & VB6.Format(nbtouteenvoi, "00000")
					End If
				Else
					' il faut respecter la norme SOAP, une enveloppe avec un préfixe quel qu'il soit :
					' SVnnnnnn/0000000000/FSEyyyymmddhhnnssnnnnn/00000
					sujetFic = sujetFichier & "/" & ARL_emis & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(i, "00000") & "/" & VB6.Format(nbtouteenvoi, "00000")
				End If
				
				' Formes générique d'un identifiant LOT
				' SSSSSSS/aaaaaaaaaaaaaaaa/yyyymmdd/00000
				' Régule  : SV140700/10000071/20080503/00001
				' Demande : FSE0000/00000071/20080503/00001
				' DR140700/0000110002030405/20080810123400001/00100
				
				' ----------------------------
				' FORCAGE DEBUG DEST et TYPEFLUX via TRANSCAM.INI
				' ----------------------------
				
				If (GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", 0, tcecini)) Then destinataire = InputBox("FORCAGE : entrez le destinataire" & vbCrLf & "[Défaut : " & destinataire & "]", "FORCAGE", destinataire)
				If (GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", 0, tcecini)) Then baldest2 = InputBox("FORCAGE : entrez le type de flux" & vbCrLf & "[Défaut : " & baldest2 & "]", "FORCAGE", baldest2)
				
				' 0809 ajout du suffixe compression (qui contient .zip ou rien du tout)
				retour = FISISV_WANADOOsend(RecupRSSid(nocps), Trim(destinataire), sujetFic, baldest2 & suffixe_compression, EnvLot.Fields("ENV_BAL").Value & EnvLot.Fields("ENV_FICHIER").Value)
				
				' On a send failure, the session is logged out and closed and the function returns
				' 0. Rows of this pair and of all later pairs keep their state.
				If (retour <> 0) Then
					ResultatTransec = "Erreur rencontrée pendant l'envoi Wanadoo Santé : " & CStr(retour)
					Log("Erreur rencontrée pendant l'envoi Wanadoo Santé : " & CStr(retour))
					ResultatTransecInt = 0
					' 20090728 suite comportement bizarre, on ferme tout et
					' on sort sans passer dans FISISV_close()
					retour = FISISV_WANADOOlogout()
					retour = FISISV_WANADOOclose()
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
					TransEcrireResultat()
					EnvLotMessageFSE.Close()
					EnvLot.Close()
					WANADOOEnvoyerFichiers = 0
					Exit Function
				End If
				
				
				' ON commence la mise à jour de la base
				UpgradeSupport.DAODBEngine_definst.BeginTrans()
				' Only errors raised from here on reach EnvoisErr and its Rollback. Earlier errors
				' propagate to the caller.
				On Error GoTo EnvoisErr
				
				' On change état des lots
				EnvLotMessageFSE.MoveFirst()
				Do While Not EnvLotMessageFSE.EOF
					EnvLotMessageFSE.Edit()
					EnvLotMessageFSE.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOYE
					trans_nblots = trans_nblots + 1
					EnvLotMessageFSE.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
					EnvLotMessageFSE.Fields("ENV_RSS_SUJET").Value = sujetFic
					EnvLotMessageFSE.Fields("ENV_RSS_DEST").Value = destinataire
					' NB_TRANS counts how many times this row has been sent; it appears in the log
					' line as the send number.
					EnvLotMessageFSE.Fields("NB_TRANS").Value = NullDonneZero(EnvLotMessageFSE.Fields("NB_TRANS")) + 1
					EnvLotMessageFSE.Update()
					
					Log("Envoi " & IIf(icompression = 1, "compressé ", "") & "Wanadoo Santé lot=" & EnvLotMessageFSE.Fields("ENV_CODE").Value & " Numéro envoi=" & EnvLotMessageFSE.Fields("NB_TRANS").Value & " Praticien=" & nocps & " Message=" & sujetFic & " Destinataire=" & destinataire & " Contenu=" & baldest2 & suffixe_compression)
					
					EnvLotMessageFSE.MoveNext()
				Loop 
				
				UpgradeSupport.DAODBEngine_definst.CommitTrans()
				' On ferme le RecordSet ; on a bien mis à jour tous les Messages et les Lots concernés par cet envoi
				EnvLotMessageFSE.Close()
				EnvLotMessageFSE = Nothing
				' FIN DES ENREGISTREMENTS D'UN COUPLE BAL/FICHIER.
			End If
			EnvLot.MoveNext()
		Loop 
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		EnvLot.Close()
		ResultatTransec = "Transmission effectuée correctement"
		' Success is reported as True (-1) and failure as 0, matching the caller's "<> True" test.
		ResultatTransecInt = True
		TransEcrireResultat()
		WANADOOEnvoyerFichiers = True
		Exit Function
EnvoisErr: 
		ResultatTransec = "ERREUR programme : " & ErrorToString
		ResultatTransecInt = False
		TransEcrireResultat()
		
		'*** LOG ***
		Log("ERREUR programme : " & ErrorToString)
		'*** LOG ***
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		' Only the pair in progress is undone. Pairs already committed in earlier iterations stay
		' marked as sent.
		UpgradeSupport.DAODBEngine_definst.Rollback()
		If Not EnvLotMessageFSE Is Nothing Then EnvLotMessageFSE.Close()
		EnvLot.Close()
		
		'DSA002
		WANADOOEnvoyerFichiers = 0
	End Function
	
	' *******************************************************************************
	' * Fonction de réception des fichiers
	' Rôle : Récupération des ARL et RSP sur RSS
	'       La BAL d'exposition est trouvée à partir du CPS (dest.OUT)
	'       nocps = clef chiffrement longue + PS + id_plateforme correspondant à ce clef
	' *******************************************************************************
	' * Réceptions : ARL  Sujet ,  FSE et suivant
	' Appelante  : WANADOOTransferts
	Public Function WANADOOrecevoir(ByRef nocps As String, ByRef bJeCause As Short) As Short
		' Downloads ARL/RSP into the practitioner's In box and rejected messages into its Err box.
		' On failure it logs out and closes the session.
		Dim BALrecep As New VB6.FixedLengthString(255)
		Dim baloutC As VB6.FixedLengthString
		Dim BALber As VB6.FixedLengthString
		Dim BALera As New VB6.FixedLengthString(255)
		Dim ligne As String
		Dim retour As Integer
		Dim longueur As Integer
		Dim racinein As String
		Dim balerreur As String
		Dim RC As Boolean
		
		Dim baloutd, baloutm As String
		Dim racineout As String
		
		Dim osechange, osechange_id As String
		
		Dim list_olc, list_buf As Object
		Dim racine_out As String
		Dim result As Integer
		Dim lot_ide_ser As String
		Dim traitement_bal_err As Boolean
		Dim cleidentems As String
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		
		' Lecture du répertoire IN RSS ; il faut rajouter 3 \ car on est sous
		' une forme schemaiptransfenv\rep1\rep2\rep3\
		longueur = GetPrivateProfileString("inbox", "balinpath", "In\", BALrecep.Value, 255, tcecini)
		' The API returns the number of characters copied. Left cuts the 255-character buffer at
		' that length before trimming.
		racinein = Trim(Left(BALrecep.Value, longueur))
		If Right(racinein, 1) <> "\" Then
			racinein = racinein & "\"
		End If
		
		' Lecture du répertoire ERR RSS ; il faut rajouter 1 \ car on est sous
		' une forme schemaiptransfenv\rep1\
		longueur = GetPrivateProfileString("RSS", "balerrpath", "Err\", BALrecep.Value, 255, tcecini)
		balerreur = Trim(Left(BALrecep.Value, longueur))
		If Right(balerreur, 1) <> "\" Then
			balerreur = balerreur & "\"
		End If
		
		' Lecture du répertoire OUT Générale
		longueur = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", BALera.Value, 255, tcecini)
		racineout = Trim(Left(BALera.Value, longueur))
		If Right(racineout, 1) <> "\" Then
			racineout = racineout & "\"
		End If
		
		racine_out = TransGetRacineBAL(nocps, 1)
		If Right(racine_out, 1) <> "\" Then
			racine_out = racine_out & "\"
		End If
		
		'BALer on rajoute la 5ème \
		' Lecture des mails à partir du répertoire IN : BALrec
		baloutd = racineout
		racineout = racineout & racine_out & racinein
		
		'BALerr on rajoute la 5ème \
		'récupére les mails en erreur dans le répertoire BALerr
		baloutd = baloutd & racine_out & balerreur
		
		If moderemplacement = 1 Then
			cleidentems = vbcartecps.identremplace & vbcartecps.cleidentremplace
			Log("Réception des fichier du PS : " & cleidentems & " (Mode remplacement)")
		Else
			cleidentems = nocps
		End If
		
		' le Chemin d'accès choisi : racineout (pour les ARL et RSP) et baloutd (pour les messages en erreur)
		' Se rappeler que pour SIL  il s'agit de relevés groupés de plusieurs RSS
		
		retour = FISISV_WANADOOreceive(racineout, baloutd, "SV/00000" & cleidentems)
		
		If retour = 0 Then
			WANADOOrecevoir = True
			
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			ResultatTransec = "Transmission effectuée correctement"
			ResultatTransecInt = True
			TransEcrireResultat()
		Else
			retour = FISISV_WANADOOlogout()
			retour = FISISV_WANADOOclose()
			ResultatTransec = "Erreur de récupération des ARL et RSP"
			ResultatTransecInt = False
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			TransEcrireResultat()
			
			' LOG
			Log("Erreur de récupération des ARL et RSP")
			
			WANADOOrecevoir = 0
			Exit Function
		End If
	End Function
	
	''' <summary>
	''' Runs receive, process, send and sync for each configured practitioner within one messaging
	''' session. Returns -1, or 0 on error or when a card is invalid.
	''' </summary>
	Public Function WANADOOTransferts(ByRef bJeCause As Short) As Short
		
		Dim RS As DAO.Recordset
		Dim res_sync As Integer
		Dim IdApp As String
		
		Dim optServ As Short
		Dim logincourant As String
		Dim login As String
		Dim cps_VALIDE As Boolean
		Dim typeanom As Short
		Dim pwd As New VB6.FixedLengthString(255)
		Dim retour As Integer
		Dim retourLogin As Integer
		Dim erreur_connexionRSS As Short
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		'****************************************************************************************
		'*                                    REMORQUES * ENVOI DES FICHIERS                     *
		'****************************************************************************************
		' PUIS
		' *******************************************************************************
		' * Procédure de réception et d'envoi des fichiers
		' Rôle : Envoi de la FSE
		' 231112 supprimer le contrôle idps car le dataclic n'a pas le temps d'alimenter la table PRAT
		' *******************************************************************************
		' Appelante : OPTransferts
		'On boucle pour tous les cps ayant un novident mais uniquement si en situation courante CPS; sinon tout le monde
		typeanom = -1
		
		optServ = 0
		
		' With situationcourante at its default of 1, only the current practitioner is processed;
		' otherwise every practitioner is.
		If GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) Then
			RS = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
		Else
			RS = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null")
		End If
		
		Do While Not RS.EOF
			' The billing number plus key names the "WS_0" section of fisisv32.ini and is passed
			' to RecupRSSid for login.
			logincourant = RS.Fields("noidentfac").Value & RS.Fields("cleidentfac").Value
			
			'dsa008
			If IsDBNull(RS.Fields("noidentnat").Value) Then
				MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & vbCrLf & "Télétransmission IMPOSSIBLE" & vbCrLf & "Contactez le support technique TransCAM", MsgBoxStyle.Critical, "TransCAM")
				ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
				ResultatTransecInt = 0
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				TransEcrireResultat()
				WANADOOTransferts = 0
				' This stops the whole run, including practitioners not yet processed.
				If erreur_connexionRSS Then retour = FISISV_WANADOOclose()
				RS.Close()
				GoTo quitter
			End If
			'dsa008
			
			login = RS.Fields("noidentnat").Value
			
			'DSA018 : DSA001
			
			retourLogin = GetPrivateProfileString("WS_0" & logincourant, "Pop3Login", "", pwd.Value, 255, "fisisv32.ini")
			
			
			retour = GetPrivateProfileString("WS_0" & logincourant, "Pop3Password", "", pwd.Value, 255, "fisisv32.ini")
			
			'DSA018 : DSA001
			
			If retourLogin Then
				' 20091202 : envois de fichiers, mais pas de lecture, si paramétré
				optServ = True
				
				' With pasdelecturecps set, the card is not read and is treated as valid.
				If GetPrivateProfileint("ParamEnv", "pasdelecturecps", 0, tcecini) Then
					cps_VALIDE = -1
				Else
					cps_VALIDE = vbcartecps.InsererCPS_v2(login, RS.Fields("nomps").Value & " " & RS.Fields("prenomps").Value)
				End If
				
				If (cps_VALIDE) Then
					' Initialisation du RSS une seule fois pour tous les praticiens
					If Not erreur_connexionRSS Then
						erreur_connexionRSS = -1
						
						'DSA006
						'On s'identifie
						retour = FISISV_WANADOOinit()
						
						If retour Then
							Select Case retour
								' -1001 means the user cancelled.
								Case -1001 ' annulation
									If (bJeCause) Then
										System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
										MsgBox("Transmission annulée par l'utilisateur.", MsgBoxStyle.Exclamation, "TransCAM")
									End If
									ResultatTransec = "Transmission annulée par l'utilisateur."
									RS.Close()
									ResultatTransecInt = False
									System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
									TransEcrireResultat()
									WANADOOTransferts = 0
									Exit Function

								Case Else
									ResultatTransec = "Erreur rencontrée dans WANADOOinit : " & CStr(retour)
									' LOG
									Log("Erreur rencontrée dans WANADOOinit : " & CStr(retour))
									RS.Close()
									ResultatTransecInt = 0
									System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
									TransEcrireResultat()
									WANADOOTransferts = 0
									Exit Function
							End Select
						End If
					End If
					
					'Connection RSS avec NUMERO CPS
					'DSA006
					retour = FISISV_WANADOOlogin(RecupRSSid(logincourant))
					
					If retour Then
						retour = FISISV_WANADOOclose()
						ResultatTransec = "Erreur de connexion, login=" & RecupRSSid(logincourant)
						ResultatTransecInt = 0
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
						TransEcrireResultat()
						' LOG
						Log("Erreur de connexion, login=" & RecupRSSid(logincourant))
						RS.Close()
						WANADOOTransferts = 0
						Exit Function
					End If
					
					'Réception des fichiers
					
					Log("Réception des fichiers : no de cps = " & logincourant)
					
					' The order is: receive, process the received ARL/RSP and ANR/service
					' messages, send, then handle lots without ARL. Acknowledgements are therefore
					' applied before new batches go out.
					If WANADOOrecevoir(logincourant, True) = True Then
						' DEBUT STEP VERIFICATION AUTHENTICITE MESSAGE
						TransTraiterTousARLetRSP_BALin(True)
						
						'Traitement Messages des ANR et services
						TransTraiterTousANRetService_BALerr(True)
						
						Log("Envoi des fichiers : no de cps = " & logincourant)
						
						'Envoi des fichiers
						If WANADOOEnvoyerFichiers(logincourant, True) <> True Then
							ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & logincourant
							ResultatTransecInt = 0
							System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
							TransEcrireResultat()
							
							' LOG
							Log("Erreur d'envoi des fichiers : no de cps = " & logincourant)
							RS.Close()
							
							'DSA002
							WANADOOTransferts = 0
							
							'DSA006
							retour = FISISV_WANADOOlogout()
							' 20090728 suite au comportement bizarre du close()
							If Not erreur_connexionRSS Then retour = FISISV_WANADOOclose()
							'DSA006
							
							Exit Function
						End If
						'FIN DE L'ENVOI NORMAL
						Log("Traitement des lots sans ARL " & logincourant)
						res_sync = TransTraiterLotsPraticienSansARL(logincourant)
					Else
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
						ResultatTransec = "Erreur de réception des fichiers : no de cps = " & logincourant
						ResultatTransecInt = 0
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
						TransEcrireResultat()
						
						' LOG
						Log("Erreur de réception des fichiers : no de cps = " & logincourant)
						RS.Close()
						
						'DSA002
						WANADOOTransferts = 0
						
						'DSA006
						retour = FISISV_WANADOOlogout()
						If Not erreur_connexionRSS Then retour = FISISV_WANADOOclose()
						'DSA006
						
						Exit Function
					End If
					
					' GESTION DES RUPTURES QUI ONT ETE EFFECTUEES MANUELLEMENT
					' par le transporteur. Ces lots sont dans les ARL
					Log("Voir fichiers à mettre à jour " & logincourant)
					transvoirfichiersamettreajour()
					
					Log("Déconnection " & logincourant)
					
					'DSA006
					retour = FISISV_WANADOOlogout()
					If Not erreur_connexionRSS Then retour = FISISV_WANADOOclose()
					'DSA006
				Else
					' One invalid card makes the function return 0, even if other practitioners
					' were processed.
					typeanom = 0
				End If
			End If
			RS.MoveNext()
		Loop 
		RS.Close()
		
		'DSA006
		If erreur_connexionRSS Then
			' 20090728 suite au comportement bizarre du close()
			retour = FISISV_WANADOOclose()
		End If
		'DSA006
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		'****************************************************************************************
		'*                                    INFORMATION DE FIN DE TRANSFERT                    *
		'****************************************************************************************
		If bJeCause <> False Then
			' optServ stays 0 only when no practitioner had a Pop3Login entry.
			If Not optServ Then
				MsgBox("L'accès à Wanadoo Santé n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.Information, "TransCAM")
			End If
		End If
		
		If typeanom <> 0 Then
			WANADOOTransferts = -1
			Exit Function
		Else
			WANADOOTransferts = 0
			Exit Function
		End If
		
quitter: 
	End Function
End Module
