' Validates and extends billing lines held in the shared structures facfse and saisiefse, where
' saisiefse(i).prestfac(j) gives the index of a prestation inside facfse.prest. The generator
' routines append an automatic extra line to a prestation's prestaauto array when the amount paid
' exceeds its reimbursement base, capping that extra amount at a multiple of the base. The control
' functions return -1 or 0 flags: they look up the database bdd (tables prestadiv, gestionAccident
' and jourferies) or compare a line with Declarat.prescont. calcul_nombre_fse scans every entered
' line and counts how many distinct coverage groups, and so how many fse, are needed. It drives
' actepatientsoumisparcours through the module-level counters indfse1 and indfse2.
Imports System.Linq
Imports TransCAM_Library.donnee
Imports TransCAM_Library.mdpdrtss
Imports TransCAM_Library.mfseacr
Imports TransCAM_Library.mparcoursdesoins
Imports TransCAM_Library.structures_de_base
Imports structures_publiques_cps
Imports TransCAM_Library.fonctionshprim32
Imports TransCAM_Library.Public_TLSI
Imports TransCAM_Library.vbcartecps
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports TransCAM_Library.fonctions_publiques
Imports System.ServiceModel
Imports System.DirectoryServices.Protocols
Imports System.Xml.Serialization

Imports System.Security.Cryptography.X509Certificates

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library.accesbd32

