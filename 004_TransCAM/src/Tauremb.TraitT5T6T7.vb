Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Linq
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Fisigrille


Partial Module Tauremb
	'                *************** 1/ Tables alphanumériques ***************
	'Gestion de la table dite des specialites

	'Gestio de la table RATP (AIDMED) des spécialités

	'                   *************** 2/ Traitements particuliers ***************
	Function traitt5(ByRef t5regimpat As Object, ByRef t5typs As Object, ByRef t5cc As Object, ByRef t5dateremb As Object, ByRef t5presta As Object, ByRef t5actexo As Object, ByRef t5traitexo As Object, ByRef tauxt5 As Object, ByRef justt5 As Object) As Short
		'La prise en charge porte sur un tarif de responsabilité, pas sur une base
		'remboursement

		'Traitement du code présence exonérante
		If t5actexo = "O" Then
			' PH4 gets 35 and every other service gets 100. The justification is written only
			' while it is still 0, so a value set earlier is kept; for PH4 it stays 0. If neither
			' flag is "O" the function returns 0, meaning no special treatment. Option Compare
			' Text makes "o" match as well.
			Select Case t5presta
				Case "PH4" 'AT PHARMACIE
					tauxt5 = 35
					If justt5 = 0 Then
						justt5 = CShort(0)
					End If
					traitt5 = 1

				Case Else 'AT AUTRES
					tauxt5 = 100
					If justt5 = 0 Then
						justt5 = CShort(1)
					End If
					traitt5 = 1
			End Select

			'Traitement du code présence traitement exonérant
		ElseIf t5traitexo = "O" Then
			Select Case t5presta
				Case "PH4" 'AT PHARMACIE
					tauxt5 = 35
					If justt5 = 0 Then
						justt5 = CShort(0)
					End If
					traitt5 = 1

				Case Else 'AT AUTRES
					tauxt5 = 100
					If justt5 = 0 Then
						justt5 = CShort(3)
					End If
					traitt5 = 1
			End Select

		Else
			'Pas de traitement particulier

		End If

	End Function

	''' <summary>
	''' Return values: 1 means a rate was set, 0 means no rule matched. Results from traitt2 and
	''' traitt7 are passed through unchanged.
	''' </summary>
	Function traitt52(ByRef t52regimpat As Object, ByRef t52typs As Object, ByRef t52cc As Object, ByRef t52ald As Object, ByRef t52acc As Object, ByRef t52date As Object, ByRef t52presta As Object, ByRef t52specia As Object, ByRef tauxt52 As Object, ByRef tauxcomt52 As Object, ByRef justt52 As Object) As Short
		'la prise en charge porte sur un tarif de responsabilité, pas sur une base
		'Traitement de la spécialité pour tout régime
		Dim s As String
		Dim codexxx As Object
		Dim sqlut52 As String
		Dim t52code1 As New FixedLengthString(1)
		Dim t52code2 As New FixedLengthString(4)
		'UPGRADE_WARNING: ne savait pas que la chaîne de longueur fixe est utilisée dans un contexte ByRef.Cliquez ici pour plus d'aide. ="19A346"
		t52code1.Value = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Compatibility.VB6.Format(t52cc, "00000"), 1)
		'UPGRADE_WARNING: ne savait pas que la chaîne de longueur fixe est utilisée dans un contexte ByRef.Cliquez ici pour plus d'aide. ="19A346"
		t52code2.Value = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Compatibility.VB6.Format(t52cc, "00000"), 4)

		' Format pads to five digits, so 550 becomes "00550". The last four digits, here "0550",
		' pick the branch.
		Select Case t52code2.Value
			Case "0100", "0500"
				Select Case t52ald
					Case "O"
						tauxt52 = 100
						justt52 = CShort(4)
						traitt52 = 1
					Case Else 'T71=O
						' The regime passed to traitt7 is always 1, so its regime 10 branch is
						' never reached from here and trtheorRGA applies.
						codexxx = 1
						traitt52 = traitt7(codexxx, t52typs, t52date, t52presta, tauxt52, justt52)
				End Select

			Case "0550"
				Select Case t52cc
					Case "00550"
						'Récupérations de la donnée Compétences et savoir-faire dispose d’un arrêté de spécialité sans pré-inscription
						sqlut52 = "select * from specialites where code= " & Str(t52specia) & " and ouvRATP = true"
						' The snapshot goes into the module-level snapRATP and replaces whatever
						' it held before.
						snapRATP = bdd.OpenRecordset(sqlut52, DAO.RecordsetTypeEnum.dbOpenSnapshot)

						If Not (snapRATP.EOF And snapRATP.BOF) Then
							codexxx = 1
							traitt52 = traitt7(codexxx, t52typs, t52date, t52presta, tauxt52, justt52)
						Else
							' -1 marks a specialty with no ouvRATP row. The function still returns
							' 1, so the caller treats the claim as settled.
							tauxt52 = -1
							justt52 = CShort(0)
							traitt52 = 1
						End If

					Case "10550", "20550", "30550"
						' An ALD answer of "O" skips the specialty lookup and gives 100 with
						' justification 4.
						Select Case t52ald
							Case "O"
								tauxt52 = 100
								justt52 = CShort(4)
								traitt52 = 1
							Case Else
								'Récupérations de la donnée Compétences et savoir-faire dispose d’un arrêté de spécialité sans pré-inscription
								sqlut52 = "select * from specialites where code= " & Str(t52specia) & " and ouvRATP = true"
								snapRATP = bdd.OpenRecordset(sqlut52, DAO.RecordsetTypeEnum.dbOpenSnapshot)

								If Not (snapRATP.EOF And snapRATP.BOF) Then
									codexxx = 1
									traitt52 = traitt7(codexxx, t52typs, t52date, t52presta, tauxt52, justt52)
								Else
									tauxt52 = -1
									justt52 = CShort(0)
									traitt52 = 1
								End If
						End Select
					Case Else
						' aucun traitement particulier
				End Select

			' The test compares the four-digit text, so "0300" falls below "0550" and "0700" above
			' it. The rebuilt code starts from the raw t52cc, not the padded value. Example: 10300
			' gives "10" & "1" & "00" = "10100".
			Case Is < "0550"
				'On doit ajouter un 1 à la 3ème position du code
				s = Microsoft.VisualBasic.Left(t52cc, 2) & "1" & Microsoft.VisualBasic.Right(t52cc, 2)
				codexxx = 1
				traitt52 = traitt2(codexxx, t52typs, s, t52ald, t52acc, t52date, t52presta, t52specia, tauxt52, tauxcomt52, justt52)

			' Example: 10700 gives "10" & "10" & "0" = "10100".
			Case Is > "0550"
				'On doit mettre un 10 en 3ème et 4ème position
				s = Microsoft.VisualBasic.Left(t52cc, 2) & "10" & Microsoft.VisualBasic.Right(t52cc, 1)
				codexxx = 1
				traitt52 = traitt2(codexxx, t52typs, s, t52ald, t52acc, t52date, t52presta, t52specia, tauxt52, tauxcomt52, justt52)

			Case Else
				'Pas de correspondance éventuelle
		End Select

	End Function

	''' <summary>
	''' Same shape as traitt52, but "0500" is the only code in the first branch and the RATP check
	''' comes from speciaprescriRATP.
	''' </summary>
	Function traitt52bis(ByRef t52bregimpat As Object, ByRef t52btyps As Object, ByRef t52bcc As Object, ByRef t52bald As Object, ByRef t52bacc As Object, ByRef t52bdate As Object, ByRef t52bpresta As Object, ByRef t52bspecia As Object, ByRef tauxt52bis As Object, ByRef tauxcomt52bis As Object, ByRef justt52bis As Object) As Short
		'Gestion du nouveau code spé 550 RATP qui prend tous le regimes

		Dim codexxx As Object
		Dim t52bcode2 As New FixedLengthString(4)
		Dim t52bcode1 As New FixedLengthString(1)

		Dim s As Short

		t52bcode1.Value = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Compatibility.VB6.Format(t52bcc, "00000"), 1)
		t52bcode2.Value = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Compatibility.VB6.Format(t52bcc, "00000"), 4)
		Select Case t52bcode2.Value
			Case "0500"
				Select Case t52bald
					Case "O"
						tauxt52bis = 100
						justt52bis = CShort(4)
						traitt52bis = 1
					Case Else 'TOUS LES AUTRES
						codexxx = 1
						traitt52bis = traitt7(codexxx, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)

				End Select
			Case "0550"
				Select Case t52bcc
					Case "00550"
						' The RATP specialty check uses speciaprescriRATP rather than querying the
						' specialites table as traitt52 does.
						If speciaprescriRATP Then
							codexxx = 1
							traitt52bis = traitt7(codexxx, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)
						Else
							tauxt52bis = -1
							justt52bis = CShort(0)
							traitt52bis = 1
						End If
					Case "10550", "20550", "30550"
						Select Case t52bald
							Case "O"
								tauxt52bis = 100
								justt52bis = CShort(4)
								traitt52bis = 1
							Case Else
								If speciaprescriRATP Then
									Dim snewcodecc As Short
									snewcodecc = CShort(Microsoft.VisualBasic.Left(t52bcc, 2) & "100")
									codexxx = 1
									traitt52bis = traitt7(codexxx, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)
								Else
									tauxt52bis = -1
									justt52bis = CShort(0)
									traitt52bis = 1
								End If
						End Select
					Case Else
						' aucun traitement particulier
				End Select
			' "0100" has no branch of its own here, unlike in traitt52, so it is rebuilt in this
			' branch. s is a Short, so the rebuilt text is stored as a number.
			Case Is < "0550"
				'On doit ajouter un 1 à la 3ème position du code
				s = Microsoft.VisualBasic.Left(t52bcc, 2) & "1" & Microsoft.VisualBasic.Right(t52bcc, 2)
				codexxx = 1
				traitt52bis = traitt2(codexxx, t52btyps, s, t52bald, t52bacc, t52bdate, t52bpresta, t52bspecia, tauxt52bis, tauxcomt52bis, justt52bis)
			Case Is > "0550"
				'On doit mettre un 10 en 3ème et 4ème position
				s = Microsoft.VisualBasic.Left(t52bcc, 2) & "10" & Microsoft.VisualBasic.Right(t52bcc, 1)
				codexxx = 1
				traitt52bis = traitt2(codexxx, t52btyps, s, t52bald, t52bacc, t52bdate, t52bpresta, t52bspecia, tauxt52bis, tauxcomt52bis, justt52bis)
			Case Else
				' pas de correspondance éventuelle
		End Select
	End Function
	''' <summary>
	''' Same logic as traitt52bis, branch for branch.
	''' </summary>
	Function traitt52ter(ByRef t52tregimpat As Object, ByRef t52ttyps As Object, ByRef t52tcc As Object, ByRef t52tald As Object, ByRef t52tacc As Object, ByRef t52tdate As Object, ByRef t52tpresta As Object, ByRef t52tspecia As Object, ByRef tauxt52ter As Object, ByRef tauxcomt52ter As Object, ByRef justt52ter As Object) As Short

		Dim codexxx As Object
		Dim t52tcode2 As New FixedLengthString(4)
		Dim t52tcode1 As New FixedLengthString(1)

		Dim s As Short

		t52tcode1.Value = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Compatibility.VB6.Format(t52tcc, "00000"), 1)
		t52tcode2.Value = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Compatibility.VB6.Format(t52tcc, "00000"), 4)
		Select Case t52tcode2.Value
			Case "0500"
				Select Case t52tald
					Case "O"
						tauxt52ter = 100
						justt52ter = CShort(4)
						traitt52ter = 1
					Case Else 'TOUS LES AUTRES
						codexxx = 1
						traitt52ter = traitt7(codexxx, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)

				End Select
			Case "0550"
				Select Case t52tcc
					Case "00550"
						If speciaprescriRATP Then
							codexxx = 1
							traitt52ter = traitt7(codexxx, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)
						Else
							tauxt52ter = -1
							justt52ter = CShort(0)
							traitt52ter = 1
						End If
					Case "10550", "20550", "30550"
						Select Case t52tald
							Case "O"
								tauxt52ter = 100
								justt52ter = CShort(4)
								traitt52ter = 1
							Case Else
								If speciaprescriRATP Then
									Dim snewcodecc As Short
									snewcodecc = CShort(Microsoft.VisualBasic.Left(t52tcc, 2) & "100")
									codexxx = 1
									traitt52ter = traitt7(codexxx, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)
								Else
									tauxt52ter = -1
									justt52ter = CShort(0)
									traitt52ter = 1
								End If
						End Select
					Case Else
						' aucun traitement particulier
				End Select
			Case Is < "0550"
				'On doit ajouter un 1 à la 3ème position du code
				s = Microsoft.VisualBasic.Left(t52tcc, 2) & "1" & Microsoft.VisualBasic.Right(t52tcc, 2)
				codexxx = 1
				traitt52ter = traitt2(codexxx, t52ttyps, s, t52tald, t52tacc, t52tdate, t52tpresta, t52tspecia, tauxt52ter, tauxcomt52ter, justt52ter)
			Case Is > "0550"
				'On doit mettre un 10 en 3ème et 4ème position
				s = Microsoft.VisualBasic.Left(t52tcc, 2) & "10" & Microsoft.VisualBasic.Right(t52tcc, 1)
				codexxx = 1
				traitt52ter = traitt2(codexxx, t52ttyps, s, t52tald, t52tacc, t52tdate, t52tpresta, t52tspecia, tauxt52ter, tauxcomt52ter, justt52ter)
			Case Else
				' pas de correspondance éventuelle
		End Select
	End Function
	''' <summary>
	''' The first digit of the padded code chooses ALD handling (1 to 3) or the normal path (0). The
	''' last four digits then decide: 1600 goes through traitt2, and 1601 to 1603 give 100 with
	''' justification 5.
	''' </summary>
	Function traitt162ter(ByRef t162tregimpat As Object, ByRef t162ttyps As Object, ByRef t162tcc As Object, ByRef t162tald As Object, ByRef t162tacc As Object, ByRef t162tdate As Object, ByRef t162tpresta As Object, ByRef t162tspecia As Object, ByRef tauxt162ter As Object, ByRef justt162ter As Object) As Short
		'la prise en charge porte sur un tarif de responsabilité, pas sur une base
		'Traitement de la spécialité pour tout régime
		Dim codexxx As Object
		Dim t162tcode1 As New FixedLengthString(1)
		Dim t162tcode2 As New FixedLengthString(4)
		'UPGRADE_WARNING: ne savait pas que la chaîne de longueur fixe est utilisée dans un contexte ByRef.Cliquez ici pour plus d'aide. ="19A346"
		t162tcode1.Value = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Compatibility.VB6.Format(t162tcc, "00000"), 1)
		'UPGRADE_WARNING: ne savait pas que la chaîne de longueur fixe est utilisée dans un contexte ByRef.Cliquez ici pour plus d'aide. ="19A346"
		t162tcode2.Value = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Compatibility.VB6.Format(t162tcc, "00000"), 4)
		Select Case t162tcode1.Value
			Case "1", "2", "3"
				' An empty ALD answer only shows the prompt. The function then returns 0 and
				' leaves the rate and justification as they were.
				If t162tald = "" Then
					MsgBox("Les Soins sont-ils en rapport avec l'ALD ?")
				Else
					Select Case t162tald
						Case "O"
							tauxt162ter = 100
							justt162ter = CShort(4)
							traitt162ter = 1
						Case "N"
							GoTo suivant1
						' Any ALD answer other than "O" or "N" returns -12 with a zero rate.
						Case Else
							tauxt162ter = 0
							justt162ter = 0
							traitt162ter = -12
					End Select
				End If
				GoTo suivant9
			Case "0" 'pas d'exo normal
				GoTo suivant1
			' A first digit other than 0 to 3 returns -7 without looking at the last four digits.
			Case Else
				tauxt162ter = 0
				justt162ter = 0
				traitt162ter = -7
				GoTo suivant9
		End Select

