' Computes a reimbursement rate and a justification code for a claim line; each function writes
' them back through ByRef Object parameters and returns a Short status: 1 when a rate was decided,
' 0 when none was, and negative values for rejected input. The traitt52 family and traitt162ter
' split a five-digit contract code into its first digit and its last four digits, then set a fixed
' rate, check a specialty, or hand a rewritten code to traitt7 or traitt2. traitt7 and traitsncf42
' look the prestation up in prestadiv through the module-level snapbase7 recordset, so each call
' replaces the recordset the previous one left there. Option Strict Off lets the Object parameters
' be compared with strings and numbers through late binding.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module Tauremb
	
	''' <summary>
	''' Thirty-day rule: only "O" in t46trentej gives rate 100 with justification 3; any other value
	''' returns 0 and leaves tauxt46 and justt46 as the caller passed them.
	''' </summary>
	Function traitt46(ByRef t46regimpat As Object, ByRef t46typs As Object, ByRef t46cc As Object, ByRef t46dateremb As Object, ByRef datnaist46 As Object, ByRef t46presta As Object, ByRef t46trentej As Object, ByRef tauxt46 As Object, ByRef justt46 As Object) As Short
		
		If t46trentej = "O" Then
			tauxt46 = 100 ' TAUX
			justt46 = CShort(3) ' DONNEE DIVERSE
			traitt46 = 1
		Else
			traitt46 = 0
		End If
		
	End Function
	Function traitt5(ByRef t5regimpat As Object, ByRef t5typs As Object, ByRef t5cc As Object, ByRef t5dateremb As Object, ByRef t5presta As Object, ByRef t5actexo As Object, ByRef t5traitexo As Object, ByRef tauxt5 As Object, ByRef justt5 As Object) As Short
		' The act exemption is tested before the treatment exemption, so when both are "O" the act
		' branch wins; PH4 prestations get 35 instead of 100 in both branches.
		If t5actexo = "O" Then
			If t5presta = "PH4" Then
				tauxt5 = 35
				' justt5 is written only while it is still 0, so a justification set by an earlier
				' rule survives; for PH4 this assigns 0 over 0 and changes nothing.
				If justt5 = 0 Then justt5 = CShort(0)
				traitt5 = 1
			Else
				tauxt5 = 100
				' Act exemption is justified with 1, treatment exemption below with 3.
				If justt5 = 0 Then justt5 = CShort(1)
				traitt5 = 1
			End If
		ElseIf t5traitexo = "O" Then
			If t5presta = "PH4" Then
				tauxt5 = 35
				If justt5 = 0 Then justt5 = CShort(0)
				traitt5 = 1
			Else
				tauxt5 = 100
				If justt5 = 0 Then justt5 = CShort(3)
				traitt5 = 1
			End If
		Else
			' Neither flag is "O": status 0, outputs untouched.
			traitt5 = 0
		End If
		
	End Function
	''' <summary>
	''' A code whose last four digits are 0550 but which is none of the four listed values matches
	''' no inner case, so the status stays at its initial 0.
	''' </summary>
	Function traitt52(ByRef t52regimpat As Object, ByRef t52typs As Object, ByRef t52cc As Object, ByRef t52ald As Object, ByRef t52acc As Object, ByRef t52date As Object, ByRef t52presta As Object, ByRef t52specia As Object, ByRef tauxt52 As Object, ByRef tauxcomt52 As Object, ByRef justt52 As Object) As Short
		Dim t521cc As New VB6.FixedLengthString(1)
		Dim t522cc As New VB6.FixedLengthString(4)
		Dim finducc250, finducc As String
		Dim autoref7 As Object
		
		traitt52 = 0
		
		' Formatting to "00000" pads short codes, e.g. 550 becomes "00550", so the split is always
		' one digit plus four.
		t521cc.Value = Microsoft.VisualBasic.Left(VB6.Format(t52cc, "00000"), 1)
		t522cc.Value = Microsoft.VisualBasic.Right(VB6.Format(t52cc, "00000"), 4)
		
		' Cases are compared as text and the first match wins, so "0500" and "0100" are caught
		' here before the < "0550" branch.
		Select Case t522cc.Value
			
			Case "0500", "0100" ' pas de specialite
				If t52ald = "O" Then
					tauxt52 = 100 ' TAUX
					justt52 = CShort(4) ' DONNEE DIVERSE
					traitt52 = 1
				Else
					autoref7 = 1
					' traitt7 receives regime 1, so its regime-10 branch is not taken from here.
					traitt52 = traitt7(autoref7, t52typs, t52date, t52presta, tauxt52, justt52)
				End If
				
			Case Is = "0550"
				
				' Here the raw t52cc is compared, not the padded text.
				Select Case t52cc
					Case "00550"
						' The specialty must exist in specialites with ouvRATP true; the result is
						' kept in the shared snapRATP.
						finducc250 = "select * from specialites where code= " & Str(t52specia) & " and ouvRATP = true"
						
						snapRATP = bdd.OpenRecordset(finducc250, DAO.RecordsetTypeEnum.dbOpenSnapshot)
						
						If Not (snapRATP.EOF And snapRATP.BOF) Then
							autoref7 = 1
							traitt52 = traitt7(autoref7, t52typs, t52date, t52presta, tauxt52, justt52)
						Else
							' Specialty not allowed: rate -1 with status 1, so the caller gets a
							' decided negative rate rather than an error status.
							tauxt52 = -1
							justt52 = CShort(0)
							traitt52 = 1
						End If
					Case "10550", "20550", "30550" ' RATP
						' For these codes ALD takes priority over the specialty check.
						If t52ald = "O" Then
							tauxt52 = 100 ' TAUX
							justt52 = CShort(4) ' DONNEE DIVERSE
							traitt52 = 1
						Else
							finducc250 = "select * from specialites where code= " & Str(t52specia) & " and ouvRATP = true"
							snapRATP = bdd.OpenRecordset(finducc250, DAO.RecordsetTypeEnum.dbOpenSnapshot)
							If Not (snapRATP.EOF And snapRATP.BOF) Then
								autoref7 = 1
								traitt52 = traitt7(autoref7, t52typs, t52date, t52presta, tauxt52, justt52)
							Else
								tauxt52 = -1 ' TAUX
								justt52 = CShort(0) ' DONNEE DIVERSE
								traitt52 = 1
							End If
						End If
				End Select
				
			Case Is < "0550"
				' Puts 1 in the middle of the padded code: 10300 gives "10" & "1" & "00" =
				' "10100", which traitt2 then rates.
				finducc = Left(VB6.Format(t52cc, "00000"), 2) & "1" & Right(VB6.Format(t52cc, "00000"), 2)
				autoref7 = 1
				traitt52 = traitt2(autoref7, t52typs, finducc, t52ald, t52acc, t52date, t52presta, t52specia, tauxt52, tauxcomt52, justt52)
			Case Is > "0550"
				' Uses the unpadded t52cc: 20600 gives "20" & "10" & "0" = "20100".
				finducc = Left(t52cc, 2) & "10" & Right(t52cc, 1)
				autoref7 = 1
				traitt52 = traitt2(autoref7, t52typs, finducc, t52ald, t52acc, t52date, t52presta, t52specia, tauxt52, tauxcomt52, justt52)
		End Select
		
	End Function
	''' <summary>
	''' Same dispatch as traitt52, except that "0100" is not in the first case and so falls to the
	''' &lt; "0550" branch, and the RATP specialty test reads the module-level speciaprescriRATP
	''' flag instead of querying specialites.
	''' </summary>
	Function traitt52bis(ByRef t52bregimpat As Object, ByRef t52btyps As Object, ByRef t52bcc As Object, ByRef t52bald As Object, ByRef t52bacc As Object, ByRef t52bdate As Object, ByRef t52bpresta As Object, ByRef t52bspecia As Object, ByRef tauxt52bis As Object, ByRef tauxcomt52bis As Object, ByRef justt52bis As Object) As Short
		Dim t521cc As New VB6.FixedLengthString(1)
		Dim t522cc As New VB6.FixedLengthString(4)
		' Declared Short, so the code strings built below are converted to numbers, e.g. "10100"
		' becomes 10100.
		Dim finducc250, finducc As Short
		Dim autoref7 As Object
		
		traitt52bis = 0
		
		t521cc.Value = Microsoft.VisualBasic.Left(VB6.Format(t52bcc, "00000"), 1)
		t522cc.Value = Microsoft.VisualBasic.Right(VB6.Format(t52bcc, "00000"), 4)
		
		Select Case t522cc.Value
			
			Case "0500" ' pas de specialite
				If t52bald = "O" Then
					tauxt52bis = 100 ' TAUX
					justt52bis = CShort(4) ' DONNEE DIVERSE
					traitt52bis = 1
				Else
					autoref7 = 1
					traitt52bis = traitt7(autoref7, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)
				End If
				
			Case Is = "0550"
				
				Select Case t52bcc
					Case "00550"
						If speciaprescriRATP Then
							autoref7 = 1
							traitt52bis = traitt7(autoref7, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)
						Else
							tauxt52bis = -1
							justt52bis = CShort(0)
							traitt52bis = 1
						End If
					Case "10550", "20550", "30550" ' RATP
						If t52bald = "O" Then
							tauxt52bis = 100 ' TAUX
							justt52bis = CShort(4) ' DONNEE DIVERSE
							traitt52bis = 1
						Else
							If speciaprescriRATP Then
								finducc250 = Left(t52bcc, 2) & "100"
								autoref7 = 1
								traitt52bis = traitt7(autoref7, t52btyps, t52bdate, t52bpresta, tauxt52bis, justt52bis)
							Else
								tauxt52bis = -1 ' TAUX
								justt52bis = CShort(0) ' DONNEE DIVERSE
								traitt52bis = 1
							End If
						End If
				End Select
				
			Case Is < "0550"
				' Example: 00100 gives "00" & "1" & "00", stored as 100.
				finducc = Left(VB6.Format(t52bcc, "00000"), 2) & "1" & Right(VB6.Format(t52bcc, "00000"), 2)
				autoref7 = 1
				traitt52bis = traitt2(autoref7, t52btyps, finducc, t52bald, t52bacc, t52bdate, t52bpresta, t52bspecia, tauxt52bis, tauxcomt52bis, justt52bis)
			Case Is > "0550"
				finducc = Left(t52bcc, 2) & "10" & Right(t52bcc, 1)
				autoref7 = 1
				traitt52bis = traitt2(autoref7, t52btyps, finducc, t52bald, t52bacc, t52bdate, t52bpresta, t52bspecia, tauxt52bis, tauxcomt52bis, justt52bis)
		End Select
		
	End Function
	''' <summary>
	''' Same rules as traitt52bis; the status is reset after the code is split rather than before.
	''' </summary>
	Function traitt52ter(ByRef t52tregimpat As Object, ByRef t52ttyps As Object, ByRef t52tcc As Object, ByRef t52tald As Object, ByRef t52tacc As Object, ByRef t52tdate As Object, ByRef t52tpresta As Object, ByRef t52tspecia As Object, ByRef tauxt52ter As Object, ByRef tauxcomt52ter As Object, ByRef justt52ter As Object) As Short
		Dim t521cc As New VB6.FixedLengthString(1)
		Dim t522cc As New VB6.FixedLengthString(4)
		Dim finducc250, finducc As Short
		Dim autoref7 As Object
		
		t521cc.Value = Microsoft.VisualBasic.Left(VB6.Format(t52tcc, "00000"), 1)
		t522cc.Value = Microsoft.VisualBasic.Right(VB6.Format(t52tcc, "00000"), 4)
		
		traitt52ter = 0
		
		Select Case t522cc.Value
			
			Case "0500" ' pas de specialite
				If t52tald = "O" Then
					tauxt52ter = 100 ' TAUX
					justt52ter = CShort(4) ' DONNEE DIVERSE
					traitt52ter = 1
				Else
					autoref7 = 1
					traitt52ter = traitt7(autoref7, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)
				End If
				
			Case Is = "0550"
				
				Select Case t52tcc
					Case "00550"
						If speciaprescriRATP Then
							autoref7 = 1
							traitt52ter = traitt7(autoref7, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)
						Else
							tauxt52ter = -1
							justt52ter = CShort(0)
							traitt52ter = 1
						End If
					Case "10550", "20550", "30550"
						If t52tald = "O" Then
							tauxt52ter = 100 ' TAUX
							justt52ter = CShort(4) ' DONNEE DIVERSE
							traitt52ter = 1
						Else
							If speciaprescriRATP Then
								finducc250 = Left(t52tcc, 2) & "100"
								autoref7 = 1
								traitt52ter = traitt7(autoref7, t52ttyps, t52tdate, t52tpresta, tauxt52ter, justt52ter)
							Else
								tauxt52ter = -1
								justt52ter = CShort(0)
								traitt52ter = 1
							End If
						End If
				End Select
				
			Case Is < "0550"
				finducc = Left(VB6.Format(t52tcc, "00000"), 2) & "1" & Right(VB6.Format(t52tcc, "00000"), 2)
				autoref7 = 1
				traitt52ter = traitt2(autoref7, t52ttyps, finducc, t52tald, t52tacc, t52tdate, t52tpresta, t52tspecia, tauxt52ter, tauxcomt52ter, justt52ter)
			Case Is > "0550"
				finducc = Left(t52tcc, 2) & "10" & Right(t52tcc, 1)
				autoref7 = 1
				traitt52ter = traitt2(autoref7, t52ttyps, finducc, t52tald, t52tacc, t52tdate, t52tpresta, t52tspecia, tauxt52ter, tauxcomt52ter, justt52ter)
		End Select
		
	End Function
	Function traitt162ter(ByRef t162tregimpat As Object, ByRef t162ttyps As Object, ByRef t162tcc As Object, ByRef t162tald As Object, ByRef t162tacc As Object, ByRef t162tdate As Object, ByRef t162tpresta As Object, ByRef t162tspecia As Object, ByRef tauxt162ter As Object, ByRef justt162ter As Object) As Short
		Dim t1621cc As New VB6.FixedLengthString(1)
		Dim t1622cc As New VB6.FixedLengthString(4)
		Dim autoref2 As Object
		
		t1621cc.Value = Microsoft.VisualBasic.Left(VB6.Format(t162tcc, "00000"), 1)
		t1622cc.Value = Microsoft.VisualBasic.Right(VB6.Format(t162tcc, "00000"), 4)
		
		' The first digit decides whether an ALD answer is needed: 1 to 3 need one, 0 skips it,
		' and any other digit returns -7 with zeroed outputs.
		Select Case t1621cc.Value
			
			Case "1", "2", "3" ' Hormonotherapie et autres
				' An empty ALD answer shows a prompt and returns 0 without setting a rate.
				If t162tald = "" Then
					MsgBox("Les Soins sont-ils en rapport avec l'ALD ?")
					traitt162ter = 0
					Exit Function
				Else
					Select Case t162tald
						Case "O"
							tauxt162ter = 100 ' TAUX
							justt162ter = CShort(4) ' DONNEE DIVERSE
							traitt162ter = 1
							Exit Function
						Case "N"
							' "N" goes on to the same last-four-digit check as a first digit of 0.
							GoTo Label0
						Case Else
							tauxt162ter = 0 ' TAUX
							justt162ter = 0 ' DONNEE DIVERSE
							' Any ALD value other than "", "O" or "N" zeroes both outputs and
							' returns -12.
							traitt162ter = -12
							Exit Function
					End Select
				End If
			Case "0"
				GoTo Label0
			Case Else
				tauxt162ter = 0 ' TAUX
				justt162ter = 0 ' DONNEE DIVERSE
				traitt162ter = -7
				Exit Function
		End Select
