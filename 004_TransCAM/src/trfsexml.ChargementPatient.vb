' Looks up the patient described by the XML fields and, when the match is accepted, fills the care
' form and runs the card-loading routines with those values. The other routines walk the
' prestation slots 0 to 201 of one saisiefse entry and update the facfse.prest row each slot
' points to, with an agreement code and date, a night supplement or an XML price. saisiexml and
' indprixxml are read at indice + 1, one past the saisiefse index, for the same entry. Option
' Compare Text makes string comparisons case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility

Partial Module trfsexml
	Sub chargerpatientxml()
		Dim ok As Boolean
		
		' The WHERE clause is built only from the fields that are filled in, and ok records
		' whether the next condition needs a leading " and ".
		sqlstr = "select * from patient where "
		
		ok = False
		If normalizenomprenom(patientxml.nom) <> "" Then
			' Single quotes are doubled so that a name such as O'Neil stays inside the SQL
			' literal.
			sqlstr = sqlstr & "nom like '" & Replace(trtaccentforlike(Trim(normalizenomprenom(patientxml.nom))), "'", "''") & "'"
			ok = True
		End If
		If normalizenomprenom(patientxml.prenom) <> "" Then 
			If ok Then sqlstr = sqlstr & " and "
			sqlstr = sqlstr & "prenom like '" & Replace(trtaccentforlike(Trim(normalizenomprenom(patientxml.prenom))), "'", "''") & "'"
			ok = True
		End If
		If patientxml.rg <> "" Then
			If ok Then sqlstr = sqlstr & " and "
			sqlstr = sqlstr & "ranggem='" & Replace(Trim(normalizenomprenom(patientxml.rg)), "'", "''") & "'"
			ok = True
		End If
		If IsDate(patientxml.datnais) Then
			If ok Then sqlstr = sqlstr & " and "
			' The date is written month first between # signs, so 3 April 1950 becomes
			' #04/03/1950#.
			sqlstr = sqlstr & "dnaiss=#" & VB6.Format(patientxml.datnais, "mm/dd/yyyy") & "#" 
			ok = True
		End If
		If IsNumeric(patientxml.datnaisc) And Len(patientxml.datnaisc) >= 8 Then
			If ok Then sqlstr = sqlstr & " and "
			' Only the first 8 characters are matched as a prefix with the * wildcard, so
			' "1950040312" gives like '19500403*'.
			sqlstr = sqlstr & "datelunaire like '" & Left(patientxml.datnaisc, 8) & "*'"
			ok = True
		End If
		benec = 0
		db_dyna_patient(sqlstr)
		If Not (dyna_patient.EOF And dyna_patient.BOF) Then
			' Moving to the last row makes RecordCount count every row, not only the rows read so
			' far.
			dyna_patient.MoveLast()
			' The match is accepted when there is exactly one row, or when an insured name is set
			' and the beneficiary name equals the nom of the last row.
			If dyna_patient.RecordCount = 1 Or (patientnvxml.assurenom <> "" And Trim(patientnvxml.beneficiairenom) = Trim(CStr(dyna_patient.Fields("nom").Value))) Then
				Formsoin.r(0).Text = videsinull(dyna_patient.Fields("secuassu"))
				Formsoin.r(1).Text = videsinull(dyna_patient.Fields("clesecuassu"))
				Formsoin.t(2).Text = CStr(dyna_patient.Fields("nom").Value)
				Formsoin.t(3).Text = CStr(dyna_patient.Fields("prenom").Value)
				Formsoin.r(10).Text = CStr(dyna_patient.Fields("nom").Value)
				Formsoin.r(11).Text = CStr(dyna_patient.Fields("prenom").Value)
				benec = 1
				chargerconstcommelirevitale()
				charger_vitale_manuel(benec)
				VITALE.assure.FieldsCount = 9
				conversion4_101()
				If benec = 0 Then Exit Sub
			End If
		End If
	End Sub
	
	Sub chargeententexml(ByRef indice)
		Dim aff As Short
		Dim fact As Integer
		Dim ceterrorentente As Short
		For aff = 0 To 201
			If saisiefse(indice).prestfac(aff) = 0 Then Exit Sub
			fact = saisiefse(indice).prestfac(aff)
			' Only prestations for which this check returns a negative value get an agreement code
			' and date.
			ceterrorentente = controle_entente_prealable(facfse.prest(fact).presta_Renamed, situcps(situec).Fields(13), facfse.prest(fact).coefficient, "")
			If ceterrorentente < 0 Then
				' The code comes from the entry, then from the invoice. Otherwise it is "5" when
				' the entry date is before datpres and the ep5siurgent option (default 1) is on,
				' and in every other case it is the defautcodeep option (default 0).
				If saisiexml(indice + 1).codeentente = "" Then
					If facxml.ident.codeentente <> "" Then
						facfse.prest(saisiefse(indice).prestfac(aff)).ep = facxml.ident.codeentente
					ElseIf IsDate(facfse.ident.datpres) And IsDate(saisiefse(indice).datesaisie) And GetPrivateProfileInt("options", "ep5siurgent", 1, tcecini) = 1 Then
						If DateDiff(DateInterval.Day, CDate(facfse.ident.datpres), CDate(saisiefse(indice).datesaisie)) < 0 Then
							facfse.prest(saisiefse(indice).prestfac(aff)).ep = "5"
						Else
							facfse.prest(saisiefse(indice).prestfac(aff)).ep = VB6.Format(GetPrivateProfileInt("options", "defautcodeep", 0, tcecini), "0")
						End If
					Else
						facfse.prest(saisiefse(indice).prestfac(aff)).ep = VB6.Format(GetPrivateProfileInt("options", "defautcodeep", 0, tcecini), "0")
					End If
				Else
					facfse.prest(saisiefse(indice).prestfac(aff)).ep = saisiexml(indice + 1).codeentente
				End If
				' The entry's date comes before the invoice's date, and when both are empty datep
				' is left as it was.
				If saisiexml(indice + 1).dateentente <> "" Then
					facfse.prest(saisiefse(indice).prestfac(aff)).datep = saisiexml(indice + 1).dateentente
				ElseIf facxml.ident.dateentente <> "" Then
					facfse.prest(saisiefse(indice).prestfac(aff)).datep = facxml.ident.dateentente
				End If
			End If
		Next 
	End Sub
	
	Sub ajoutenuitxml(ByRef indice1)
		Dim aff As Short
		Dim c As String
		aff = 0
		For aff = 0 To 201
			If saisiefse(indice1).prestfac(aff) <> 0 Then
				c = saisiefse(indice1).prestasaisie
				' The night supplement applies only to the first slot or to prestations with
				' diviseur 1.
				If facfse.prest(saisiefse(indice1).prestfac(aff)).diviseur = 1 Or aff = 0 Then
					If autorisenuitferie(facfse.prest(saisiefse(indice1).prestfac(aff)).presta_Renamed) Then
						' Changing complementp from " " to "N" means a second call does not add
						' the supplement again.
						If facfse.prest(saisiefse(indice1).prestfac(aff)).complementp = " " Then
							facfse.prest(saisiefse(indice1).prestfac(aff)).complementp = "N"
							facfse.prest(saisiefse(indice1).prestfac(aff)).montantpaye = facfse.prest(saisiefse(indice1).prestfac(aff)).montantpaye + complementprestationnuit
						End If
					End If
				End If
			End If
		Next aff
	End Sub
	
	Sub chargeprixxml(ByRef indice)
		Dim aff As Short
		For aff = 0 To 201
			If saisiefse(indice).prestfac(aff) = 0 Then Exit Sub
			' indprixxml gives how many XML prices exist, and prix is 1-based. With a count of 2,
			' slots 0 and 1 take prix(1) and prix(2), and a price of zero leaves the amount
			' unchanged.
			If indprixxml(indice + 1) > 0 Then
				If aff < indprixxml(indice + 1) Then
					If saisiexml(indice + 1).prix(aff + 1) > 0 Then facfse.prest(saisiefse(indice).prestfac(aff)).montantpaye = saisiexml(indice + 1).prix(aff + 1)
				End If
			End If
		Next 
	End Sub
End Module