Partial Public Module ssvfse
	''' <summary>
	''' Appends one prestaauto entry of the given type holding the excess of montantpaye over
	''' baseremb times pourcentrep, capped at baseremb times pourcentrep times coef. For example,
	''' with baseremb 20 a DDT line caps at 20 * 1.5 * 9 = 270, and any other type caps at 180.
	''' Nothing is appended unless the paid amount is strictly above the scaled base.
	''' </summary>
	Public Sub generePrestaPriseEnChargeMontantRestant(ByVal ind1 As Short, ByVal ind2 As Short, ByVal typepresta As Strfse.typeprestaagenererenum)
		Dim coef As Single = 9
		Dim wi As Short
		Dim wcptprestadejagenere As Single
		Dim wmontantaprendre As Single
		Dim wmontantmax As Single
        Dim pourcentrep As Single = 1
        ' wi starts at the current upper bound, so the new entry lands one slot past the existing
        ' ones.
        wi = UBound(facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto)
		wmontantaprendre = 0
		wmontantmax = 0
        ' Only DDT raises the threshold to 1.5 times the base. Every other type keeps pourcentrep
        ' at 1.
        If typepresta = Strfse.typeprestaagenererenum.DDT Then
            pourcentrep = 1.5
        End If
		If facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye > facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * pourcentrep Then
            wmontantaprendre = facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye - donfds.arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * pourcentrep)
            wmontantmax = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * pourcentrep * coef
            ' ReDim Preserve grows the array by one slot and keeps the entries that earlier calls
            ' generated.
            ReDim Preserve facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi + 1)
            wi = wi + 1
            facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).typepresta = typepresta
			If wmontantaprendre > wmontantmax Then
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantmax
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantmax
			Else
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantaprendre
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantaprendre
			End If
		End If
	End Sub
	''' <summary>
	''' Same pattern as the routine above, but the entry type is fixed to ATD and the cap is half
	''' the base. With baseremb 20 and montantpaye 35, the excess of 15 is cut down to 10.
	''' </summary>
	Public Sub atgenereprestaatd(ByVal ind1 As Short, ByVal ind2 As Short)
		Dim coef As Single = 0.5
		Dim wi As Short
		Dim wcptprestadejagenere As Single
		Dim wmontantaprendre As Single
		Dim wmontantmax As Single
		wi = UBound(facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto)
		wmontantaprendre = 0
		wmontantmax = 0
		If facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye > facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb Then
            wmontantaprendre = facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye - donfds.arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb)
            wmontantmax = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * coef
			ReDim Preserve facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi + 1)
			wi = wi + 1
			facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).typepresta = Strfse.typeprestaagenererenum.ATD
			If wmontantaprendre > wmontantmax Then
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantmax
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantmax
			Else
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantaprendre
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantaprendre
			End If
		End If
	End Sub
	
	Public Sub atMiseAJourATL(ByVal ind1 As Short, ByVal ind2 As Short)
		
		
		
	End Sub
	''' <summary>
	''' Same pattern again, for ATL. Here the excess is taken against the unrounded base, without
	''' calling donfds.arrondi1. With baseremb 20 and montantpaye 35, the excess is 15 and the cap
	''' is 20 * 0.5 = 10, so both montantfacture and baseremb of the new entry become 10.
	''' </summary>
	Public Sub atgenereprestaatl(ByVal ind1 As Short, ByVal ind2 As Short)
		Dim coef As Single = 0.5
		Dim wi As Short
		Dim wcptprestadejagenere As Single
		Dim wmontantaprendre As Single
		Dim wmontantmax As Single
		
		wi = UBound(facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto)
		wmontantaprendre = 0
		wmontantmax = 0
		If facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye > facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb Then
			wmontantaprendre = facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye - facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb
			wmontantmax = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * coef
			ReDim Preserve facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi + 1)
			wi = wi + 1
			facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).typepresta = Strfse.typeprestaagenererenum.ATL
			If wmontantaprendre > wmontantmax Then
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantmax
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantmax
			Else
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).montantfacture = wmontantaprendre
				facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaauto(wi).baseremb = wmontantaprendre
			End If
		End If
	End Sub
	
	''' <summary>
	''' Returns -1 when the prestation code exists in prestadiv with majnuit set to "O". Returns 0
	''' when the code is unknown or the flag has any other value. It uses the module-level sqlstr
	''' and snapcont, not local variables.
	''' </summary>
	Public Function controleoknouf(ByRef opresta As Object, ByRef ocomp As Object) As Short
		
		
		
		' Quotes in the code are doubled so the value stays inside the SQL string literal.
		sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(opresta), "'", "''") & "'"
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		
		' EOF and BOF both true means the snapshot has no rows.
		If snapcont.EOF And snapcont.BOF Then
			controleoknouf = 0
		Else
			snapcont.MoveFirst()
            If videsinull(snapcont.Fields("majnuit")) = "O" Then
                controleoknouf = -1
            Else
                controleoknouf = 0
            End If
        End If
		
		
	End Function
	''' <summary>
	''' Returns -1 when the prestadiv row allows travel (inddepl other than "N"). A row marked "N"
	''' still returns -1 for code "C" with speciality "21" and a coefficient of 0.9, 2 or 2.5,
	''' matching the existing comment. An unknown code returns 0.
	''' </summary>
	Public Function controleokdeplacement(ByRef opresta As String, ByRef coef As Single, ByRef Specialite As String) As Short
        sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(opresta), "'", "''") & "'"
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		
		If snapcont.EOF And snapcont.BOF Then
			controleokdeplacement = 0
		Else
			snapcont.MoveFirst()
            If videsinull(snapcont.Fields("inddepl")) = "N" Then
                'sauf si lors du soins de nuit ,le med depl pour un ambu
                If opresta = "C" And Specialite = "21" And (coef = 0.9F Or coef = 2 Or coef = 2.5) Then
                    controleokdeplacement = -1
                Else
                    controleokdeplacement = 0
                End If
            Else
                controleokdeplacement = -1
            End If
        End If


	End Function
	''' <summary>
	''' Returns -1 for a public holiday, per isferie, and for any Sunday. A Saturday returns -1 too,
	''' except for the specialities 19, 36 and 29, which get 0. Other weekdays return 0. opresta is
	''' not read.
	''' </summary>
	Public Function controleokferie(ByRef opresta As Object, ByRef datef As String, ByRef speciaf As Object) As Short
		
		If isferie(datef) Then
			controleokferie = -1
        Else
            ' Weekday converts the date string using the current culture's date format.
            If Weekday(datef) = vbSunday Then
                controleokferie = -1
            Else
                If Weekday(datef) = vbSaturday Then
                    If speciaf = 19 Or speciaf = 36 Or speciaf = 29 Then
                        controleokferie = 0
                    Else
                        controleokferie = -1
                    End If
                Else
                    controleokferie = 0
                End If
            End If
        End If
	End Function
	''' <summary>
	''' Only checks a line whose prestation equals the declared prescont prestation. Any other line
	''' returns 0. Each qualifier letter maps to one permission flag, and -1 is returned when that
	''' flag is off. Letter "L" is checked against facfse.ident.SMGfse instead of prescont. Letters
	''' not listed return 0.
	''' </summary>
	Public Function controlequalifdepprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		'verification si la qualif de dep est compatible avec la presta saisie
		controlequalifdepprest = 0
		Dim qualifparam As String
		If facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_Renamed = Declarat.prescont.presta_Renamed Then
			qualifparam = facfse.prest(saisiefse(indice1).prestfac(indice2)).qualifdep
			Select Case qualifparam
				Case "G"
					If Declarat.prescont.actegratuit = False Then
						controlequalifdepprest = -1
					End If
				Case "D", "B"
					If Declarat.prescont.entente = False Then
						controlequalifdepprest = -1
					End If
				Case "E", "C"
					If Declarat.prescont.exigence = False Then
						controlequalifdepprest = -1
					End If
				Case "F"
					If Declarat.prescont.deplanp = False Then
						controlequalifdepprest = -1
					End If
				Case "L"
					If facfse.ident.SMGfse <> "O" Then
						controlequalifdepprest = -1
					End If
				Case "N"
					If Declarat.prescont.nonremb = False Then
						controlequalifdepprest = -1
					End If
			End Select
		End If
		
	End Function
	''' <summary>
	''' Returns -1 only when the line carries the declared prestation, its trimmed complement is
	''' "N", and prescont.majnuit is False.
	''' </summary>
	Public Function controlecomplementprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		'VERIFICATION SI LE COMPLEMENT DEMANDE EST ACCEPTABLE POUR CETTE PRESTA
		'si majuit, et complement =n alors que le med a choisi une autre presta ce complement n'est pas acceptable
        controlecomplementprest = 0
        If facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_Renamed = Declarat.prescont.presta_Renamed Then
            If Trim(facfse.prest(saisiefse(indice1).prestfac(indice2)).complementp) = "N" Then
                If Declarat.prescont.majnuit = False Then
                    controlecomplementprest = -1
                End If
            End If
        End If
		
	End Function
	''' <summary>
	''' Reads only the national row of gestionAccident (caisse 0, centre 0) for the regime and
	''' returns its risqueat value. A regime that is not numeric, or has no row, gives 0.
	''' </summary>
	Public Function regimecouvertAT(ByRef regime As Object) As Integer
		Dim sqlstr As String
		Dim snapcont As DAO.Recordset
		
		If IsNumeric(regime) = False Then
			regimecouvertAT = 0
		Else
			sqlstr = "select * from gestionAccident where regime=" & Trim(Str(regime)) & " and caisse=0 and centre=0"
			snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
			
			If snapcont.EOF = False Then
                regimecouvertAT = snapcont.Fields("risqueat").Value
            Else
                regimecouvertAT = 0
            End If
            snapcont.Close()
        End If
	End Function
    ''' <summary>
    ''' Non-numeric inputs are replaced by "0". The parameters are ByRef, so the caller's variables
    ''' are changed too.
    ''' </summary>
    Public Function autoriseFSEAT(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As Integer
        Dim sqlstr As String
        Dim snapcont As DAO.Recordset
        If Not IsNumeric(regime) Then regime = "0"
        If Not IsNumeric(caisse) Then caisse = "0"
        If Not IsNumeric(centre) Then centre = "0"


        ' Sorting by caisse and centre in descending order puts the most specific row first. For
        ' regime 1 and caisse 5, a row with caisse 5 comes before the caisse 0 default, and only
        ' that first row is read.
        sqlstr = "select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ") " & _
                 " and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse desc, centre desc"
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If snapcont.EOF = False Then
            autoriseFSEAT = snapcont.Fields("fseAT").Value
        Else
            autoriseFSEAT = 0
        End If
        snapcont.Close()
        snapcont = Nothing


    End Function
    ''' <summary>
    ''' Same lookup as autoriseFSEAT, but sorted in ascending order and read to the end. The value
    ''' kept is the last row's, which is again the most specific match. It returns 0 when no row
    ''' exists.
    ''' </summary>
    Public Function refusFSEAVP(ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As Integer
		Dim sqlstr As String
		Dim snapcont As DAO.Recordset
		
		refusFSEAVP = 0
		sqlstr = "select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ") " & _
                 " and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre"
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		
		If snapcont.EOF = False Then
			Do While Not snapcont.EOF()
                refusFSEAVP = snapcont.Fields("refusFSEAVP").Value
                snapcont.MoveNext()
			Loop 
		End If
		snapcont.Close()
		
		
	End Function
    ''' <summary>
    ''' Returns the fseatps column of the most specific gestionAccident row, found the same way as
    ''' in refusFSEAVP. The result is 0 when nothing matches.
    ''' </summary>
    Public Function autoriseFSEATPSoins(ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As Integer
		Dim sqlstr As String
		Dim snapcont As DAO.Recordset
		
		autoriseFSEATPSoins = 0
        sqlstr = "select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ") " & _
                 " and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre"
		snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		
		If snapcont.EOF = False Then
			Do While Not snapcont.EOF()
                autoriseFSEATPSoins = snapcont.Fields("fseatps").Value
                snapcont.MoveNext()
            Loop
        End If
        snapcont.Close()


    End Function
    ''' <summary>
    ''' Returns the fseatic column, with the same most-specific-row rule and the same default of 0
    ''' as the lookups above.
    ''' </summary>
    Public Function autoriseFSEATregimeencarte(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As Integer
        Dim sqlstr As String
        Dim snapcont As DAO.Recordset

        autoriseFSEATregimeencarte = 0
        sqlstr = "select * from gestionAccident where regime=" & Trim(Str(regime)) & " and (caisse=0 or caisse=" & Trim(Str(caisse)) & ") " & _
                 " and (centre=0 or centre=" & Trim(Str(centre)) & ") order by caisse, centre"
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If snapcont.EOF = False Then
            Do While Not snapcont.EOF()
                autoriseFSEATregimeencarte = snapcont.Fields("fseatic").Value
                snapcont.MoveNext()
            Loop
        End If
        snapcont.Close()


    End Function
    ''' <summary>
    ''' Returns a Short used as a Boolean: -1 for a holiday, 0 otherwise. Assigning True stores -1.
    ''' </summary>
    Public Function isferie(ByRef datefer As String) As Short
        Dim sqlstr As String
        Dim snapcont As DAO.Recordset
		
        ' When gestionCCAM is on and the date is on or after the cutoff in the code, the RC11
        ' result against vbcartecps.CaisseExecutant is tried first. A nonzero answer ends the
        ' function without the table lookup.
        If gestionCCAM And CDate(datefer) >= CDate("01/01/2003") Then
            isferie = RC11(datefer, vbcartecps.CaisseExecutant)
            If isferie Then Exit Function
        End If
        isferie = 0
        ' Jet date literals between # signs are read in month/day/year order, hence the fixed
        ' mm/dd/yyyy format.
        sqlstr = "select * from jourferies where dateferie=#" & VB6.Format(CDate(datefer), "mm/dd/yyyy") & "#"
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (snapcont.EOF And snapcont.BOF) Then
            isferie = True
        End If
        snapcont.Close()
        snapcont = Nothing


    End Function
    ''' <summary>
    ''' Returns False when patientconcerne rejects the patient for the entry date of row wi.
    ''' Otherwise it returns the soumisparcours flag of the prestation at the module-level indices
    ''' indfse1 and indfse2, which calcul_nombre_fse uses as its loop counters.
    ''' </summary>
    Public Function actepatientsoumisparcours(ByRef wi As Object, ByRef wj As Object) As Boolean
        If patientconcerne(facfse.ident.en_AME, saisiefse(wi).datesaisie, saisiefse(wi).datesaisie) = False Then
            actepatientsoumisparcours = False
            Exit Function
        End If

        actepatientsoumisparcours = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).soumisparcours
    End Function
    ''' <summary>
    ''' The function's result starts as an empty GroupeSV with TypeDeGroupe 0. It stays that way if
    ''' any of the first three Fisisv32 calls returns a code other than 0 or -99, so callers test
    ''' TypeDeGroupe to know whether a result came back.
    ''' </summary>
    Public Function RechercherValeurCCAMLocal(ByRef codeccam As String, ByRef libelleccam As String, ByRef ccam_modifiable As Boolean, ByRef groupe_entree1 As GroupeSV) As GroupeSV
        'février 2004: lecture avec récupération d'un groupe "TYPE_A" au format TLV
        'utilisation de groupe_entree 1 si != vide, de groupe sortie si vide
        Dim Chaine As String
        Dim sortie2 As GroupeSV
        Dim complexe_d As GroupeSV, complexe_r As GroupeSV
        Dim groupe_r As GroupeSV
        Dim indice As Integer
        'on va remplir le groupe 3100 par le code CCAM pour se positionner à l'occurence
        'une fois positionné sur l'occurence, on va demander le contenu d'un libelle
        Dim i As Integer, j As Integer
        Dim retcode As Integer
        Dim sortie As GroupeSV   'va contenir le résultat de la demande de libellé d'activité
        RechercherValeurCCAMLocal = New GroupeSV
        RechercherValeurCCAMLocal.TypeDeGroupe = 0
        i = Fisisv32.FISISV_SRT_CommencerZoneEntree()
        If i <> 0 And i <> -99 Then
            Exit Function
        End If
        ' The caller's input group, such as a 3100 group carrying the act code, is loaded before
        ' the lookup is issued.
        i = Fisisv32.FISISV_SRT_CompleterZoneEntree(groupe_entree1.Buffer, groupe_entree1.Taillebuffer)
        If i <> 0 And i <> -99 Then
            Exit Function
        End If

        ' The consultation is dated today, formatted as yyyymmdd.
        i = Fisisv32.FISISV_SRT_ConsulterDonnee(codeccam, VB6.Format(Now, "yyyymmdd"))

        If i <> 0 And i <> -99 Then
            Exit Function
        End If
        sortie = New GroupeSV 'la variable sortie va contenir les différents libellés alpha potentiels
        ' Result structures are fetched by increasing index until FISISV_RecupStruct returns 0 or
        ' less. Only the first fetched structure with a nonzero type becomes the return value, and
        ' later ones are read but not kept.
        Do
            ' A 30000-character buffer of spaces is passed, matching the length argument, so the
            ' library has room to write the structure.
            Chaine = New String(" ", 30000)   'le traitement chaine est plus rapide que Chaine$=string$(2000,32)
            retcode = Fisisv32.FISISV_RecupStruct(indice, Chaine, 30000)
            If retcode > 0 Then
                sortie = New GroupeSV
                sortie.Buffer = Chaine
                If RechercherValeurCCAMLocal.TypeDeGroupe = 0 Then RechercherValeurCCAMLocal = sortie
                Select Case sortie.TypeDeGroupe

                End Select
            End If
            indice = indice + 1
        Loop While retcode > 0

    End Function

    ''' <summary>
    ''' Rebuilds the coverage groups in facfse.ident.couvfse(1 to 10) and leaves their count in
    ''' nombrefse. When message is True and more than one group results, the count is shown to the
    ''' user.
    ''' </summary>
    Public Sub calcul_nombre_fse(ByRef message As Boolean)

        Dim i As Short, indo As Short

        ' Clears all ten group slots first, so that groups from a previous run do not match.
        For i = 1 To 10
            facfse.ident.couvfse(i).ald = ""
            facfse.ident.couvfse(i).situation = ""
            facfse.ident.couvfse(i).soumisparcours = False
        Next
        indicefse = 1
        nombrefse = 0
        '--------------on boucle sur toutes les lignes de prestations et
        '              dès qu'on trouve une occurence de soumisparcours, on
        '              le note dans la dimension des FSE à éditer
        For indfse1 = 0 To 201
            ' The first row with an empty prestasaisie ends the scan of rows. Likewise, the first
            ' prestation with an empty code ends the scan inside a row.
            If saisiefse(indfse1).prestasaisie = "" Then Exit For
            For indfse2 = 0 To 201
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit For

                Dim retouracte As Boolean = False
                ' For a CCAM prestation, the act type is requested with a 3100 input group. A 3118
                ' reply whose first field is "2" sets retouracte, and such a line then matches any
                ' group's soumisparcours value.
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
                    Dim i1 As GroupeSV
                    Dim groupe_entree_presta As New GroupeSV, groupe_sortie_presta As New GroupeSV
                    groupe_entree_presta.TypeDeGroupe = 3100
                    groupe_entree_presta.NombreDeChamps = 1
                    groupe_entree_presta(0) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed

                    i1 = RechercherValeurCCAMLocal("CCAM-9", "Type d'acte", False, groupe_entree_presta)
                    'on va ici controler si le type acte = 2 => acte ambulatoire donc à considérer comme majorant
                    If Not i1 Is Nothing Then
                        If i1.TypeDeGroupe = 3118 Then
                            If i1(0) = "2" Then retouracte = True
                        End If
                    End If
                End If

                ' Searches the existing groups for one with the same pathway flag (or retouracte),
                ' the same ALD and the same situation. When no group matches, the loop ends with
                ' indicefse equal to nombrefse + 1.
                For indicefse = 1 To nombrefse
                    '**** ajout du 15/6/2015 si l'acte est soumis à parcours et que l'ald est présente
                    'il ne suffit plus d'avoir acte soumis parcours pour avoir le nb de fse à 2 car si plusieurs
                    'actes sont marqués soumis parcours, avec ald et a moral, resultat 2 fse alors que d'un point de vue
                    'fse c'est une fse unique avec un regime alsace moselle
                    'il faut donc ajouter la condition pour que l'acte soumis parcours soit marqué avec l'ald précedemment saisi
                    'de plus il faut retenir les 2 fses si un acte soumis parcours et couverturea par ALD et un autres acte soumis parcor
                    'mais sans ALD avec par exemple un regime différent. => on bascule en IP et on a 2 FSE
                    If (actepatientsoumisparcours(indfse1, indfse2) = facfse.ident.couvfse(indicefse).soumisparcours Or retouracte) _
                        And saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald _
                        And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation Then Exit For

                Next indicefse
                ' Tests the slot the search stopped on. A match means the line joins that group.
                ' Otherwise that slot becomes a new group holding the line's ALD, situation and
                ' pathway flag. When nombrefse is 0, the search loop does not run, and the first
                ' line always creates group 1.
                If Not ((actepatientsoumisparcours(indfse1, indfse2) = facfse.ident.couvfse(indicefse).soumisparcours Or retouracte) _
                    And saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald _
                    And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation And nombrefse > 0) Then
                    nombrefse = nombrefse + 1
                    facfse.ident.couvfse(indicefse).ald = saisiefse(indfse1).couvertureligne.ald
                    facfse.ident.couvfse(indicefse).situation = saisiefse(indfse1).couvertureligne.situation
                    facfse.ident.couvfse(indicefse).soumisparcours = actepatientsoumisparcours(indfse1, indfse2)
                End If

            Next indfse2
        Next indfse1
        ' With several groups, a missing or invalid prescription date falls back to the entry date
        ' of the first row.
        If nombrefse > 1 Then
            If Not IsDate(facfse.ident.datpres) Then facfse.ident.datpres = saisiefse(0).datesaisie
            If message Then MsgBox("Le nombre de fse à générer est :" & Str(nombrefse))
        End If
    End Sub

End Module