Label0:
		Select Case t1622cc.Value
			
			Case "1600" ' Forfait
				autoref2 = 1
				' The same tauxt162ter is passed ByRef as both the rate and the complementary
				' rate, so the caller keeps whichever of the two traitt2 writes last.
				traitt162ter = traitt2(autoref2, t162ttyps, t162tcc, t162tald, t162tacc, t162tdate, t162tpresta, t162tspecia, tauxt162ter, tauxt162ter, justt162ter)
			Case "1601", "1602", "1603" ' hormonotherapie
				' Codes 1601 to 1603 are fixed at 100 with justification 5, whatever the
				' prestation.
				tauxt162ter = 100 ' TAUX
				justt162ter = CShort(5) ' DONNEE DIVERSE
				traitt162ter = 1
			Case Else
				tauxt162ter = 0 ' TAUX
				justt162ter = 0 ' DONNEE DIVERSE
				traitt162ter = -7
		End Select
		
	End Function
	''' <summary>
	''' Like traitt5 without the PH4 exception: either exemption gives 100, the act flag taking
	''' precedence, and justification 1 or 3 is written only while justt55 is still 0.
	''' </summary>
	Function traitt55(ByRef t55regimpat As Object, ByRef t55typs As Object, ByRef t55cc As Object, ByRef t55dateremb As Object, ByRef t55presta As Object, ByRef t55actexo As Object, ByRef t55traitexo As Object, ByRef tauxt55 As Object, ByRef justt55 As Object) As Short
		If t55actexo = "O" Then
			tauxt55 = 100 ' TAUX
			If justt55 = 0 Then justt55 = CShort(1)
			traitt55 = 1
		ElseIf t55traitexo = "O" Then
			tauxt55 = 100 ' TAUX
			If justt55 = 0 Then justt55 = CShort(3)
			traitt55 = 1
		Else
			traitt55 = 0
		End If
		
	End Function
	Function traitt6(ByRef t6regimpat As Object, ByRef t6typs As Object, ByRef t6cc As Object, ByRef t6dateremb As Object, ByRef t6datnais As Object, ByRef t6presta As Object, ByRef t6trentej As Object, ByRef tauxt6 As Object, ByRef justt6 As Object) As Short
		' Both the trentej flag and facfse.ident.actes_en_serie must hold; VB And evaluates both
		' sides. Justification is always 3 here and, unlike traitt5, overwrites any earlier
		' justt6.
		If t6trentej = "O" And facfse.ident.actes_en_serie Then ' TRENTENAIRES TAUX
			If t6presta = "PH4" Then
				tauxt6 = 35 ' TAUX
				justt6 = CShort(3) ' DONNEE DIVERSE
				traitt6 = 1
			Else
				tauxt6 = 100 ' TAUX
				justt6 = CShort(3) ' DONNEE DIVERSE
				traitt6 = 1
			End If
		Else
			traitt6 = 0
		End If
		
	End Function
	Function traitt7(ByRef t7regimpat As Object, ByRef t7typs As Object, ByRef t7dateremb As Object, ByRef t7presta As Object, ByRef tauxt7 As Object, ByRef justt7 As Object) As Short
		
		Dim strrech7 As String ' CHAINE DE RECHERCHE
		
		' Apostrophes in the trimmed code are doubled so the SQL literal stays well formed, e.g.
		' a'b becomes 'a''b'.
		strrech7 = "select * from prestadiv where codeprestation= '" & Replace(Trim(t7presta), "'", "''") & "'"
		' snapbase7 is shared with traitsncf42; each lookup replaces it.
		snapbase7 = bdd.OpenRecordset(strrech7, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If (snapbase7.EOF And snapbase7.BOF) Then
			tauxt7 = 0 ' TAUX
			justt7 = 0 ' DONNEE DIVERSE
			' Unknown prestation: zero rate and justification, status -8.
			traitt7 = -8
		Else
			snapbase7.MoveFirst()
			' Regime 10 reads the CRPCEN theoretical rate; every call in this module passes 1, so
			' only the other two branches are reached from here.
			If t7regimpat = 10 Then
				tauxt7 = snapbase7.Fields("trtheorCRPCEN").Value
				justt7 = CShort(0)
				traitt7 = 1
			ElseIf Trim(t7presta) = "IFA" And t7typs = "R" Then
				tauxt7 = 70
				justt7 = CShort(0)
				traitt7 = 1
			Else
				tauxt7 = snapbase7.Fields("trtheorRGA").Value
				justt7 = CShort(0)
				traitt7 = 1
			End If
		End If
	End Function
	''' <summary>
	''' Same prestadiv lookup as traitt7, but always returns the RGA column, with no regime or IFA
	''' exception.
	''' </summary>
	Function traitsncf42(ByRef regimpat As Object, ByRef ts42typs As Object, ByRef ts42presta As Object, ByRef tauxts42 As Object, ByRef justts42 As Object) As Short
		
		Dim strrech7 As String ' CHAINE DE RECHERCHE
		
		strrech7 = "select * from prestadiv where codeprestation= '" & Replace(Trim(ts42presta), "'", "''") & "'"
		snapbase7 = bdd.OpenRecordset(strrech7, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If (snapbase7.EOF And snapbase7.BOF) Then
			tauxts42 = 0 ' TAUX
			justts42 = 0 ' DONNEE DIVERSE
			traitsncf42 = -8
		Else
			snapbase7.MoveFirst()
			tauxts42 = snapbase7.Fields("trtheorRGA").Value
			justts42 = CShort(0)
			traitsncf42 = 1
		End If
		
	End Function
End Module
