' Manages the CCAM line checks that the user may override ("forçages") and the C-Association
' check. InitTableauControlesDansWork fills, once per work line, a table of controls giving each
' control's rule code, message, whether it can be forced and whether it applies at act level.
' Checks record each failure through AjouterForcage into the module-wide tForcages list. forcageOK
' then accepts that list only if every entry is forcible and already forced. CC1 sends all work
' lines and their forced rule codes to the FISISV engine in one call and records association-code
' mismatches under control 6. Option Compare Text makes every string comparison here
' case-insensitive, so "p" matches Case "P".
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM

	'Sub pour afficher un mesage d'erreur à l'utilisateur et lui demandant s'il veut forcer l'erreur
	Public Function msgboxforcage(ByRef message As String, ByRef noregle As String, ByRef numeropresta As Object) As Boolean
		Dim Result As Integer
		Dim i As Short
		'= on regarde d'abord si la règle a déjà été forcée
		For i = 1 To facfse.prest(numeropresta).nbforcageCCAM
			If facfse.prest(numeropresta).forcageCCAM(i) = noregle Then
				Return True
			End If
		Next i
		' No and Cancel are both treated as a refusal and reach the False branch.
		Result = MsgBox(message & vbCrLf & "Voulez-vous forcer cette erreur ?", MsgBoxStyle.YesNoCancel, "Erreur contrôle ligne facture")
		If Result = MsgBoxResult.Yes Then
			' The count is raised first so that ReDim Preserve grows the array to the new last
			' index before the rule code is stored there. Storing it before the resize would be
			' out of range.
			facfse.prest(numeropresta).nbforcageCCAM = facfse.prest(numeropresta).nbforcageCCAM + 1
			ReDim Preserve facfse.prest(numeropresta).forcageCCAM(facfse.prest(numeropresta).nbforcageCCAM)
			facfse.prest(numeropresta).forcageCCAM(facfse.prest(numeropresta).nbforcageCCAM) = noregle
			Return True
		Else
			Return False
		End If
	End Function
	
	'Sub pour initialiser le tableau des controles de la ligne work
	Public Sub InitTableauControlesDansWork(ByRef ligneWork As Integer, ByRef faireToutReforcer As Boolean)
		
		Dim i As Short
		' The loops below run from 0 to nbetapes, so 42 entries (0 to 41) are handled.
		Const nbetapes As Short = 41
		
		' An empty text in entry 0 marks a table not yet built. Entry 0 receives a non-empty text
		' further down, so later calls skip the whole setup and keep existing Force flags unless
		' faireToutReforcer is set.
		If facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Texte = "" Then
			' Entries 0 and 1 share rule CC8, entries 4 and 5 are CC9 and CC9B, and entries 29 and
			' 39 both carry CC7 further down. Indexes 10, 11, 23 and 28 get no rule or text.
			facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Regle = "CC8"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Regle = "CC8"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Regle = "RC1"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Regle = "RC2"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Regle = "CC9"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Regle = "CC9B"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Regle = "TC2"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Regle = "TC3"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Regle = "CC1"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Regle = "TC1"
			
			facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Regle = "RC3"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Regle = "RC4"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Regle = "RC5"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(15).Regle = "RC6"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(16).Regle = "RC7"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Regle = "RC8"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(18).Regle = "RC9"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(19).Regle = "RC11"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Regle = "RC12"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(21).Regle = "RC13"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Regle = "RC14"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(36).Regle = "RC15"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(37).Regle = "RC17"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(24).Regle = "RC16"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Regle = "RC18"
			
			
			facfse.wprestCCAM(ligneWork).tControles_Renamed(26).Regle = "CC3"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Regle = "CC5"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Regle = "CC7"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Regle = "CC11"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(31).Regle = "CC12"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(32).Regle = "CC13"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Regle = "CC14"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(34).Regle = "CC15"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(35).Regle = "CC16"
			
			facfse.wprestCCAM(ligneWork).tControles_Renamed(38).Regle = "X1"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(39).Regle = "CC7"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(40).Regle = "CX3"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(41).Regle = "CX4"
			
			
			
			
			
			' Most texts end with ": " so that AjouterForcage can append the offending value.
			' Entries whose text reads "Les libellés sont renvoyés par la fonction" rely on the
			' check passing its own message instead.
			facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Texte = "Cet acte n'existe pas dans le référentiel : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Texte = "Acte non valide à la date des soins : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Texte = "Code activité spécifié incompatible avec l'acte : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Texte = "Acte incompatible avec la phase de traitement spécifiée : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Texte = "Acte incompatible avec le code modificateur"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Texte = "Code modificateur incompatible avec l'age du bénéficiaire : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Texte = "Acte incompatible avec la spécialité de l'exécutant : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(15).Texte = "Frais de déplacement incompatibles avec l'acte CCAM : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(16).Texte = "Acte nécessitant une entente préalable : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Texte = "Compatibilité CCAM / Nature d'assurance"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(18).Texte = "Incompatibilité entre un acte et l'agrément radio de l'éxécutant : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(19).Texte = "Date d'exécution incompatible avec le modificateur Férie : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Texte = "Controle de compatibilité entre deux modificateurs"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(21).Texte = "Acte incompatible avec l'age du bénéficiaire : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Texte = "Les libellés sont renvoyés par la fonction"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(36).Texte = "Les libellés sont renvoyés par la fonction"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(37).Texte = "Les libellés sont renvoyés par la fonction"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(24).Texte = "Les libellés sont renvoyés par la fonction"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Texte = "Ce code modificateur ne peut pas être indiqué plus d'une fois sur l'ensemble de la facture : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Texte = "Les libellés sont renvoyés par la fonction"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(26).Texte = "Acte complémentaire ne pouvant être facturé seul : "
			' Entries 27, 31 and 34 get an empty text, so a failure recorded on them needs an
			' explicit message to show anything beyond the appended value.
			facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Texte = ""
			facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Texte = "Code regroupement incorrect pour l'acte : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Texte = "Modificateur inconnu : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Texte = "Demande de remboursement exceptiionnel"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(31).Texte = ""
			facfse.wprestCCAM(ligneWork).tControles_Renamed(32).Texte = "Renseignement des modificateurs pour les AMC impossible"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Texte = "Acte avec supplément de charge en cabinet. Vous devez indiquer C dans la colonne SC"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(34).Texte = ""
			facfse.wprestCCAM(ligneWork).tControles_Renamed(35).Texte = "La date de naissance du bénéficiaire est postérieure à la date des soins"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Texte = "Modificateur inconnu : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
			
			facfse.wprestCCAM(ligneWork).tControles_Renamed(38).Texte = "Saisie des numéros de dents traitées invalide"
			facfse.wprestCCAM(ligneWork).tControles_Renamed(39).Texte = "Code regroupement obligatoire pour la prestation : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(40).Texte = "Code justificatif d'exonération obligatoire pour la prestation : "
			facfse.wprestCCAM(ligneWork).tControles_Renamed(41).Texte = "Date d'entente préalable ou date de demande d'entente préalable invalide pour la prestation : "
			
			' Every control is first made non-forcible, and only the indexes listed after the
			' NiveauActe block are switched back to forcible.
			For i = 0 To nbetapes
				facfse.wprestCCAM(ligneWork).tControles_Renamed(i).Forcable = False
			Next i
			' All controls default to act level. Entries 36, 37, 24, 6 and 35 are then set to not
			' act level.
			For i = 0 To nbetapes
				facfse.wprestCCAM(ligneWork).tControles_Renamed(i).NiveauActe = True
			Next i
			facfse.wprestCCAM(ligneWork).tControles_Renamed(36).NiveauActe = False
			facfse.wprestCCAM(ligneWork).tControles_Renamed(37).NiveauActe = False
			facfse.wprestCCAM(ligneWork).tControles_Renamed(24).NiveauActe = False
			facfse.wprestCCAM(ligneWork).tControles_Renamed(6).NiveauActe = False
			facfse.wprestCCAM(ligneWork).tControles_Renamed(35).NiveauActe = False
			facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Forcable = True
			facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Forcable = True
			
		End If
		
		' Clearing Force on all 42 entries makes every earlier override count as not granted
		' again, whether or not the table was just built.
		If faireToutReforcer Then
			For i = 0 To nbetapes
				facfse.wprestCCAM(ligneWork).tControles_Renamed(i).Force = False
			Next i
		End If
		
	End Sub
	
	
	
	''' <summary>
	''' Appends one failure at 1-based index nForcages of tForcages, recording the work line z and
	''' the control index. If pMessage is empty, the label is the control's text followed by
	''' pDonnee. For example, control 14 with pDonnee "X" gives "Acte incompatible avec la
	''' spécialité de l'exécutant : X". Otherwise pMessage is used as it is.
	''' </summary>
	Public Sub AjouterForcage(ByRef pDonnee As String, ByRef z As Integer, ByRef nControle As Integer, ByRef pMessage As String)
		
		nForcages = nForcages + 1
		ReDim Preserve tForcages_Renamed(nForcages)
		
		tForcages_Renamed(nForcages).Wligne = z
		tForcages_Renamed(nForcages).controle = nControle
		If Len(pMessage) = 0 Then
			tForcages_Renamed(nForcages).libelle = facfse.wprestCCAM(z).tControles_Renamed(nControle).Texte & pDonnee
		Else
			tForcages_Renamed(nForcages).libelle = pMessage
		End If
	End Sub
	
	''' <summary>
	''' Returns True when no failures are recorded (nForcages = 0). Otherwise it stops at the first
	''' entry whose control on its own work line is either not forcible or forcible but not yet
	''' forced, and returns False.
	''' </summary>
	Public Function forcageOK() As Boolean
		Dim i As Integer
		Dim Resultat As Boolean
		
		Resultat = True
		For i = 1 To nForcages
			' Forcable and Force are read from the table of the line stored with the failure, not
			' from a fixed line.
			If facfse.wprestCCAM(tForcages_Renamed(i).Wligne).tControles_Renamed(tForcages_Renamed(i).controle).Forcable Then
				If Not facfse.wprestCCAM(tForcages_Renamed(i).Wligne).tControles_Renamed(tForcages_Renamed(i).controle).Force Then
					Resultat = False
					Exit For
				End If
			Else
				Resultat = False
				Exit For
			End If
		Next i
		forcageOK = Resultat
		
	End Function
	
	
	
	Public Function CC1(ByRef DateReference As Date, ByRef DatePrestas As Date) As Boolean
		
		' Date reference : On ne teste que la présence de codes associations
		
		
		
		Dim CC113 As Boolean
		Dim CC1N3 As Boolean
		
		Dim i As Integer
		Dim j As Integer
		Dim t As Integer
		Dim r As Integer
		Dim resu As GroupeSV
		' The fixed-length string gives FISISV_RecupStruct a buffer of exactly
		' WTAILLE_MAX_RESULTAT characters to fill, and the same size is passed with it.
		Const WTAILLE_MAX_RESULTAT As Integer = 10000
		Dim Presultat As New VB6.FixedLengthString(WTAILLE_MAX_RESULTAT)
		Dim nbLigneNCoeff As Integer
		Dim nbLigneNmodif As Integer
		
		' One GroupeSV object is reused for every input group and later for parsing each result,
		' so SupprimerChamps must clear it before each new group is built.
		resu = New GroupeSV
		nbLigneNCoeff = 0
		nbLigneNmodif = 0
		
		'MODIFICATION LE 12/11/2018 POUR PRENDRE EN COMPTE LA PRESENCE DE CCAM DE TYPE N
		'#####################################################################
		CC113 = False
		CC1N3 = False
		'#####################################################################
		
		
		t = FISISV_SRT_CommencerZoneEntree()
		
		'Nouvelle solution sur appel unique
		'=========================================================================================================================
		For i = 1 To wmaxLignCCAM
			
			resu.SupprimerChamps()
			resu.TypeDeGroupe = 3310
			resu.AjouterChamp((VB6.Format(i, "###0")))
			resu.AjouterChamp((VB6.Format(DatePrestas, "yyyymmdd0000")))
			resu.AjouterChamp(facfse.wprestCCAM(i).wacteCCAM)
			resu.AjouterChamp(facfse.wprestCCAM(i).wactiviteCCAM)
			' When the line's executant number is blank, fields 8 and 9 of the current card
			' situation situcps(situec) supply the executant instead.
			If Trim(saisiefse(MDetail.indc).executantligne.numident) = "" Then
				resu.AjouterChamp(situcps(situec).Fields(8))
				resu.AjouterChamp(situcps(situec).Fields(9))
			Else
				resu.AjouterChamp(Trim(saisiefse(MDetail.indc).executantligne.numident))
				resu.AjouterChamp(Trim(saisiefse(MDetail.indc).executantligne.cleident))
			End If
			t = FISISV_SRT_CompleterZoneEntree(resu.Buffer, resu.Taillebuffer)
			
			' For each control of line i already forced, a 3530 group with the line number and
			' that control's rule code is queued behind the line's 3310 group.
			For j = 1 To 42
				If facfse.wprestCCAM(i).tControles_Renamed(j).Force = True Then
					resu.SupprimerChamps()
					resu.TypeDeGroupe = 3530
					resu.AjouterChamp((VB6.Format(i, "###0")))
					resu.AjouterChamp(facfse.wprestCCAM(i).tControles_Renamed(j).Regle)
					t = FISISV_SRT_CompleterZoneEntree(resu.Buffer, resu.Taillebuffer)
				End If
			Next j
			
			
		Next i
		
		' The rule is applied once for all queued lines. A non-zero return makes CC1 False without
		' recording any failure.
		t = FISISV_SRT_AppliquerRegle("C-Association")
		TrapSSVError(t)
		If t = 0 Then
			CC1 = True
			r = 0
			' Result structures are read by index r from 0. A return of 3531 leaves the loop at
			' once, and -4 ends it after r is incremented. Any other code is parsed as a result:
			' field 0 is the work line, field 1 a second code and field 2 the association type.
			Do 
				t = FISISV_RecupStruct(r, Presultat.Value, WTAILLE_MAX_RESULTAT)
				If t = 3531 Then Exit Do
				If t <> -4 And t <> 3531 Then
					resu.Buffer = Presultat.Value
					' Types P and D expect the line to carry no association code. Types N and E
					' expect one to be present. A blank or single-space wassociationCCAM counts as
					' absent.
					Select Case resu(2)
						Case "P"
							If (facfse.wprestCCAM(Val(resu(0))).wassociationCCAM <> " " And facfse.wprestCCAM(Val(resu(0))).wassociationCCAM <> "") Then
								' Failures go to control 6 (rule CC1), whose stored text is only a
								' placeholder, so a full message naming the act is passed in.
								' Control 6 is forcible, so the user can override it.
								AjouterForcage("", Val(resu(0)), 6, "Association prévue : vous ne devez pas indiquer de code association pour la prestation " & facfse.wprestCCAM(resu(0)).wacteCCAM)
								CC1 = False
							End If
							nbLigneNCoeff = nbLigneNCoeff + 1
						Case "N"
							' For type N, the line's own association code 1 or 3 is noted
							' separately.
							Select Case facfse.wprestCCAM(Val(resu(0))).wassociationCCAM
								Case "1"
									CC113 = True
								Case "3"
									CC1N3 = True
							End Select
							If (facfse.wprestCCAM(Val(resu(0))).wassociationCCAM <> "3") Then nbLigneNmodif = nbLigneNmodif + 1 'Ajout le 26/07/2021
							If (facfse.wprestCCAM(Val(resu(0))).wassociationCCAM = " " Or facfse.wprestCCAM(Val(resu(0))).wassociationCCAM = "") Then
								AjouterForcage("", Val(resu(0)), 6, "Association non prévue : vous devez indiquer un code association pour la prestation " & facfse.wprestCCAM(resu(0)).wacteCCAM)
								CC1 = False
							End If
							' Here the test uses field 1 of the result rather than the line's
							' association code.
							If (resu(1) <> "3") Then nbLigneNCoeff = nbLigneNCoeff + 1
						Case "E"
							If (facfse.wprestCCAM(Val(resu(0))).wassociationCCAM = " " Or facfse.wprestCCAM(Val(resu(0))).wassociationCCAM = "") Then
								AjouterForcage("", Val(resu(0)), 6, "Association non prévue de type dentaire : vous devez indiquer un code association pour la prestation " & facfse.wprestCCAM(resu(0)).wacteCCAM)
								CC1 = False
							End If
						Case "D"
							If (facfse.wprestCCAM(Val(resu(0))).wassociationCCAM <> " " And facfse.wprestCCAM(Val(resu(0))).wassociationCCAM <> "") Then
								AjouterForcage("", Val(resu(0)), 6, "Association prévue de type dentaire : vous ne devez pas indiquer de code association pour la prestation " & facfse.wprestCCAM(resu(0)).wacteCCAM)
								CC1 = False
							End If
							nbLigneNCoeff = nbLigneNCoeff + 1
					End Select
				End If
				' r advances after every structure read, including the -4 one that ends the loop.
				r = r + 1
			Loop While t <> -4
		Else
			CC1 = False
		End If
		Return CC1
	End Function
End Module
