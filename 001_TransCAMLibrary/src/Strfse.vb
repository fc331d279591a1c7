' Holds the shared state and record layouts used to assemble and display an invoice of care acts,
' with two small helpers for the entry screens. VisualiserActes takes an invoice number and reads
' its header row. It then makes two passes over the stored, unsigned SSV blocks through a GroupeSV
' parser: the first indexes group 2100 labels by act number, the second renders each group type
' into one text, which then gains any error rows and payment returns before
' interface_librairie.affichemessage shows it. Along the way it sets the module-level messagenofse
' and messagetraitefse, so their values persist after the call. Structures with array fields must
' run their Initialize sub before those arrays are indexed, since a fresh structure value holds
' them as Nothing.
Option Strict Off
Option Explicit On
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module Strfse
	
	''' <summary>
	''' Set by VisualiserActes to the invoice number as text; Str puts a leading space before a
	''' positive number and Trim removes it, so 123 becomes "123".
	''' </summary>
	Public messagenofse As String
	''' <summary>
	''' Set by VisualiserActes from the first error row of the invoice only: True when that row is
	''' not marked corrected, False when it is. An invoice with no error rows leaves the previous
	''' value in place.
	''' </summary>
	Public messagetraitefse As Boolean
	
	''' <summary>
	''' Control codes. The values skip 10, 11, 23 and 28, so they are not a dense range and cannot
	''' be looped over blindly. Any new code must stay at or below cDERCTRL, which sizes the per-act
	''' control array.
	''' </summary>
	Public Const cCC8 As Short = 1
	Public Const cRC1 As Short = 2
	Public Const cRC2 As Short = 3
	Public Const cCC9 As Short = 4
	Public Const cCC9B As Short = 5
	Public Const cCC1 As Short = 6
	Public Const cTC2 As Short = 7
	Public Const cTC3 As Short = 8
	Public Const cTC1 As Short = 9
	Public Const cRC3 As Short = 12
	Public Const cRC4 As Short = 13
	Public Const cRC5 As Short = 14
	''' <summary>
	''' A flag declared among the constants; unlike its neighbours it can change at run time.
	''' </summary>
	Public RC5_force As Boolean
	Public Const cRC6 As Short = 15
	Public Const cRC7 As Short = 16
	Public Const cRC8 As Short = 17
	Public Const cRC9 As Short = 18
	Public Const cRC11 As Short = 19
	Public Const cRC12 As Short = 20
	Public Const cRC13 As Short = 21
	Public Const cRC14 As Short = 22
	Public Const cRC16 As Short = 24
	Public Const cRC18 As Short = 25
	Public Const cCC3 As Short = 26
	Public Const cCC5 As Short = 27
	Public Const cCC7 As Short = 29
	Public Const cCC11 As Short = 30
	Public Const cCC12 As Short = 31
	Public Const cCC13 As Short = 32
	Public Const cCC14 As Short = 33
	Public Const cCC15 As Short = 34
	Public Const cCC16 As Short = 35
	Public Const cRC15 As Short = 36
	Public Const cRC17 As Short = 37
	Public Const cX1 As Short = 38
	Public Const CX2 As Short = 39
	Public Const cX3 As Short = 40
	Public Const cX4 As Short = 41
	''' <summary>
	''' Highest control code; wprestation_facturee_CCAM.Initialize uses it as the upper bound of
	''' tControles_Renamed, giving 43 slots, 0 to 42.
	''' </summary>
	Public Const cDERCTRL As Short = 42
	
	'Gestion du plafond 232-413-20 de manipulatio au mtm
	Public globtotalao As Double
	Public totalcompfac As Double
	''' <summary>
	''' 201 is also the upper bound of saisiefse and of lignesaisie.prestfac, so each of those holds
	''' 202 entries, 0 to 201.
	''' </summary>
	Public Const maxlign As Short = 201
	''' <summary>
	''' Upper bound for identfse.nofse and couvfse, both ReDim'd to 0 to 10 (11 entries) by
	''' identfse.Initialize, matching their VBFixedArray(10) attributes.
	''' </summary>
	Public Const cmaxfse As Short = 10
	Public plafondmtm As Double
	
	Public tpforceparparcours As Boolean
	Public Const maxligpres As Short = 201
	''' <summary>
	''' apparmt holds one appareil value; being a structure, assigning it to another variable copies
	''' the whole value rather than sharing it.
	''' </summary>
	Public apparmt As appareil
	
	Public indpfse As Short
	''' <summary>
	''' facfse is a structure: its prest array and the arrays inside ident stay Nothing until
	''' facfse.Initialize runs. Assigning facfse to another variable copies the structure, but both
	''' copies then point at the same arrays.
	''' </summary>
	Public facfse As facture
	''' <summary>
	''' Declared without bounds; it must be ReDim'd before any element is read.
	''' </summary>
	Public fsessv() As SSVBloc
	Public imprime_1032 As Short
	Public medecin_sncf As Short
	Public speciaprescri100 As Short
	Public speciaprescriRATP As Short
	''' <summary>
	''' 202 entry lines, 0 to 201; each element's prestfac array is Nothing until that element's
	''' Initialize is called.
	''' </summary>
	Public saisiefse(201) As lignesaisie
	
	''' <summary>
	''' Gives a date text box keyboard shortcuts: y and a move the date one year forward or back, m
	''' and n one month, + and - one day. On a match it returns the shifted date as dd/MM/yyyy and
	''' marks the key handled so it is not typed. It never writes the box itself, so the caller must
	''' assign the result back to Text. Month and year steps land on the last day of a shorter month
	''' rather than spilling into the next one.
	''' </summary>
	Public Function trtpmdate(ByRef entree As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs) As String
		If IsDate(entree.Text) Then
			Select Case e.KeyChar
				Case "y"c
					trtpmdate = Format(DateAdd(DateInterval.Year, 1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
				Case "a"c
					trtpmdate = Format(DateAdd(DateInterval.Year, -1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
				Case "m"c
					trtpmdate = Format(DateAdd(DateInterval.Month, 1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
				Case "n"c
					trtpmdate = Format(DateAdd(DateInterval.Month, -1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
				Case "+"c
					trtpmdate = Format(DateAdd(DateInterval.Day, 1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
				Case "-"c
					trtpmdate = Format(DateAdd(DateInterval.Day, -1, CDate(entree.Text)), "dd/MM/yyyy")
					e.Handled = True
					Exit Function
			End Select
		End If
		' Reached for any other key or when the text is not a date, including the shortcut letters
		' when IsDate fails; Handled stays False, so those letters are then typed normally.
		trtpmdate = entree.Text
	End Function
	
	''' <summary>
	''' Turns a one-letter care-pathway code into its French label for T, R, D, H, O, S and U. The
	''' first assignment makes any other code come back as it was passed, so an unknown "X" yields
	''' "X". VisualiserActes calls it with field 0 of group 1180.
	''' </summary>
	Public Function libelleparcours(ByRef code As Object) As String
		libelleparcours = code
		Select Case code
			Case "T"
				libelleparcours = "Médecin traitant"
			Case "R"
				libelleparcours = "Médecin traitant remplacé"
			Case "D"
				libelleparcours = "Accès direct spécifique"
			Case "H"
				libelleparcours = "Hors résidence"
			Case "O"
				libelleparcours = "Orienté par médecin traitant"
			Case "S"
				libelleparcours = "Hors parcours ou hors Accès direct spécifique"
			Case "U"
				libelleparcours = "Urgence"
		End Select
	End Function
	
	''' <summary>
	''' Builds and shows the full text of one stored invoice. nofact keys four lookups: the header
	''' in stockage_DES, the unsigned blocks in stockage_FSE, error rows in erreurs_rsp and payment
	''' returns in retourpaiements. The payment lookup switches to another number when the header
	''' carries one above 1,000,000. jeviensdeerreur is only read: when it is False and error rows
	''' exist, jepasselainerreur is raised and passed to affichemessage. Nothing is shown when the
	''' assembled text is blank.
	''' </summary>
	Sub VisualiserActes(ByVal nofact As Integer, ByRef jeviensdeerreur As Boolean)
		Dim jepasselainerreur As Boolean
		Dim cidentperso As New GroupeSV
		Dim cod As String
		Dim montheoriq As Double
		Dim libmoee As String
		Dim nofac31 As Long
		Dim totalao As Double
		Dim totalao1 As Double
		Dim totalao2 As Double
		Dim totalao3 As Double
		Dim cbdsrcrg As DAO.Recordset
		Dim x As Integer
		Dim montantcmuamof As Double
		Dim topAT As Boolean
		Dim valida As String
		Dim compter As Short
		Dim libregmem As String
		
		' Any failing statement is skipped and execution moves on. A missing field, a bad index or
		' an empty recordset therefore leaves a partial text rather than stopping the display.
		On Error Resume Next
		'/////////////////////////////////////////////
		'CAPTURE on affiche le contenu de la facture
		'/////////////////////////////////////////////
		messagenofse = Trim(Str(nofact))
		
		' Labels from group 2100, indexed by act number from 0 to 202. Unset slots are Nothing,
		' which compares equal to "" in the later tests, so acts without a 2100 group fall through
		' to the coded rendering.
		Dim tableaufseorg(202) As String
		
		valida = ""
		nofac31 = 0
		montantcmuamof = 0
		' The header row supplies the patient line and, possibly, the alternate invoice number
		' used for payment returns.
		cbdsrcrg = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & nofact & "", RecordsetTypeEnum.dbOpenSnapshot)
		If cbdsrcrg.EOF And cbdsrcrg.BOF Then
		Else
			' Numbers above 1,000,000 are kept in nofac31 and later replace nofact in the
			' retourpaiements query; smaller ones are ignored.
			If cbdsrcrg.Fields("SDES_NO_FACT_TLA").Value > 1000000 Then
				nofac31 = cbdsrcrg.Fields("SDES_NO_FACT_TLA").Value
			End If
		End If
		' Reached even when the header query returned nothing; the EOF test keeps the patient line
		' out in that case.
		If Not cbdsrcrg.EOF Then
			valida = valida & "Patient : " & Trim(videsinull(cbdsrcrg.Fields("sdes_nompatient"))) & " " & Trim(videsinull(cbdsrcrg.Fields("sdes_prenompatient"))) & " (" & Trim(videsinull(cbdsrcrg.Fields("sdes_nosecu"))) & ")" & vbCrLf
		End If
		cbdsrcrg.Close()
		cbdsrcrg = Nothing
		
		' Only blocks with SFSE_SIGNEE false are read, in sfse_code order. That order is the order
		' of the lines in the text, so groups that append to the current line (1730, 1820, 1840,
		' 1870) rely on coming after their act group.
		cbdsrcrg = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & nofact & " and SFSE_SIGNEE = false order by sfse_code", RecordsetTypeEnum.dbOpenSnapshot)
		If cbdsrcrg.EOF Then
			valida = valida & vbCrLf & "Pas d'information disponible sur la facture"
		Else
			' First pass uses only group 2100, building a label per act number. It takes field 1,
			' then " - fields 5 to 8 - " when field 5 is not blank, then " ASS. [field 9] " when
			' field 9 is set. For example, act "3" with field 1 "X", field 5 "A" and empty fields
			' 6 to 9 gives tableaufseorg(3) = "X - A - ".
			Do Until cbdsrcrg.EOF
				cidentperso.Buffer = cbdsrcrg.Fields("SFSE_SSVBLOC").Value
				If cidentperso.TypeDeGroupe = 2100 Then
					tableaufseorg(Val(cidentperso(0))) = cidentperso(1)
					If Trim(cidentperso(5)) <> "" Then tableaufseorg(Val(cidentperso(0))) = tableaufseorg(Val(cidentperso(0))) & " - " & Trim(cidentperso(5) & cidentperso(6) & cidentperso(7) & cidentperso(8)) & " - "
					If cidentperso(9) <> "" Then tableaufseorg(Val(cidentperso(0))) = tableaufseorg(Val(cidentperso(0))) & " ASS. [" & cidentperso(9) & "] "
				End If
				cbdsrcrg.MoveNext()
			Loop 
			' compter carries the insurance nature from group to group: 0 for illness or accident,
			' 1 maternity, 2 work accident, 3 prevention, 4 SMG. Only zero versus non-zero matters
			' here: a non-zero value ends every 1610, 1620 and 1630 line at once.
			compter = 0
			' Rewinds the snapshot for the second pass, which renders every group type in stored
			' order.
			cbdsrcrg.MoveFirst()
			Do Until cbdsrcrg.EOF
				cidentperso.Buffer = cbdsrcrg.Fields("SFSE_SSVBLOC").Value
				Select Case cidentperso.TypeDeGroupe
					Case 1110
						valida = valida & "Facture " & Trim(cidentperso(0)) & " du " & affichedatesv(Trim(cidentperso(2))) & vbCrLf
					Case 1120
						
						' The practitioner line is skipped when field 0 equals field 8 of the
						' situcps entry selected by situec.
						If Trim(cidentperso(0)) <> situcps(situec).Fields(8) Then
							valida = valida & "Praticien " & Trim(cidentperso(0)) & " " & Trim(cidentperso(1)) & vbCrLf
						End If
					Case 1130
						valida = valida & "Assuré " & Trim(cidentperso(1)) & "/" & Trim(cidentperso(2)) & vbCrLf
					Case 1150
						valida = valida & "Praticien remplacé par : " & Trim(cidentperso(0)) & " " & Trim(cidentperso(1)) & vbCrLf
					Case 1180
						valida = valida & "Parcours de soins : " & vbCrLf
						' Field 1 "O" reads as a declared treating doctor; anything else, blank
						' included, reads as none declared. Field 0 goes through libelleparcours.
						If Trim(cidentperso(1)) = "O" Then
							valida = valida & "  Le patient a déclaré un Médecin Traitant ('" & Trim(cidentperso(1)) & "')" & vbCrLf
						Else
							valida = valida & "  Le patient n'a pas déclaré de Médecin Traitant ('" & Trim(cidentperso(1)) & "')" & vbCrLf
						End If
						valida = valida & "  Indicateur de Parcours de soins = " & libelleparcours(Trim(cidentperso(0))) & " ('" & Trim(cidentperso(0)) & "')" & vbCrLf
						If cidentperso(4) <> "" Then valida = valida & "  Oriente par " & Trim(cidentperso(4)) & " " & Trim(cidentperso(5)) & vbCrLf
						If Trim(cidentperso(6)) <> "" Then valida = valida & "  Contrat accès aux soins='" & Trim(cidentperso(6)) & "'" & vbCrLf
					Case 1211
						' Hidden when typps is "R". Field 2 is taken as yyyymmdd and rearranged by
						' position, so "12345678" prints as "78/56/1234".
						If typps <> "R" Then
							valida = valida & "Prescription du : " & Mid(cidentperso(2), 7, 2) & "/" & Mid(cidentperso(2), 5, 2) & "/" & Mid(cidentperso(2), 1, 4) & " par " & Trim(cidentperso(0)) & "(" & Trim(cidentperso(1)) & ")" & vbCrLf
						End If
					Case 1213
						' Same layout as group 1211, but the date comes from field 3.
						If typps <> "R" Then valida = valida & "Prescription du : " & Mid(cidentperso(3), 7, 2) & "/" & Mid(cidentperso(3), 5, 2) & "/" & Mid(cidentperso(3), 1, 4) & " par " & Trim(cidentperso(0)) & "(" & Trim(cidentperso(1)) & ")" & vbCrLf
					Case 1310
						valida = valida & "Destinataire : " & Trim(cidentperso(0)) & "/" & Trim(cidentperso(1)) & "/" & Trim(cidentperso(2)) & " => " & Trim(cidentperso(3)) & "/" & Trim(cidentperso(4)) & vbCrLf
					Case 1321
						' Type "89" prints a CMU line and chooses the "Caisse" wording only for
						' the one organisation number tested. Any other type prints field 1 as the
						' complementary number.
						Select Case cidentperso(0)
							Case "89"
								If cidentperso(1) = "0099999997" Then
									valida = valida & "CMU Complémentaire Caisse" & vbCrLf
								Else
									valida = valida & "CMU Complémentaire" & vbCrLf
								End If
							Case Else
								valida = valida & "Complémentaire : " & cidentperso(1) & vbCrLf
						End Select
					Case 1410
						' Remembered for group 1910: when it is "1", the totals leave out the AMO
						' amount.
						libregmem = cidentperso(0)
					Case 1440
						valida = valida & vbCrLf & "FORCAGE : AMO {" & cidentperso(0) & "}     AMC {" & cidentperso(1) & "}" & vbCrLf
					Case 1511
						' An empty field 0 means illness; otherwise field 0 is shown as the
						' accident date. Both branches leave compter at 0, so act lines stay open
						' until a following group ends them.
						If cidentperso(0) = "" Then
							valida = valida & "Nature d'assurance : Maladie" & vbCrLf & vbCrLf
							compter = 0
						Else
							valida = valida & "Nature d'assurance : Accident du " & VB6.Format(DateSSVToDateDB(cidentperso(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
							compter = 0 ' Compter n'est utilis? que pour la maternit? et les A.T. pour g?rer le cadre voulu sur la visualisation
						End If
					Case 1512
						' Maternity, work accident, prevention and SMG each set a distinct
						' non-zero compter, which makes every act line end on its own.
						valida = valida & "Nature d'assurance : Maternité du " & VB6.Format(DateSSVToDateDB(cidentperso(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
						compter = 1
					Case 1513
						valida = valida & "Nature d'assurance : Accident du travail du " & VB6.Format(DateSSVToDateDB(cidentperso(0)), "dd/mm/yyyy") & vbCrLf & vbCrLf
						compter = 2
						
					Case 1514
						valida = valida & "Nature d'assurance : Prévention" & vbCrLf & vbCrLf
						
						compter = 3
						
					Case 1515
						
						valida = valida & "Nature d'assurance : SMG" & vbCrLf
						valida = valida & "Montant PEC SMG : " & VB6.Format(MontantSSV2Double(cidentperso(0)), "#0.00") & vbCrLf & vbCrLf
						
						compter = 4
						
					Case 1610
						
						' An act whose number has a 2100 label is shown with that label, field 3
						' and the amount in field 5. Otherwise it is shown as a coded act built
						' from quantity, code and coefficient.
						If tableaufseorg(Val(cidentperso(0))) <> "" Then
							
							valida = valida & VB6.Format(DateSSVToDateDB(cidentperso(1)), "dd/mm/yyyy") & " : " & tableaufseorg(Val(cidentperso(0))) & " " & cidentperso(3) & "  (" & VB6.Format(MontantSSV2Double(cidentperso(5)), "#0.00") & "€ )"
							
							' In this labelled branch, any qualifier other than A, E, M, N, G or
							' blank, "D" included, prints " - SMG".
							Select Case cidentperso(6)
								Case "A"
									valida = valida & " - DA"
								Case "E"
									valida = valida & " - DE"
								Case "M"
									valida = valida & " - DM"
								Case "N"
									valida = valida & " - NON REMBOURSE"
								Case "G"
									valida = valida & " - GRATUIT"
								Case "", " "
								Case Else
									valida = valida & " - SMG"
							End Select
							
							valida = valida & vbCrLf
							
							' Marks the last act as labelled. The next unlabelled act reads this
							' before clearing it, so a forfait on that act is not added to
							' montantcmuamof.
							topAT = True
							
						Else
							' Field 7 is a coefficient in hundredths: "150" gives 1.5 and prints
							' as "1.50" after the code, while exactly 1 prints nothing.
							montheoriq = Val(cidentperso(7)) / 100
							If montheoriq = 1 Then
								libmoee = ""
							Else
								libmoee = VB6.Format(montheoriq, "#0.00")
							End If
							
							' Field 8 is the quantity prefix. Val strips leading zeros and a
							' quantity of 1 is left out, so quantity "02", code "AB" and
							' coefficient "150" print as "2AB1.50".
							cod = Val(cidentperso(8))
							If cod = "1" Then
								cod = ""
							End If
							' Forfaits recognised by estforfaitdentaireCMU add their field 5
							' amount to montantcmuamof, unless the previous act was labelled.
							' Group 1910 subtracts that sum from the total and from the patient
							' share. Both branches print the same text.
							If estforfaitdentaireCMU(cidentperso(3)) And Not topAT Then
								montantcmuamof = montantcmuamof + MontantSSV2Double(cidentperso(5))
								valida = valida & VB6.Format(DateSSVToDateDB(cidentperso(1)), "dd/mm/yyyy") & " : " & cod & cidentperso(3) & libmoee & " (" & VB6.Format(MontantSSV2Double(cidentperso(5)), "#0.00") & "€ )"
							Else
								valida = valida & VB6.Format(DateSSVToDateDB(cidentperso(1)), "dd/mm/yyyy") & " : " & cod & cidentperso(3) & libmoee & " (" & VB6.Format(MontantSSV2Double(cidentperso(5)), "#0.00") & "€ )"
							End If
							' Field 4 "N" or "F" adds night or holiday.
							Select Case cidentperso(4)
								Case "N"
									valida = valida & " - NUIT"
								Case "F"
									valida = valida & " - FERIE"
							End Select
							' Unlike the labelled branch, "D" maps to " - ED" here; any other
							' unknown non-blank code prints " - SMG".
							Select Case cidentperso(6)
								Case "A"
									valida = valida & " - DA"
								Case "D"
									valida = valida & " - ED"
								Case "E"
									valida = valida & " - DE"
								Case "M"
									valida = valida & " - DM"
								Case "N"
									valida = valida & " - NON REMBOURSE"
								Case "G"
									valida = valida & " - GRATUIT"
								Case "", " "
								Case Else
									valida = valida & " - SMG"
							End Select
							' With compter at 0, the line stays open for 1730, 1820, 1840 or 1870
							' to finish it.
							If compter <> 0 Then valida = valida & vbCrLf
							
							topAT = False
							
						End If
						' Field 15 is read only when the group has more than 15 fields, so shorter
						' groups are never indexed past their end.
						If cidentperso.NombreDeChamps > 15 Then
							If cidentperso(15) <> "" Then
								valida = valida & " MTM : " & VB6.Format(MontantSSV2Double(cidentperso(15)), "#0.00")
							End If
						End If
						
					Case 1620
						
						' Travel indemnity: field 4 is the quantity prefix (1 omitted), field 2
						' the code, field 3 the amount and field 10 the status. Any status other
						' than N, G or blank is printed as it stands.
						cod = Val(cidentperso(4))
						If cod = "1" Then
							cod = ""
						End If
						valida = valida & VB6.Format(DateSSVToDateDB(cidentperso(1)), "dd/mm/yyyy") & " : " & cod & cidentperso(2) & " (" & VB6.Format(MontantSSV2Double(cidentperso(3)), "#0.00") & "€ )"
						
						Select Case Trim(cidentperso(10))
							Case "N"
								valida = valida & " - NON REMBOURSE"
							Case "G"
								valida = valida & " - GRATUIT"
							Case ""
							Case Else
								valida = valida & " - " & Trim(cidentperso(10))
						End Select
						
						If compter <> 0 Then valida = valida & vbCrLf
						
					Case 1630
						
						' Kilometre indemnity: field 3 is the prefix (1 omitted), field 2 the code
						' and field 4 the amount; the status in field 10 is handled as in 1620.
						cod = Val(cidentperso(3))
						
						If cod = "1" Then
							cod = ""
						End If
						valida = valida & VB6.Format(DateSSVToDateDB(cidentperso(1)), "dd/mm/yyyy") & " : " & cod & cidentperso(2) & " (" & VB6.Format(MontantSSV2Double(cidentperso(4)), "#0.00") & "€ )"
						
						Select Case Trim(cidentperso(10))
							Case "N"
								valida = valida & " - NON REMBOURSE"
							Case "G"
								valida = valida & " - GRATUIT"
							Case ""
							Case Else
								valida = valida & " - " & Trim(cidentperso(10))
						End Select
						If compter <> 0 Then valida = valida & vbCrLf
						
					Case 1730
						' Appends the LPP code to the open act line without ending it.
						valida = valida & " - CODE LPP : " & Trim(cidentperso(1))
						
					Case 1820
						' The exemption is shown when field 1 is not "0" and is either numeric or
						' "C"; the line is ended in every case.
						If cidentperso(1) <> "0" And (IsNumeric(cidentperso(1)) Or cidentperso(1) = "C") Then
							valida = valida & " - EXO {" & cidentperso(1) & "}"
						End If
						valida = valida & vbCrLf
					Case 1840
						' Prior-agreement data is shown only when field 1 is set and field 2 is
						' numeric, the date then being formatted; the line always ends.
						If cidentperso(1) <> "" And IsNumeric(cidentperso(2)) Then
							valida = valida & " - EP {" & cidentperso(1) & "} du " & VB6.Format(DateSSVToDateDB(cidentperso(2)), "dd/mm/yyyy")
						End If
						valida = valida & vbCrLf
					Case 1870
						' The performer's name from fields 1 and 2 is shown when field 1 is set;
						' the line always ends.
						If cidentperso(1) <> "" Then
							valida = valida & "Exécutant : " & cidentperso(1) & " " & cidentperso(2)
						End If
						valida = valida & vbCrLf
					Case 1910
						' Totals group: field 1 is the total, 2 AMO, 3 the patient part and 5 the
						' complementary part. The CMU forfait sum comes off the total, so 50.00
						' with 10.00 of forfaits prints 40.00.
						valida = valida & vbCrLf & "TOTAL : " & VB6.Format(MontantSSV2Double(cidentperso(1)) - montantcmuamof, "#0.00") & "€ "
						' Outside the libregmem "1" case, the patient share is field 3 minus field
						' 5 minus the forfaits: 30.00, 12.00 and 10.00 give 8.00. Without a
						' complementary part, only the forfaits are subtracted.
						If libregmem <> "1" Then
							valida = valida & "  AMO : " & VB6.Format(MontantSSV2Double(cidentperso(2)), "#0.00") & "€ "
							If MontantSSV2Double(cidentperso(5)) > 0 Then
								valida = valida & "  COMP : " & VB6.Format(MontantSSV2Double(cidentperso(5)), "#0.00") & "€ "
								valida = valida & "  ASSURE : " & VB6.Format(MontantSSV2Double(cidentperso(3)) - MontantSSV2Double(cidentperso(5)) - montantcmuamof, "#0.00") & "€ "
							Else
								valida = valida & "  ASSURE : " & VB6.Format(MontantSSV2Double(cidentperso(3)) - montantcmuamof, "#0.00") & "€ "
							End If
						Else
							' With libregmem "1", the AMO amount is left out. A complementary part
							' prints with the patient share taken from the total (field 1 minus
							' field 5); without one, the line says there is no third-party
							' payment.
							If MontantSSV2Double(cidentperso(5)) > 0 Then
								valida = valida & " HTPAMO "
								valida = valida & "  COMP : " & VB6.Format(MontantSSV2Double(cidentperso(5)), "#0.00") & "€ "
								valida = valida & "  ASSURE : " & VB6.Format(MontantSSV2Double(cidentperso(1)) - MontantSSV2Double(cidentperso(5)), "#0.00") & "€ "
							Else
								valida = valida & " -  PAS DE TIERS PAYANT"
							End If
						End If
						
						valida = valida & vbCrLf
					Case 2000
						valida = valida & "FORCAGE 2000 {" & cidentperso(1) & "}" & vbCrLf
					Case 2010
						valida = valida & "FORCAGE 2010 {" & cidentperso(1) & "}" & vbCrLf
					Case 2030
						valida = valida & "Prévention Commune AMO/AMC {" & cidentperso(2) & "}" & vbCrLf
					Case 2200
						valida = valida & "Numéros de dents : {"
						' Up to 16 tooth numbers come from fields 1 to 16. A "+" is added only
						' when the next field is non-empty, so "11", "12" and "14" in fields 1 to
						' 3 give {11+12+14}. The x < 16 test keeps field 17 from being read.
						For x = 1 To 16
							If cidentperso(x) <> "" Then
								valida = valida & cidentperso(x)
								If x < 16 And cidentperso(x + 1) <> "" Then valida = valida & "+"
							End If
						Next 
						valida = valida & "}" & vbCrLf
					' Group 1330, and any type not listed, adds nothing.
					Case 1330
						
				End Select
				cbdsrcrg.MoveNext()
			Loop 
		End If
		cbdsrcrg.Close()
		cbdsrcrg = Nothing
		
		
		' Error rows come in ersp_ident order, and their labels are listed one per line.
		cbdsrcrg = bdd.OpenRecordset("select * from erreurs_rsp where ersp_no_fse = " & nofact & " order by ersp_ident", RecordsetTypeEnum.dbOpenSnapshot)
		If cbdsrcrg.EOF And cbdsrcrg.BOF Then
		Else
			' jepasselainerreur becomes True only when errors exist and the caller is not itself
			' coming from the error display; it is passed on to affichemessage.
			If jeviensdeerreur = False Then
				jepasselainerreur = True
			End If
			valida = valida & vbCrLf & vbCrLf
			' The corrected flag is taken from the first row only and decides both the heading and
			' messagetraitefse.
			If cbdsrcrg.Fields("ersp_corrigee").Value Then
				messagetraitefse = False
				valida = valida & "Description de l'erreur ou du signalement (CORRIGE) : " & vbCrLf
			Else
				messagetraitefse = True
				valida = valida & "Description de l'erreur ou du signalement : " & vbCrLf
			End If
			Do Until cbdsrcrg.EOF
				valida = valida & cbdsrcrg.Fields("ersp_libelle").Value & vbCrLf
				cbdsrcrg.MoveNext()
			Loop 
		End If
		cbdsrcrg.Close()
		cbdsrcrg = Nothing
		' Uses the number stored in the header when one was captured above, otherwise nofact.
		If nofac31 > 0 And nofac31 > 1000000 Then
			cbdsrcrg = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofac31 & " order by ident")
		Else
			cbdsrcrg = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
		End If
		
		Dim clibellevir1 As String
		Dim clibellevir2 As String
		
		' The last transfer labels printed. They are kept across rows so that
		' visualiseractesaffichevirement prints a VIREMENT line only when they change.
		clibellevir1 = ""
		clibellevir2 = ""
		If cbdsrcrg.EOF And cbdsrcrg.BOF Then
		Else
			valida = valida & vbCrLf
			valida = valida & "Règlements :" & vbCrLf
			Do Until cbdsrcrg.EOF
				valida = valida & "le " & VB6.Format(cbdsrcrg.Fields("dernieredate").Value, "dd/mm/yyyy") & " Acte du : " & VB6.Format(cbdsrcrg.Fields("datedessoins").Value, "dd/mm/yyyy") & " "
				' The expense is shown but not added to any total.
				If cbdsrcrg.Fields("depense").Value <> 0 Then
					valida = valida & " DEP : " & VB6.Format(cbdsrcrg.Fields("depense").Value, "######0.00")
				End If
				If cbdsrcrg.Fields("montantact").Value <> 0 Then
					valida = valida & " AMO : " & VB6.Format(cbdsrcrg.Fields("montantact").Value, "######0.00")
					' There are four running totals: AMO, supplement, complementary and ALS/MOS.
					' Each non-zero amount also gives the transfer line a chance to print.
					totalao = totalao + cbdsrcrg.Fields("montantact").Value
					If zerosinull(cbdsrcrg.Fields("mtamodemande")) <> 0 Then
						valida = valida & vbCrLf & "Retour caisse Montant AMO demandé " & Format(zerosinull(cbdsrcrg.Fields("mtamodemande")), "######0.00")
					End If
					
					' Called after each non-zero amount, but the shared last-label state means the
					' same transfer labels print at most once in a row.
					visualiseractesaffichevirement(valida, videsinull(cbdsrcrg.Fields("libellevir1")), videsinull(cbdsrcrg.Fields("libellevir2")), clibellevir1, clibellevir2, videsinull(cbdsrcrg.Fields("payeur")))
				End If
				If cbdsrcrg.Fields("montantsup").Value <> 0 Then
					valida = valida & " SUP : " & VB6.Format(cbdsrcrg.Fields("montantsup").Value, "######0.00")
					totalao1 = totalao1 + cbdsrcrg.Fields("montantsup").Value
					visualiseractesaffichevirement(valida, videsinull(cbdsrcrg.Fields("libellevir1")), videsinull(cbdsrcrg.Fields("libellevir2")), clibellevir1, clibellevir2, videsinull(cbdsrcrg.Fields("payeur")))
				End If
				If cbdsrcrg.Fields("mtcomp").Value <> 0 Then
					valida = valida & " COMP : " & VB6.Format(cbdsrcrg.Fields("mtcomp").Value, "######0.00")
					totalao2 = totalao2 + cbdsrcrg.Fields("mtcomp").Value
					visualiseractesaffichevirement(valida, videsinull(cbdsrcrg.Fields("libellevir1")), videsinull(cbdsrcrg.Fields("libellevir2")), clibellevir1, clibellevir2, videsinull(cbdsrcrg.Fields("payeur")))
				End If
				If cbdsrcrg.Fields("mtalsace").Value <> 0 Then
					valida = valida & " ALS/MOS : " & VB6.Format(cbdsrcrg.Fields("mtalsace").Value, "######0.00")
					totalao3 = totalao3 + cbdsrcrg.Fields("mtalsace").Value
					visualiseractesaffichevirement(valida, videsinull(cbdsrcrg.Fields("libellevir1")), videsinull(cbdsrcrg.Fields("libellevir2")), clibellevir1, clibellevir2, videsinull(cbdsrcrg.Fields("payeur")))
				End If
				' Debt details are appended for every row whose debt label or period is set,
				' before the row's line break.
				visualiseractesaffichedette(valida, videsinull(cbdsrcrg.Fields("detlibelle")), videsinull(cbdsrcrg.Fields("detperiode")), videsinull(cbdsrcrg.Fields("detdeb")), videsinull(cbdsrcrg.Fields("detfin")))
				valida = valida & vbCrLf
				cbdsrcrg.MoveNext()
			Loop 
			' The grand total sums all four totals. The AMO figure combines AMO and supplement,
			' COMP is shown alone, and ALS/MOS only enters the grand total: AMO 20, SUP 5, COMP 10
			' and ALS/MOS 3 print 38.00 with AMO 25.00 and COMP 10.00.
			valida = valida & vbCrLf & "Total réglé : " & VB6.Format(totalao + totalao1 + totalao2 + totalao3, "######0.00") & "€  ( AMO: " & VB6.Format(totalao + totalao1, "######0.00") & "€ COMP : " & VB6.Format(totalao2, "######0.00") & "€ )"
		End If
		
		' The title carries the invoice number, which the "#######0" format prints without
		' separators.
		If Trim(valida) <> "" Then
			interface_librairie.affichemessage(valida, "   Actes de la facture  " & VB6.Format(nofact, "#######0"), jepasselainerreur, tcecini)
		End If
		' Closes whichever retourpaiements recordset was opened above.
		cbdsrcrg.Close()
		cbdsrcrg = Nothing
	End Sub
	
	
	''' <summary>
	''' Appends a VIREMENT line only when at least one label is set and the pair differs from the
	''' last pair printed. It then stores the pair in anclib1 and anclib2, so later calls with the
	''' same labels add nothing; three rows paid by the same transfer print it once. The payer is
	''' added only when non-empty.
	''' </summary>
	Public Sub visualiseractesaffichevirement(ByRef msg As String, ByVal lib1 As String, ByVal lib2 As String, ByRef anclib1 As String, ByRef anclib2 As String, ByVal payeur As String)
		If lib1 <> "" Or lib2 <> "" Then
			If (lib1 <> anclib1 Or lib2 <> anclib2) Then
				msg = msg & vbCrLf & " VIREMENT : " & lib1 & " " & lib2 & IIf(payeur <> "", " PAYEUR : " & payeur, "")
				anclib1 = lib1
				anclib2 = lib2
			End If
		End If
	End Sub
	''' <summary>
	''' Appends a DETTE line when the debt label or period is set. A start or end date adds "
	''' PERIODE : start au end". Either way the line ends with a break, and VisualiserActes adds
	''' another, leaving a blank line after it.
	''' </summary>
	Public Sub visualiseractesaffichedette(ByRef msg As String, ByVal lib1 As String, ByVal lib2 As String, ByVal lib3 As String, ByVal lib4 As String)
		If lib1 <> "" Or lib2 <> "" Then
			msg = msg & vbCrLf & " DETTE : " & lib1 & " " & lib2 & IIf(lib3 <> "" Or lib4 <> "", " PERIODE : " & lib3 & " au " & lib4 & vbCrLf, vbCrLf)
		End If
	End Sub
	
	
	'prestation facturees
	Public Structure wprestation_facturee_CCAM
		
		''' <summary>
		''' Working copy of a CCAM act line; most fields share their names, with a w prefix, with
		''' prestation_facturee.
		''' </summary>
		Dim wacteCCAM As String
		Dim wnoprestfac As Integer
		Dim wcomplementp As String
		Dim wqualifdep As String
		Dim wmontantpaye As Double
		<VBFixedString(1)> Dim wcodjustifccam As String
		Dim wrmo As String
		<VBFixedString(1)> Dim wep As String
		<VBFixedString(10)> Dim wdatep As String
		Dim wdetaildent As String
		Dim wmodCCAM As tableaumodificateursCCAM
		<VBFixedString(1)> Dim wextensionCCAM As String
		<VBFixedString(1)> Dim wactiviteCCAM As String
		<VBFixedString(1)> Dim wphasetraitementCCAM As String
		<VBFixedString(1)> Dim wassociationCCAM As String
		<VBFixedString(1)> Dim wremboursementexceptionnelCCAM As String
		<VBFixedString(1)> Dim wsupplementchargeCCAM As String
		<VBFixedString(4)> Dim wDonneesCCAM As String
		<VBFixedString(4)> Dim wregroupementCCAM As String
		''' <summary>
		''' Per-control slots indexed by the control codes, 0 to cDERCTRL.
		''' </summary>
		<VBFixedArray(cDERCTRL)> Dim tControles_Renamed() As structures_publiques_librairie.tControles
		Dim wprixunitaire As Double
		Dim wmontantpersonnelpresta As Double
		Dim wancienmontantpaye As Double
		''' <summary>
		''' Forced-value flags, indexes 0 to 5, indexed like donneeforcee.
		''' </summary>
		<VBFixedArray(5)> Dim wdonneeforcee() As Boolean
		Dim wbaseremb As Double
		Dim wbaserembthAMO As Double
		Dim wbaserembhorsforfait As Double
		Dim wtauxremb As Short
		Dim wrembamoforce As Double 'pour gestion abz assur? dans POSTIT
		''' <summary>
		''' Allocates the two fixed arrays. Until it runs they are Nothing, and indexing them fails.
		''' </summary>
		Public Sub Initialize()
			ReDim tControles_Renamed(cDERCTRL)
			ReDim wdonneeforcee(5)
		End Sub
	End Structure
	
	''' <summary>
	''' Index of a forced value in donneeforcee: 0 the justification code, 1 the amount paid, 2 the
	''' base, 3 the unit price, 4 the AMO amount.
	''' </summary>
	Public Enum typedonneeForcee
		IndicateurTarifaireCAM = 0
		''' <summary>
		''' Only indexes 0 and 4 are named; both fit the 0 to 5 bounds of donneeforcee and
		''' wdonneeforcee.
		''' </summary>
		MontantCCAM = 4
	End Enum
	
	''' <summary>
	''' One billed act line. Its forcage arrays, prestaauto and ChoixFormuleSTSacte are not
	''' allocated by Initialize. Each nb count is a separate field, not derived from the array
	''' length, so code that fills an array has to keep its count in step.
	''' </summary>
	Public Structure prestation_facturee
		
		Dim num_prestation As Integer
		' Abatement of a travel allowance (IK), in percent: 0, 50 or 100 (the program's frmInfosCompPresta).
		Dim tauxabat As Integer
		Dim presta_Renamed As String
		Dim complementp As String
		''' <summary>
		''' Quantity and coefficient are Single, while the amounts are Double.
		''' </summary>
		Dim quantite As Single
		Dim coefficient As Single
		Dim prixunitaire As Double
		Dim qualifdep As String
		Dim naturemajo As String
		Dim montantpaye As Double
		Dim tauxremb As Short
		''' <summary>
		''' codjustif is numeric here, while codjustifCCAM holds one character.
		''' </summary>
		Dim codjustif As Short
		Dim ald As String
		<VBFixedString(1)> Dim codjustifCCAM As String
		Dim baseremb As Double
		Dim rembamo As Double
		Dim rembcomp As Double
		Dim rembcompforce As Boolean
		Dim denombrement As Short
		Dim rmo As String
		<VBFixedString(1)> Dim ep As String
		<VBFixedString(10)> Dim datep As String
		Dim diviseur As Single
		Dim actedetail As String
		Dim detaildent As String 'reste ? 0 (ne sert plus m?j pour stocker les N? de dents lorsque l'acte est un acte d?taill? composite (acte d ccam) cette donn?e est ici copi?e dans cidentreseau.actedetail
		Dim prestaCCAM As Boolean
		<VBFixedString(1)> Dim extensionCCAM As String
		<VBFixedString(1)> Dim activiteCCAM As String
		<VBFixedString(1)> Dim phasetraitementCCAM As String
		<VBFixedString(1)> Dim associationCCAM As String
		<VBFixedString(1)> Dim remboursementexceptionnelCCAM As String
		<VBFixedString(1)> Dim supplementchargeCCAM As String
		<VBFixedString(4)> Dim DonneesCCAM As String
		<VBFixedString(4)> Dim regroupementCCAM As String
		Dim modCCAM As tableaumodificateursCCAM
		Dim baserembthAMO As Double
		Dim baserembhorsforfait As Double
		Dim montantpersonnelpresta As Double
		' topAB pour l'appel ? MINUTER (Acte facturable par autant d'AB de dent que l'utilisateur le souhaite)
		<VBFixedString(1)> Dim topexofacture As String
		'avec tableau r?serv? aux codes extensions
		' AA codes condition particuliere ,AB,..;..; OHE code orthop?die
		Dim nbforcageCCAM As Short
		''' <summary>
		''' Declared without bounds; nbforcageCCAM records how many entries are in use.
		''' </summary>
		Dim forcageCCAM() As String
		Dim nbforcageAMO As Short
		Dim forcageAMO() As String
		'avec tableau r?serv? aux codes modulateurs
		Dim nbforcageAMC As Short
		Dim forcageAMC() As String
		'avec tableau r?serv? aux codes extensions
		Dim nbforcageacteNGAP As Short
		Dim forcageacteNGAP() As String
		Dim FormuleSTSacte As SSVBloc
		Dim DescFormuleSTSacte As SSVBloc
		Dim LibFormuleSTSacte As SSVBloc
		Dim ChoixFormuleSTSacte() As SSVBloc
		Dim nbChoixFormuleSTSacte As Short
		<VBFixedArray(5)> Dim donneeforcee() As Boolean 'Informe sur la donn?e qui est forc?e sur l'acte
		Dim forcagePlafondDesHonoraires As Boolean
		Dim mtm As Double 'Prix facturable de l'acte dans le cadre du maintien ? domicile
		Dim SMGRMT As Double
		Dim rsmg As Boolean
		
		Dim soumisparcours As Boolean
		
		Dim prestaauto() As prestaagenerer
		''' <summary>
		''' Allocates donneeforcee only; the other arrays stay Nothing.
		''' </summary>
		Public Sub Initialize()
			ReDim donneeforcee(5)
		End Sub
	End Structure
	
	''' <summary>
	''' One row of the entry grid; amounts and dates are kept as the typed text.
	''' </summary>
	Public Structure lignesaisie
		Dim datesaisie As String
		Dim prestasaisie As String
		Dim complementp As String
		Dim ordo As String
		Dim prescri As String
		Dim mthono As String
		Dim depass As String
		Dim fraisid As String
		Dim fraisikn As String
		Dim fraisikm As String
		Dim totaldu As String
		''' <summary>
		''' Indexes 0 to 201, allocated by Initialize.
		''' </summary>
		<VBFixedArray(201)> Dim prestfac() As Short
		Dim appasaisi As Integer
		Dim ald As String
		Dim wald As String
		Dim couvertureligne As couverturefse
		Dim executantligne As executant
		Dim lieuexercice As String
		Dim identreseau As String
		Dim lieuexec As Short
		Dim wlieuexec As Short
		Dim preventioncommune As Boolean
		Dim cpreventionc As String
		' True while the line's PAV was added by the program rather than typed.
		Dim pavGenere As Boolean
		Public Sub Initialize()
			ReDim prestfac(201)
		End Sub
	End Structure
	
	''' <summary>
	''' Saved copy of an act line's editable values, without the CCAM fields.
	''' </summary>
	Public Structure wprestation_facturee
		
		Dim wnoprestfac As Integer
		Dim wcomplementp As String
		Dim wqualifdep As String
		Dim wmontantpaye As Double
		Dim wcodjustif As Short
		Dim wrmo As String
		''' <summary>
		''' Fixed text of one and ten characters. VBFixedString sets the width used by VB file I/O,
		''' and MarshalAs sets the width when marshalled.
		''' </summary>
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim wep As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim wdatep As String
		Dim wdetaildent As String
		Dim wdenombrement As Short
	End Structure
	
	''' <summary>
	''' Invoice header covering patient, insurance nature, modes, prescriber, totals and
	''' complementary data. Initialize sizes nofse and couvfse to 0..cmaxfse and croix_a_imprimer to
	''' 0..16. Its other arrays, such as forcageFACAMO and ChoixFormuleSTSfacture, stay Nothing.
	''' </summary>
	Public Structure identfse
		Dim fsevalid As String
		' The sheet is made with the context of the Vitale application (APCV) retrieved from the
		' program's menu, and the teleservices then use that context.
		Dim avecAPCV As Boolean
		Dim avecAPCVTeleservice As Boolean
		''' <summary>
		''' 11 slots each once Initialize has run.
		''' </summary>
		<VBFixedArray(10)> Dim nofse() As Integer
		<VBFixedArray(10)> Dim couvfse() As couverturefse
		Dim nofseann As Integer
		Dim datefseann As Date
		Dim natop As Short
		Dim datfse As Date
		Dim nbprest As Short
		
		Dim aldfse As String 'C,P,N
		Dim prevention As String 'O,N
		Dim matfse As String
		Dim accfse As String 'O,N -1 si rechercher ? l'execution pour support papier
		Dim acctfse As String '1 avec date ;0 avec N? Accid; espace si support papier
		Dim dateaccmat As String
		'           0123456789
		Dim noacc As String
		'           aaaammdd
		Dim cleacct As String
		'            1 ; 2
		Dim tpamo As String
		Dim tpcomp As String
		Dim situationsansvitale As String '0031
		Dim numeroadherentmutuelle As String
		
		
		Dim date_fse_ok As Boolean
		
		Dim titre_medecin As Boolean
		Dim tpAmo_b As Boolean ' True au lancement de la FSE si tpamo et assurance ne sont pas vides
		Dim tpAmc_b As Boolean ' Idem pour AMC
		Dim avec_DRE As Boolean
		Dim en_AME As Boolean
		Dim en_CMU As Boolean
		Dim en_SMG As Boolean 'SMG
		Dim en_accident_de_travail As Boolean
		Dim en_dreSsFse As Boolean
		Dim _100_medecin_sncf As Boolean
		Dim prescription_medecin_sncf As Boolean
		Dim avance_de_frais As Boolean
		Dim top_m As String
		Dim top_m_b As Boolean ' top_m = "M" -> top_m_b = true
		
		Dim rpps_prescripteur As Boolean
		
		Dim fseTLA As Boolean
		Dim mode_normal As Boolean
		Dim mode_desynchro As Boolean
		Dim mode_degrade As Boolean
		Dim mode_securisee As Boolean
		Dim mode_sansVitale As Boolean
		Dim mode_papier As Boolean
		Dim mode_en_attente As Boolean
		Dim actes_en_serie As Boolean
		
		Dim regime_accident_de_travail As String
		Dim caisse_accident_de_travail As String
		Dim centre_accident_de_travail As String
		
		Dim origine_prescription As String
		Dim code_piece_justificative As Short
		Dim origine_piece_justificative As String
		Dim date_piece_justificative As String
		Dim liste_medecin_traitant_text As String
		' pour les accidents de travail
		
		Dim utiliseCaisseAt As Boolean
		
		Dim premiersSoins As Boolean
		
		Dim panelParcoursVisible As Boolean
		' 1?re colonne formatage des datas , 2?me colonne , utiliser les constantes  : CROIX_....
		Dim croix_a_imprimer() As Boolean
		
		' medecin traitant d?clar? par un autre medecin et qui ne veut pas ?tre cr?? par ce dernier
		Dim autreMedecinTraitant As Boolean
		' le m?decin trt du patient veut voir ? travers CustomFse
		Dim jeSuisMedecinTraitant As Boolean
		'POUR LA LECTURE DES ASSURES (05/10/2009)
		'On se sert de ces variables pour afficher le nom et
		'pr?noms des assur?s dans le panel PATIENT
		Dim nom_assure As String
		Dim prenom_assure As String
		''' <summary>
		''' Holds nonDefini (0) in a structure that was never assigned.
		''' </summary>
		Dim parcours_de_soins As ParcoursDeSoin
		Dim montant_prise_en_charge_renseigne As Boolean
		
		
		' mar2014 : test pour la lecture de la vitale pendant entree fse
		' et pour la rendre plus esthetique
		' declaredlecteurvital() est d?clar? dans dcpname
		Dim timerLectureVitale As System.Windows.Forms.Timer
		Dim encoursXml As Boolean
		' identfse.stsFORMULEXML est utilis? par vbmainrp dans le module debpres_decodeSTSXml et stockagefseFSE
		' sa valeur est copie par stockagefse de identFSE.stsfactureXML dans le nodelist FSE_ENTETE
		Dim stsFormuleXML As String
		Dim attCmuXML As Boolean
		Dim contratCompXML As String
		
		Dim situationssvitaleXML As String
		
		Dim victimeAttentat As Boolean
		Dim fseAnonyme As Boolean
		Dim alsacemoselle As String 'U ou M ou vbnullstring
		Dim lieuexecfse As Short
		Dim carnetm As String
		Dim atnbjours As String 'en FSE TLA lors d'un ATD ou ATL,si recherche d'une fse ? partir d'origine de prescri =7 et juste
		Dim atdatefin As String
		Dim datpres As String
		Dim idprescripteur As String
		Dim speciaprescripteur As Short '1 oui medecin '2 non medecin / 3 n'a pas repondu medecin traitant / 4 n'a pas repondu medecin orienteur 7 =carte mutuelle
		Dim idprescription As String
		Dim nomprescrip As String
		Dim mttotal As Double
		Dim mtdu As Double 'ex din2120
		Dim montanttotalregle As Double
		Dim mutuelleforcee As Boolean
		Dim fsesansvitale As Boolean
		' True ,FSE cr?? par la fonction urg?ce sans vitale
		Dim pourletla As Boolean
		' Pour le Tla, pendant la facturation, avance le num?ro du bordereau au passage ? la derni?re facture
		' car le retour de facture est propos? de suite.
		Dim patientmedecinreferent As Boolean
		Dim topcmu As Boolean
		Dim tpcoordonne As Boolean
		Dim abandonpatient As Boolean
		Dim actenouveaune As Boolean
		Dim actionprevention As Boolean
		Dim acteexoneranthorsfact As Boolean
		Dim cc As complementairemutuelle
		<VBFixedString(1)> Dim justifcomp As String
		Dim FormuleSTSfacture As SSVBloc
		Dim DescFormuleSTSfacture As SSVBloc
		Dim LibFormuleSTSfacture As SSVBloc
		Dim ChoixFormuleSTSfacture() As SSVBloc
		Dim nbChoixFormuleSTSfacture As Short
		Dim STSidentModule As String
		Dim STSversionModule As String
		
		Dim nbforcageFACAMO As Short
		Dim forcageFACAMO() As String
		'avec tableau r?serv? aux codes modulateurs
		Dim nbforcageFACAMC As Short
		Dim forcageFACAMC() As String
		<VBFixedString(1)> Dim topMT As String 'top FSE sous marge t?l?phoniques
		<VBFixedString(1)> Dim IPS As String 'top pour le forfait infirmier
		
		Dim majorationok As Boolean
		Dim signalementmaj As Boolean
		Dim depassementok As Boolean
		Dim signalementdep As Boolean
		
		Dim modulationtaux As Boolean
		
		Dim nomorienteur As String
		Dim prenomorienteur As String
		Dim nomOriente As String
		Dim prenomOriente As String
		Dim ACS As Boolean
		' Demandeur d'emploi
		Dim salarie As Boolean
		Dim benevole As Boolean
		
		Dim idstructure As String
		Dim noRPPS As String
		' SMG
		<VBFixedString(1)> Dim SMGfse As String
		Dim mttotsmg As Single
		Dim SMGSGSU As Boolean
		Dim SMGSDR As Boolean
		Dim SMGSDNR As Boolean
		Dim SMGFR As Boolean
		Dim SMGFNR As Boolean
		Dim SMGDATNR As Date
		Dim SMGDATR As Date
		Dim ACScontratTPI As String
		
		'gestion de l'adresse
		Dim autreSituationDeMigrant As Boolean
		Dim avecAdr As Boolean
		Dim avecAdrMutuelle As Boolean
		Dim naturePieceJointeAdr As Short
		Dim avecOct As Boolean
		Dim codeCouvertureRenseigne As Boolean
		Dim dateDeReferencePartComplementaire As typeDateReferenceComplementaire
		Dim immatriculation_assure As String
		Dim cle_immatriculation_assure As String
		Dim date_naissance_beneficiaire As String
		Dim rang_naissance_beneficiaire As String
		Dim orgadest As String
		Dim centreInfo As String
		Dim montant_global As Double
		Dim montant_RO_demande As Double
		Dim montant_RC_demande As Double
		Dim montant_part_assure As Double
		Dim idOrdonnancier As String
		Dim numOrdonnancier As String
		
		''' <summary>
		''' Values 0 to 4 in declaration order; standard is the value of a fresh
		''' dateDeReferencePartComplementaire.
		''' </summary>
		Public Enum typeDateReferenceComplementaire
			standard
			datePrescription
			dateFacture
			cTrim0
			cDFSE
		End Enum
		''' <summary>
		''' Must run before nofse, couvfse or croix_a_imprimer is indexed.
		''' </summary>
		Public Sub Initialize()
			ReDim nofse(cmaxfse)
			ReDim couvfse(cmaxfse)
			ReDim croix_a_imprimer(16)
		End Sub
	End Structure
	
	''' <summary>
	''' Whole invoice: header, up to 203 act lines, working copies and two SMG act lines.
	''' </summary>
	Public Structure facture
		Dim ident As identfse
		''' <summary>
		''' 203 entries, 0 to 202, once Initialize runs.
		''' </summary>
		<VBFixedArray(202)> Dim prest() As prestation_facturee
		''' <summary>
		''' Neither wprest nor wprestCCAM is allocated by Initialize.
		''' </summary>
		Dim wprest() As wprestation_facturee
		Dim wprestCCAM() As wprestation_facturee_CCAM
		Dim prestSMGR As prestation_facturee 'pour les actes marges SMG r?mun?r?es
		Dim prestSMGNR As prestation_facturee 'pour les actes marges SMG non r?mun?r?es
		''' <summary>
		''' Sets up the header and the two SMG lines. ReDim prest creates default lines whose own
		''' donneeforcee arrays stay Nothing until each line's Initialize runs.
		''' </summary>
		Public Sub Initialize()
			ident.Initialize()
			ReDim prest(202)
			prestSMGR.Initialize()
			prestSMGNR.Initialize()
		End Sub
	End Structure
	
	
	''' <summary>
	''' enum?ration de la valeur multip sur la FSE
	''' </summary>
	''' <remarks></remarks>
	Public Enum ParcoursDeSoin
		''' <summary>
		''' Explicit values 0 to 14; nonDefini is the value of a field never assigned.
		''' </summary>
		nonDefini = 0
		medecinTraitant = 1
		horsparcours = 2
		accesdirect = 3
		horsaccesdirect = 4
		nouveautraitant = 5
		medecindesarmees = 6
		horsresidence = 7
		orienteparmt = 8
		orienteautre = 9
		choixnonconcerne = 10
		choixurgence = 11
		medecintraitantsubstitution = 12
		generalisteNouvellementInstalle = 13 'Th?rapeutique (2013)
		sousMedicalisee = 14 'G?n?raliste (2011)
		
	End Enum
	
	''' <summary>
	''' Device description; every field except ident is text.
	''' </summary>
	Public Structure appareil
		Dim ident As Integer
		Dim libelle As String
		Dim discipline As String
		Dim modetraitement As String
		Dim identification As String
		Dim Dateinstallation As String
		Dim Puissance As String
		Dim zoneimplantation As String
		Dim numeroordre As String
	End Structure
	
	''' <summary>
	''' Complementary insurance contract with fixed widths, such as 2 for typecontrat, 10 for
	''' contrat and 19 for contratEDI. These widths pad or cut values in VB file I/O and fix the
	''' marshalled size.
	''' </summary>
	Public Structure complementairemutuelle
		Dim modegestion As Short
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typecontrat As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim contrat As String
		<VBFixedString(19), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=19)> Dim contratEDI As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim numeroAMC As String
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Dim noadherent As String
		<VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Dim identifiantassureAMC As String
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim indictrt As String
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim Routage As String
		<VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim hote As String
		<VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Dim domaine As String
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim aiguillage As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim typeservice As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim service As String
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim piecejustif As String
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim nonaccordAMO As String
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim typeconvention As String
		<VBFixedString(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Dim criteresecondaire As String
		<VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Dim normeretour As String
		Dim desactivationSTS As Boolean
		<VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Dim referencejustif As String
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim operateurreglement As String
	End Structure
	
	
	''' <summary>
	''' Coverage data: ALD code, situation, and whether the pathway rules apply.
	''' </summary>
	Public Structure couverturefse
		Dim ald As String
		Dim situation As String
		Dim soumisparcours As Boolean
	End Structure
	
	''' <summary>
	''' Performer identity with fixed widths: an 8-character number, a 1-character key, a
	''' 2-character specialty and zone, 11 characters for RPPS and 14 for the structure.
	''' </summary>
	Public Structure executant
		Dim nomExecutant As String
		<VBFixedString(8)> Dim numident As String
		<VBFixedString(1)> Dim cleident As String
		<VBFixedString(2)> Dim specia As String
		<VBFixedString(2)> Dim zonetarif As String
		<VBFixedString(1)> Dim condexer As String
		<VBFixedString(1)> Dim codeconv As String
		<VBFixedString(11)> Dim RPPS As String
		<VBFixedString(14)> Dim structure_Renamed As String

	End Structure
	
	''' <summary>
	''' Group 1110 layout as fixed Char arrays totalling 43 characters (9, 1, 12, 9, 12). The arrays
	''' start as Nothing, and each must be given exactly its sizeConst length before marshalling.
	''' VisualiserActes prints field 0 as the invoice number and field 2 as its date.
	''' </summary>
	Public Structure fse1110
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=9), VBFixedString(9)> Public nofse() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public natope() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datfse() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=9), VBFixedString(9)> Public norect() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datrect() As Char
	End Structure
	
	''' <summary>
	''' Group 1120, 74 characters. Its first two fields are the identifier and key that
	''' VisualiserActes prints as the practitioner.
	''' </summary>
	Public Structure fse1120
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public typident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public numident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public cle() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=27), VBFixedString(27)> Public nom() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=27), VBFixedString(27)> Public prenom() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codconven() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public codspecia() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public codzone() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public codIK() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codagrem1() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codagrem2() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codagrem3() As Char
	End Structure
	''' <summary>
	''' Group 1130, 37 characters. The second and third fields are the ones VisualiserActes prints
	''' as "Assuré number/key".
	''' </summary>
	Public Structure fse1130
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public typident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=13), VBFixedString(13)> Public numnat() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public clematric() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public naissan() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public rangemel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public qual() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codald() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public codsitu() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codpresent() As Char
	End Structure
	''' <summary>
	''' Group 1140, 56 characters (1, 14, 1, 40).
	''' </summary>
	Public Structure fse1140
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public typident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=14), VBFixedString(14)> Public numident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public cle() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=40), VBFixedString(40)> Public structu() As Char
	End Structure
	''' <summary>
	''' Group 1150, 64 characters; its first two fields are shown as the replacing practitioner.
	''' </summary>
	Public Structure fse1150
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public typident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public numident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public cle() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=27), VBFixedString(27)> Public nom() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=27), VBFixedString(27)> Public prenom() As Char
	End Structure
	''' <summary>
	''' Group 1211, 36 characters. Fields 0, 1 and 2 are the number, key and date VisualiserActes
	''' prints; the first 8 of the date's 12 characters are read as yyyymmdd.
	''' </summary>
	Public Structure fse1211
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public numident() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public cle() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public prescrip() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=15), VBFixedString(15)> Public idprescri() As Char
	End Structure
	Public Structure fse1212
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datdeb() As Char
	End Structure
	Public Structure fse1220
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public nbrat() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public finat() As Char
	End Structure
	''' <summary>
	''' Group 1310, 15 characters in five fields, which VisualiserActes prints as a/b/c =&gt; d/e.
	''' </summary>
	Public Structure fse1310
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public codregim() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public caissegest() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public centregest() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public organdest() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public centrinfo() As Char
	End Structure
	''' <summary>
	''' Group 1321, 40 characters; the first field is the contract type compared with "89".
	''' </summary>
	Public Structure fse1321
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public typcontra() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=10), VBFixedString(10)> Public numcomplem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public numad() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=16), VBFixedString(16)> Public zonlib1() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public zonlib2() As Char
	End Structure
	Public Structure fse1322
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public mutual() As Char
	End Structure
	''' <summary>
	''' Group 1410, 5 characters; its first field is the one VisualiserActes keeps in libregmem.
	''' </summary>
	Public Structure fse1410
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public rembours() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public avance() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public monnaie() As Char
	End Structure
	Public Structure fse1420
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public nature() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datvalid() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public orijustif() As Char
	End Structure
	Public Structure fse1430
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=17), VBFixedString(17)> Public identappa() As Char
	End Structure
	''' <summary>
	''' Group 1511, 13 characters; an empty first field is displayed as illness.
	''' </summary>
	Public Structure fse1511
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public dataccid() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public alsace() As Char
	End Structure
	Public Structure fse1512
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public datmater() As Char
	End Structure
	Public Structure fse1513
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public accitrava() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public numaccid() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public cle() As Char
	End Structure
	''' <summary>
	''' Group 1610, 71 characters in 15 fields, indexes 0 to 14. In this order, the display reads
	''' index 3 as the act code, 5 as the amount, 7 (coeff) in hundredths and 8 (qte) as the prefix.
	''' A 16th field, index 15, is read only when a group carries it.
	''' </summary>
	Public Structure fse1610
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datexecut() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public lieuexecut() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public codpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codcomplem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public monthonor() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public qualif() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=6), VBFixedString(6)> Public coeff() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public qte() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public denombr() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public prixunit() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public baseremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public taux() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montheoriq() As Char
	End Structure
	''' <summary>
	''' Group 1620, 53 characters. The display reads index 2 as the code, 3 as the amount and 4 as
	''' the quantity.
	''' </summary>
	Public Structure fse1620
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datdeplac() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public codindem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montindem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public qte() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public baseremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public taux() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montheoriq() As Char
	End Structure
	''' <summary>
	''' Group 1630, 60 characters. The display reads index 3 (kilometres) as the prefix and 4 as the
	''' amount.
	''' </summary>
	Public Structure fse1630
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datdeplac() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public typindem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public nbrkilom() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montindem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public prixunit() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public baseremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public taux() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montremb() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public montheoriq() As Char
	End Structure
	Public Structure fse1710
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public codacte() As Char
	End Structure
	''' <summary>
	''' Group 1720, 41 characters in eleven fields.
	''' </summary>
	Public Structure fse1720
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public codCIPpre() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codlabopre() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codtaupres() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=5), VBFixedString(5)> Public priunipres() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public codCIPdel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codlabodel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codtaudel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=5), VBFixedString(5)> Public priunidel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public qtedel() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=7), VBFixedString(7)> Public ecoreal() As Char
	End Structure
	Public Structure fse1810
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public refmed() As Char
	End Structure
	Public Structure fse1820
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codexotic() As Char
	End Structure
	''' <summary>
	''' Group 1830. The three String fields have no fixed width, so only the first 38 characters
	''' have a set layout.
	''' </summary>
	Public Structure fse1830
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public discipres() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public modtrait() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=17), VBFixedString(17)> Public identappar() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=12), VBFixedString(12)> Public datinstal() As Char
		Public Puissance As String
		Public zonimplan As String
		Public numordexa As String
	End Structure
	Public Structure fse1840
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1), VBFixedString(1)> Public codaccor() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public datdem() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=15), VBFixedString(15)> Public identent() As Char
	End Structure
	Public Structure fse1850
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public renouvel() As Char
	End Structure
	Public Structure fse1860
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4), VBFixedString(4)> Public numpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2), VBFixedString(2)> Public dentrait() As Char
	End Structure
	''' <summary>
	''' Group 1910, 43 characters: 0 count, 1 total, 2 AMO, 3 patient part, 4 theoretical, 5 AMC.
	''' These are the indexes the totals group reads in VisualiserActes.
	''' </summary>
	Public Structure fse1910
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3), VBFixedString(3)> Public nbrpresta() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public totfactu() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public totrembAMO() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public totpartici() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public totheoriq() As Char
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8), VBFixedString(8)> Public totrembAMC() As Char
	End Structure
	
	''' <summary>
	''' An act to be generated, given by its kind, billed amount and reimbursement base.
	''' </summary>
	Public Structure prestaagenerer
		Dim typepresta As typeprestaagenererenum
		Dim montantfacture As Double
		Dim baseremb As Double
	End Structure
	''' <summary>
	''' AMO and AMC modifier lists; both stay Nothing until assigned.
	''' </summary>
	Public Structure tableaumodificateursCCAM
		Dim modAMO() As String
		Dim modAMC() As String
	End Structure
	
	''' <summary>
	''' Members take 0 to 7 in declaration order; inserting one shifts the numbers of all those
	''' after it.
	''' </summary>
	Public Enum typeprestaagenererenum As Short
		atd
		atl
		dht
		ddt
		dlt
		forfait_at
		allocations_familiales
		indemnite_journaliere
	End Enum
End Module