suivant1:
		Select Case t162tcode2.Value
			Case "1600"
				codexxx = 1
				' tauxt162ter fills both the rate and the complementary rate arguments, so both
				' results land in the same variable.
				traitt162ter = traitt2(codexxx, t162ttyps, t162tcc, t162tald, t162tacc, t162tdate, t162tpresta, t162tspecia, tauxt162ter, tauxt162ter, justt162ter)
			Case "1601", "1602", "1603"
				tauxt162ter = 100
				justt162ter = CShort(5)
				traitt162ter = 1
			Case Else
				tauxt162ter = 0
				justt162ter = 0
				traitt162ter = -7

		End Select

suivant9:

	End Function
	Function traitt55(ByRef t55regimpat As Object, ByRef t55typs As Object, ByRef t55cc As Object, ByRef t55dateremb As Object, ByRef t55presta As Object, ByRef t55actexo As Object, ByRef t55traitexo As Object, ByRef tauxt55 As Object, ByRef justt55 As Object) As Short
		'La prise en charge porte sur un tarif de responsabilité, pas sur une base
		'remboursement

		'Traitement du code présence exonérante
		If t55actexo = "O" Then
			' This follows the traitt5 rule without the pharmacy rate: 100 in both cases, with
			' justification 1 for t55actexo and 3 for t55traitexo, each only if none is set yet.
			tauxt55 = 100
			If justt55 = 0 Then
				justt55 = CShort(1)
			End If
			traitt55 = 1

			'Traitement du code présence traitement exonérant
		ElseIf t55traitexo = "O" Then
			tauxt55 = 100
			If justt55 = 0 Then
				justt55 = CShort(3)
			End If
			traitt55 = 1

		Else
			'Pas de traitement particulier

		End If

	End Function
	Function traitt6(ByRef t6regimpat As Object, ByRef t6typs As Object, ByRef t6cc As Object, ByRef t6dateremb As Object, ByRef t6datnais As Object, ByRef t6presta As Object, ByRef t6trentej As Object, ByRef tauxt6 As Object, ByRef justt6 As Object) As Short

		' Both t6trentej and the actserie check box on Formsoin must be set. Unlike traitt5,
		' justification 3 overwrites any earlier value.
		If t6trentej = "O" And Formsoin.actserie.CheckState = System.Windows.Forms.CheckState.Checked Then

			Select Case t6presta

				Case "PH4"
					tauxt6 = 35
					justt6 = CShort(3)
					traitt6 = 1

				Case Else 'AT AUTRES    = TOUTES LES AUTRES DE 0 à 1091
					tauxt6 = 100
					justt6 = CShort(3)
					traitt6 = 1

			End Select

		Else
			'Pas de traitement particulier

		End If

	End Function
	Function traitt7(ByRef t7regimpat As Object, ByRef t7typs As Object, ByRef t7dateremb As Object, ByRef t7presta As Object, ByRef tauxt7 As Object, ByRef justt7 As Object) As Short
		'Cette procedure doit permettre de determiner le taux de prise en charge
		'theorique en fonction du regime et de la justification figurant en colonne I (claquir)
		'La prise en charge est calculee sur la base remboursement.
		Dim s As String
		' Single quotes are doubled so that a service code containing one stays inside the SQL
		' literal.
		s = "select * from prestadiv where codeprestation= '" & Replace(Trim(t7presta), "'", "''") & "'"
		snapbase7 = bdd.OpenRecordset(s, DAO.RecordsetTypeEnum.dbOpenSnapshot)

		' EOF and BOF together mean no row was found. The function then returns -8 with a zero
		' rate.
		If snapbase7.EOF And snapbase7.BOF Then
			tauxt7 = 0
			justt7 = 0
			traitt7 = -8
		Else
			snapbase7.MoveFirst()

			' Regime 10 reads trtheorCRPCEN. Every other regime reads trtheorRGA, except IFA with
			' type "R", which is fixed at 70. Text comparison lets "ifa" match too.
			Select Case t7regimpat
				Case 10
					tauxt7 = snapbase7.Fields("trtheorCRPCEN").Value
					justt7 = CShort(0)
					traitt7 = 1
				Case Else
					Select Case Trim(t7presta) = "IFA" And t7typs = "R"
						Case Is = True
							tauxt7 = 70
							justt7 = CShort(0)
							traitt7 = 1
						Case Else
							tauxt7 = snapbase7.Fields("trtheorRGA").Value
							justt7 = CShort(0)
							traitt7 = 1

					End Select
			End Select

		End If

	End Function
	Function traitsncf42(ByRef regimpat As Object, ByRef ts42typs As Object, ByRef ts42presta As Object, ByRef tauxts42 As Object, ByRef justts42 As Object) As Short
		'Cette procedure doit permettre de determiner le taux de prise en charge
		'theorique en fonction du regime et de la justification figurant en colonne I (claquir)
		'La prise en charge est calculee sur la base remboursement.
		Dim s As String
		s = "select * from prestadiv where codeprestation= '" & Replace(Trim(ts42presta), "'", "''") & "'"
		snapbase7 = bdd.OpenRecordset(s, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If snapbase7.EOF And snapbase7.BOF Then
			tauxts42 = 0
			justts42 = 0
			traitsncf42 = -8
		Else
			snapbase7.MoveFirst()

			' The regime is ignored here, so trtheorRGA always applies.
			tauxts42 = snapbase7.Fields("trtheorRGA").Value
			justts42 = CShort(0)
			traitsncf42 = 1

		End If
	End Function

End Module
