' Each function checks one rule through the FISISV32 calls, always in the same order. First it
' opens an input zone and fills it with groups built in the shared gsvmotcle or in a local
' GroupeSV. Then it runs a query, control or rule by name, with the reference date formatted as
' "yyyymmdd". Finally it reads result structures back with FISISV_RecupStruct and interprets their
' group type and fields. gsvmotcle is cleared, refilled and then overwritten by the answer in each
' call, so one check must finish reading its result before another starts.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module mControlesCCAM

	''' <summary>
	''' Queries rule "CCAM-41" for one act. If the answer is not group 3118, the result is False.
	''' Otherwise its first field decides: "N" gives False and "A" gives True. "B" gives True unless
	''' codedeplacement is "IK", and "C" gives True unless it is "ID". For example, "B" with "ID"
	''' returns True, and any other letter returns False. DateReference is late-bound and its text
	''' is read.
	''' </summary>
	Public Function RC6(ByRef DateReference As Object, ByRef acte As String, ByRef codedeplacement As String) As Boolean


		'***********************************acte de chirurgie gynecologique*****************************************
		'*acte de chirurgie gynecologique*
		'***********************************acte de chirurgie gynecologique*****************************************

		Dim CodeRetour As Integer
		Dim DateCR As String
		Dim Incr As Integer
		' The 10000-character buffer matches the length passed to FISISV_RecupStruct.
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)


		' The input zone must be opened before groups are added. SupprimerChamps drops fields left
		' in gsvmotcle by an earlier call.
		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3100
		gsvmotcle.AjouterChamp(acte)
		' Buffer and Taillebuffer together send the one-field group 3100.
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		DateCR = "CCAM-41"
		CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		Incr = 0
		' Index 0 fetches the first result structure. Loading it into gsvmotcle.Buffer replaces
		' the input group, so TypeDeGroupe and Item(0) now describe the answer.
		CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
		gsvmotcle.Buffer = chaine.Value


		If gsvmotcle.TypeDeGroupe = 3118 Then
			Select Case gsvmotcle.Item(Incr)
				Case "N" : Return False
				Case "A" : Return True
				Case "B"
					If codedeplacement = "IK" Then
						Return False
					Else
						Return True
					End If
				Case "C"
					If codedeplacement = "ID" Then
						Return False
					Else
						Return True
					End If
				Case Else
			End Select
		End If

		Return False


	End Function

	''' <summary>
	''' Same sequence as RC6, but with rule "CCAM-24". It returns True only when the answer is group
	''' 3116 and its first field is "O".
	''' </summary>
	Public Function RC7(ByRef DateReference As Object, ByRef acte As String) As Boolean


		'***********************************acte de chirurgie gynecologique*****************************************
		'*acte de chirurgie gynecologique*
		'***********************************acte de chirurgie gynecologique*****************************************

		Dim CodeRetour As Integer
		Dim DateCR As String
		Dim Incr As Integer
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3100
		gsvmotcle.AjouterChamp(acte)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		DateCR = "CCAM-24"
		CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		Incr = 0
		CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
		gsvmotcle.Buffer = chaine.Value

		If gsvmotcle.TypeDeGroupe = 3116 Then
			If gsvmotcle.Item(Incr) = "O" Then
				Return True
			Else
			End If
		End If

		Return False


	End Function

	''' <summary>
	''' Sends group 3230 with the insurance nature and then the act code, and runs control
	''' "C-Assurance". The return code alone decides: 0 gives True and anything else gives False. No
	''' result structure is read.
	''' </summary>
	Public Function RC8(ByRef DateReference As Object, ByRef natureassurance As String, ByRef CodeActe As String) As Boolean

		' tracage des regles de controles 'ASSURANCE'

		Dim DateCR As String
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)
		Dim CodeRetour As Integer

		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3230
		gsvmotcle.AjouterChamp(natureassurance)
		gsvmotcle.AjouterChamp(CodeActe)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		DateCR = "C-Assurance"
		CodeRetour = FISISV32.FISISV_SRT_ControlerDonnees(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		If CodeRetour = 0 Then
			Return True
		Else
		End If
		Return False

	End Function

	''' <summary>
	''' Queries rule "TB08-1" for one caisse and applies the same group 3116 / "O" test as RC7.
	''' </summary>
	Public Function RC11(ByRef DateReference As Object, ByRef caisse As Short) As Boolean


		'***********************************regles de visibilite*****************************************
		'*regle de visibilite*
		'***********************************regles de visibilite*****************************************

		Dim CodeRetour As Integer
		Dim DateCR As String
		Dim Incr As Integer
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3120
		' Str puts a leading space before a non-negative number, and Trim removes it, so 12 is
		' sent as "12".
		gsvmotcle.AjouterChamp(Trim(Str(caisse)))
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		' DateReference may be a DateTime, a TextBox or another value. A TextBox is formatted
		' through its text, and the other cases are formatted directly. The rule name is the same
		' in every branch.
		If TypeOf DateReference Is DateTime Then
			DateCR = "TB08-1"
			CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference, "yyyymmdd"))
		ElseIf TypeOf DateReference Is System.Windows.Forms.TextBox Then
			DateCR = "TB08-1"
			CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		Else
			DateCR = "TB08-1"
			CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference, "yyyymmdd"))
		End If
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		Incr = 0
		CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
		gsvmotcle.Buffer = chaine.Value

		If gsvmotcle.TypeDeGroupe = 3116 Then
			If gsvmotcle.Item(Incr) = "O" Then
				Return True
			Else
			End If
		End If

		Return False


	End Function

	''' <summary>
	''' Adds two group 3121 entries, one per modifier, and queries "TB09-1". It is True only when
	''' the answer is group 3116 with first field "O".
	''' </summary>
	Public Function RC12(ByRef DateReference As Object, ByRef mod1 As String, ByRef mod2 As String) As Boolean


		'*********************************** utilisation croisée de modificateur *****************************************
		'* incompatibilité entre deux modificateurs*
		'********************************** utilisation croisée de modificateur *****************************************

		Dim CodeRetour As Integer
		Dim DateCR As String
		Dim Incr As Integer
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3121
		gsvmotcle.AjouterChamp(mod1)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		' The group is cleared before reuse, so the second entry carries only mod2. Both entries
		' stay in the zone because each was sent before the query.
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3121
		gsvmotcle.AjouterChamp(mod2)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")


		DateCR = "TB09-1"
		CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		' Unlike the other queries, the error check here uses 0. When it reports an error, False
		' is returned before any result is read.
		If FISISV32.TrapSSVError(CodeRetour, 0, "") Then
			Return False
		End If

		Incr = 0
		CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
		gsvmotcle.Buffer = chaine.Value

		If gsvmotcle.TypeDeGroupe = 3116 Then
			If gsvmotcle.Item(Incr) = "O" Then
				Return True
			Else
			End If
		End If

		Return False


	End Function

	''' <summary>
	''' DateReference is a Date here and is formatted directly. Group 3250 carries the birth date,
	''' act, activity and phase in that order. Control "C-Age-2" returns 0 for True.
	''' </summary>
	Public Function RC13(ByRef DateReference As Date, ByRef Datenaissance As String, ByRef CodeActe As String, ByRef cadeactivite As String, ByRef codephase As String) As Boolean

		'acte de chirurgie gynecologique

		Dim DateCR As String
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)
		Dim CodeRetour As Integer


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3250
		gsvmotcle.AjouterChamp(Datenaissance)
		gsvmotcle.AjouterChamp(CodeActe)
		gsvmotcle.AjouterChamp(cadeactivite)
		gsvmotcle.AjouterChamp(codephase)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		DateCR = "C-Age-2"
		CodeRetour = FISISV32.FISISV_SRT_ControlerDonnees(DateCR, Compatibility.VB6.Format(DateReference, "yyyymmdd"))
		FISISV32.TrapSSVError(CodeRetour, 0, "")
		If CodeRetour = 0 Then
			Return True
		Else
		End If
		Return False

	End Function

	''' <summary>
	''' Checks the teeth recorded on line ligneWork of facfse.wprestCCAM against its act. A blank
	''' tooth detail means there is nothing to check, so it returns True without calling the engine.
	''' </summary>
	Public Function RC14(ByRef DateReference As Object, ByRef ligneWork As Integer) As Boolean


		Dim CodeRetour2 As Integer
		Dim DateCR As String
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)
		Dim numdent As String
		Dim Icr As Integer
		Dim [Structure] As New GroupeSV

		If Trim(facfse.wprestCCAM(ligneWork).wdetaildent) = "" Then
			RC14 = True
			Exit Function
		End If

		CodeRetour2 = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour2, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3300
		gsvmotcle.AjouterChamp("1")
		' The "0000" suffix makes a twelve-character date with hour and minute set to zero.
		gsvmotcle.AjouterChamp(Compatibility.VB6.Format(DateReference.text, "yyyymmdd0000"))
		gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
		gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wactiviteCCAM)
		gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wphasetraitementCCAM)
		CodeRetour2 = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour2, -1, "")

		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 2200
		gsvmotcle.AjouterChamp("1")
		' wdetaildent is read as 16 slots of 3 characters, and the first 2 characters of each slot
		' are the tooth number. Slot Icr starts at (Icr-1)*3+1, so slot 2 reads characters 4 and
		' 5. Val followed by "00" turns "5 " into "05". A blank or non-numeric slot gives "00" and
		' is sent as an empty field, which keeps every tooth at its position.
		For Icr = 1 To 16
			numdent = Compatibility.VB6.Format(Val(Mid(facfse.wprestCCAM(ligneWork).wdetaildent, (Icr - 1) * 3 + 1, 2)), "00")
			If numdent <> "00" Then
				gsvmotcle.AjouterChamp(numdent)
			Else
				gsvmotcle.AjouterChamp("")
			End If
		Next

		CodeRetour2 = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

		DateCR = "C-Dent"
		' Rule "C-Dent" is applied to both groups now in the zone.
		CodeRetour2 = FISISV32.FISISV_SRT_AppliquerRegle(DateCR)
		FISISV32.TrapSSVError(CodeRetour2, 0, "")
		If CodeRetour2 = 0 Then
			' The answer goes into a separate GroupeSV, so gsvmotcle still holds the sent teeth.
			' Item(Icr) of both groups then refers to the same slot, since Item(0) is the "1".
			' Each "N" adds a code-22 forcing entry naming the tooth, yet the function still
			' returns True. It returns False only when the rule call itself fails.
			CodeRetour2 = FISISV32.FISISV_RecupStruct(0, chaine.Value, 10000)
			[Structure].Buffer = chaine.Value
			For Icr = 1 To 16
				If [Structure].Item(Icr) = "N" Then
					AjouterForcage("", ligneWork, 22, "Le numéro de dent " & gsvmotcle.Item(Icr) & " n'est pas compatible avec l'acte " & facfse.wprestCCAM(ligneWork).wacteCCAM)
				End If
			Next Icr
			RC14 = True
		Else
			RC14 = False
		End If

	End Function

	Public Function RC15RC17(ByRef DateReference As Date, ByRef DatePrestas As Date) As Boolean

		Dim DateCR As String
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)
		Dim CodeRetour As Integer
		Dim Incr As Integer
		Dim j As Integer
		Dim [Structure] As New GroupeSV
		Dim Resultat As Boolean


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()

		For Incr = 1 To mdetailCCAM.wmaxLignCCAM

			[Structure].SupprimerChamps()
			[Structure].TypeDeGroupe = 3310
			' The "###0" format gives the line number without padding, so 7 becomes "7". The
			' results later refer back to lines by this number.
			[Structure].AjouterChamp(Compatibility.VB6.Format(Incr, "###0"))
			[Structure].AjouterChamp(Compatibility.VB6.Format(DatePrestas, "yyyymmdd0000"))
			[Structure].AjouterChamp(facfse.wprestCCAM(Incr).wacteCCAM) : [Structure].AjouterChamp(facfse.wprestCCAM(Incr).wactiviteCCAM)
			' Every line takes its executant from saisiefse(MDetail.Indc). When that numident is
			' blank, fields 8 and 9 of the current vbcartecps situation are used instead.
			If Trim(saisiefse(MDetail.Indc).executantligne.numident) = "" Then
				[Structure].AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(8))
				[Structure].AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(9))
			Else
				[Structure].AjouterChamp(Trim(saisiefse(MDetail.Indc).executantligne.numident))
				[Structure].AjouterChamp(Trim(saisiefse(MDetail.Indc).executantligne.cleident))
			End If
			CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree([Structure].Buffer, [Structure].Taillebuffer)


			' Each forced control is sent with its line number and its Regle.
			For j = 1 To 42
				If facfse.wprestCCAM(Incr).tControles_Renamed(j).Force Then
					[Structure].SupprimerChamps()
					[Structure].TypeDeGroupe = 3530
					[Structure].AjouterChamp(Compatibility.VB6.Format(Incr, "###0"))
					[Structure].AjouterChamp(facfse.wprestCCAM(Incr).tControles_Renamed(j).Regle)
					CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree([Structure].Buffer, [Structure].Taillebuffer)
				Else
				End If
			Next j
		Next Incr

		DateCR = "C-Compatibilite"
		CodeRetour = FISISV32.FISISV_SRT_AppliquerRegle(DateCR)
		FISISV32.TrapSSVError(CodeRetour, 0, "")
		If CodeRetour = 0 Then
			Resultat = True : Incr = 0
			' Reads results by increasing index until RecupStruct returns 3531 or -4. In each
			' result, Item(0) is the line, Item(2) the status and Item(3) the text. Status 3 adds
			' forcing code 36 and status 4 adds code 37, and both make the result False. Statuses
			' 1 and 2 change nothing. For example, results with statuses 1 then 4 add one code-37
			' entry and return False.
			Do
				CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
				If CodeRetour = 3531 Then
					Exit Do
				End If
				' On -4 the index is not advanced and the loop condition ends the loop.
				If Not (CodeRetour = -4) Then
					[Structure].Buffer = chaine.Value
					Select Case [Structure].Item(2)
						Case 1

						Case 2
							' Only advances to the next result index.
							GoTo suite_boucle
						Case 3 'neutralise
							AjouterForcage("", Val([Structure].Item(0)), 36, [Structure].Item(3))
							Resultat = False
						Case 4 ' forcage
							AjouterForcage("", Val([Structure].Item(0)), 37, [Structure].Item(3))
							Resultat = False
					End Select
suite_boucle:
					Incr = Incr + 1
				End If
			Loop While Not (CodeRetour = -4)

			RC15RC17 = Resultat
			Exit Function
		End If

		' Reached only when the rule call did not return 0, so no results are read.
		RC15RC17 = False

	End Function

	''' <summary>
	''' Sends one modifier as group 3121 and queries "TB10-2". It returns True only for an answer of
	''' group 3116 whose first field is "O".
	''' </summary>
	Public Function RC18(ByRef DateReference As Object, ByRef modificateur As String) As Boolean


		'*********************************** emploi d'un modificateur avec des codes ccam restrictif *****************************************
		'********************************** emploi d'un modificateur avec des codes ccam restrictif inter-version*****************************************

		Dim CodeRetour As Integer
		Dim DateCR As String
		Dim Incr As Integer
		Dim chaine As New Compatibility.VB6.FixedLengthString(10000)


		CodeRetour = FISISV32.FISISV_SRT_CommencerZoneEntree()
		FISISV32.TrapSSVError(CodeRetour, -1, "")
		gsvmotcle.SupprimerChamps()
		gsvmotcle.TypeDeGroupe = 3121
		gsvmotcle.AjouterChamp(modificateur)
		CodeRetour = FISISV32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		DateCR = "TB10-2"
		CodeRetour = FISISV32.FISISV_SRT_ConsulterDonnee(DateCR, Compatibility.VB6.Format(DateReference.text, "yyyymmdd"))
		FISISV32.TrapSSVError(CodeRetour, -1, "")

		Incr = 0
		CodeRetour = FISISV32.FISISV_RecupStruct(Incr, chaine.Value, 10000)
		gsvmotcle.Buffer = chaine.Value

		If gsvmotcle.TypeDeGroupe = 3116 Then
			If gsvmotcle.Item(Incr) = "O" Then
				Return True
			Else
			End If
		End If

		Return False


	End Function

End Module
