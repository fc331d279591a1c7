' Holds the state shared by the care-sheet entry screens (flags, counters, amounts, the current
' act's rules in prescont) and the checks applied to each act. chargeprestadivqual fills prescont
' for one act, and controlebenefprest, controlenatureassurance and OKlimiteagepresta read prescont
' and let the act through when its code is empty, so it must be loaded first for the same act.
' controle_entente_prealable checks prior agreement and caches answers in prestaentente.
' totalaohorssmg and forcernonrembourse walk the saisiefse/facfse grid of 202 rows by 202 slots.
' Option Compare Text makes every string test case-insensitive, so "n" matches "N" and "o" matches
' "O".
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse
	''' <summary>
	''' Bounds are 0 to 2 and 0 to 201, which gives 3 by 202 cells; 201 is the same upper index the
	''' grid loops below use.
	''' </summary>
	Public corr_prest(2, 201) As Short
	
    Public questionpav As Boolean
    Public forcagemontantaindiquer As Boolean
    Public repcomplementaireseparee As Integer
    Public dernieremiseenforme As Boolean
    Public specialwarning140 As Boolean
	
	Public questionentente_Renamed As Short
	''' <summary>
	''' One act code with a coefficient. controle_entente_prealable stores pairs of this type so the
	''' same act and coefficient are not looked up in the database twice.
	''' </summary>
	Public Structure questionentente
		Dim acte As String
		Dim coefficient As Single
	End Structure
	'DECLARATION DES VARIABLES NECESSAIRES AUX AUTRES PROGRAMMES
	Public prestaentente() As questionentente
	
	Public questionARMATEUR As Short
	Public questionTPAMO As Short
	Public questionTPAMOFINDROITS As Short
	Public questionserieSMG As Short
	Public questionDA As Short
	Public questionDM As Short
	Public domainedefaut As String
	Public indfsessv As Short
	Public indfse As Short
	Public trindfse1 As Short
	Public trindfse2 As Short
	Public noprest As Short
	Public montantf1910 As Double
    Public montantr1910 As Double
    Public montanta1910 As Double
    Public montantc1910 As Double
    Public montanttf1910 As Double
    Public deplafse2 As Short
    ''' <summary>
    ''' Module-level recordset used by controle_entente_prealable; chargeprestadivqual declares a
    ''' local one with the same name and does not touch this one.
    ''' </summary>
    Dim snapcont As DAO.Recordset
    Public numeroadherentmutuelle As String
	Public controleprov As Boolean
	Public controledef As Boolean
	Public date_de_reference_AMC As Date
	Public nbgroup18xx As Integer
	Public nb17101720 As Short
	Public nbgroup17101720 As Short
	Public nbgroup1610 As Short
	Public nbgroup16201630 As Short
	Public nbgroup2100 As Short
	Public wdenombrement As Short
	Public wnombrez080 As Short
	Public wforfaitdentaire As Double
	Public cumulforfaitdentaire As Double
	Public wmontZ1Z2 As Double
	Public wmontZ080 As Double
	Public wcoefz1z2 As Short
	Public wqteZ080 As Short
	Public dejaferie As Boolean
	
	Public situationsansvitale As String
	Public nombrefse As Short
	Public indicefse As Short
	Public validpasprescrippoursf As Short
	Public contratcarte As String
	Public routagecarte As String
	Public fseEnrichie As Boolean
	Public convention_trouvee As Boolean
	
	
	''' <summary>
	''' Loads the rules for the act in grid row indice1, slot indice2 into prescont from three
	''' tables: prestations, then prestadiv, then prestaqual. If prescont already holds that code,
	''' nothing is read again. Either of the last two tables lacking a row blanks the code, so the
	''' checks that read prescont skip the act and the next call reloads it. A missing prestaqual
	''' row after a found prestadiv row leaves the prestadiv flags set.
	''' </summary>
	Public Sub chargeprestadivqual(ByRef indice1 As Short, ByRef indice2 As Short)
		Dim sqlstr As String
		Dim codepresta As String
		Dim snapcont As DAO.Recordset
		codepresta = facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_Renamed
		If codepresta <> prescont.presta_Renamed Then
			sqlstr = "select * from prestations where code='" & Replace(codepresta, "'", "''") & "'"
            snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
			
			If snapcont.EOF And snapcont.BOF Then
				' With no prestations row the classification fields are blanked, but loading
				' carries on with the other two tables.
				prescont.typenomenclature = ""
				prescont.groupefonctgeneral = ""
				prescont.groupefonctdetail = ""
				prescont.codageaffine = False
			Else
				prescont.typenomenclature = videsinull(snapcont.Fields("typenomenclature"))
				prescont.groupefonctgeneral = videsinull(snapcont.Fields("groupefonctgeneral"))
				prescont.groupefonctdetail = videsinull(snapcont.Fields("groupefonctdetail"))
				prescont.codageaffine = snapcont.Fields("codageaffine").Value
			End If
			snapcont.Close()
			snapcont = Nothing
			
			sqlstr = "select * from prestadiv where codeprestation='" & Replace(codepresta, "'", "''") & "'"
            snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
			
			If snapcont.EOF And snapcont.BOF Then
				prescont.presta_Renamed = ""
			Else
				prescont.presta_Renamed = codepresta
				
				' Any text that does not start with N, empty text included, gives True. The same
				' rule holds for the six flags below.
				If Left(videsinull(snapcont.Fields("actnatass")), 1) <> "N" Then
					prescont.actnatass = True
				Else
					prescont.actnatass = False
				End If
				
				If Left(videsinull(snapcont.Fields("actnatasm")), 1) <> "N" Then
					prescont.actnatasm = True
				Else
					prescont.actnatasm = False
				End If
				
				If Left(videsinull(snapcont.Fields("prescription")), 1) <> "N" Then
					prescont.prescription = True
				Else
					prescont.prescription = False
				End If
				
				If Left(videsinull(snapcont.Fields("coefficient")), 1) <> "N" Then
					prescont.coefficient = True
				Else
					prescont.coefficient = False
				End If
				
				If Left(videsinull(snapcont.Fields("inddepl")), 1) <> "N" Then
					prescont.inddepl = True
				Else
					prescont.inddepl = False
				End If
				If Left(videsinull(snapcont.Fields("majnuit")), 1) <> "N" Then
					prescont.majnuit = True
				Else
					prescont.majnuit = False
				End If
				If Left(videsinull(snapcont.Fields("actnatasat")), 1) <> "N" Then
					prescont.actnatasat = True
				Else
					prescont.actnatasat = False
				End If
				prescont.coefmin = zerorsinull(snapcont.Fields("coefmin"))
				prescont.coefmax = zerorsinull(snapcont.Fields("coefmax"))
				
				prescont.actnatassmg = snapcont.Fields("actnatassmg").Value
				prescont.SDSMG = snapcont.Fields("SDSMG").Value
			End If
			snapcont.Close()
			snapcont = Nothing
			
			sqlstr = "select * from prestaqual where codeprestation='" & Replace(codepresta, "'", "''") & "'"
            snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
			
			If snapcont.EOF And snapcont.BOF Then
				prescont.presta_Renamed = ""
			Else
				prescont.assure = snapcont.Fields("assure").Value
				prescont.collateral = snapcont.Fields("collateral").Value
				prescont.conjoint = snapcont.Fields("Conjoint").Value
				prescont.conjointdivorce = snapcont.Fields("conjointdivorce").Value
				prescont.concubin = snapcont.Fields("concubin").Value
				prescont.conjointsepare = snapcont.Fields("conjointsepare").Value
				prescont.enfant = snapcont.Fields("enfant").Value
				prescont.conjointveuf = snapcont.Fields("conjointveuf").Value
				prescont.autreayantdroit = snapcont.Fields("autreayantdroit").Value
				prescont.deplanp = snapcont.Fields("deplanp").Value
				prescont.exigence = snapcont.Fields("exigence").Value
				prescont.actegratuit = snapcont.Fields("actegratuit").Value
                prescont.entente = snapcont.Fields("entente").Value
				prescont.nonremb = snapcont.Fields("nonremb").Value
				
                prescont.ageminm = zerorsinull(snapcont.Fields("ageminm"))
                prescont.agemaxm = zerorsinull(snapcont.Fields("agemaxm"))
                prescont.agemina = zerorsinull(snapcont.Fields("agemina"))

                prescont.agemaxa = zerorsinull(snapcont.Fields("agemaxa"))
				' Zero gives False and any other number gives True. The same holds for dm, daed
				' and dmde.
				If zerorsinull(snapcont.Fields("da")) = 0 Then prescont.da = False Else prescont.da = True
				If zerorsinull(snapcont.Fields("dm")) = 0 Then prescont.dm = False Else prescont.dm = True
				If zerorsinull(snapcont.Fields("daed")) = 0 Then prescont.daed = False Else prescont.daed = True
				If zerorsinull(snapcont.Fields("dmde")) = 0 Then prescont.dmde = False Else prescont.dmde = True
			End If
			snapcont.Close()
			snapcont = Nothing
		End If
	End Sub

    ''' <summary>
    ''' Returns 0 when the act needs no agreement, -1 when a prestation row with the same specialty
    ''' has exactly this coefficient, and -2 when such a row has coefficient -1. A result of -1 or
    ''' -2 adds the act and coefficient to prestaentente, so a later call with the same pair returns
    ''' 0 from the cache. The first matching row in recordset order decides.
    ''' </summary>
    Public Function controle_entente_prealable(ByRef eppresta As Object, ByRef epspecia As Object, ByRef epcoef As Object, ByRef codep As Object) As Short
        Dim i As Integer = 1

        ' Cache lookup. Both the act and the coefficient must match for the cached pair to count.
        For i = 1 To UBound(prestaentente)
            If eppresta = prestaentente(i).acte And epcoef = prestaentente(i).coefficient Then
                controle_entente_prealable = 0
                Exit Function
            End If
        Next i

        ' The query is built into donnpatient.sqlstr and overwrites whatever that shared field
        ' held. Str puts a leading space before a positive specialty number, which SQL ignores.
        donnpatient.sqlstr = "select * from entente where codeprestation='" & Replace(Trim(eppresta), "'", "''") & "' and specialite=" & Str(epspecia) & ""

        snapcont = bdd.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If snapcont.EOF And snapcont.BOF Then
            controle_entente_prealable = 0

            snapcont.Close()
            snapcont = Nothing

            Exit Function
        End If
        snapcont.MoveFirst()

        Do While Not (snapcont.EOF)
            If snapcont.Fields("coefficient").Value = epcoef Then
                controle_entente_prealable = -1
                ' The loop has left i at the old UBound plus 1, which after this ReDim is the new
                ' last slot. For example, with UBound 3 the loop ends at i = 4, the array grows to
                ' 4, and slot 4 gets the pair.
                ReDim Preserve prestaentente(UBound(prestaentente) + 1)
                prestaentente(i).acte = eppresta
                prestaentente(i).coefficient = epcoef
                'UPGRADE_NOTE: Object snapcont may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                snapcont.Close()
                'UPGRADE_NOTE: Object snapcont may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                snapcont = Nothing
                Exit Function
            ElseIf snapcont.Fields("coefficient").Value = -1 Then
                controle_entente_prealable = -2
                ReDim Preserve prestaentente(UBound(prestaentente) + 1)
                prestaentente(UBound(prestaentente)).acte = eppresta
                prestaentente(UBound(prestaentente)).coefficient = epcoef
                'UPGRADE_NOTE: Object snapcont may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                snapcont.Close()
                'UPGRADE_NOTE: Object snapcont may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                snapcont = Nothing
                Exit Function
            End If
            snapcont.MoveNext()
        Loop
        snapcont.Close()
        snapcont = Nothing
        controle_entente_prealable = 0
        Exit Function
    End Function

	''' <summary>
	''' Sums the amount reimbursed by the compulsory scheme over every entered act, but only when
	''' the tpamo box on Formsoin is ticked; otherwise the result is 0. Rows stop at the first empty
	''' prestasaisie and slots at the first empty act code.
	''' </summary>
	Function totalaohorssmg() As Double
		totalaohorssmg = 0
		Dim i1, i2 As Double
		i1 = 0
		Do 
			
            If saisiefse(CInt(i1)).prestasaisie = "" Then
                Exit Do
            End If

			i2 = 0
			
			Do 
                If facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).presta_Renamed = "" Then
                    Exit Do
                End If
				
                If Formsoin.tpamo.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' When the rate is above 100 and the reimbursement covers the amount paid, the
                    ' amount paid is counted instead.
                    If facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).tauxremb > 100 And facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).rembamo >= facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).montantpaye Then
                        totalaohorssmg = totalaohorssmg + arrondi1(facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).montantpaye)
                    ElseIf forcagerembamoacteNGAP(saisiefse(CInt(i1)).prestfac(CInt(i2))) Or facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).donneeforcee(4) Then
                        totalaohorssmg = totalaohorssmg + arrondi1(facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).rembamo)
                    Else
                        ' Otherwise the base is rounded, multiplied by the rate and rounded again,
                        ' then the rounded mtm is subtracted. For example, base 25.00 at rate 70
                        ' gives 17.50 before rounding, less mtm.
                        totalaohorssmg = totalaohorssmg + arrondi1(arrondi1(facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).baseremb) * facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(CInt(i1)).prestfac(CInt(i2))).mtm)
                    End If
                End If

                i2 = i2 + 1
            Loop Until i2 > 201

			i1 = i1 + 1
		Loop Until i1 > 201
	End Function
	
	''' <summary>
	''' Checks that the current beneficiary's quality code on the card (0 to 9, read from
	''' VITALE_QUALITE) is allowed for the loaded act. Code 7, codes outside 0 to 9, and text that
	''' is not numeric all return 0.
	''' </summary>
	Function controlebenefprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		'retourne 0 si rien a dire, -1 si probleme
		
		controlebenefprest = 0
		' No loaded act means no rules to apply, so the act passes.
		If prescont.presta_Renamed = "" Then
			
			Exit Function
		End If
		If IsNumeric(vitale.benef(benec).Fields(VITALE_QUALITE)) Then
			Dim reponse As Double
			' Val turns text such as "02" into 2 before the comparisons below.
			reponse = Val(vitale.benef(benec).Fields(VITALE_QUALITE))
			If reponse = 0 Then ' Assure
				If prescont.assure = False Then controlebenefprest = -1
			ElseIf reponse = 1 Then ' Collateral
				If prescont.collateral = False Then controlebenefprest = -1
			ElseIf reponse = 2 Then ' Conjoint
				If prescont.conjoint = False Then controlebenefprest = -1
			ElseIf reponse = 3 Then ' Conjoint divorce
				If prescont.conjointdivorce = False Then controlebenefprest = -1
			ElseIf reponse = 4 Then ' Concubin
				If prescont.concubin = False Then controlebenefprest = -1
			ElseIf reponse = 5 Then ' Conjoint separe
				If prescont.conjointsepare = False Then controlebenefprest = -1
			ElseIf reponse = 6 Then ' Enfant
				If prescont.enfant = False Then controlebenefprest = -1
			ElseIf reponse = 7 Then ' Rattachemant financier
			ElseIf reponse = 8 Then ' Conjoint veuf
				If prescont.conjointveuf = False Then controlebenefprest = -1
			ElseIf reponse = 9 Then ' Autre ayant droit
				If prescont.autreayantdroit = False Then controlebenefprest = -1
			End If
		Else
		End If
	End Function
	
	''' <summary>
	''' Picks one scheme flag in priority order: SMG, then maternity, then work accident, then
	''' ordinary sickness. Only the first flag set to "O" is checked, so a sheet marked both SMG and
	''' maternity is tested against actnatassmg alone.
	''' </summary>
	Function controlenatureassurance(ByRef indice1 As Object, ByRef indice2 As Object) As Short
		'retourne  0 si rien a dire , -1 si probleme
		
        controlenatureassurance = 0
        If CStr(prescont.presta_Renamed) = "" Then
            Exit Function
        End If
        If facfse.ident.SMGfse = "O" Then
            If prescont.actnatassmg = False Then controlenatureassurance = -1
            Exit Function
        ElseIf facfse.ident.matfse = "O" Then
            If prescont.actnatasm = False Then controlenatureassurance = -1
            Exit Function
        ElseIf facfse.ident.acctfse = "O" Then
            If prescont.actnatasat = False Then controlenatureassurance = -1
            Exit Function
        Else
            If prescont.actnatass = False Then controlenatureassurance = -1
        End If
        Exit Function

    End Function
	''' <summary>
	''' Sets qualifdep to "N" on every grid entry whose slot index is above 0 and whose act code is
	''' not empty. Unlike totalaohorssmg, it keeps scanning past empty entries.
	''' </summary>
	Sub forcernonrembourse()
		
		'NOMBREUX CAS , UNE SEULE PRESTATION NE PEUT SE DERROULER
		
		For indfse1 = 0 To 201
			For indfse2 = 0 To 201
				If CInt(saisiefse(CInt(indfse1)).prestfac(CInt(indfse2))) > 0 Then
					If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
						facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep = "N"
					End If
				End If
			Next indfse2
		Next indfse1
	End Sub
	
    ''' <summary>
    ''' True unless the prestation date falls outside the loaded act's age limits; a limit of 0
    ''' means that bound is not checked. For example, agemaxm 24 refuses any date later than 24
    ''' months after birth. If prescont holds another act, no check is made and the result is True.
    ''' </summary>
    Function OKlimiteagepresta(ByVal presta As String, ByVal datepresta As Date, ByVal Datenaissance As String, ByVal datenaissancelunaire As String) As Boolean
        'retourne true ou false suivant que la date de la presta tombe avant la limite d'age

        OKlimiteagepresta = True
        If prescont.presta_Renamed <> presta Then
            ' A message appears only when a different act is loaded; an empty prescont returns
            ' True without a message.
            If prescont.presta_Renamed <> "" Then MsgBox("ZK oklimiteagepresta prestas différentes")
            Exit Function
        End If
        ' A birth date that parses as a date is compared as a date: birth date plus the limit
        ' against the prestation date.
        If IsDate(Datenaissance) Then
            If prescont.agemaxm > 0 Then
                If datepresta > VB.DateAdd(VB.DateInterval.Month, prescont.agemaxm, Datenaissance) Then OKlimiteagepresta = False
            End If
            If prescont.agemaxa > 0 Then
                If datepresta > VB.DateAdd(VB.DateInterval.Year, prescont.agemaxa, Datenaissance) Then OKlimiteagepresta = False
            End If
            If prescont.ageminm > 0 Then
                If datepresta < VB.DateAdd(VB.DateInterval.Month, prescont.ageminm, Datenaissance) Then OKlimiteagepresta = False
            End If
            If prescont.agemina > 0 Then
                If datepresta < VB.DateAdd(VB.DateInterval.Year, prescont.agemina, Datenaissance) Then OKlimiteagepresta = False
            End If
        Else
            ' Otherwise the limit is subtracted from the prestation date, and the result is
            ' formatted as eight date digits followed by 0000. It is then compared as text with
            ' datenaissancelunaire, so the order is only right if that string uses the same fixed
            ' layout.
            If prescont.agemaxm > 0 Then
                If Format(VB.DateAdd(VB.DateInterval.Month, -1 * prescont.agemaxm, datepresta), "yyyyMMdd0000") > datenaissancelunaire Then OKlimiteagepresta = False
            End If
            If prescont.agemaxa > 0 Then
                If Format(VB.DateAdd(VB.DateInterval.Year, -1 * prescont.agemaxa, datepresta), "yyyyMMdd0000") > datenaissancelunaire Then OKlimiteagepresta = False
            End If
            If prescont.ageminm > 0 Then
                If Format(VB.DateAdd(VB.DateInterval.Month, -1 * prescont.ageminm, datepresta), "yyyyMMdd0000") < datenaissancelunaire Then OKlimiteagepresta = False
            End If
            If prescont.agemina > 0 Then
                If Format(VB.DateAdd(VB.DateInterval.Year, -1 * prescont.agemina, datepresta), "yyyyMMdd0000") < datenaissancelunaire Then OKlimiteagepresta = False
            End If
        End If
    End Function

    ''' <summary>
    ''' True only strictly before the 16th birthday. On the birthday itself the result is False.
    ''' </summary>
    Function moinsde16ans(ByRef datepresta As Date, ByRef Datenaissance As Date) As Boolean
        '------------------------renvoie true si beneficiaire a moins de 16ans
        moinsde16ans = False
        If datepresta < VB.DateAdd(VB.DateInterval.Year, 16, Datenaissance) Then moinsde16ans = True
    End Function
	
End Module
