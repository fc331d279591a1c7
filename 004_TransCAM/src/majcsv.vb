' Imports two semicolon-separated tables into module-level arrays and then applies them to a DAO
' database. importtablecomplementairesGIE fills wrecord and importtableregroupementGIE fills
' wrecordc. Both drop lines outside the current practitioner's category or specialty and list each
' kept line in frmimptab.ListView1 with its action. traiteMAJconventionsGIE writes the checked
' rows to mutuelles4, and traitemajregroupementsGIE writes them to mutregroup, deleting on action
' S and otherwise adding or updating. The import must run first, and the list must stay as it left
' it, because list item k is applied from array slot k+1. Option Compare Text makes every plain
' string comparison case-insensitive, so an action "s" is treated like "S".
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module majcsv
	
	''' <summary>
	''' One line of the conventions file. The parser reads the columns in file order, which ends
	''' with dremodif, oper, routage, hote, domaine rather than the order declared here.
	''' </summary>
	Structure frecord '===============================================================majfichier==============================================================
		
		Dim waction As String
		Dim wcategories As String
		Dim wspecialites As String
		Dim wreferenceconvention As String
		Dim wmessage As String
		Dim widentsignataire As String
		Dim wlibellesignataire As String
		Dim wconventiongroupee As String
		Dim wtypeconvention As String
		Dim wcriteresecondaire As String
		Dim wtypeaccord As String
		Dim wnumcontrat As String
		Dim wlibelleorganisme As String
		Dim wdesactivationsts As String
		Dim waiguillageSTS As String
		Dim wattestationpapier As String
		Dim wDREannul As String
		Dim wDREmodif As String
		Dim wroutage As String
		Dim whote As String
		Dim wdomaine As String
		''' <summary>
		''' Only ever cleared during import and never parsed, so it is written to mutnumcorresp as
		''' an empty string.
		''' </summary>
		Dim wmutnumcorresp As String
		Dim woper As String
		
	End Structure
	
	''' <summary>
	''' Parsed convention lines, 1-based: slot 0 is never filled, and slot k backs ListView item
	''' k-1.
	''' </summary>
	Dim wrecord() As frecord
	
	
	''' <summary>
	''' One line of the grouping file. An agrément-style line lacks its first three columns (action,
	''' categories, specialites).
	''' </summary>
	Structure frecordc '===============================================================majfichier==============================================================
		
		Dim waction As String
		Dim wcategories As String
		Dim wspecialites As String
		Dim wAMC As String
		Dim wlibelleOC As String
		Dim wtypconv As String
		Dim wlibelletyp As String
		Dim wcritsec As String
		Dim worgsignataire As String
		Dim wlibelleOS As String
		
	End Structure
	
	''' <summary>
	''' Parsed grouping lines, indexed the same way as wrecord: slot k backs ListView item k-1.
	''' </summary>
	Dim wrecordc() As frecordc
	
	''' <summary>
	''' Number of the last slot written. It is stepped back when a line is rejected, so the next
	''' line reuses that slot and the kept records stay contiguous.
	''' </summary>
	Dim nblignesw As Integer
	''' <summary>
	''' Rows from checked items that reached the database, whatever was done with them. It is
	''' incremented here and never reset in this module.
	''' </summary>
	Dim nblignes As Integer
	''' <summary>
	''' Rows added; the next three count deletions, modifications and skipped rows. None of them are
	''' reset in this module, so they accumulate across calls.
	''' </summary>
	Dim nblignesa As Integer
	Dim nbligness As Integer
	Dim nblignesm As Integer
	Dim nblignesi As Integer
	
	''' <summary>
	''' Query text shared by the two apply routines; each one rebuilds it before every use.
	''' </summary>
	Dim sqlstr As String
	''' <summary>
	''' Answer to the agrément question; it is compared with MsgBoxResult.Yes.
	''' </summary>
	Dim rep As Integer
	
	'=========================================================================================================================================================
	' traitement de la table des complémentaires
	'
	
	Sub importtablecomplementairesGIE(ByRef dlgCommonDialog As System.Windows.Forms.OpenFileDialog, ByRef bdd As DAO.Database, ByRef wfichier As String)
		
		Dim retour As Boolean
		Dim pref As Integer
		Dim ir As Integer
		Dim iblec As Boolean
		Dim wchampt As String
		Dim wchampte As String
		Dim xfichier As String
		Dim liste As System.Windows.Forms.ListViewItem
		Dim ntraites As Integer
		Dim nanomalies As Integer
		Dim Npass As Short
		Dim wstrucconv As Short
		Dim wspecialiteencours As String
		Dim wcategorieencours As String
		'
		wspecialiteencours = RecupererSpecialitePratEC
		wcategorieencours = RecupererCategoriePratEC
		'
		On Error Resume Next
		'
		nanomalies = 0
		' With no path given, the user picks a file (default pattern conv*.*). The chosen path
		' goes back to the caller through the ByRef argument.
		If wfichier = "" Then
			With dlgCommonDialog
				.FileName = "conv*.*"
				.Filter = "Fichiers csv|*.csv"
				If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
				If Err.Number = 32755 Then
					Exit Sub
				End If 
				If VB.Len(dlgCommonDialog.FileName) = 0 Then
					Exit Sub
				End If 
				If VB.Dir(.FileName) = "" Then
					Exit Sub
				End If 
				wfichier = .FileName
			End With
		End If ' wfichier = "" Then
		' A path that names no existing file ends the import quietly, leaving the previous list
		' and records in place.
		If VB.Dir(wfichier) = "" Then
			Exit Sub
		End If 
		'
		' si wfichier <> "" alors l'import a été lancé par l'appel de traitementdeuximportGIE, au début de l'appli
		'
		' c'est l'appel qui a passé la structure des fichiers dans wfichier
		'
		' ouverture de la table d'import
		'
		Dim wrec As String
		Dim i As Integer
		Dim y As Short
		Dim z As Short
		Dim wcomptecur As Integer
		' Uses fixed file number 1, which is closed again after the loop.
		FileOpen(1, wfichier, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
		' Clearing the array, the counter and the list together keeps list positions and array
		' slots aligned for the apply step.
		ReDim wrecord(0)
		nblignesw = 0
		frmimptab.ListView1.Items.Clear()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Debug.Print("============================================================================================")
		Debug.Print("début du traitement du fichier des complémentaires fichier : " & wfichier)
		Debug.Print("wcategorieencours=" & Str(wcategorieencours) & " - wspecialiteencours=" & wspecialiteencours)
		' True means the line will be listed; every rejection path below sets it to False.
		Dim temoinlu As Boolean ' pas séduisant
		Do 
			temoinlu = True
			wrec = LineInput(1)
			If VB.Len(wrec) > 0 Then
				' A data line whose first character, past an opening quote, is a digit or
				' anything other than I, C, M or S is taken as an agrément line, which lacks
				' the five leading columns. The user is
				' asked once per file. Npass 1 adds the prefix to every such line, and Npass 2
				' keeps them as they are and stops the question.
				Dim wc1 As String = VB.Left(wrec, 1)
				' For a quoted line the test uses the second character, so "S";... is read as
				' action S.
				If wc1 = """" Then wc1 = VB.Mid(wrec, 2, 1)
				' Example: a line beginning 123456789; has wc1 = "1" and is taken as agrément
				' style. Header lines beginning with "cod are exempt.
				If VB.Left(wrec, 4) <> """cod" And (VB.IsNumeric(wc1) Or (wc1 <> "I" And wc1 <> "C" And wc1 <> "M" And wc1 <> "S")) Then
					If Npass = 0 Then
						rep = MsgBox("La table des conventions semble une base d'agrément ... est-ce le cas ?", MsgBoxStyle.YesNo)
						If rep = MsgBoxResult.Yes Then
							Npass = 1
							wrec = "C;;;;;" & wrec
						Else
							Npass = 2
						End If
					Else
						If Npass = 1 Then
							Debug.Print("nblignesw=" & nblignesw & " : " & wrec)
							wrec = "C;;;;;" & wrec
						End If
					End If
				End If
				' Header lines take no slot and are not listed.
				If (VB.Left(wrec, 4) = """cod") Then
					' on laisse passer les lignes d'entete
					temoinlu = False
				Else
					nblignesw = nblignesw + 1
					' Grows the array by one slot; Preserve keeps the records already parsed.
					ReDim Preserve wrecord(nblignesw)
					pref = 0
					ir = 1
					wrecord(nblignesw).wmutnumcorresp = ""
					' Each field runs from ir up to the next ';'. If a separator is missing, the
					' field keeps its previous content and ir does not move, so every later search
					' fails too.
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).waction = enlevequotes(Mid(wrec, ir, pref - ir))
						If nblignes = 0 Then
							If wrecord(nblignesw).waction = "" Then
							End If
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					'   categories
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wcategories = enlevequotes(Mid(wrec, ir, pref - ir))
						If wrecord(nblignesw).wcategories <> "" Then
							' Substring test: categories "A,B" with current category "B" is kept.
							' An empty field counts as matching every category.
							If InStr(1, wrecord(nblignesw).wcategories, wcategorieencours, CompareMethod.Text) = 0 Then
								temoinlu = False
							End If
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					' specialites
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wspecialites = enlevequotes(Mid(wrec, ir, pref - ir))
						If wrecord(nblignesw).wspecialites <> "" Then
							' on ne conserve pas les enregistrements en fonction des spécialités
							' on conserve juste la spécialité du compte en cours sans prendre en compte les enregistrements en duplication
							If InStr(wrecord(nblignesw).wspecialites, wspecialiteencours, CompareMethod.Text) = 0 Then
								temoinlu = False
							Else
								wrecord(nblignesw).wspecialites = wspecialiteencours
							End If
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					' referenceconvention
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wreferenceconvention = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' message
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wmessage = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' identsignataire
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).widentsignataire = enlevequotes(Mid(wrec, ir, pref - ir))
						' en fonction des fichiers neti, certains reçus de gie comportent un 0 en moins. Ce posttraitement est fait ici.
						If wrecord(nblignesw).widentsignataire = "50510000" Then
							wrecord(nblignesw).widentsignataire = "050510000"
						End If
						ir = pref + 1
					Else
						' A line with no separator after identsignataire is rejected.
						temoinlu = False
					End If '        If pref > 0 Then
					'libellesignataire
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wlibellesignataire = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' conventiongroupee
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wconventiongroupee = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					'typeconvention
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wtypeconvention = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' criteresecondaire
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						' For RO conventions, the secondary criterion is zero-padded to 9
						' characters, e.g. 1234567 becomes 001234567.
						If wrecord(nblignesw).wtypeconvention = "RO" Then
							wrecord(nblignesw).wcriteresecondaire = padazerogauche(enlevequotes(Mid(wrec, ir, pref - ir)), 9)
						Else
							wrecord(nblignesw).wcriteresecondaire = enlevequotes(Mid(wrec, ir, pref - ir))
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					'typeaccord
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wtypeaccord = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					'numcontrat
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wnumcontrat = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					'libelleorganisme
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wlibelleorganisme = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					'desactivationsts
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wdesactivationsts = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' aiguillage sts
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).waiguillageSTS = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					'attestationpapier
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wattestationpapier = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' dreannul
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wDREannul = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' dremodif
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wDREmodif = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' oper
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).woper = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' routage
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).wroutage = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' hote
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecord(nblignesw).whote = enlevequotes(Mid(wrec, ir, pref - ir))
						' A numeric host is formatted to at least three digits, e.g. 7 becomes
						' 007. Non-numeric values stay as read.
						If IsNumeric(wrecord(nblignesw).whote) Then
							wrecord(nblignesw).whote = VB6.Format(wrecord(nblignesw).whote, "000")
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					' domaine
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					' The last column may have no trailing ';'. pref is then set one past the end
					' so that Mid takes the rest of the line.
					If pref = 0 Then
						pref = Len(wrec) + 1
					End If
					If pref > 0 Then
						wrecord(nblignesw).wdomaine = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
				End If
			Else
				temoinlu = False
			End If 'If VB.Len(wrec) > 0 Then
			' A deletion line is listed only if CSVconventionExiste finds a row for it in
			' mutuelles4. Otherwise there is nothing to delete.
			If wrecord(nblignesw).waction = "S" Then
				If Not CSVconventionExiste(nblignesw) Then
					temoinlu = False
				End If
			End If
			If temoinlu Then
				' The Tag holds the slot number as text. Because rejected lines give their slot
				' back, this equals the item index plus one.
				liste = frmimptab.ListView1.Items.Add("")
				liste.Text = ""
				liste.Tag = CStr(nblignesw)
				Select Case wrecord(nblignesw).waction
					Case "C", ""
						' A freshly added item has one subitem, so the Insert branch is the one
						' that runs, building the columns in order.
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Création"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Création"))
						End If
					Case "S"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Suppression"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Suppression"))
						End If
					Case "I"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Sans changement"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Sans changement"))
						End If
					Case "M"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Modification"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Modification"))
						End If
					Case Else
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = wrecord(nblignesw).waction
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).waction))
						End If
				End Select
				' Columns 2 to 6 show signatory id, secondary criterion, signatory label,
				' organisation label and convention type.
				If liste.SubItems.Count > 2 Then
					liste.SubItems(2).Text = wrecord(nblignesw).widentsignataire
				Else
					liste.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).widentsignataire))
				End If
				If liste.SubItems.Count > 3 Then
					liste.SubItems(3).Text = wrecord(nblignesw).wcriteresecondaire
				Else
					liste.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).wcriteresecondaire))
				End If
				If liste.SubItems.Count > 4 Then
					liste.SubItems(4).Text = wrecord(nblignesw).wlibellesignataire
				Else
					liste.SubItems.Insert(4, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).wlibellesignataire))
				End If
				If liste.SubItems.Count > 5 Then
					liste.SubItems(5).Text = wrecord(nblignesw).wlibelleorganisme
				Else
					liste.SubItems.Insert(5, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).wlibelleorganisme))
				End If
				If liste.SubItems.Count > 6 Then
					liste.SubItems(6).Text = wrecord(nblignesw).wtypeconvention
				Else
					liste.SubItems.Insert(6, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecord(nblignesw).wtypeconvention))
				End If
			Else
				' Only a rejected data line gave back its slot; header and empty lines never took
				' one.
				If VB.Len(wrec) > 0 And VB.Left(wrec, 4) <> """cod" Then
					nblignesw = nblignesw - 1
				End If
				' Counts every line not listed, including header and empty lines and deletions
				' with no matching row.
				nanomalies = nanomalies + 1
			End If 'If temoinlu Then
		Loop Until EOF(1)
		'
		FileClose(1)
		System.Windows.Forms.Cursor.Current = declare32.vbnormal
		'
		If nanomalies > 0 Then
			MsgBox("Importation des tables complémentaires GIE" & vbCrLf & nanomalies & " enregistrements ne seront pas importés")
		End If
	End Sub
	
	''' <summary>
	''' Applies each checked list item to mutuelles4, using the wrecord slot with the same position.
	''' It reads the database through bdd and the specialty through situcps(situec).
	''' </summary>
	Sub traiteMAJconventionsGIE() ' Not 3.1.00
		
		Dim pref As Integer
		Dim iblec As Boolean
		Dim wchampt As String
		Dim wchampte As String
		Dim xfichier As String
		Dim liste As System.Windows.Forms.ListViewItem
		Dim ntraites As Integer
		Dim nanomalies As Integer
		Dim wprobleme As Boolean
		Dim wtraite As Boolean
		Dim wlibellemut As String
		
		Dim Npass As Short
		Dim wstrucconv As Short
		
		Dim rs As DAO.Recordset ' 021215
		
		Dim wok As Boolean
		Dim ir As Integer
		Dim x As Short
		Dim pass As Integer
		Dim i As Integer
		
		Dim wn As Integer
		
		' Test à supprimer en V4
		If Not cpspresente Then ' n'a d'intéret que s'il n'y a pas de CPSV
			sqlstr = "select * from mutuelles4"
			rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
			If rs.EOF And rs.BOF Then
				' test ajouté suite à la V4
				majmutuelle(bdd, "mutuelles4", "88888888", "D", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "88888888", "M", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "M", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "       R", "M", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "       M", "M", "    ", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDA", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDC", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDO", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDR", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FPC", 89, "")
				majmutuelle(bdd, "mutuelles4", "99999997", "D", "FPO", 89, "")
				majmutuelle(bdd, "mutuelles4", "M", "M", "", 0, "")
				majmutuelle(bdd, "mutuelles4", "M", "D", "", 0, "")
				majmutuelle(bdd, "mutuelles4", "R", "M", "", 0, "")
				majmutuelle(bdd, "mutuelles4", "R", "D", "", 0, "")
				majmutuelle(bdd, "mutuelles4", "75500017", "M", "", 0, "") ' BA Audiens Santé
				majmutuelle(bdd, "mutuelles4", "75500017", "D", "", 0, "") ' BA Audiens Santé
				' Turns specialite 0 into null, so those rows match the "specialite is null"
				' lookups used below when no CPS is present.
				bdd.Execute("update mutuelles4 set specialite=null where specialite=0")
			End If
			rs.Close()
			rs = Nothing
		End If
		Do 
			' i is the item index plus one, which is the matching wrecord slot.
			i = i + 1
			If frmimptab.ListView1.Items(i - 1).Checked Then
				If cpspresente Then
					' Exact match on the full key. The specialty value from field 13 of
					' situcps(situec) is inserted unquoted, and text values have their apostrophes
					' doubled by sqltexte.
					sqlstr = "select * from mutuelles4 where specialite=" & (situcps(situec).Fields(13)) & " and identsignataire='" & sqltexte(wrecord(i).widentsignataire) & "'"
				Else
					sqlstr = "select * from mutuelles4 where specialite is null and identsignataire='" & sqltexte(wrecord(i).widentsignataire) & "'"
				End If
				sqlstr = sqlstr & " and conventiongroupee='" & sqltexte(wrecord(i).wconventiongroupee) & "'"
				sqlstr = sqlstr & " and typeconvention='" & sqltexte(Trim(wrecord(i).wtypeconvention)) & "'"
				sqlstr = sqlstr & " and criteresecondaire='" & sqltexte(wrecord(i).wcriteresecondaire) & "'"
				sqlstr = sqlstr & " and typeaccord='" & sqltexte(wrecord(i).wtypeaccord) & "'" ' 24/08/2015
				' An empty contract number matches rows where Numcontrat is either '' or null.
				If Not wrecord(i).wnumcontrat = "" Then ' 3.1.65 On teste sur le num-contrat car la table des compl contiennent les 2 cas
					sqlstr = sqlstr & " and Numcontrat='" & sqltexte(wrecord(i).wnumcontrat) & "'"
				Else
					sqlstr = sqlstr & " and (Numcontrat='' or numcontrat is null)"
				End If
				' Closes the recordset left by the previous row before opening the next.
				If Not (rs Is Nothing) Then
					rs.Close()
					rs = Nothing
				End If
				rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
				' No matching row: every action except S adds a new row, and S only counts as
				' skipped.
				If rs.EOF And rs.BOF Then
					If Not wrecord(i).waction = "S" Then
						rs.AddNew()
						rs.Fields("identsignataire").Value = wrecord(i).widentsignataire
						' The signatory label is cut to 30 characters, e.g. a 42-character label
						' keeps its first 30.
						If Len(wrecord(i).wlibellesignataire) < 31 Then
							rs.Fields("libellesignataire").Value = wrecord(i).wlibellesignataire
						Else
							rs.Fields("libellesignataire").Value = Mid(wrecord(i).wlibellesignataire, 1, 30)
						End If
						rs.Fields("conventiongroupee").Value = wrecord(i).wconventiongroupee
						rs.Fields("typeconvention").Value = Trim(wrecord(i).wtypeconvention)
						rs.Fields("criteresecondaire").Value = wrecord(i).wcriteresecondaire
						rs.Fields("typeaccord").Value = wrecord(i).wtypeaccord
						rs.Fields("numcontrat").Value = wrecord(i).wnumcontrat
						rs.Fields("libelleorganisme").Value = wrecord(i).wlibelleorganisme
						' The file carries a deactivation flag and the table an activation flag:
						' "1" or "O" in the file gives "N", and anything else gives "O".
						If wrecord(i).wdesactivationsts = "1" Or wrecord(i).wdesactivationsts = "O" Then
							rs.Fields("activationsts").Value = "N"
						Else
							rs.Fields("activationsts").Value = "O"
						End If
						' aiguillageSTS is written only when it is exactly one character;
						' otherwise the column keeps its default value.
						If Len(wrecord(i).waiguillageSTS) = 1 Then
							rs.Fields("aiguillageSTS").Value = wrecord(i).waiguillageSTS
						End If
						' Normalises the paper-certificate flag: "1" stays "1", and every other
						' value, empty included, becomes "0".
						If Not wrecord(i).wattestationpapier = "1" Then
							rs.Fields("attestationpapier").Value = "0"
						Else
							rs.Fields("attestationpapier").Value = "1"
						End If
						rs.Fields("dreannul").Value = wrecord(i).wDREannul
						rs.Fields("dremodif").Value = wrecord(i).wDREmodif
						rs.Fields("Routage").Value = wrecord(i).wroutage
						rs.Fields("hote").Value = wrecord(i).whote
						rs.Fields("domaine").Value = wrecord(i).wdomaine
						rs.Fields("mutnumcorresp").Value = wrecord(i).wmutnumcorresp
						rs.Fields("oper").Value = wrecord(i).woper
						If cpspresente Then
							rs.Fields("specialite").Value = situcps(situec).Fields(13)
						Else
							rs.Fields("specialite").Value = System.DBNull.Value
						End If
						' New rows get contract type 0. On edit, the stored type is kept unless it
						' is not numeric.
						rs.Fields("typecontrat").Value = 0
						rs.Update()
						nblignesa = nblignesa + 1
					Else
						nblignesi = nblignesi + 1
					End If '             If Not wrecord(i).waction = "S" Then
					nblignes = nblignes + 1
				Else
					' Matching row found: any action other than S overwrites every mapped column
					' with the file values, including the key columns themselves.
					If Not wrecord(i).waction = "S" Then
						rs.Edit()
						rs.Fields("identsignataire").Value = wrecord(i).widentsignataire
						If Len(wrecord(i).wlibellesignataire) < 31 Then
							rs.Fields("libellesignataire").Value = wrecord(i).wlibellesignataire
						Else
							rs.Fields("libellesignataire").Value = Mid(wrecord(i).wlibellesignataire, 1, 30)
						End If
						rs.Fields("conventiongroupee").Value = wrecord(i).wconventiongroupee
						rs.Fields("typeconvention").Value = Trim(wrecord(i).wtypeconvention)
						rs.Fields("criteresecondaire").Value = wrecord(i).wcriteresecondaire
						rs.Fields("typeaccord").Value = wrecord(i).wtypeaccord
						rs.Fields("numcontrat").Value = wrecord(i).wnumcontrat
						rs.Fields("libelleorganisme").Value = wrecord(i).wlibelleorganisme
						If wrecord(i).wdesactivationsts = "1" Or wrecord(i).wdesactivationsts = "O" Then
							rs.Fields("activationsts").Value = "N"
						Else
							rs.Fields("activationsts").Value = "O"
						End If
						If Len(wrecord(i).waiguillageSTS) = 1 Then
							rs.Fields("aiguillageSTS").Value = wrecord(i).waiguillageSTS
						End If
						If Not wrecord(i).wattestationpapier = "1" Then
							rs.Fields("attestationpapier").Value = "0"
						Else
							rs.Fields("attestationpapier").Value = "1"
						End If
						rs.Fields("dreannul").Value = wrecord(i).wDREannul
						rs.Fields("dremodif").Value = wrecord(i).wDREmodif
						rs.Fields("Routage").Value = wrecord(i).wroutage
						rs.Fields("hote").Value = wrecord(i).whote
						rs.Fields("domaine").Value = wrecord(i).wdomaine
						rs.Fields("mutnumcorresp").Value = wrecord(i).wmutnumcorresp
						rs.Fields("oper").Value = wrecord(i).woper
						If Not IsNumeric(videsinull(rs.Fields("typecontrat"))) Then
							rs.Fields("typecontrat").Value = 0
						End If
						rs.Update()
						nblignesm = nblignesm + 1
					Else
						If wrecord(i).waction = "S" Then
							nbligness = nbligness + 1
							' Deletes the single matching row at the recordset's current position.
							' Any further duplicates with the same key stay.
							rs.Delete()
						Else
							nblignesi = nblignesi + 1
						End If '                If wrecord(i).waction = "S"
					End If '             If Not wrecord(i).waction = "S" Then
					nblignes = nblignes + 1
				End If 'If rs.EOF And rs.BOF Then
			End If '         If frmimptab.ListView1.Items(i - 1).Checked Then
		Loop While i < frmimptab.ListView1.Items.Count
		If Not (rs Is Nothing) Then
			rs.Close()
			rs = Nothing
		End If
	End Sub
	
	'=========================================================================================================================================================
	' traitement de la table des regroupements 
	'
	
	Sub importtableregroupementGIE(ByRef dlgCommonDialog As System.Windows.Forms.OpenFileDialog, ByRef bdd As DAO.Database, ByRef wfichier As String)
		
		Dim retour As Boolean
		Dim pref As Integer
		Dim ir As Integer
		Dim iblec As Boolean
		Dim wchampt As String
		Dim wchampte As String
		Dim xfichier As String
		Dim liste As System.Windows.Forms.ListViewItem
		Dim Start As Integer
		Dim finditem As Integer
		Dim ntraites As Integer
		Dim nanomalies As Integer
		Dim Npass As Short
		Dim wstrucconv As Short
		Dim wspecialiteencours As String
		Dim wcategorieencours As String
		'
		wspecialiteencours = RecupererSpecialitePratEC
		wcategorieencours = RecupererCategoriePratEC
		'
		Dim p As Integer
		'
		' si wfichier <> "" alors l'import a été lancé par l'appel de traitementdeuximportGIE, au début de l'appli
		'
		' c'est l'appel qui a passé la structure des fichiers dans wfichier
		'
		On Error Resume Next
		'
		If wfichier = "" Then
			' Same file choice as the conventions import, with default pattern reg*.*. The path
			' goes back to the caller through wfichier.
			With dlgCommonDialog
				.FileName = "reg*.*"
				.Filter = "Fichiers csv|*.csv"
				If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
				If Err.Number = 32755 Then
					Exit Sub
				End If 
				If VB.Len(.FileName) = 0 Then
					Exit Sub
				End If 
				If VB.Dir(.FileName) = "" Then
					Exit Sub
				End If 
				wfichier = .FileName
			End With
		End If 
		If VB.Dir(wfichier) = "" Then
			Exit Sub
		End If 
		'
		Dim wrec As String
		Dim y As Short
		Dim i As Integer
		Dim z As Short
		Dim wcomptecur As Integer
		Dim w As Integer
		Dim temoin As Boolean
		Dim wcmp As Integer
		'
		FileOpen(1, wfichier, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
		' Resets the grouping array and the list so that slot k+1 and item k stay aligned.
		ReDim wrecordc(0)
		nblignesw = 0
		frmimptab.ListView1.Items.Clear()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Debug.Print("============================================================================================")
		Debug.Print("début du traitement du fichier des complémentaires fichier : " & wfichier)
		Debug.Print("wcategorieencours=" & Str(wcategorieencours) & " - wspecialiteencours=" & wspecialiteencours)
		Dim temoinlu As Boolean ' pas séduisant
		Dim faux1 As Boolean
		Do 
			temoinlu = True
			'---------------------------------------------------------
			wrec = LineInput(1)
			If VB.Len(wrec) > 0 Then
				' Detection here only checks for a leading digit: there is no quote skipping and
				' no action-letter test.
				If VB.IsNumeric(VB.Left(wrec, 1)) Then
					If Npass = 0 Then
						rep = MsgBox("La table des regroupements semble une base d'agrément ... est-ce le cas ?", MsgBoxStyle.YesNo)
						If rep = MsgBoxResult.Yes Then
							Npass = 1
							' Prefix C;;; supplies action C and empty categories and specialites,
							' so the line's first value lands in AMC.
							wrec = "C;;;" & wrec
						Else
							' pour que le test ne soit plus fait
							Npass = 2
						End If
					Else
						If Npass = 1 Then
							Debug.Print("nblignesw=" & nblignesw & " : " & wrec)
							wrec = "C;;;" & wrec
						End If
					End If
				End If
				' Header lines take no slot and are not listed.
				If (VB.Left(wrec, 4) = """cod") Then
					' on laisse passer les lignes d'entete
					temoinlu = False
				Else
					nblignesw = nblignesw + 1
					ReDim Preserve wrecordc(nblignesw)
					pref = 0
					ir = 1
					' Fields are cut at each ';' in turn. If a separator is missing, ir stays put
					' and all later fields are left unset.
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).waction = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					Else
					End If '        If pref > 0 Then
					'   categories
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						Dim y1 As Integer
						wrecordc(nblignesw).wcategories = enlevequotes(Mid(wrec, ir, pref - ir))
						' Exact match on comma-separated items. Example: "A,B,C" with current "B"
						' finds "B" on the second pass and is kept, while "AB" would not match
						' "B". An empty field matches every category.
						If Not wrecordc(nblignesw).wcategories = "" Then
							y1 = 0
							faux1 = False
							w = 1
							' w is the start of the current item and y1 the next comma. The loop
							' ends after testing the item that has no comma after it.
							Do While True
								y1 = InStr(w, wrecordc(nblignesw).wcategories, ",", CompareMethod.Text)
								If y1 = 0 Then
									If Mid(wrecordc(nblignesw).wcategories, w, Len(wrecordc(nblignesw).wcategories) - w + 1) = wcategorieencours Then
										faux1 = True
									End If
								Else
									If Mid(wrecordc(nblignesw).wcategories, w, y1 - w) = wcategorieencours Then
										faux1 = True
									End If
									w = y1 + 1
								End If
								If y1 = 0 Then Exit Do
							Loop 
							If Not faux1 Then
								temoinlu = False
							End If
						End If
						ir = pref + 1
					Else
					End If '        If pref > 0 Then
					' specialites
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).wspecialites = enlevequotes(Mid(wrec, ir, pref - ir))
						' Same whole-item test as for categories, applied to the current
						' specialty.
						If Not wrecordc(nblignesw).wspecialites = "" Then
							w = 1
							y = 0
							faux1 = False
							Do While True
								y = InStr(w, wrecordc(nblignesw).wspecialites, ",", CompareMethod.Text)
								If y = 0 Then
									If Mid(wrecordc(nblignesw).wspecialites, w, Len(wrecordc(nblignesw).wspecialites) - w + 1) = wspecialiteencours Then
										faux1 = True
									End If
								Else
									If Mid(wrecordc(nblignesw).wspecialites, w, y - w) = wspecialiteencours Then
										faux1 = True
									End If
									w = y + 1
								End If
								If y = 0 Then Exit Do
							Loop 
							If Not faux1 Then
								temoinlu = False
							End If
						End If
						ir = pref + 1
					Else
					End If '        If pref > 0 Then
					' AMC
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).wAMC = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' libelleOC
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).wlibelleOC = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' typconv
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						' The type is trimmed so that the RO test below and the stored typconv
						' ignore surrounding spaces.
						wrecordc(nblignesw).wtypconv = VB.Trim(enlevequotes(Mid(wrec, ir, pref - ir)))
						ir = pref + 1
					End If '        If pref > 0 Then
					' Libelletyp
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).wlibelletyp = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' critsec
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						' RO criteria are zero-padded to 9 characters, as in the conventions
						' import.
						If wrecordc(nblignesw).wtypconv = "RO" Then
							wrecordc(nblignesw).wcritsec = padazerogauche(enlevequotes(Mid(wrec, ir, pref - ir)), 9)
						Else
							wrecordc(nblignesw).wcritsec = enlevequotes(Mid(wrec, ir, pref - ir))
						End If
						ir = pref + 1
					End If '        If pref > 0 Then
					'orgsignataire
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					If pref > 0 Then
						wrecordc(nblignesw).worgsignataire = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
					' libelleOS
					pref = InStr(ir, wrec, ";", CompareMethod.Text)
					' The last column may lack a trailing ';'. The rest of the line is then taken.
					If pref = 0 Then
						pref = Len(wrec) + 1
					End If
					If pref > 0 Then
						wrecordc(nblignesw).wlibelleOS = enlevequotes(Mid(wrec, ir, pref - ir))
						ir = pref + 1
					End If '        If pref > 0 Then
				End If
			Else
				temoinlu = False
			End If 'If VB.Len(wrec) > 0 Then
			' A deletion line is listed only if CSVregroupementExiste finds a row with the same
			' AMC and critsec.
			If wrecordc(nblignesw).waction = "S" Then
				If Not CSVregroupementExiste(nblignesw) Then
					temoinlu = False
				End If
			End If
			If temoinlu Then
				liste = frmimptab.ListView1.Items.Add("")
				liste.Text = ""
				' The Tag holds the slot number, which equals the item index plus one.
				liste.Tag = CStr(nblignesw)
				Select Case wrecordc(nblignesw).waction
					Case "C", ""
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Création"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Création"))
						End If
					Case "S"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Suppression"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Suppression"))
						End If
					Case "I"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Sans changement"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Sans changement"))
						End If
					Case "M"
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = "Modification"
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Modification"))
						End If
					Case Else
						If liste.SubItems.Count > 1 Then
							liste.SubItems(1).Text = wrecordc(nblignesw).waction
						Else
							liste.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).waction))
						End If
				End Select
				If liste.SubItems.Count > 2 Then
					liste.SubItems(2).Text = wrecordc(nblignesw).wAMC
				Else
					liste.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).wAMC))
				End If
				If liste.SubItems.Count > 3 Then
					liste.SubItems(3).Text = wrecordc(nblignesw).worgsignataire
				Else
					liste.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).worgsignataire))
				End If
				If liste.SubItems.Count > 3 Then
					liste.SubItems(3).Text = wrecordc(nblignesw).wcritsec
				Else
					liste.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).wcritsec))
				End If
				If liste.SubItems.Count > 4 Then
					liste.SubItems(4).Text = wrecordc(nblignesw).wlibelleOC
				Else
					liste.SubItems.Insert(4, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).wlibelleOC))
				End If
				If liste.SubItems.Count > 5 Then
					liste.SubItems(5).Text = wrecordc(nblignesw).wlibelleOS
				Else
					liste.SubItems.Insert(5, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, wrecordc(nblignesw).wlibelleOS))
				End If
			Else
				' Only rejected data lines give their slot back; header and empty lines never took
				' one.
				If VB.Len(wrec) > 0 And VB.Left(wrec, 4) <> """cod" Then
					nblignesw = nblignesw - 1
				End If
			End If 'If temoinlu Then
			nanomalies = nanomalies + 1
			'----------------------------------------------------------
		Loop Until EOF(1)
		'
		FileClose(1)
		System.Windows.Forms.Cursor.Current = declare32.vbnormal
		'
	End Sub
	'
	Sub traitemajregroupementsGIE() ' Not 3.1.00
		
		Dim pref As Integer
		Dim iblec As Boolean
		Dim wok As Boolean
		Dim wchampt As String
		Dim wchampte As String
		Dim xfichier As String
		Dim liste As System.Windows.Forms.ListViewItem
		Dim ntraites As Integer
		Dim nanomalies As Integer
		Dim wprobleme As Boolean
		Dim wtraite As Boolean
		Dim wlibellemut As String
		Dim Npass As Short
		Dim wstrucconv As Short
		Dim rs As DAO.Recordset
		Dim ir As Integer
		Dim x As Short
		Dim pass As Integer
		Dim i As Integer
		Dim wn As Integer
		
		' regroupement non modifiables
		
		sqlstr = "select * from mutregroup"
		' Replaces null critsec with an empty string first, because primary-key columns cannot
		' hold nulls and the key rebuilt below includes critsec. Null values would also never
		' match the critsec='...' lookups.
		rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
		If rs.EOF And rs.BOF Then
		Else
			Do Until rs.EOF
				If IsDBNull(rs.Fields("critsec").Value) Then
					rs.Edit()
					rs.Fields("critsec").Value = ""
					rs.Update()
				End If
				rs.MoveNext()
			Loop 
		End If
		rs.Close()
		rs = Nothing
		
		' Rebuilds the key as (AMC, critsec, orgsignataire), the same three columns the lookup
		' below uses.
		sqlstr = "alter table mutregroup DROP CONSTRAINT primarykey"
		bdd.Execute(sqlstr)
		sqlstr = "alter table mutregroup ADD CONSTRAINT primarykey PRIMARY KEY (AMC, critsec, orgsignataire)"
		bdd.Execute(sqlstr)
		' i is the item index plus one, which is the matching wrecordc slot.
		i = 0
		Do 
			i = i + 1
			If frmimptab.ListView1.Items(i - 1).Checked Then
				If UCase(wrecordc(i).wlibelleOC) = "VERSION DE LA TABLE" Then
				End If
				' Exact match on AMC, critsec and orgsignataire, with apostrophes doubled by
				' sqltexte.
				sqlstr = "select * from mutregroup where AMC='" & sqltexte(wrecordc(i).wAMC) & "' and critsec='" & sqltexte(wrecordc(i).wcritsec) & "' and orgsignataire='" & sqltexte(wrecordc(i).worgsignataire) & "'"
				rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
				If rs.EOF And rs.BOF Then
					If Not wrecordc(i).waction = "S" Then
						' A line whose three key fields are all empty is counted as skipped rather
						' than added.
						If wrecordc(i).wAMC = "" And wrecordc(i).wcritsec = "" And wrecordc(i).worgsignataire = "" Then
							nblignesi = nblignesi + 1
						Else
							rs.AddNew()
							rs.Fields("AMC").Value = wrecordc(i).wAMC
							rs.Fields("libelleOC").Value = wrecordc(i).wlibelleOC
							rs.Fields("typconv").Value = VB.Trim(wrecordc(i).wtypconv)
							' On add, Libelletyp is cut to 30 characters. On edit, libelleOC is
							' cut to 30 instead.
							If Len(wrecordc(i).wlibelletyp) <= 30 Then
								rs.Fields("Libelletyp").Value = wrecordc(i).wlibelletyp
							Else
								rs.Fields("Libelletyp").Value = VB.Left(wrecordc(i).wlibelletyp, 30)
							End If
							rs.Fields("critsec").Value = wrecordc(i).wcritsec
							rs.Fields("orgsignataire").Value = wrecordc(i).worgsignataire
							rs.Fields("libelleOS").Value = wrecordc(i).wlibelleOS
							rs.Update()
							nblignesa = nblignesa + 1
						End If 
					Else
						nblignesi = nblignesi + 1
					End If '             If Not wrecordc(i).waction = "S" Then
					nblignes = nblignes + 1
				Else
					' S deletes the matching row. Any other action overwrites every mapped column,
					' key columns included.
					If wrecordc(i).waction = "S" Then
						rs.Delete()
						nbligness = nbligness + 1
					Else
						rs.Edit()
						rs.Fields("AMC").Value = wrecordc(i).wAMC
						If Len(wrecordc(i).wlibelleOC) <= 30 Then
							rs.Fields("libelleOC").Value = wrecordc(i).wlibelleOC
						Else
							rs.Fields("libelleOC").Value = VB.Left(wrecordc(i).wlibelleOC, 30)
						End If
						rs.Fields("typconv").Value = VB.Trim(wrecordc(i).wtypconv)
						rs.Fields("Libelletyp").Value = wrecordc(i).wlibelletyp
						rs.Fields("critsec").Value = wrecordc(i).wcritsec
						rs.Fields("orgsignataire").Value = wrecordc(i).worgsignataire
						rs.Fields("libelleOS").Value = wrecordc(i).wlibelleOS
						rs.Update()
						nblignesm = nblignesm + 1
					End If '                If wrecordc(i).waction = "S"
				End If
				rs.Close()
				rs = Nothing
			Else
				' Unchecked items are counted as skipped.
				nblignesi = nblignesi + 1
			End If '         If frmimptab.ListView1.Items(i - 1).Checked Then
		Loop Until i = frmimptab.ListView1.Items.Count
	End Sub
	'
	Private Function CSVconventionExiste(ByRef ligne As Integer) As Boolean
		' pour GIE car CSVconventionExiste ds général opère un AMC + critsec + libelle
		' BHXP-127 : on ne teste plus le libellé de l'organisme
		Dim rs As DAO.Recordset
		
		' Receives the result; the recordset is closed before the function returns.
		Dim wok As Boolean
		Dim sqls As String
		
		' The specialty is taken from situcps(situec) when a CPS is present, and must be null
		' otherwise. Empty CSV values are left out of the
		' filter, so they match any stored value. This is looser than the exact-match lookup used
		' when updating.
		If cpspresente Then
			sqls = "select * from mutuelles4 where specialite=" & situcps(situec).Fields(13) & " and identsignataire='" & sqltexte(wrecord(ligne).widentsignataire) & "'"
		Else
			sqls = "select * from mutuelles4 where specialite is null and identsignataire='" & sqltexte(wrecord(ligne).widentsignataire) & "'"
		End If
		If Not wrecord(ligne).wconventiongroupee = "" Then
			sqls = sqls & " and conventiongroupee='" & sqltexte(wrecord(ligne).wconventiongroupee) & "'"
		End If
		If Not Trim(wrecord(ligne).wtypeconvention) = "" Then
			sqls = sqls & " and typeconvention='" & sqltexte(Trim(wrecord(ligne).wtypeconvention)) & "'"
		End If
		If Not wrecord(ligne).wcriteresecondaire = "" Then
			sqls = sqls & " and criteresecondaire='" & sqltexte(wrecord(ligne).wcriteresecondaire) & "'"
		End If
		If Not wrecord(ligne).wtypeaccord = "" Then
			sqls = sqls & " and typeaccord='" & sqltexte(wrecord(ligne).wtypeaccord) & "'"
		End If
		If Not wrecord(ligne).wnumcontrat = "" Then
			sqls = sqls & " and Numcontrat='" & sqltexte(wrecord(ligne).wnumcontrat) & "'"
		End If
		'
		rs = bdd.OpenRecordset(sqls, DAO.RecordsetTypeEnum.dbOpenDynaset)
		' Returns True when at least one row matches, False when the recordset is empty.
		If rs.EOF And rs.BOF Then
			wok = False
		Else
			wok = True
		End If
		rs.Close()
		rs = Nothing
		CSVconventionExiste = wok
	End Function
	
	'=========================================================================================================================================================
	' traitement de l'existence d'un enregistrement
	'
	Private Function CSVregroupementExiste(ByRef ligne As Integer) As Boolean
		
		' Matches on AMC and critsec only, not orgsignataire. A deletion line is therefore kept if
		' any row shares those two values, even with a different organisation.
		Dim wok As Boolean
		Dim sqls As String
		Dim rs As DAO.Recordset
		
		sqls = "select * from mutregroup where AMC='" & sqltexte(wrecordc(ligne).wAMC) & "' and critsec='" & sqltexte(wrecordc(ligne).wcritsec) & "'"
		rs = bdd.OpenRecordset(sqls, DAO.RecordsetTypeEnum.dbOpenDynaset)
		If rs.EOF And rs.BOF Then
			wok = False
		Else
			wok = True
		End If
		rs.Close()
		rs = Nothing
		CSVregroupementExiste = wok
	End Function
	
	' double les apostrophes d'une valeur insérée dans une requête
	Private Function sqltexte(ByVal valeur As String) As String
		' Example: d'accord becomes d''accord, so the value can sit inside a quoted SQL string.
		sqltexte = Replace(valeur, "'", "''")
	End Function
	
	''' <summary>
	''' Left-pads with zeros up to longueur characters; an input that is already long enough is
	''' returned unchanged, never cut. Example: ("1234567", 9) adds two zeros and gives "001234567".
	''' The Object parameters are handled late-bound under Option Strict Off.
	''' </summary>
	Public Function padazerogauche(ByVal entree As Object, ByVal longueur As Object) As String
		
		Dim y As Integer
		
		If Len(entree) < longueur Then
			padazerogauche = ""
			For y = 1 To CInt(longueur - Len(entree))
				padazerogauche = padazerogauche & "0"
			Next y
			padazerogauche = padazerogauche & entree
		Else
			padazerogauche = entree
		End If
	End Function
End Module
