' Checks billing lines against reference tables and works out how many separate forms a set of
' entries needs. Option Compare Text makes string tests here ignore case, so a stored "o" matches
' "O". The code shares module state: the connection bdd, the query fields sqlstr and snapcont, the
' arrays facfse and saisiefse, the record prescont and the cursors indfse1 and indfse2.
' calcul_nombre_fse sets indfse1 and indfse2 before it calls actepatientsoumisparcours, which
' reads them. The Short checks return -1 for yes (or an error found) and 0 for no.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ssvfse
	
	''' <summary>
	''' Returns -1 only when the prestadiv row for the code has majnuit equal to "O". A missing row
	''' or any other value gives 0.
	''' </summary>
	Public Function controleoknouf(ByRef opresta As Object, ByRef ocomp As Object) As Short
		' The code is trimmed and each single quote is doubled, so a quote inside it cannot end
		' the SQL string literal early.
		sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(opresta), "'", "''") & "'"
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' "=" binds tighter than And, so this reads as EOF And (BOF = True), which is true only
        ' for an empty result.
        If snapcont.EOF And snapcont.BOF = True Then
            controleoknouf = 0
        Else
            snapcont.MoveFirst()
            ''UPGRADE_WARNING: Couldn't resolve default property of object videsinull(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If videsinull(snapcont.Fields("majnuit")) = "O" Then
                controleoknouf = (-1)
            Else
                controleoknouf = 0
            End If
		End If
	End Function
	
	''' <summary>
	''' Travel is allowed (-1) when inddepl is anything other than "N". When it is "N", only the
	''' exception coded at the next test is allowed. A missing prestadiv row gives 0.
	''' </summary>
	Public Function controleokdeplacement(ByRef opresta As String, ByRef coef As Single, ByRef Specialite As String) As Short
        sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(opresta), "'", "''") & "'"
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapcont.EOF And snapcont.BOF = True Then
            controleokdeplacement = 0
        Else
            snapcont.MoveFirst()
            ''UPGRADE_WARNING: Couldn't resolve default property of object videsinull(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If videsinull(snapcont.Fields("inddepl")) = "N" Then
                ' coef is a Single, so 0.9 is cast with CSng before the comparison. A Double 0.9
                ' does not equal the Single nearest to 0.9, and without the cast this test would
                ' never pass. The values 2 and 2.5 are exact in both types.
                If opresta = "C" And Specialite = "21" And (coef = CSng(0.9) Or coef = 2 Or coef = 2.5) Then
                    controleokdeplacement = (-1)
                Else
                    controleokdeplacement = 0
                End If
            Else
                controleokdeplacement = (-1)
            End If
        End If
    End Function
	
    ''' <summary>
    ''' Returns -1 for a public holiday (from isferie) and for a Sunday, and 0 for Monday to Friday.
    ''' Saturday gives -1 except for specialties 19, 36 and 29, so a Saturday with speciaf 36 gives
    ''' 0.
    ''' </summary>
    Public Function controleokferie(ByRef opresta As Object, ByRef datef As String, ByRef speciaf As Object) As Short
        If isferie(datef) Then
            controleokferie = (-1)
            Exit Function
        End If
        ' With the default first day of the week, Weekday returns 1 for Sunday and 7 for Saturday.
        If Weekday(CDate(datef)) = 1 Then
            controleokferie = (-1)
            Exit Function
        Else
            If Weekday(CDate(datef)) <> 7 Then
                controleokferie = 0
            Else
                If speciaf = 19 Or speciaf = 36 Or speciaf = 29 Then
                    controleokferie = 0
                Else
                    controleokferie = (-1)
                End If
            End If
        End If
		Exit Function
		
	End Function
	
	''' <summary>
	''' Acts only when the line at saisiefse(indice1).prestfac(indice2) has the code held in
	''' prescont. Its qualifier letter then needs the matching flag on prescont. For example, a "D"
	''' qualifier with prescont.entente False returns -1. A set flag, an unlisted letter or a
	''' different code leaves the default 0.
	''' </summary>
	Public Function controlequalifdepprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		Dim qualif As String
		'UPGRADE_WARNING: Couldn't resolve default property of object indice1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object indice2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_Renamed = prescont.presta_Renamed Then
			'UPGRADE_WARNING: Couldn't resolve default property of object indice2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object indice1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			qualif = facfse.prest(saisiefse(indice1).prestfac(indice2)).qualifdep
			Select Case qualif
				Case "G" '      Soins gratuits
					If prescont.actegratuit = False Then
						controlequalifdepprest = (-1)
					End If
				Case "D", "B" '  Entente préalable
					If prescont.entente = False Then
						controlequalifdepprest = (-1)
					End If
				Case "E", "C" '  Dépassement autorisé
					If prescont.exigence = False Then
						controlequalifdepprest = (-1)
					End If
				Case "N" '       Non remboursable
					If prescont.nonremb = False Then
						controlequalifdepprest = (-1)
					End If
				Case "F" '       Frais de déplacement établissement
					If prescont.deplanp = False Then
						controlequalifdepprest = (-1)
					End If
				Case "L" '       traitement délivre et administre au cabinet
					' Unlike the other cases, "L" is checked against the form header: SMGfse must
					' be "O".
					If facfse.ident.SMGfse <> "O" Then
						controlequalifdepprest = (-1)
					End If
			End Select
		End If
	End Function
	
	''' <summary>
	''' Returns -1 when the line matches prescont's code, its trimmed complementp is "N" and
	''' prescont.majnuit is False. Every other case gives 0.
	''' </summary>
	Public Function controlecomplementprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		'UPGRADE_WARNING: Couldn't resolve default property of object indice2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object indice1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_Renamed = prescont.presta_Renamed Then
			'UPGRADE_WARNING: Couldn't resolve default property of object indice2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object indice1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Trim(facfse.prest(saisiefse(indice1).prestfac(indice2)).complementp) = "N" Then
				If prescont.majnuit = False Then
					controlecomplementprest = (-1)
					Exit Function
				End If
			End If
		End If
		controlecomplementprest = 0
		
	End Function
	
	
    ''' <summary>
    ''' Gives the risqueat value from the regime-wide row of gestionAccident, the one with caisse 0
    ''' and centre 0. A non-numeric regime or a missing row gives 0.
    ''' </summary>
    Public Function regimecouvertAT(ByRef regime As Object) As Integer
        If Not IsNumeric(regime) Then
            regimecouvertAT = 0
            Exit Function
        End If
        Dim rAT As DAO.Recordset

        rAT = bdd.OpenRecordset("select * from gestionAccident where regime=" & Trim(Str(regime)) & " and caisse=0 and centre=0", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not rAT.EOF Then
            regimecouvertAT = rAT.Fields("risqueat").Value
        Else
            regimecouvertAT = 0
        End If
        rAT.Close()

    End Function

    ''' <summary>
    ''' The parameters are ByRef, so a non-numeric regime, caisse or centre is replaced by "0" in
    ''' the caller's own variable as well.
    ''' </summary>
    Public Function autoriseFSEAT(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As Integer

        If Not IsNumeric(regime) Then
            regime = "0"
        End If
        If Not IsNumeric(caisse) Then
            caisse = "0"
        End If
        If Not IsNumeric(centre) Then
            centre = "0"
        End If
        Dim rAT As DAO.Recordset

        ' The query matches both the generic rows (0) and the rows for this caisse and centre,
        ' sorted descending, so the most specific row comes first and is the one read. For
        ' example, rows (0,0) and (12,0) with caisse 12 give the value from (12,0).
        rAT = bdd.OpenRecordset("select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ")  and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse desc, centre desc", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not rAT.EOF Then
            autoriseFSEAT = rAT.Fields("fseAT").Value
        Else
            autoriseFSEAT = 0
        End If
        rAT.Close()
        rAT = Nothing


    End Function
    ''' <summary>
    ''' Uses the same matching as autoriseFSEAT but sorts ascending and keeps overwriting the result
    ''' while it loops. The last row, which is the most specific, decides. No row gives 0.
    ''' </summary>
    Public Function refusFSEAVP(ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As Integer
        Dim rAT As DAO.Recordset

        rAT = bdd.OpenRecordset("select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ")  and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not rAT.EOF Then
            Do While Not rAT.EOF
                refusFSEAVP = rAT.Fields("refusFSEAVP").Value
                rAT.MoveNext()
            Loop
            rAT.Close()
        Else
            refusFSEAVP = 0
            rAT.Close()

        End If

    End Function
    ''' <summary>
    ''' Uses the same last-row-wins lookup as refusFSEAVP, reading the fseatps column.
    ''' </summary>
    Public Function autoriseFSEATPSoins(ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As Integer
        Dim rAT As DAO.Recordset

        rAT = bdd.OpenRecordset("select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ")  and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not rAT.EOF Then
            Do While Not rAT.EOF
                autoriseFSEATPSoins = rAT.Fields("fseatps").Value
                rAT.MoveNext()
            Loop
        Else
            autoriseFSEATPSoins = 0
        End If
        rAT.Close()

    End Function

    ''' <summary>
    ''' Uses the same last-row-wins lookup, reading the fseatic column.
    ''' </summary>
    Public Function autoriseFSEATregimeencarte(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As Integer
        Dim rAT As DAO.Recordset

        rAT = bdd.OpenRecordset("select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ")  and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not rAT.EOF Then
            Do While Not rAT.EOF
                autoriseFSEATregimeencarte = rAT.Fields("fseatic").Value
                rAT.MoveNext()
            Loop
        Else
            autoriseFSEATregimeencarte = 0
        End If
        rAT.Close()


    End Function


    ''' <summary>
    ''' With gestionCCAM on and a date on or after 1 January 2003, a true result from RC11 for the
    ''' executing caisse ends the search as a holiday. Otherwise the jourferies table decides. True
    ''' is stored as -1 in this Short result.
    ''' </summary>
    Public Function isferie(ByRef datefer As String) As Short
        If gestionCCAM And CDate(datefer) >= CDate("01/01/2003") Then
            If RC11(datefer, CaisseExecutant) Then
                isferie = True
                Exit Function
            End If
        End If
        isferie = False
        Dim snapcont As DAO.Recordset

        Dim req As String

        ' A Jet #...# date literal is read month first, so the date is formatted as mm/dd/yyyy.
        ' This keeps a date such as 3 April from being read as 4 March.
        req = "select * from jourferies where dateferie=#" & VB6.Format(CDate(datefer), "mm/dd/yyyy") & "#"

        snapcont = bdd.OpenRecordset(req, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapcont.EOF And snapcont.BOF = True Then
            snapcont.Close()

            Exit Function
        Else

            isferie = True
            snapcont.Close()

        End If
	End Function
	
''' <summary>
''' When patientconcerne rejects the entry's date, which is passed as both bounds, the result is
''' False. Otherwise it reads soumisparcours from the line at the module cursors indfse1 and
''' indfse2, so those must already point at the wanted line.
''' </summary>
Public Function actepatientsoumisparcours(ByRef wi As Object, ByRef wj As Object) As Boolean
		'UPGRADE_WARNING: Couldn't resolve default property of object wi. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If Not patientconcerne(saisiefse(wi).datesaisie, saisiefse(wi).datesaisie) Then
			actepatientsoumisparcours = False
		Else
			actepatientsoumisparcours = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).soumisparcours
		End If
		
		
	End Function
	
	''' <summary>
	''' Calls the Fisisv32 library in a fixed order: open the input zone, load the caller's group
	''' buffer, query codeccam at today's date, then fetch the result structures one by one. Each
	''' step goes on only when the return code is 0 or -99. Any failure returns a group whose
	''' TypeDeGroupe is still 0.
	''' </summary>
	Public Function RechercherValeurCCAMLocal(ByRef codeccam As String, ByRef libelleccam As String, ByRef ccam_modifiable As Boolean, ByRef groupe_entree1 As GroupeSV) As GroupeSV
		' ===========================================================================
		' RECHERCH D UN ACTE EN CCAM EN VERSION LOCALE
		'
		' PERMET D OBTENIR LES INFORMATIONS CAMM POUR UN ACTE
		' EN PARAMETRE UNE SAISIE DE COTE CCAM
		' ===========================================================================
		Dim cr_local As Integer
		Dim indice_structure As Integer
		Dim lignegroupe As GroupeSV
		Dim retour_buffer As String
		Dim groupe_resultat1 As New GroupeSV
		
		' On réinitialise la zone de résultat
		groupe_resultat1.TypeDeGroupe = 0
		
		cr_local = Fisisv32.FISISV_SRT_CommencerZoneEntree()
		' The empty Then branch means any other code skips all remaining steps.
		If Not (cr_local = 0) And Not (cr_local = -99) Then
		Else
			
            'remplissage zone d'entree
            cr_local = Fisisv32.FISISV_SRT_CompleterZoneEntree(groupe_entree1.Buffer, groupe_entree1.Taillebuffer)
			If Not (cr_local = 0) And Not (cr_local = -99) Then
			Else
				
				cr_local = Fisisv32.FISISV_SRT_ConsulterDonnee(codeccam, VB6.Format(Now, "yyyymmdd"))
				If Not (cr_local = 0) And Not (cr_local = -99) Then
				Else
					lignegroupe = New GroupeSV
					Do 
						' A fresh 30000-space buffer is passed each time, which gives the library
						' room to write a structure of up to that length.
						retour_buffer = New String(" ", 30000)
						cr_local = Fisisv32.FISISV_RecupStruct(indice_structure, retour_buffer, 30000)
						If cr_local > 0 Then
							lignegroupe = New GroupeSV
							lignegroupe.Buffer = retour_buffer
							' The result is replaced only while its type is still 0, so the first
							' fetched group with a nonzero type is the one kept.
							If groupe_resultat1.TypeDeGroupe = 0 Then
								' On s'intéresse au premier groupe de type Résultat
								groupe_resultat1 = lignegroupe
							End If
							If lignegroupe.TypeDeGroupe = 3118 Then
								' On s'intéresse au premier groupe de type champ erreur
							End If
						End If
						' indice_structure starts at 0 and rises until the fetch no longer returns
						' a positive code.
						indice_structure = indice_structure + 1
					Loop Until Not (cr_local > 0)
				End If
			End If
		End If
		RechercherValeurCCAMLocal = groupe_resultat1
	End Function
	
	''' <summary>
	''' Groups the entered lines by coverage (ald, situation and parcours flag) into the ten couvfse
	''' slots, and counts the groups in nombrefse. Entries stop at the first empty prestasaisie and
	''' lines at the first empty code, with both capped at index 201.
	''' </summary>
	Public Sub calcul_nombre_fse(ByRef message As Boolean)
        Dim wi As Integer
		For wi = 1 To 10
			facfse.ident.couvfse(wi).ald = ""
			facfse.ident.couvfse(wi).situation = ""
			facfse.ident.couvfse(wi).soumisparcours = False
		Next 
		indicefse = 1
		nombrefse = 0
		indfse1 = 0
		Do 
			If saisiefse(indfse1).prestasaisie = "" Then Exit Do
			indfse2 = 0
			Do 
				' The code is read through prestfac, so a line is located by its index into
				' facfse.prest, not by its position in the entry.
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit Do
				' -----On Part du Poste (cote msv) on lit alors la table des correspondance de la CCAM
				' -----Pour retrouver le code PM, si nécessaire
				' -----Si le code tarif calculé par la table de correspondance est MACRO alors on va
				' -----rechercher la valeur PM dans la CCAM Locale !!!!!
				Dim Macrolong As Boolean
				Dim rcmacro As GroupeSV
				Macrolong = False
				' For a line coded in CCAM, a group of type 3100 holding the code is sent with the
				' query key "CCAM-9". A reply group of type 3118 whose first field is "2" sets
				' Macrolong, and the parcours flag is then ignored when slots are matched.
				If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
					Dim groupe_entree1 As GroupeSV
					groupe_entree1 = New GroupeSV
					Dim groupe_resultat1 As GroupeSV
					groupe_resultat1 = New GroupeSV
					Dim codeccam As String
					Dim libelleccam As String
					Dim ccam_modifiable1 As Boolean
					' On doit interroger la CCAM en passant l'acte au format CCAM
					groupe_entree1.TypeDeGroupe = 3100
					groupe_entree1.NombreDeChamps = 1
					groupe_entree1(0) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
					codeccam = "CCAM-9"
					libelleccam = "Type d'acte"
					ccam_modifiable1 = False
					rcmacro = RechercherValeurCCAMLocal(codeccam, libelleccam, ccam_modifiable1, groupe_entree1)
					If Not (rcmacro Is Nothing) Then
						If rcmacro.TypeDeGroupe = 3118 Then
							If rcmacro(0) = "2" Then
								Macrolong = True
							End If
						End If
					End If
				End If
				' When nombrefse is 0 the loop body never runs and indicefse stays 1. When nothing
				' matches, the loop ends with indicefse at nombrefse + 1, the next free slot. For
				' example, with 2 slots and no match, slot 3 is the one filled.
				For indicefse = 1 To nombrefse
					If (actepatientsoumisparcours(indfse1, indfse2) = facfse.ident.couvfse(indicefse).soumisparcours Or Macrolong) And saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation Then Exit For
				Next 
				' The test is repeated because the For loop ends the same way whether or not it
				' found a match. The nombrefse > 0 guard makes the first line always open slot 1,
				' even though the cleared slot 1 could match empty values.
				If (actepatientsoumisparcours(indfse1, indfse2) = facfse.ident.couvfse(indicefse).soumisparcours Or Macrolong) And saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation And nombrefse > 0 Then
				Else
					nombrefse = nombrefse + 1
					facfse.ident.couvfse(indicefse).ald = saisiefse(indfse1).couvertureligne.ald
					facfse.ident.couvfse(indicefse).situation = saisiefse(indfse1).couvertureligne.situation
					facfse.ident.couvfse(indicefse).soumisparcours = actepatientsoumisparcours(indfse1, indfse2)
				End If
				indfse2 = indfse2 + 1
			Loop Until indfse2 > 201
			indfse1 = indfse1 + 1
		Loop Until indfse1 > 201
		
		' Only when more than one form is needed, a missing or invalid datpres is taken from the
		' first entry's date, and the count is shown when message is True.
		If nombrefse > 1 Then
			If Not IsDate(facfse.ident.datpres) Then facfse.ident.datpres = saisiefse(0).datesaisie
			If message Then MsgBox("Le nombre de fse à générer est :" & Str(nombrefse))
		End If
		
	End Sub
End Module
