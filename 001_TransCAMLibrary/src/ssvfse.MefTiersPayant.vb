' Builds the records with types 1330 to 1515 for the outgoing invoice and appends them to the
' shared fsessv array. Each mef_ function grows the array with ajouteindfsessv, sizes Fields, sets
' FieldsCount and Type, and fills the fields from the shared facfse.ident, VITALE and situcps
' state. Several functions append nothing when their condition fails and still return 1, while
' mef_1440 and mef_1450 return -1 when a version cannot be read. mef_1410 takes its code from
' getCodeTiersPayant, and the two rmppiby helpers clean placeholder characters before they are
' copied into fields.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Public Module ssvfse
	
	
	Public Function mef_1330() As Object
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(2)
		fsessv(indfsessv).FieldsCount = 3
		fsessv(indfsessv).Type = 1330
		fsessv(indfsessv).fields(0) = "" 'oo indique que c AMO; si AMC il y a le code segmemt e numero AMC = cmoamc dans NoamoAMC
		' A settlement operator, when present, takes precedence over the AMC number, which is used
		' only when widentct is positive and modegestion is 1.
		If Trim(facfse.ident.cc.operateurreglement) = "" Then
			If widentct > 0 And facfse.ident.cc.modegestion = 1 Then
				If Trim(facfse.ident.cc.numeroAMC) <> "" Then
					fsessv(indfsessv).Fields(0) = UCase(Trim(facfse.ident.cc.numeroAMC))
				End If
			End If
		Else 
			fsessv(indfsessv).Fields(0) = Trim(facfse.ident.cc.operateurreglement)
		End If
		' The two situcps fields are zero-padded, so Fields(13)=5 and Fields(12)=2 give "01052".
		fsessv(indfsessv).fields(1) = "01" & VB6.Format(situcps(situec).Fields(13), "00") & VB6.Format(situcps(situec).Fields(12), "0")
		If Left(facfse.ident.cc.typeconvention, 1) = Chr(0) Then
			' A convention type starting with Chr(0) counts as absent, and 14 spaces are written
			' in its place.
			fsessv(indfsessv).fields(1) = fsessv(indfsessv).fields(1) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32)
		Else
			' An empty secondary criterion becomes 9 spaces and an empty return norm becomes 3
			' spaces. Otherwise each is cleaned by its helper, so the field width is kept.
			fsessv(indfsessv).fields(1) = fsessv(indfsessv).fields(1) & facfse.ident.cc.typeconvention & IIf(facfse.ident.cc.criteresecondaire = "", Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32), rmppibyx(facfse.ident.cc.criteresecondaire)) & IIf(facfse.ident.cc.normeretour = "", Chr(32) & Chr(32) & Chr(32), rmppibybl(facfse.ident.cc.normeretour))
		End If
		fsessv(indfsessv).Fields(2) = ""
		mef_1330 = CShort(1)
	End Function
	''' <summary>
	''' Copies the input character by character, turning "?" and Chr(0) into spaces, so "A?" becomes
	''' "A " and the length is unchanged. An empty input gives "".
	''' </summary>
	Function rmppibybl(ByRef entree As Object) As String
		Dim ix As Integer
		rmppibybl = ""
		For ix = 1 To Len(entree)
			If Mid(entree, ix, 1) = "?" Or Mid(entree, ix, 1) = Chr(0) Then
				rmppibybl = rmppibybl & Chr(32)
			Else
				rmppibybl = rmppibybl & Mid(entree, ix, 1)
			End If
		Next 
	End Function
	
	''' <summary>
	''' Like rmppibybl, except that "?" becomes "X", so "1??" gives "1XX". Chr(0) still becomes a
	''' space.
	''' </summary>
	Function rmppibyx(ByRef entree As Object) As String
		Dim ix As Integer
		rmppibyx = ""
		For ix = 1 To Len(entree)
			If Mid(entree, ix, 1) = "?" Then
				rmppibyx = rmppibyx & "X"
			ElseIf Mid(entree, ix, 1) = Chr(0) Then 
				rmppibyx = rmppibyx & Chr(32)
			Else
				rmppibyx = rmppibyx & Mid(entree, ix, 1)
			End If
		Next 
	End Function
	''' <summary>
	''' When tpamo is not "O", the result is "1" or "4". When only tpcomp is not "O", it is "2", or
	''' "5" for regime 4 with the SNCF flag. When both are "O", a cascade on regime, the total
	''' globtotalao, AME and management mode decides.
	''' </summary>
	Function getCodeTiersPayant() As String
		If facfse.ident.tpamo <> "O" Then
			If (fseEnrichie And facfse.ident.cc.modegestion = 2) Or facfse.ident.tpcomp <> "O" Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse Then
				getCodeTiersPayant = "1"
			Else
				getCodeTiersPayant = "4"
			End If
		ElseIf facfse.ident.tpcomp <> "O" Then 
			getCodeTiersPayant = "2"
			If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 4 And facfse.ident._100_medecin_sncf Then
				getCodeTiersPayant = "5"
			End If
		Else
			If fseEnrichie And facfse.ident.cc.modegestion = 2 Then
				getCodeTiersPayant = "2" '10/12/2013 Ajout migration V2
			ElseIf (Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 4 Or Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 7) And facfse.ident.topcmu = False Then 
				If globtotalao = 0 And facfse.ident.en_AME = False Then
					getCodeTiersPayant = "4"
				ElseIf facfse.ident.avec_DRE And facfse.ident.tpamo <> "O" Then 
					getCodeTiersPayant = "1"
				ElseIf facfse.ident._100_medecin_sncf Then 
					getCodeTiersPayant = "5"
				ElseIf facfse.ident.cc.modegestion = 2 And facfse.ident.tpcoordonne = False Then 
					getCodeTiersPayant = "2"
				Else
					getCodeTiersPayant = "3"
				End If
			Else
				If globtotalao = 0 And facfse.ident.en_AME = False Then
					getCodeTiersPayant = "4"
				ElseIf facfse.ident.avec_DRE And facfse.ident.tpamo <> "O" Then 
					getCodeTiersPayant = "1"
				ElseIf facfse.ident.cc.modegestion = 2 And facfse.ident.tpcoordonne = False Then
					getCodeTiersPayant = "2"
				Else
					getCodeTiersPayant = "3"
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Field 0 is the third-party payment code, and field 1 is "O" only when fees were advanced.
	''' </summary>
	Public Function mef_1410() As Object
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(1)
		fsessv(indfsessv).FieldsCount = 2
		fsessv(indfsessv).Type = 1410
		fsessv(indfsessv).Fields(0) = getCodeTiersPayant
		If facfse.ident.avance_de_frais Then
			fsessv(indfsessv).Fields(1) = "O"
		Else
			fsessv(indfsessv).Fields(1) = ""
		End If
		mef_1410 = CShort(1)
	End Function
	Public Function mef_1420() As Object
		' And binds tighter than Or, so this reads avecAdr Or SMGfse="O" Or (fsevalid<>"O" And
		' code>-1).
		If facfse.ident.avecAdr Or facfse.ident.SMGfse = "O" Or facfse.ident.fsevalid <> "O" And facfse.ident.code_piece_justificative > -1 Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).fields(2)
			fsessv(indfsessv).FieldsCount = 3
			fsessv(indfsessv).Type = 1420
			If facfse.ident.avecAdr Then
				fsessv(indfsessv).Fields(0) = facfse.ident.naturePieceJointeAdr.ToString
				' The time part is the literal "0000", so only today's date is real.
				fsessv(indfsessv).Fields(1) = VB6.Format(Date.Now, "yyyymmdd0000")
				fsessv(indfsessv).Fields(2) = ""
			Else
				If facfse.ident.SMGfse = "O" Then
					fsessv(indfsessv).Fields(0) = "1"
				Else
					fsessv(indfsessv).Fields(0) = VB6.Format(facfse.ident.code_piece_justificative, "0")
				End If
				fsessv(indfsessv).Fields(1) = VB6.Format(facfse.ident.date_piece_justificative, "yyyymmddhhnn")
				If facfse.ident.code_piece_justificative > -1 Then
					If facfse.ident.code_piece_justificative = 2 Then
						' The origin is written only for code 2, padded to three digits, so 7
						' gives "007".
						fsessv(indfsessv).Fields(2) = VB6.Format(facfse.ident.origine_piece_justificative, "000")
					Else
						fsessv(indfsessv).Fields(2) = ""
					End If
				Else
					fsessv(indfsessv).Fields(2) = ""
				End If
			End If
		End If
		mef_1420 = CShort(1)
	End Function
	Public Function mef_1430() As Object
		' Str puts a leading space before positive numbers, and Trim removes it before the value
		' goes into the query.
		sqlstr = "select * from appareils where ident=" & Trim(Str(saisiefse(indfse1).appasaisi)) & ""
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		' When no device row is found, no record is appended, but 1 is still returned.
		If snapcont.EOF And snapcont.BOF Then
			mef_1430 = CShort(1)
			snapcont.Close()
			snapcont = Nothing
		Else
			snapcont.MoveFirst()
			' The identification is also stored in apparmt, which stays visible to other code
			' after this call.
			apparmt.identification = videsinull(snapcont.Fields("identification"))
			snapcont.Close()
			snapcont = Nothing
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 2
			fsessv(indfsessv).Type = 1430
			' The service number is padded to four digits, so 12 gives "0012".
			fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
			fsessv(indfsessv).fields(1) = apparmt.identification
			mef_1430 = CShort(1)
		End If
	End Function

	Public Function mef_1440() As Object
		Dim chaine As String
		Dim GroupeSV_Renamed As New GroupeSV
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(2)
		fsessv(indfsessv).FieldsCount = 3
		fsessv(indfsessv).Type = 1440
		' Each indicator is computed only when the matching forcing count is positive, and is
		' otherwise a single space.
		If facfse.ident.nbforcageFACAMO > 0 Then
			fsessv(indfsessv).Fields(0) = determineindicateur14401
		Else
			fsessv(indfsessv).Fields(0) = " "
		End If
		If facfse.ident.nbforcageFACAMC > 0 Then
			fsessv(indfsessv).Fields(1) = determineindicateur14402
		Else
			fsessv(indfsessv).Fields(1) = " "
		End If
		' Field 2 is the rules' version; when it cannot be read, the error is reported and -1
		' returned.
		Dim retour As Integer = FISISV_SRT_LireVersion
		If retour = 0 Then
			' The 32000-character buffer receives the structure, which GroupeSV then parses from
			' its Buffer.
			chaine = Space(32000)
			Call FISISV_RecupStruct(0, chaine, Len(chaine))
			GroupeSV_Renamed.Buffer = chaine
			fsessv(indfsessv).Fields(2) = GroupeSV_Renamed.InfoBRM1
		Else
			' The record appended above stays in the array with field 2 unset when -1 is returned.
			TrapSSVError(retour, -1, "")
			mef_1440 = -1
			Exit Function
		End If
		mef_1440 = CShort(1)
	End Function
	Public Function mef_1450() As Object
		Dim GroupeSTS As New GroupeSV
		Dim retour As Integer
		Dim retourNorm As Short
		Dim chaine As String
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(1)
		fsessv(indfsessv).FieldsCount = 2
		fsessv(indfsessv).Type = 1450
		
		' A module ident of length 1 and a version of length 4 count as already cached, and they
		' are reused without calling the library.
		If Not (Len(facfse.ident.STSidentModule) = 1 And Len(facfse.ident.STSversionModule) = 4) Then
			retour = FISISV_STS_LireVersion
			retourNorm = -1

			' The error handler runs before the result is tested, so it runs whether the read
			' succeeded or failed.
			TrapSSVError(retour, retourNorm, "")
			If retour = 0 Then
				chaine = Space(32000)
				FISISV_RecupStruct(0, chaine, Len(chaine))
				GroupeSTS.Buffer = chaine
				
				fsessv(indfsessv).Fields(0) = GroupeSTS.InfoBRS1
				fsessv(indfsessv).Fields(1) = GroupeSTS.InfoBRS2
			Else
				MsgBox("Impossible de lire la version des STS pour la structure 1450")
				mef_1450 = -1
				Exit Function
			End If
			' The read values are cached in facfse.ident for later calls.
			facfse.ident.STSidentModule = fsessv(indfsessv).Fields(0)
			facfse.ident.STSversionModule = fsessv(indfsessv).Fields(1)
		Else
			fsessv(indfsessv).Fields(0) = facfse.ident.STSidentModule
			fsessv(indfsessv).Fields(1) = facfse.ident.STSversionModule
		End If
		mef_1450 = CShort(1)
	End Function

	Public Function mef_1511() As Object
		' The record is skipped for maternity, work-accident and SMG invoices, which have their
		' own records in 1512, 1513 and 1515.
		If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" And facfse.ident.SMGfse <> "O" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 2
			fsessv(indfsessv).Type = 1511
			If facfse.ident.accfse = "O" Then
				If IsDate(facfse.ident.dateaccmat) Then
					fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
				Else
					fsessv(indfsessv).Fields(0) = ""
				End If
			Else
				fsessv(indfsessv).Fields(0) = ""
			End If
			If facfse.ident.fsevalid <> "O" Then
				' An empty Alsace-Moselle value is stored back as "N", so the default also stays
				' in facfse.ident.
				If facfse.ident.alsacemoselle = "" Then
					facfse.ident.alsacemoselle = "N"
				End If
				fsessv(indfsessv).Fields(1) = facfse.ident.alsacemoselle
			Else
				fsessv(indfsessv).Fields(1) = ""
			End If
		End If
		mef_1511 = CShort(1)
	End Function

	Public Function mef_1512() As Object
		If facfse.ident.matfse = "O" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(0)
			fsessv(indfsessv).FieldsCount = 1
			fsessv(indfsessv).Type = 1512
			If IsDate(facfse.ident.dateaccmat) Then
				fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
			Else
				fsessv(indfsessv).Fields(0) = ""
			End If
		End If
		mef_1512 = CShort(1)
	End Function

	Public Function mef_1513() As Object
		' With no valid accident date, nothing is appended.
		If facfse.ident.acctfse = "O" And IsDate(facfse.ident.dateaccmat) Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(2)
			fsessv(indfsessv).FieldsCount = 3
			fsessv(indfsessv).Type = 1513
			fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
			fsessv(indfsessv).Fields(1) = facfse.ident.noacc
			fsessv(indfsessv).Fields(2) = facfse.ident.cleacct
		End If
		mef_1513 = CShort(1)
	End Function
	'08/01/09 publication SSV
	Public Function mef_1515() As Object
		If facfse.ident.SMGfse = "O" Then
			indfsessv = ajouteindfsessv(indfsessv)
			ReDim fsessv(indfsessv).Fields(1)
			fsessv(indfsessv).FieldsCount = 1
			fsessv(indfsessv).Type = 1515
			If facfse.ident.montant_prise_en_charge_renseigne Then
				' The amount is sent in cents with no decimals, so 12.5 gives "1250", and the
				' final "0" makes a zero amount print as "0".
				fsessv(indfsessv).Fields(0) = VB6.Format(facfse.ident.mttotsmg * 100, "######0")
			Else
				fsessv(indfsessv).Fields(0) = ""
			End If
		End If
		mef_1515 = CShort(1)
	End Function
End Module
