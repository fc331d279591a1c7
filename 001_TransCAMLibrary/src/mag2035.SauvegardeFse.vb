' Exports one stored care sheet, identified by nofse, as quoted comma-separated lines appended to
' the AG2035 exchange file named by the module global varag2035c. The header row comes from
' stockage_DES, the unsigned SSV blocks from stockage_FSE, and payment rows from paiements; the
' blocks are decoded into structSSV and scanned twice, first to collect the date, act type and
' three share amounts, then to write lines. When more than one share or ticket is present, one
' line is written per act (or per date) followed by separate REG lines for the patient, insurer
' and complementary shares; otherwise one line sums up the sheet. File number 1 is opened and
' closed around each group of writes, and options are read from the tcecini ini file at each use.
' The result is True only when every write succeeds.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module mag2035
	
	'Fonction pour enregistrement acte au format 2035
	'=========================================================
	'nofse: numero facture
	'optionsave: => 0: mise a joir tla , 1: simple export FSMT, 2: FSE
	'regimePat:
	'caissePat:
	'centrePat:
	'FONCTION POUR SAUVEGARDE D'UNE FSE SUR FICHIER AG2035
	'=====================================================
	Public Function savfse2035(ByVal nofse As Object, ByRef optionsave As Object, ByVal regimePat As String, ByVal caissePat As String, ByVal centrePat As String) As Boolean
		' Holds the MsgBox answer; it is compared with vbYes only for the overwrite question.
		Dim handleenr As Integer
		Dim champ As String
		Dim CR As Byte
		Dim long_Renamed As Integer
		
		Dim DTEFE As String
		Dim tmpstr As String
		Dim index As Integer
		Dim timbreA As String
		Dim COEF_ACT1 As String
		Dim BASE_ACT1 As String
		Dim msgreq As String
		Dim TIC_RES As String
		Dim sdumAMO As String
		Dim COD_AMO As String
		Dim TIC_DEL As String
		Dim COD_An As String
		Dim TIC_LIEU As String
		Dim legmo As String
		Dim cout As String
		Dim SDESA As String
		Dim ANNEXE As String
		Dim CODE_ACTL As String
		Dim JOUR_APP As String
		Dim MONTANT As String
		Dim buff_enreg_1 As String
		Dim montantverser As String
		Dim tarif As String
		Dim ModeRegt As String
		Dim mont_amo As Double
		Dim mont_bon As Double
		Dim base_MT As Double
		
		Dim reqde As DAO.Recordset
		Dim reqfs As DAO.Recordset
		Dim tablemaj_FSE As DAO.Recordset
		Dim req_dpi As String
		Dim req_dli As String
		Dim req_ds As String
		
		Dim i As Integer
		Dim cptstock_FSE As Integer
		Dim buffsv As New VB6.FixedLengthString(32001)
		' Decoded blocks live at indexes 0 to lim-1; each ReDim grows the array to lim+1, so one
		' spare slot always sits past the last block.
		Dim structSSV() As SSVBloc
		Dim lim As Integer
		
		Dim nbTicketParcoursSoins As Integer
		Dim nbTicketDEL As Short
		Dim nbTicketDES As Short
		Dim nbTicketAvantages As Short
		Dim x As Short
		Dim boolMODE_DECOMPTE As Boolean
		Dim tdtenreg As DateTime
		Dim typeacte As String
		Dim sdum As String
		Dim nouvelledate As Boolean
		Dim ladatedhonoactuelle As String
		Dim regimeSSV As String
		Dim caisseSSV As String
		
		lim = 0
		' Implicit conversion under Option Strict Off; an error raised here or by the queries
		' below is not caught by herreur, which is armed further down.
		cptstock_FSE = nofse
		'--- recup données stockage_DES et FSE
		req_dpi = "select * from stockage_DES where SDES_CODE = " & CStr(cptstock_FSE)
		' Only unsigned rows, in SFSE_CODE order; the scans rely on that order, e.g. the 1410 act
		' type must come before the 1910 block that reads it.
		req_dli = "select * from stockage_FSE where (SFSE_SIGNEE = false AND " & "SFSE_CODE_STOCK = " & CStr(cptstock_FSE) & ") order by SFSE_CODE"
		' Payment rows are searched later by amount to choose the payment mode written on REG
		' lines.
		req_ds = "select * from paiements where nofse=" & Trim(Str(cptstock_FSE))
		reqde = bdd.OpenRecordset(req_dpi)
		tablemaj_FSE = bdd.OpenRecordset(req_dli)
		reqfs = bdd.OpenRecordset(req_ds)
		
		' A missing header or missing block rows stops the export with a warning; the function
		' then returns its default False.
		If reqde.EOF Or tablemaj_FSE.EOF Then
			tmpstr = "Transfert vers Ag2035"
			Dim style As String = vbExclamation + vbOKOnly
			msgreq = "La feuille de soins N° " & CStr(cptstock_FSE) & " n'a pas été stockée ou n'est pas signée."
			handleenr = MsgBox(msgreq, style, tmpstr)
			reimpression_en_cours = False
			
			reqde.Close()
			reqde = Nothing
			
			tablemaj_FSE.Close()
			tablemaj_FSE = Nothing
			reqfs.Close()
			reqfs = Nothing
			Exit Function
		End If
		
		' champ fills the seventh output field. Example: nofse 123456 with no TLA number gives
		' "FSE" & Right("123456", 5) = "FSE23456"; a TLA number of 42 gives "F42".
		If optionsave = 1 Then
			champ = "FSMT"
		ElseIf reqde.Fields("sdes_no_fact_tla").Value = 0 Then
			'saisie*
			champ = "FSE" & Right(VB6.Format(nofse, "####0"), 5)
		Else
			'fse*
			champ = "F" & Right(VB6.Format(reqde.Fields("sdes_no_fact_tla").Value, "########0"), 7)
		End If
		
		' An empty patient name returns False silently, closing all three recordsets first.
		tmpstr = accesbd32.videsinull(reqde.Fields("sdes_nompatient"))
		
		If tmpstr = "" Then
			savfse2035 = False
			reqde.Close()
			reqde = Nothing
			tablemaj_FSE.Close()
			tablemaj_FSE = Nothing
			reqfs.Close()
			reqfs = Nothing
			Exit Function
		End If
		
		Dim nometprenom As String = Trim(tmpstr) & " " & Trim(CStr(reqde.Fields("sdes_prenompatient").Value))
		structures_publiques_librairie.interface_librairie.selectionnerPatientCourantBaseSiPresent(reqde.Fields("SDES_NOPATIENT").Value)
		If reqfs.EOF And reqfs.BOF Then
		End If
		
		While Not tablemaj_FSE.EOF
			ReDim Preserve structSSV(lim + 1)
			' Each row's sfse_ssvbloc buffer becomes one SSVBloc whose Type and Fields drive both
			' scans.
			structSSV(lim) = InterfaceSSV.SSVBuffer2Bloc(tablemaj_FSE.Fields("sfse_ssvbloc").Value)
			lim = lim + 1
			tablemaj_FSE.MoveNext()
		End While
		tablemaj_FSE.Close()
		tablemaj_FSE = Nothing
		
		' vbFalse is 0, so the three share flags start at 0 and are only ever set to 1 below.
		nbTicketParcoursSoins = 0
		nbTicketDES = vbFalse
		nbTicketDEL = vbFalse
		nbTicketAvantages = vbFalse
		' First pass writes nothing; it only fills DTEFE, typeacte, mont_amo, mont_bon, base_MT
		' and the flags used to pick the output layout.
		For i = 0 To lim - 1
			Select Case structSSV(i).Type
				Case 1450
				Case 2100
				Case 1110
					' Turns an 8-character yyyymmdd field into dd/mm/yy by picking characters 7-8,
					' 5-6 and 3-4.
					DTEFE = Mid(structSSV(i).Fields(2), 7, 2) & "/" & Mid(structSSV(i).Fields(2), 5, 2) & "/" & Mid(structSSV(i).Fields(2), 3, 2)
					
				Case 1410
					typeacte = structSSV(i).Fields(0)
				Case 1910
					' Block fields hold cents. Example for act type 1: Fields(1) "5000" and
					' Fields(5) "2000" give mont_amo = 50 - 20 = 30; other types also subtract
					' Fields(2).
					nbTicketParcoursSoins = CInt(Val(structSSV(i).Fields(0)))
					If structSSV(i).Fields(1) = "0" Then
						nbTicketAvantages = 0
					ElseIf typeacte = "1" Then
						mont_amo = structSSV(i).Fields(1) / 100 - structSSV(i).Fields(5) / 100
						nbTicketAvantages = 1
					Else
						mont_amo = structSSV(i).Fields(1) / 100 - structSSV(i).Fields(2) / 100 - structSSV(i).Fields(5) / 100
						nbTicketAvantages = 1
					End If
					
					' mont_bon is taken only for act types 2, 3 and 5 and only when Fields(2) is
					' not the string "0".
					If structSSV(i).Fields(2) = "0" Then
					ElseIf typeacte = "2" Or typeacte = "3" Or typeacte = "5" Then
						'2 Indemnites de patnernite
						'3: Declaration de grossesse
						'5. Precision post-natale
						nbTicketDES = 1
						mont_bon = structSSV(i).Fields(2) / 100
					End If
					
					If structSSV(i).Fields(3) = "0" Then
					End If
					
					If structSSV(i).Fields(4) = "0" Then
					End If
					
					If structSSV(i).Fields(5) = "0" Then
					Else
						' Comparisons are on strings, so "00000000" is not "0" and reaches this
						' test; for type 2 it is then excluded explicitly.
						If typeacte = "3" Or typeacte = "4" Or typeacte = "5" Or (typeacte = "2" And structSSV(i).Fields(5) <> "00000000") Then
							nbTicketDEL = 1
							base_MT = structSSV(i).Fields(5) / 100
						End If
					End If
					
				Case Else
			End Select
		Next
		
		' Without varag2035b the export stops here with the default False and no message.
		If varag2035b = "" Then
			reqde.Close()
			reqde = Nothing
			reqfs.Close()
			reqfs = Nothing
			Exit Function
		End If
		' With no explicit target, the path is varag2035b minus its last 10 characters plus
		' "ag2035.ag"; a target ending in a backslash gets the file name appended, any other value
		' is used as is.
		If varag2035c = "" Then
			varag2035c = Left(varag2035b, Len(varag2035b) - 10) & "ag2035.ag"
		ElseIf Right(varag2035c, 1) = "\" Then
			varag2035c = varag2035c & "ag2035.ag"
		End If
		
		'VERIFICATION DE LA PRESENCE D'UNE SESSION 2035 OUVERT.
		
		If Dir(varag2035c) <> "" And varag2035c <> "" Then
			' Binary mode with record length 1 lets FileGet read a single byte by its 1-based
			' position.
			FileOpen(1, varag2035c, OpenMode.Binary, , , 1)
			long_Renamed = LOF(1)
			If long_Renamed > 0 Then
				' Reads the last byte; a value of 26 is treated as the mark of an export result,
				' and the user chooses between deleting the file and cancelling with False.
				FileGet(1, CR, long_Renamed)
				FileClose(1)
				If CR = 26 Then
					tmpstr = "Attention"
					msgreq = "Le fichier d'échange Ag2035 contient le resultat d'un export." & vbLf & vbCr
					msgreq = msgreq & "Voulez vous l'effacer pour enregistrer ?"
					Dim style As Short = vbYesNo + vbExclamation
					handleenr = MsgBox(msgreq, style, tmpstr)
					If handleenr = vbYes Then
						Kill(varag2035c)
					Else
						savfse2035 = False
						reqde.Close()
						reqde = Nothing
						reqfs.Close()
						reqfs = Nothing
						Exit Function
					End If
				End If
			Else
				FileClose(1)
			End If
		End If
		' Defaults shared by every line written below unless a branch overrides them.
		sdumAMO = "A" 'par defaut
		BASE_ACT1 = "0.00"
		COEF_ACT1 = "1.0"
		' With option agrefman set to 1 the label becomes name / FSE plus the last five digits of
		' nofse; the label is cut to 36 characters when written.
		If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
			timbreA = nometprenom & " / FSE" & Right(VB6.Format(nofse, "####0"), 5)
		Else
			timbreA = nometprenom
		End If
		
		' From here any runtime error jumps to herreur, which reports it and returns False.
		On Error GoTo herreur
		ladatedhonoactuelle = ""
		regimeSSV = ""
		caisseSSV = ""
		' Example: an AMO amount plus a complementary base gives 1 + 0 + 1 = 2, so the detailed
		' layout is used; a single share with one ticket takes the one-line layout.
		If nbTicketParcoursSoins > 1 Or (nbTicketAvantages + nbTicketDES + nbTicketDEL) > 1 Then
			
			' Values common to all act lines of the detailed layout; the REG lines later replace
			' several of them.
			TIC_RES = "GRAP"
			ModeRegt = "9"
			TIC_DEL = "90"
			COD_AMO = ag_tiers2035 '"T" 'Code tiers par defaut
			cout = "0"
			COD_An = "T"
			
			' Append mode, so lines are added after whatever the exchange file already holds.
			FileOpen(1, varag2035c, OpenMode.Append)
			
			nouvelledate = True
			ladatedhonoactuelle = ""
			For i = 0 To lim - 1
				Select Case structSSV(i).Type
					' Empty cases ignore these block types in this pass.
					Case 1220
					Case 1321
					Case 1450
					Case 1110
						DTEFE = Mid(structSSV(i).Fields(2), 7, 2) & "/" & Mid(structSSV(i).Fields(2), 5, 2) & "/" & Mid(structSSV(i).Fields(2), 3, 2)
					Case 1130
						sdum = structSSV(i).Fields(4)
					Case 1310
						' Regime and fund from the 1310 block feed codetpamo and codetpcomp for
						' the insurer and complementary lines.
						regimeSSV = structSSV(i).Fields(0)
						caisseSSV = structSSV(i).Fields(1)
					Case 1610
						JOUR_APP = Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2)
						' Example: "4500" becomes 45.00; under a comma-decimal culture Format
						' gives "45,00", and the Mid assignment forces the third character from
						' the end to ".", so the file always uses a dot.
						MONTANT = VB6.Format(Val(structSSV(i).Fields(5)) / 100, "########0.00")
						Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
						montantverser = MONTANT
						' Coefficient = Fields(8) times arrondi1(Fields(7) / 100), one decimal,
						' separator again forced to a dot.
						COEF_ACT1 = VB6.Format(Val(structSSV(i).Fields(8)) * arrondi1(Val(structSSV(i).Fields(7)) / 100), "#####0.0")
						Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
						CODE_ACTL = Trim(structSSV(i).Fields(3))
						BASE_ACT1 = "0.00"
						Mid(BASE_ACT1, Len(BASE_ACT1) - 2, 1) = "."
						' devisetarif 0 writes tarif "1", any other value "2".
						If devisetarif = 0 Then
							tarif = "1"
						Else
							tarif = "2"
						End If
						' Without option agactsaisie = 1 each 1610 act gets its own line; acts for
						' which acteregroupementccam is true are written only when ag_optccam2035
						' is 2.
						If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) <> 1 Then
							If acteregroupementccam(CODE_ACTL) Then
								If ag_optccam2035 = 2 Then
									' Nineteen fields: date, TIC_DEL, mode, amount, cout, label,
									' champ, sdumAMO, code, base, COD_AMO, TIC_RES, coefficient,
									' legmo, SDESA, COD_An, TIC_LIEU, an empty annex and tarif;
									' text fields are quoted, numbers not, and each Left caps the
									' field width.
									PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
								End If
							Else
								PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
							End If
						Else
							' With agactsaisie = 1 acts are merged by date, and grouping acts are
							' dropped when ag_optccam2035 is 0.
							If ag_optccam2035 <> 0 Or Not acteregroupementccam(CODE_ACTL) Then
								If ladatedhonoactuelle = "" Then
									ladatedhonoactuelle = JOUR_APP
								End If
								' A 1610 act on a date already merged leaves nouvelledate False,
								' so it writes nothing because the lookahead below already added
								' it.
								If JOUR_APP <> ladatedhonoactuelle Then
									nouvelledate = True
									ladatedhonoactuelle = JOUR_APP
								End If
								If nouvelledate Then
									nouvelledate = False
									For index = 1 To 12
										' Up to 12 following blocks are scanned. 1610, 1620 and
										' 1630 acts on the same date add their amount and join
										' their code with "+". Types 1810 to 3710 in the list are
										' passed over. The first other block ends the scan.
										If ((structSSV(i + index).Type = 1610 Or structSSV(i + index).Type = 1620 Or structSSV(i + index).Type = 1630) And JOUR_APP = Mid(structSSV(i + index).Fields(1), 7, 2) & "/" & Mid(structSSV(i + index).Fields(1), 5, 2) & "/" & Mid(structSSV(i + index).Fields(1), 3, 2)) Or (structSSV(i + index).Type = 1810 Or structSSV(i + index).Type = 1820 Or structSSV(i + index).Type = 2000 Or structSSV(i + index).Type = 2010 Or structSSV(i + index).Type = 2020 Or structSSV(i + index).Type = 2030 Or structSSV(i + index).Type = 3710) Then
											If structSSV(i + index).Type = 1610 Then
												' Val always reads "." as the decimal point, so the
												' forced dot keeps running sums right. Example:
												' "45.00" plus "1500" / 100 gives "60.00".
												MONTANT = VB6.Format(Val(montantverser) + Val(structSSV(i + index).Fields(5)) / 100, "########0.00")
												Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
												montantverser = MONTANT
												CODE_ACTL = CODE_ACTL & "+" & Trim(structSSV(i + index).Fields(3))
											ElseIf structSSV(i + index).Type = 1620 Or structSSV(i + index).Type = 1630 Then
												' 1620 blocks carry the amount in Fields(3) and the
												' coefficient in Fields(4); 1630 blocks swap the
												' two.
												MONTANT = VB6.Format(Val(montantverser) + Val(structSSV(i + index).Fields(If(structSSV(i + index).Type = 1620, 3, 4))) / 100, "########0.00")
												Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
												montantverser = MONTANT
												COEF_ACT1 = VB6.Format(arrondi1(Val(structSSV(i + index).Fields(If(structSSV(i + index).Type = 1620, 4, 3)))), "#####0.0")
												Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
												' Example: coefficient "2.0" and code "X" join as
												' "+2.0X"; a coefficient of "1.0" joins only "+X".
												If COEF_ACT1 = "1.0" Then
													CODE_ACTL = CODE_ACTL & "+" & Trim(structSSV(i + index).Fields(2))
												Else
													CODE_ACTL = CODE_ACTL & "+" & COEF_ACT1 & Trim(structSSV(i + index).Fields(2))
												End If
											End If
										Else
											Exit For
										End If
									Next
									' The combined line for that date, closed by the first other block
									' or after all 12 blocks were absorbed. Joined codes longer than
									' 8 characters are cut here.
									If Len(CODE_ACTL) > 8 Then
										CODE_ACTL = Left(CODE_ACTL, 8)
									End If
									' The merged line is always written with coefficient 1.0,
									' whatever the merged acts carried.
									COEF_ACT1 = "1.0"
									PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
								End If
							End If
						End If
					' Without agactsaisie = 1 each 1620 block gets its own line built from its own
					' date, amount and coefficient; code "ATM" is never written.
					Case 1620
						If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) <> 1 Then
							JOUR_APP = Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2)
							MONTANT = VB6.Format(Val(structSSV(i).Fields(3)) / 100, "########0.00")
							Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
							montantverser = MONTANT
							COEF_ACT1 = VB6.Format(arrondi1(Val(structSSV(i).Fields(4))), "#####0.0")
							Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
							CODE_ACTL = Trim(structSSV(i).Fields(2))
							BASE_ACT1 = "0.00"
							Mid(BASE_ACT1, Len(BASE_ACT1) - 2, 1) = "."
							If devisetarif = 0 Then
								tarif = "1"
							Else
								tarif = "2"
							End If
							If CODE_ACTL <> "ATM" Then
								PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
							End If
						End If
					' Same as the 1620 case with the amount and coefficient fields swapped.
					Case 1630
						If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) <> 1 Then
							JOUR_APP = Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2)
							MONTANT = VB6.Format(Val(structSSV(i).Fields(4)) / 100, "########0.00")
							Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
							montantverser = MONTANT
							COEF_ACT1 = VB6.Format(arrondi1(Val(structSSV(i).Fields(3))), "#####0.0")
							Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
							CODE_ACTL = Trim(structSSV(i).Fields(2))
							BASE_ACT1 = "0.00"
							Mid(BASE_ACT1, Len(BASE_ACT1) - 2, 1) = "."
							If devisetarif = 0 Then
								tarif = "1"
							Else
								tarif = "2"
							End If
							If CODE_ACTL <> "ATM" Then
								PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
							End If
						End If
					Case 2100
						If ag_optccam2035 = 0 Then
							' A 2100 block is written only when ag_optccam2035 is 0, under its
							' Fields(1) code; date, amount, coefficient and tarif stay those of
							' the preceding act line.
							CODE_ACTL = structSSV(i).Fields(1)
							PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(montantverser, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
						End If
					Case Else
				End Select
			Next
			' Closing and reopening in append mode puts the share lines after all act lines.
			FileClose(1)
			
			BASE_ACT1 = "0.00"
			'enregistrement de la ligne totale
			FileOpen(1, varag2035c, OpenMode.Append)
			' No AMO share: one zero-amount REG line booked to the patient account with cout 100.
			If nbTicketAvantages = 0 Then
				'cas ou pas de montant AMO donc pas de montant MT sur la ligne commune
				MONTANT = VB6.Format(0, "######0.00")
				Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
				buff_enreg_1 = MONTANT
				tarif = "2"
				JOUR_APP = Trim(VB6.Format(DTEFE, "dd/mm/yy"))
				CODE_ACTL = "REG"
				TIC_RES = ""
				SDESA = ""
				ANNEXE = ""
				TIC_DEL = "01"
				COD_AMO = ag_comptee2035
				cout = "100" 'par defaut le patient
				COEF_ACT1 = "1.0"
				ModeRegt = "9"
				PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(buff_enreg_1, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,""" & Trim(ANNEXE) & """,""" & Left(tarif, 1) & """")
			Else
				' nbTicketAvantages is 0 or 1, so this loop runs at most once, and it writes
				' nothing when the rounded AMO share is not positive.
				For x = 1 To nbTicketAvantages
					If arrondi1(mont_amo) > 0 Then
						MONTANT = VB6.Format(mont_amo, "######0.00")
						Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
						buff_enreg_1 = MONTANT
						tarif = "2"
						JOUR_APP = Trim(VB6.Format(DTEFE, "dd/mm/yy"))
						CODE_ACTL = "REG"
						TIC_RES = ""
						SDESA = ""
						ANNEXE = ""
						TIC_DEL = "01"
						COD_AMO = ag_comptee2035
						cout = "100" 'par defaut le patient
						COEF_ACT1 = "1.0"
						
						boolMODE_DECOMPTE = False
						' The payment mode comes from the paiements row whose montantpaye equals
						' the formatted amount; no rows, no match or a null mode fall back to the
						' ini default.
						If reqfs.RecordCount = 0 Then
							boolMODE_DECOMPTE = True
						Else
							reqfs.MoveFirst()
							reqfs.FindFirst("montantpaye=" & MONTANT)
							If reqfs.NoMatch Then
								boolMODE_DECOMPTE = True
							Else
								If IsDBNull(reqfs.Fields("modereglement").Value) Then
									boolMODE_DECOMPTE = True
								End If
							End If
						End If
						
						If boolMODE_DECOMPTE Then
							'mode de reglement par defaut
							Select Case GetPrivateProfileint("options", "defautreglement", 0, tcecini)
								Case 0
									ModeRegt = "0" 'chèque
								Case 1
									ModeRegt = "6" 'prélèvement bancaire
								Case 2
									ModeRegt = "9" 'carte bancaire
								Case 3
									ModeRegt = "7" 'carte de tiers payant
								Case 4
									ModeRegt = "1" 'virement
							End Select
						Else
							' Stored mode 1 is written as "7"; any other value is formatted as is,
							' and only its first character reaches the file.
							If reqfs.Fields("modereglement").Value = 1 Then
								ModeRegt = "7" 'TP
							Else
								ModeRegt = Format(reqfs.Fields("modereglement").Value, "0")
							End If
						End If
						PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(buff_enreg_1, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,""" & Trim(ANNEXE) & """,""" & Left(tarif, 1) & """")
					End If
				Next
			End If
			FileClose(1)
			
			'ligne AMO
			If nbTicketDES > 0 And mont_bon > 0 Then
				MONTANT = VB6.Format(mont_bon, "######0.00")
				Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
				buff_enreg_1 = MONTANT
				JOUR_APP = Trim(VB6.Format(DTEFE, "dd/mm/yy"))
				CODE_ACTL = "REG"
				ModeRegt = "9"
				TIC_DEL = "90"
				COD_AMO = ag_tiers2035
				cout = "0"
				SDESA = ""
				If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
					TIC_RES = "CPAM"
				Else
					TIC_RES = codetpamo(regimeSSV, caisseSSV, "0000")
				End If
				COEF_ACT1 = "1.0"
				If devisetarif = 0 Then
					tarif = "1"
				Else
					tarif = "2"
				End If
				FileOpen(1, varag2035c, OpenMode.Append)
				PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(buff_enreg_1, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
				FileClose(1)
				
			End If
			'ligne complementaire
			If nbTicketDEL > 0 And base_MT > 0 Then
				MONTANT = VB6.Format(base_MT, "######0.00")
				Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
				buff_enreg_1 = MONTANT
				JOUR_APP = Trim(VB6.Format(DTEFE, "dd/mm/yy"))
				CODE_ACTL = "REG"
				ModeRegt = "9"
				TIC_DEL = "90"
				COD_AMO = ag_mut2035
				cout = "0"
				SDESA = ""
				If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
					TIC_RES = "CPAM"
				Else
					' tarif is not set for this line; it keeps the value from the insurer
					' line, or from an earlier line when there is no insurer line.
					TIC_RES = codetpcomp("1", regimeSSV, caisseSSV, "0000")
				End If
				COEF_ACT1 = "1.0"
				FileOpen(1, varag2035c, OpenMode.Append)
				PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(buff_enreg_1, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
				FileClose(1)
			End If
		Else
			
			' One-line layout: every act block overwrites date, code, coefficient and amount, so
			' the last act in block order is the one written.
			COEF_ACT1 = "1.0"
			COD_An = "F"
			For i = 0 To lim - 1
				Select Case structSSV(i).Type
					Case 1220
					Case 1310
					Case 1321
					Case 1450
					Case 2100
					Case 1110
						DTEFE = Mid(structSSV(i).Fields(2), 7, 2) & "/" & Mid(structSSV(i).Fields(2), 5, 2) & "/" & Mid(structSSV(i).Fields(2), 1, 4)
					Case 1130
						sdum = structSSV(i).Fields(4)
					Case 1610
						nbTicketParcoursSoins = nbTicketParcoursSoins + 1
						' CDate reads the dd/mm/yy text in the current culture's date order.
						tdtenreg = CDate(Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2))
						COEF_ACT1 = VB6.Format(Val(structSSV(i).Fields(8)) * arrondi1(Val(structSSV(i).Fields(7)) / 100), "#####0.0")
						Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
						
						Select Case ag_optccam2035
							Case 0 'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(3))
							Case 1
								'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(3))
							Case 2
								'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(3))
						End Select
						
						' Amount priority: the act's own amount when an AMO share exists, else
						' mont_bon, else base_MT, else zero.
						If nbTicketAvantages = 1 Then
							MONTANT = VB6.Format(Val(structSSV(i).Fields(5)) / 100, "######0.00")
						ElseIf nbTicketDES = 1 Then
							MONTANT = VB6.Format(Val(CStr(mont_bon)), "######0.00")
						ElseIf nbTicketDEL = 1 Then
							MONTANT = VB6.Format(Val(CStr(base_MT)), "######0.00")
						Else
							MONTANT = VB6.Format(0, "######0.00")
						End If
						Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
						buff_enreg_1 = MONTANT
						
					Case 1620
						nbTicketParcoursSoins = nbTicketParcoursSoins + 1
						tdtenreg = CDate(Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2))
						
						Select Case ag_optccam2035
							Case 0 'code acte 2
								CODE_ACTL = Trim(structSSV(i).Fields(2))
							Case 1
								CODE_ACTL = Trim(structSSV(i).Fields(2))
							Case 2
								'code acte 2
								CODE_ACTL = Trim(structSSV(i).Fields(2))
						End Select
						COEF_ACT1 = VB6.Format(arrondi1(Val(structSSV(i).Fields(4))), "#####0.0")
						Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
						If nbTicketAvantages = 1 Then
							MONTANT = VB6.Format(Val(structSSV(i).Fields(3)) / 100, "######0.00")
						ElseIf nbTicketDES = 1 Then
							MONTANT = VB6.Format(Val(CStr(mont_bon)), "######0.00")
						ElseIf nbTicketDEL = 1 Then
							MONTANT = VB6.Format(Val(CStr(base_MT)), "######0.00")
						Else
							MONTANT = VB6.Format(0, "######0.00")
						End If
						Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
						buff_enreg_1 = MONTANT
						
					Case 1630
						nbTicketParcoursSoins = nbTicketParcoursSoins + 1
						tdtenreg = CDate(Mid(structSSV(i).Fields(1), 7, 2) & "/" & Mid(structSSV(i).Fields(1), 5, 2) & "/" & Mid(structSSV(i).Fields(1), 3, 2))
						Select Case ag_optccam2035
							Case 0 'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(2))
							Case 1
								'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(2))
							Case 2
								'code acte 1
								CODE_ACTL = Trim(structSSV(i).Fields(2))
						End Select
						COEF_ACT1 = VB6.Format(arrondi1(Val(structSSV(i).Fields(3))), "#####0.0")
						Mid(COEF_ACT1, Len(COEF_ACT1) - 1, 1) = "."
						
						If nbTicketAvantages = 1 Then
							MONTANT = VB6.Format(Val(structSSV(i).Fields(4)) / 100, "######0.00")
						ElseIf nbTicketDES = 1 Then
							MONTANT = VB6.Format(Val(CStr(mont_bon)), "######0.00")
						ElseIf nbTicketDEL = 1 Then
							MONTANT = VB6.Format(Val(CStr(base_MT)), "######0.00")
						Else
							MONTANT = VB6.Format(0, "######0.00")
						End If
						Mid(MONTANT, Len(MONTANT) - 2, 1) = "."
						buff_enreg_1 = MONTANT
					Case Else
				End Select
			Next
			' The line date is the last act's date, not DTEFE.
			JOUR_APP = Trim(VB6.Format(tdtenreg, "dd/mm/yy"))
			' Act types 2, 3 and 5 write an insurer line; here codetpamo gets the regime, fund and
			' centre passed by the caller, not the SSV ones.
			If typeacte = "2" Or typeacte = "3" Or typeacte = "5" Then
				'ligne AMO pour precision de grossesse
				ModeRegt = "9" 'par virement
				TIC_DEL = "90" 'mode de teletransmission par defaut AG2035
				COD_AMO = ag_tiers2035 '"T" 'Code tiers par defaut
				cout = "0"
				If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
					TIC_RES = "CPAM"
				Else
					TIC_RES = codetpamo(regimePat, caissePat, centrePat)
				End If
				cout = "0"
				SDESA = ""
				ANNEXE = ""
			ElseIf nbTicketAvantages = 0 Then
				ModeRegt = "9" 'par virement
				TIC_DEL = "01"
				COD_AMO = ag_comptee2035 '"C" 'Code compte MO
				cout = "100" 'par defaut le patient
				TIC_RES = ""
				SDESA = ""
				ANNEXE = ""
			Else
				'mode de regl verif
				boolMODE_DECOMPTE = False
				If reqfs.RecordCount = 0 Then
					boolMODE_DECOMPTE = True
				Else
					reqfs.MoveFirst()
					reqfs.FindFirst("montantpaye=" & MONTANT)
					If reqfs.NoMatch Then
						boolMODE_DECOMPTE = True
					Else
						If IsDBNull(reqfs.Fields("modereglement").Value) Then
							boolMODE_DECOMPTE = True
						End If
					End If
				End If
				
				If boolMODE_DECOMPTE Then
					'mode de reglement par defaut
					Select Case GetPrivateProfileint("options", "defautreglement", 0, tcecini)
						Case 0
							ModeRegt = "0" 'chèque
						Case 1
							ModeRegt = "6" 'prélèvement bancaire
						Case 2
							ModeRegt = "9" 'carte bancaire
						Case 3
							ModeRegt = "7" 'carte de tiers payant
						Case 4
							ModeRegt = "1" 'virement
					End Select
				Else
					If reqfs.Fields("modereglement").Value = 1 Then
						ModeRegt = "7" 'TP
					Else
						ModeRegt = Format(reqfs.Fields("modereglement").Value, "0")
					End If
				End If
				x = 1 'paiement par tiers payant donc seulement une ligne de remboursement
				SDESA = ""
				ANNEXE = ""
				TIC_DEL = "01"
				COD_AMO = ag_comptee2035
				cout = "100"
			End If
			
			BASE_ACT1 = "0.00"
			Mid(BASE_ACT1, Len(BASE_ACT1) - 2, 1) = "."
			' Opened shared, unlike the other appends in this function.
			FileOpen(1, varag2035c, OpenMode.Append, , OpenShare.Shared)
			' This line always carries tarif "2", whatever devisetarif holds.
			tarif = "2"
			PrintLine(1, """" & Left(JOUR_APP, 8) & """,""" & Left(TIC_DEL, 2) & """,""" & Left(ModeRegt, 1) & """," & Left(buff_enreg_1, 10) & "," & Left(cout, 3) & ",""" & Left(timbreA, 36) & """,""" & Left(champ, 8) & """,""" & Left(sdumAMO, 1) & """,""" & Left(CODE_ACTL, 8) & """," & Left(BASE_ACT1, 10) & ",""" & Left(COD_AMO, 4) & """,""" & Left(Trim(TIC_RES), 8) & """," & Left(COEF_ACT1, 8) & ",""" & Left(legmo, 1) & """,""" & Left(SDESA, 8) & """,""" & Left(COD_An, 1) & """,""" & Left(TIC_LIEU, 1) & """,,""" & Left(tarif, 1) & """")
			FileClose(1)
		End If
		
		reqde.Close()
		reqde = Nothing
		' tablemaj_FSE was already closed after decoding, so this guard skips it on the normal
		' path.
		If Not tablemaj_FSE Is Nothing Then
			tablemaj_FSE.Close()
			tablemaj_FSE = Nothing
		End If
		reqfs.Close()
		reqfs = Nothing
		' Only this path returns True; every other exit leaves or sets False.
		savfse2035 = True
		
		Exit Function
		
		'Gestion des erreurs 2035
herreur:
		
		' Error 3051 gets the open-session message; any other error gets a generic message naming
		' its number and the invoice.
		Select Case Err.Number
			Case 3051
				MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf & "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
				Resume fin_erreur
		End Select
		
		MsgBox("Lien Ag2035 Erreur n° " & Err.Number & ". impossible enregistrement! facture " & nofse, MsgBoxStyle.Critical, "Annulé")
		Resume fin_erreur
fin_erreur:
		' Cleanup runs under Resume Next, so closing file 1 or a recordset that is already closed
		' raises nothing, and the result stays False.
		savfse2035 = False
		
		On Error Resume Next
		
		FileClose(1)
		If Not reqde Is Nothing Then
			reqde.Close()
			reqde = Nothing
		End If
		If Not tablemaj_FSE Is Nothing Then
			tablemaj_FSE.Close()
			tablemaj_FSE = Nothing
		End If
		If Not reqfs Is Nothing Then
			reqfs.Close()
			reqfs = Nothing
		End If
	End Function
End Module
