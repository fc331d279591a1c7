' Lets the user match incoming patient data, held in shared integ_ values, against the patient
' table, or create a new patient from it. On load and after any edit to the search boxes, a timer
' rebuilds the grid from a query whose criteria are joined with OR. Each grid row is added in the
' same order as rspatient, so a row index is used to move the recordset to the chosen patient.
' Integrating overwrites the integ_ values with that patient's data before closing; cancelling
' sets integ_identifiant to 0. Option Compare Text makes string comparisons in this class
' case-insensitive, so a sexe of "f" still selects the first radio button.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class integ
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Dirty flag: the search-box handlers and the default button set it, and Timer1_Tick reloads
	''' the grid and then clears it.
	''' </summary>
	Dim change As Boolean
	''' <summary>
	''' Patient rows from the last search, in grid-row order; it stays open between searches and is
	''' closed on reload and when the form closes.
	''' </summary>
	Dim rspatient As DAO.Recordset
	
	Private Sub btnann_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnann.Click
		' Zero tells the caller that no patient was chosen.
		integ_identifiant = 0
		Me.Close()
	End Sub
	
	Private Sub btndef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btndef.Click
		
		ValeursDefaut()
		InitGrid()
		change = True
	End Sub
	
	Private Sub btninteg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btninteg.Click
		Dim req As String
		' The name shown comes from the current record, which the list click handler has already
		' moved to the selected row.
		If MsgBox("Confirmez-vous l'intégration de ce fichier dans le dossier du patient '" & videsinull(rspatient.Fields("nom")) & " " & videsinull(rspatient.Fields("prenom")) & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Module de communication IxraNix") = MsgBoxResult.Yes Then
			If rspatient.EOF And rspatient.BOF Then
				integ_identifiant = 0
				Me.Close()
				Exit Sub
			End If
			Try
				' The stored key is "name firstname birthdate" from the incoming data, with double
				' quotes doubled for the SQL literal; any exception from the insert is ignored and
				' integration continues.
				If Cmemo.Checked = True And integ_nom.Length > 0 And integ_prenom.Length > 0 Then
					req = "INSERT INTO patientCorresp (nom_pat_labo, num_pat_IxraNix) VALUES (""" & Replace(Trim(integ_nom) & " " & Trim(integ_prenom) & " " & integ_dnaiss, """", """""") & """, " & rspatient.Fields("identifiant").Value & ")"
					KermedDb.Execute(req)
				End If
			Catch ex As Exception
			End Try
			' Row index n of the grid maps to the nth record because LoadGrid adds exactly one row
			' per record in query order.
			rspatient.MoveFirst()
			rspatient.Move(Liste.SelectedRows(0).Index)
			integ_identifiant = rspatient.Fields("identifiant").Value
            integ_secu = videsinull(rspatient.Fields("secu"))
			' The birth name (nomjf) is preferred; the usual name is used only when nomjf is
			' empty.
			integ_nom = videsinull(rspatient.Fields("nomjf"))

			integ_sexe = videsinull(rspatient.Fields("sexe"))
            If avecCodeInsee Then
                integ_code_INSEE = videsinull(rspatient.Fields("code_INSEE"))
            Else
                integ_code_INSEE = ""
            End If

            If integ_nom.Length = 0 Then
                integ_nom = videsinull(rspatient.Fields("nom"))
            End If
            integ_prenom = videsinull(rspatient.Fields("prenom"))
            If IsDBNull(rspatient.Fields("dnaiss").Value) Then
				integ_dnaiss = ""
			ElseIf rspatient.Fields("dnaiss").Value = CDate("30/12/1899") Then
				integ_dnaiss = ""
			Else
				integ_dnaiss = videsinull(rspatient.Fields("dnaiss"))
			End If
			Me.Close()
		End If
	End Sub
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim message As String
        Dim ddn As Date
        ' A time-only literal carries the date 01/01/0001, which is passed on when integ_dnaiss is
        ' not a valid date.
        ddn = #12:00:00 AM#
		
		' creer une second dossier
		message = ""
            message = message & "Vous allez créer un nouveau dossier dans IxraNix" & vbCrLf
            message = message & "avec les informations suivantes :" & vbCrLf
            message = message & vbCrLf
            message = message & "Nom : " & integ_nom & vbCrLf
            message = message & "Prénom : " & integ_prenom & vbCrLf
            message = message & "Date de naissance : " & integ_dnaiss & vbCrLf
            message = message & "Numéro de sécurité sociale : " & integ_secu & vbCrLf
            message = message & vbCrLf
            message = message & "et intégrer le résultat dans ce nouveau dossier." & vbCrLf
            message = message & vbCrLf
            message = message & "Confirmez-vous votre intention ?"
		
		If MsgBox(message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Module de communication IxraNix") = MsgBoxResult.Yes Then
			
            If IsDate(integ_dnaiss) Then ddn = CDate(integ_dnaiss)
            ' The returned identifier becomes integ_identifiant, and integ_nouveaupatient tells
            ' the caller that the record was created here.
            integ_identifiant = teleservices_dossier_patient.CreerPatient(integ_nom, integ_prenom, ddn, "", 0, Now(), Now(), integ_secu)
            integ_nouveaupatient = True
            Me.Close()
		End If
		
	End Sub
	
	Private Sub dnaiss_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dnaiss.TextChanged
		change = True
	End Sub
	
	Private Sub integ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The details button appears only when a message number was supplied.
        If integ_numMess.Length > 0 Then btMetadata.Visible = True Else btMetadata.Visible = False
        ValeursDefaut()
		InitGrid()
		change = True
        ' Runs the reload at once, since change is already set, so the grid fills before the first
        ' timer interval.
        Timer1_Tick(Timer1, New System.EventArgs())
        Timer1.Enabled = True
    End Sub
	
	Public Sub ValeursDefaut()
		nom.Text = integ_nom
		prenom.Text = integ_prenom
		secu.Text = integ_secu
		dnaiss.Text = integ_dnaiss
		If integ_sexe = "F" Then
			RadioButton1.Checked = True
			RadioButton2.Checked = False
		ElseIf integ_sexe = "H" Then 
			RadioButton1.Checked = False
			RadioButton2.Checked = True
		Else
			RadioButton1.Checked = False
			RadioButton2.Checked = False
		End If
		
		tbCodeLieu.Text = integ_code_INSEE
		
		' Creating a new patient requires both a name and a first name.
		If Trim(integ_nom) = "" Or Trim(integ_prenom) = "" Then
			Command1.Enabled = False
		Else
			Command1.Enabled = True
		End If
	End Sub
	
	Public Sub InitGrid()
		Liste.Columns(0).HeaderText = "Nom (N.Nais.[N.Ut])"
		Liste.Columns(1).HeaderText = "1er Prénom"
		Liste.Columns(2).HeaderText = "Date Naiss."
		Liste.Columns(3).HeaderText = "No Sécu."
		Liste.Columns(4).HeaderText = "Ville"
		Liste.Columns(5).HeaderText = "Doss."
		Liste.Columns(6).HeaderText = "Sexe"
        Liste.Columns(7).HeaderText = "Code Lieu de Naissance"

        ' Integration stays disabled until a row is clicked, so a selection from an earlier search
        ' can't be integrated.
        btninteg.Enabled = False
	End Sub
	
	Public Sub LoadGrid()
		Dim compt As Integer
		Dim coutcomp As String
		Dim ddnaiss As String
		Dim secu_rech1 As String
		Dim secu_rech2 As String
		Dim coutpat As Short
        Dim sqlstr As String
        Dim valdnaiss As String

        compt = 0
		coutcomp = ""
		
		' An 8-character date is used as is; a 10-character one such as 01/02/1985 becomes
		' 01/02/85 (first two chars, chars 4-5, last two).
		If Len(dnaiss.Text) = 8 Then
            ddnaiss = PreparerPourSQL(dnaiss.Text)
        ElseIf Len(dnaiss.Text) = 10 Then 
            valdnaiss = VB.Left(dnaiss.Text, 2) & "/" & Mid(dnaiss.Text, 4, 2) & "/" & VB.Right(dnaiss.Text, 2)
            ddnaiss = PreparerPourSQL(valdnaiss)
        Else
			ddnaiss = ""
		End If
		
		' The number is searched as a 13-character prefix in two forms, e.g. 1850275123456 and 1
		' 85 02 75 123 456 (groups of 1,2,2,2,3,3), each with the * wildcard.
		If Len(Trim(secu.Text)) > 12 Then
            secu_rech1 = PreparerPourSQL(Mid(secu.Text, 1, 13))
            secu_rech2 = PreparerPourSQL(Mid(secu.Text, 1, 1) & " " & Mid(secu.Text, 2, 2) & " " & Mid(secu.Text, 4, 2) & " " & Mid(secu.Text, 6, 2) & " " & Mid(secu.Text, 8, 3) & " " & Mid(secu.Text, 11, 3))
            AddWhereClause(coutcomp, "secu like '" & secu_rech1 & "*' or secu like '" & secu_rech2 & "*'")
        Else
            secu_rech1 = ""
			secu_rech2 = ""
		End If
		
		If IsDate(ddnaiss) And Len(Trim(nom.Text)) > 0 Then
            ' The dd/mm/yy text is reordered month first for the # date literal, e.g. 01/02/85
            ' becomes #02/01/85#, and combined with an exact name match.
            AddWhereClause(coutcomp, "(dnaiss=#" & Mid(ddnaiss, 4, 3) & Mid(ddnaiss, 1, 3) & Mid(ddnaiss, 7, 2) & "# AND nom like '" & PreparerPourSQL(Trim(nom.Text)) & "')")
        End If
        If Len(Trim(nom.Text)) > 0 And Len(Trim(prenom.Text)) > 0 Then
            AddWhereClause(coutcomp, "((nom like '" & PreparerPourSQL(Trim(nom.Text)) & "*' OR nomjf like '" & PreparerPourSQL(Trim(nom.Text)) & "*') AND prenom like '" & PreparerPourSQL(Trim(prenom.Text)) & "*')")
        ElseIf Len(Trim(nom.Text)) > 0 Then
            AddWhereClause(coutcomp, "(nom like '" & PreparerPourSQL(Trim(nom.Text)) & "*' OR nomjf like '" & PreparerPourSQL(Trim(nom.Text)) & "*')")
        End If

		' With no criteria, the query filters on identifiant -1 instead of listing the whole
		' table.
		If Len(coutcomp) = 0 Then coutcomp = "where identifiant = -1"
		
		Liste.Rows.Clear()

        sqlstr = "select identifiant, nom,nomjf,prenom,dnaiss,secu,numdossier,ville,sexe"
        If avecCodeInsee Then
            sqlstr = sqlstr & ",code_INSEE"
        End If
        sqlstr = sqlstr & " from patient " & coutcomp & " order by nom,prenom"

        ' The previous recordset is closed before being replaced.
        If rspatient IsNot Nothing Then rspatient.Close()
        rspatient = integ_bd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rspatient.EOF
			' coutpat counts matching fields (name, first name, birth date, and up to two number
			' forms) to colour the file-number cell.
			coutpat = 0
			compt = compt + 1
			
			Liste.Rows.Add()
			
			If UCase(rspatient.Fields("nom").Value) = UCase(Trim(nom.Text)) Then
				Liste.Rows(compt - 1).Cells(0).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'vert
				coutpat = coutpat + 1
			End If
			' Shown as birth name followed by usual name in brackets, matching the column header.
			Liste.Rows(compt - 1).Cells(0).Value = videsinull(rspatient.Fields("nomjf")) & "[" & videsinull(rspatient.Fields("nom")) & "]"
            If UCase(rspatient.Fields("prenom").Value) = UCase(Trim(prenom.Text)) Then
                Liste.Rows(compt - 1).Cells(1).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'vert
                coutpat = coutpat + 1
            End If
			Liste.Rows(compt - 1).Cells(1).Value = videsinull(rspatient.Fields("prenom"))

            If IsDBNull(rspatient.Fields("dnaiss").Value) Then
                Liste.Rows(compt - 1).Cells(2).Value = ""
            ElseIf rspatient.Fields("dnaiss").Value = CDate("30/12/1899") Then
                Liste.Rows(compt - 1).Cells(2).Value = ""
            Else
                If IsDate(rspatient.Fields("dnaiss").Value) And IsDate(dnaiss.Text) Then
                    ' Compares with the date as typed, not the reformatted search value.
                    If CDate(rspatient.Fields("dnaiss").Value) = CDate(dnaiss.Text) Then
                        Liste.Rows(compt - 1).Cells(2).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'vert
                        coutpat = coutpat + 1
                    End If
                End If
                Liste.Rows(compt - 1).Cells(2).Value = Format(rspatient.Fields("dnaiss").Value, "dd/MM/yyyy")
            End If
            If Len(Trim(secu.Text)) > 12 Then
                ' Compares the search prefix with the same number of leading characters of the
                ' stored number.
                If VB.Left(secu_rech1, Len(secu_rech1)) = VB.Left(videsinull(rspatient.Fields("secu")), Len(secu_rech1)) Then
                    Liste.Rows(compt - 1).Cells(3).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'vert
                    coutpat = coutpat + 1
                End If
                If VB.Left(secu_rech2, Len(secu_rech2)) = VB.Left(videsinull(rspatient.Fields("secu")), Len(secu_rech2)) Then
                    Liste.Rows(compt - 1).Cells(3).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'vert
                    coutpat = coutpat + 1
                End If
            End If
            Liste.Rows(compt - 1).Cells(3).Value = videsinull(rspatient.Fields("secu"))
			Liste.Rows(compt - 1).Cells(4).Value = videsinull(rspatient.Fields("ville"))

			' 0 or 1 matches give red, 2 orange, 3 or 4 green.
			Select Case coutpat 
				Case 0
					Liste.Rows(compt - 1).Cells(5).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF) 'Rouge
				Case 1
					Liste.Rows(compt - 1).Cells(5).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF) 'Rouge
				Case 2
					Liste.Rows(compt - 1).Cells(5).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H4080FF) 'Orange
				Case 3
					Liste.Rows(compt - 1).Cells(5).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'Vert
				Case 4
					Liste.Rows(compt - 1).Cells(5).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FF80) 'Vert
			End Select
			' The internal identifier is shown when the patient has no file number.
			If videsinull(rspatient.Fields("numdossier")) = "" Then
				Liste.Rows(compt - 1).Cells(5).Value = videsinull(rspatient.Fields("identifiant"))
			Else
				Liste.Rows(compt - 1).Cells(5).Value = videsinull(rspatient.Fields("numdossier"))
			End If
            Liste.Rows(compt - 1).Cells(6).Value = videsinull(rspatient.Fields("sexe"))
            If avecCodeInsee Then
                Liste.Rows(compt - 1).Cells(7).Value = videsinull(rspatient.Fields("code_INSEE"))
            Else
                Liste.Rows(compt - 1).Cells(7).Value = ""
            End If
			rspatient.MoveNext()
		Loop 
        Liste.ClearSelection()
        ' A single result is selected automatically and the click handler runs, which enables
        ' integration.
        If Liste.Rows.Count = 1 Then
            Liste.Rows(0).Selected = True
            liste_ClickEvent(Liste, New System.EventArgs())
        End If
		' Clears the selection summary left from the previous search.
		ToolTip1.SetToolTip(Liste, "")
	End Sub
	
	Private Sub liste_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Liste.Click
		Dim i As Short
		If Liste.SelectedRows.Count = 0 Then Exit Sub
		' An empty result has no record to move to, so the button stays disabled.
		If rspatient.EOF And rspatient.BOF Then Exit Sub
		rspatient.MoveFirst()
		rspatient.Move(Liste.SelectedRows(0).Index)
		With Liste
			' Builds the tooltip as "Sélectionné : " followed by the non-empty cell values of the
			' selected row, separated by commas.
			ToolTip1.SetToolTip(Liste, "Sélectionné : ")
			For i = 0 To .Columns.Count() - 1
				If Len(.Rows(.SelectedRows(0).Index).Cells(i).Value) Then
					If ToolTip1.GetToolTip(Liste) <> "Sélectionné : " Then ToolTip1.SetToolTip(Liste, ToolTip1.GetToolTip(Liste) & ", ")
					ToolTip1.SetToolTip(Liste, ToolTip1.GetToolTip(Liste) & .Rows(.SelectedRows(0).Index).Cells(i).Value)
				End If
			Next 
		End With
		btninteg.Enabled = True
	End Sub
	
	Private Sub liste_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Liste.DoubleClick
        ' Double-click works only when a click has already enabled integration and a row is still
        ' selected.
        If btninteg.Enabled And Liste.SelectedRows.Count > 0 Then btninteg_Click(btninteg, New System.EventArgs())
    End Sub

    Private Sub integ_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        If rspatient IsNot Nothing Then rspatient.Close()
        rspatient = Nothing
    End Sub
	
	Private Sub nom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nom.TextChanged
		change = True
	End Sub
	
	Private Sub prenom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles prenom.TextChanged
		change = True
	End Sub

    Private Sub secu_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles secu.TextChanged
        change = True
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If change Then
            ' Each keystroke only sets the flag, so the query runs at most once per timer interval
            ' however fast the user types.
            Cursor.Current = Cursors.WaitCursor
            InitGrid()
            LoadGrid()
            Cursor.Current = Cursors.Default
        End If
        ' Reset even without a reload, so the grid reloads only after a new change.
        change = False
    End Sub
	
	''' <summary>
	''' Adds "where " before the first condition and joins later ones with " OR ", so any single
	''' criterion is enough to list a patient.
	''' </summary>
	Public Shared Sub AddWhereClause(ByRef curclause As Object, ByRef newclause As String)
		If Len(curclause) = 0 Then
			curclause = "where " & newclause
		Else
			curclause = curclause & " OR " & newclause
		End If
	End Sub

    Private Sub btMetadata_Click(sender As Object, e As EventArgs) Handles btMetadata.Click
        Dim deta As String
        deta = getStrDetailsMessage(integ_numMess)
        ' If no message details are found, nothing is displayed; otherwise the incoming identity
        ' is shown above the details.
        If deta.Length > 0 Then
            deta = "Nom de Naissance Patient : " & integ_nom & vbCrLf & "1er Prenom Patient : " & integ_prenom & vbCrLf & "Date de Naissance Patient : " & integ_dnaiss & vbCrLf & vbCrLf & deta
            MsgBox(deta)
        End If
    End Sub
End Class
