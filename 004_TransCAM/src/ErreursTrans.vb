' Lists processing-error records from ERREURS_RSP in a grid and lets the user filter them by error
' date range, FSE number and lot, optionally limited to uncorrected errors. Filter controls only
' set the bSelectChange flag. Timer1 polls that flag and, when it is set, rebuilds the grid
' through LoadErreur and then refreshes the buttons through PositionnerBoutons, so several edits
' in one interval cause a single reload. The recordset rsListeErreur is shared by the grid, the
' buttons and the correction dialog. The hidden grid column 7 holds ERSP_IDENT, and FindFirst uses
' it to move that recordset onto the selected row. Window geometry and column widths are saved to
' and restored from the INI file tcecini.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class ErreursTrans
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Reload request flag: -1 means the filters changed and the grid is stale, 0 means the grid
	''' matches the filters. Timer1_Tick tests it as a Boolean, and LoadErreur clears it.
	''' </summary>
	Dim bSelectChange As Short
	''' <summary>
	''' When True, the lot filter matches ERSP_NO_LOT only; when False it also matches
	''' ERSP_NO_LOT_TRANS. Any keypress in cLot sets it back to False.
	''' </summary>
	Public NoLotInterneUniquement As Boolean
	
	Private Sub cDate_Change()
		bSelectChange = - 1
	End Sub
	
	'UPGRADE_WARNING: Event bARL.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click
		On Error GoTo L0
		
		
		' Moves the shared recordset onto the selected grid row through its hidden identifier in
		' cell 7. If no row is selected, SelectedRows(0) throws and control jumps to L0.
		rsListeErreur.FindFirst("ERSP_IDENT = " & Me.listeerreur.Rows(listeerreur.SelectedRows(0).Index).Cells(7).Value)
		
		' With no stored file path, the acknowledgement view is built from the FSE number and lot.
		' With a path, the file is opened in the external viewer instead.
		If Len(NullDonneVide(rsListeErreur.Fields("ERSP_CHEMIN_FICHIER"))) = 0 Then
			' Numbers below 1,000,000 go straight to TransVisuARL. Larger numbers are looked up in
			' stockage_DES by SDES_NO_FACT_TLA, so 1500000 with a matching row is shown under that
			' row's SDES_CODE, and without a match under 1500000 itself.
			If rsListeErreur.Fields("ERSP_NO_FSE").Value < 1000000 Then
				TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
			Else
				Dim rst As DAO.Recordset
				'Ne doit pas être pris en compte si Anpx
				rst = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA=" & Trim(Str(rsListeErreur.Fields("ERSP_NO_FSE").Value)), DAO.RecordsetTypeEnum.dbOpenSnapshot)
				' EOF and BOF both true means the snapshot returned no row.
				If rst.EOF And rst.BOF Then
					TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
				Else
					TransVisuARL(rst.Fields("SDES_CODE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
				End If
				rst.Close()
				rst = Nothing
			End If
		Else
			' Runs FISIpad.exe from the application folder with the stored path as its argument,
			' in a maximized window with focus.
			Shell(My.Application.Info.DirectoryPath & "\FISIpad.exe " & rsListeErreur.Fields("ERSP_CHEMIN_FICHIER").Value, AppWinStyle.MaximizedFocus)
		End If
		
		Exit Sub
' Fallback after any error in the block above: if the recordset sits on a record, the view is
' opened from the FSE number alone with no lot.
L0: 
		
		
		If rsListeErreur.EOF Or rsListeErreur.BOF Then Exit Sub
		TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, Nothing)
		
	End Sub
	
	'UPGRADE_WARNING: Event bCorrection.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub bCorrection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bCorrection.Click
		' Any error raised while opening or running the correction dialog is ignored.
		On Error Resume Next
		
		' The dialog gets this form before ShowDialog, which blocks until it closes. Clearing the
		' default instance afterwards means the next opening starts from a new form.
		ErreurCorrection.erreurstrans = Me
		ErreurCorrection.ShowDialog()
		ErreurCorrection = Nothing
		
	End Sub
	
	'UPGRADE_WARNING: Event bimprimer.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub bimprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bimprimer.Click
		listeerreur.imprimergrille(New String() {"Liste erreurs de traitement"}, 60, 45, "Arial", 10, Fisigrille.Fisigrille.typeselectionexport.selectionOption, Nothing)
	End Sub
	
	'UPGRADE_WARNING: Event cdateErr.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cDateErr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateErr.TextChanged
		' Marks a reload, then lets Trtdatechange rewrite the text. If the rewrite changes the
		' text, the assignment raises TextChanged again. A valid date gets the normal colour,
		' given as an OLE system colour value; anything else turns red.
		bSelectChange = - 1
		
		cDateErr.Text = Trtdatechange(cDateErr)
		If IsDate(cDateErr.Text) Then
			cDateErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		Else
			cDateErr.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
		End If
		
		
	End Sub
	
	Private Sub cDateErr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cDateErr.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Key code 109 is Keys.Subtract, the numeric-keypad minus. The shared moinsnumerique flag
		' is reset by every other key, so it reflects only the latest KeyDown before the KeyPress
		' that follows.
		If KeyCode = 109 Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	Private Sub cDateErr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateErr.KeyPress
		' Conv_Keyascii is applied to the key first, and Trtpmdate then computes the new box text.
		' The assignment is late-bound through eventSender, which Option Strict Off allows.
		Conv_Keyascii(eventArgs)
		'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.text = Trtpmdate(eventSender, eventArgs)
	End Sub
	
	'UPGRADE_WARNING: Event cdatefinErr.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cdatefinErr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cdatefinErr.TextChanged
		' Same handling as the start-date box: it marks a reload, reformats the text and colours
		' it red when it is not a valid date.
		bSelectChange = - 1
		cdatefinErr.Text = Trtdatechange(cdatefinErr)
		
		If IsDate(cdatefinErr.Text) Then
			cdatefinErr.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		Else
            cdatefinErr.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
		End If
		
	End Sub
	
	Private Sub cdatefinErr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cdatefinErr.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Same keypad-minus tracking as the start-date box.
		If KeyCode = 109 Then
			moinsnumerique = True
		Else
			moinsnumerique = False
		End If
	End Sub
	
	Private Sub cdatefinErr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cdatefinErr.KeyPress
		' Same key conversion and date rewriting as the start-date box.
		Conv_Keyascii(eventArgs)
		'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		eventSender.text = Trtpmdate(eventSender, eventArgs)
	End Sub
	
	'UPGRADE_WARNING: Event cFSE.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cFSE.TextChanged
		' Any change to the FSE filter triggers a reload on the next timer tick.
		bSelectChange = - 1
	End Sub
	
	Private Sub ckNCOR_Click(ByRef Value As Short)
	End Sub
	
	'UPGRADE_WARNING: Event CKNCORN.CheckStateChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub CKNCORN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CKNCORN.CheckStateChanged
		' The bulk "mark all corrected" button is usable only while the uncorrected-only box is
		' checked (CheckState 1), so the bulk action applies to a list of uncorrected errors.
		If CKNCORN.CheckState = 1 Then
			Command1.Enabled = True
		Else
			Command1.Enabled = False
		End If
		bSelectChange = - 1
	End Sub
	
	'UPGRADE_WARNING: Event cLot.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cLot.TextChanged
		' Any change to the lot filter triggers a reload on the next timer tick.
		bSelectChange = - 1
	End Sub
	
	Private Sub cLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cLot.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Typing in the lot box drops the internal-lot-only restriction, so the next reload
		' matches either lot column.
		NoLotInterneUniquement = False
		eventArgs.KeyChar = Chr(KeyAscii)
		' A character code of 0 is swallowed by marking the event handled.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	'UPGRADE_WARNING: Event Command1.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim Res As Boolean
        'UPGRADE_WARNING: MsgBox a une nouvelle fonctionnalité comportementale. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="41DC8EE2-1D10-42C6-89FE-04A999DDA602"'
		Res = MsgBox("Etes-vous sûr de vouloir considérer toutes les erreurs affichées comme étant traitées ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes
		' After a Yes, the default button being No, every record of the current filtered recordset
		' is walked from the first. Each gets ERSP_CORRIGEE set and the current time as
		' ERSP_DATE_CORR, one Edit/Update pair per record.
		If Res = True Then
			rsListeErreur.MoveFirst()
			Do Until rsListeErreur.EOF
				
				rsListeErreur.Edit()
				rsListeErreur.Fields("ERSP_CORRIGEE").Value = True
				rsListeErreur.Fields("ERSP_DATE_CORR").Value = Now
				rsListeErreur.Update()
				
				'Charger suivantENregistrement
				rsListeErreur.MoveNext()
			Loop 
		End If
		' Forces a reload, so the grid shows the new correction state.
		bSelectChange = - 1
	End Sub
	
	'UPGRADE_WARNING: Event Command2.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Command3_Click()
	End Sub
	
	'UPGRADE_WARNING: L'événement ErreursTrans.GotFocus peut se déclencher lorsque le formulaire est initialisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ErreursTrans_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.GotFocus
		' Clears both shared flags while this form has focus. ErreursTrans_LostFocus sets them
		' back to -1.
		oklirevitale = 0
		oklirecps = 0
	End Sub
	
	'UPGRADE_WARNING: L'événement ErreursTrans.Load peut se déclencher lorsque le formulaire est initialisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ErreursTrans_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        ' The background colour is taken from Formsoin so the two forms match.
        Me.BackColor = Formsoin.Labpres(0).BackColor
        ' Each saved size or position is used only when it is below 90% of the working area;
        ' otherwise a default applies. On a working area 1920 wide the limit is 1728, so a saved
        ' width of 2000 falls back to 628.
        If (GetPrivateProfileint("erreurstrans", "widthn", 628, tcecini) < My.Computer.Screen.WorkingArea.Width * 9 / 10) Then
			Me.Width = GetPrivateProfileint("erreurstrans", "widthn", 628, tcecini)
		Else
            Me.Width = 628
		End If
		If GetPrivateProfileint("erreurstrans", "heightn", 397, tcecini) < My.Computer.Screen.WorkingArea.Height * 9 / 10 Then
			Me.Height = GetPrivateProfileint("erreurstrans", "heightn", 397, tcecini)
		Else
			Me.Height = 397
		End If
		If GetPrivateProfileint("erreurstrans", "topn", 0, tcecini) < My.Computer.Screen.WorkingArea.Height * 9 / 10 Then
			Me.Top = GetPrivateProfileint("erreurstrans", "topn", 0, tcecini)
		Else
			Me.top = 0
		End If
		If GetPrivateProfileint("erreurstrans", "leftn", 0, tcecini) < My.Computer.Screen.WorkingArea.Width * 9 / 10 Then
			Me.left = GetPrivateProfileint("erreurstrans", "leftn", 0, tcecini)
		Else
			Me.left = 0
		End If
		
		Me.listeerreur.BackColor = Formsoin.t1(0).BackColor

		' Reload polling interval in milliseconds, taken from the INI file with 1000 as the
		' default.
		Timer1.Interval = GetPrivateProfileint("erreurstrans", "timer", 1000, tcecini)
		' The end date defaults to today. A non-empty end date sends LoadErreur down the
		' range-filter branch.
		cdatefinErr.Text = Format(Now, "dd/MM/yyyy")
		' Columns must exist before LoadErreur adds rows. The flag set here is cleared by
		' LoadErreur, so the timer, enabled last, does not reload straight away.
		InitSelection()
		InitGrid()
		bSelectChange = - 1
		LoadErreur()
        PositionnerBoutons(0)
		Timer1.Enabled = True
		
	End Sub
	
	'UPGRADE_WARNING: Event Erreurs.Deactivate may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	'UPGRADE_WARNING: L'événement ErreursTrans.LostFocus peut se déclencher lorsque le formulaire est initialisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ErreursTrans_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.LostFocus
		oklirevitale = - 1
		oklirecps = - 1
	End Sub
	
	'UPGRADE_WARNING: L'événement ErreursTrans.Resize peut se déclencher lorsque le formulaire est initialisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ErreursTrans_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
	End Sub
	
	'UPGRADE_WARNING: Event Erreurs.Unload may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ErreursTrans_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Dim x As Integer
		' Geometry is saved only in the Normal state, so maximized or minimized bounds never
		' overwrite the stored size.
		If Me.WindowState = FormWindowState.Normal Then
			x = WritePrivateProfileString("erreurstrans", "widthn", Trim(Str(Me.Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "heightn", Trim(Str(Me.Height)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "topn", Trim(Str(Me.Top)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "leftn", Trim(Str(Me.left)), tcecini)
		End If
		
		' Saves the seven visible column widths under the colNwidthn keys that InitGrid reads
		' back. The hidden identifier column is not saved.
		If Me.listeerreur.Columns.Count <> 0 Then
			x = WritePrivateProfileString("erreurstrans", "col1widthn", Trim(Str(Me.listeerreur.Columns(0).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col2widthn", Trim(Str(Me.listeerreur.Columns(1).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col3widthn", Trim(Str(Me.listeerreur.Columns(2).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col4widthn", Trim(Str(Me.listeerreur.Columns(3).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col5widthn", Trim(Str(Me.listeerreur.Columns(4).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col6widthn", Trim(Str(Me.listeerreur.Columns(5).Width)), tcecini)
			x = WritePrivateProfileString("erreurstrans", "col7widthn", Trim(Str(Me.listeerreur.Columns(6).Width)), tcecini)
		End If
		' Errors while closing the recordset are ignored.
		On Error Resume Next
		If Not rsListeErreur Is Nothing Then
			rsListeErreur.Close()
			'UPGRADE_NOTE: Object rsListeErreur may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			rsListeErreur = Nothing
		End If
		
	End Sub
	
	Sub InitGrid()
		' With Resume Next, a failing width read or assignment is skipped and the column keeps its
		' default width.
		On Error Resume Next
		
		
		listeerreur.Columns.Clear()
		
		listeerreur.Columns.Add("Column0", "N°Lot[Fact]")
		listeerreur.Columns.Add("Column1", "Date erreur")
		listeerreur.Columns.Add("Column2", "Erreur")
		listeerreur.Columns.Add("Column3", "Corrigée")
		listeerreur.Columns.Add("Column4", "Date correction")
		listeerreur.Columns.Add("Column5", "Remarques")
		listeerreur.Columns.Add("Column6", "Signalée le")
		listeerreur.Columns.Add("Column7", "ident")
		
        ' Reads the width from the colNwidthn key. When that key is missing, the colNwidth key is
        ' divided by 15 instead, so the default 825 gives 55.
        Me.listeerreur.Columns(0).Width = (GetPrivateProfileint("erreurstrans", "col1widthn", GetPrivateProfileint("erreurstrans", "col1width", 825, tcecini) / 15, tcecini))
		Me.listeerreur.Columns(1).Width = (GetPrivateProfileint("erreurstrans", "col2widthn", GetPrivateProfileint("erreurstrans", "col2width", 885, tcecini) / 15, tcecini))
		Me.listeerreur.Columns(2).Width = (GetPrivateProfileint("erreurstrans", "col3widthn", GetPrivateProfileint("erreurstrans", "col3width", 1905, tcecini) / 15, tcecini))
        Me.listeerreur.Columns(3).Width = (GetPrivateProfileint("erreurstrans", "col4widthn", GetPrivateProfileint("erreurstrans", "col4width", 675, tcecini) / 15, tcecini))
		Me.listeerreur.Columns(4).Width = (GetPrivateProfileint("erreurstrans", "col5widthn", GetPrivateProfileint("erreurstrans", "col5width", 885, tcecini) / 15, tcecini))
		Me.listeerreur.Columns(5).Width = (GetPrivateProfileint("erreurstrans", "col6widthn", GetPrivateProfileint("erreurstrans", "col6width", 3645, tcecini) / 15, tcecini))
		Me.listeerreur.Columns(6).Width = (GetPrivateProfileint("erreurstrans", "col7widthn", GetPrivateProfileint("erreurstrans", "col7width", 885, tcecini) / 15, tcecini))
		' The hidden column stores ERSP_IDENT, which bARL_Click and PositionnerBoutons use to find
		' the matching record.
		Me.listeerreur.Columns(7).Width = 5
		Me.listeerreur.Columns(7).Visible = False
		
	End Sub
	
	Sub InitSelection()
	End Sub
	
	
    ''' <summary>
    ''' Rebuilds the grid and reopens rsListeErreur from the current filter controls, then sets the
    ''' title and clears the reload flag.
    ''' </summary>
    Public Sub LoadErreur()
		Dim noenr As Short
        Dim CHEMINerr As String = ""
        Dim Filtres As String
		
		'Mise a jour du contenu de la grille
		listeerreur.Rows.Clear()
		
		Filtres = "SELECT DISTINCTROW ERREURS_RSP.* From ERREURS_RSP "
		
		
		If CKNCORN.CheckState = 1 Then
			' CHEMINerr accumulates AND-joined conditions through AddWhereClause.
			CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_CORRIGEE=0)")
		End If
		
		' With no end date and a start text that is not yet a full date, the partial text is used
		' as a LIKE prefix, Jet's * being the wildcard. Otherwise each valid date becomes a bound.
		If cdatefinErr.Text = "" And Not IsDate(cDateErr.Text) Then
			If Len(cDateErr.Text) > 0 Then
				CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_DATE_RSP like '" & PrepareForSQL(cDateErr.Text) & "*')")
			End If
		Else
			If Len(cDateErr.Text) > 0 And IsDate(cDateErr.Text) Then
				' A start of day D becomes "> D-1" and an end of day E becomes "< E+1". The
				' mm/dd/yyyy format suits Jet's #…# date literals.
				CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_DATE_RSP > #" & PrepareForSQL(VB6.Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, CDate(cDateErr.Text)), "mm/dd/yyyy")) & "#)")
			End If
			If Len(cdatefinErr.Text) > 0 And IsDate(cdatefinErr.Text) Then
				CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_DATE_RSP < #" & PrepareForSQL(VB6.Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(cdatefinErr.Text)), "mm/dd/yyyy")) & "#)")
			End If
		End If
		
		If Len(cFSE.Text) > 0 Then
			' The FSE filter is a prefix match, so "12" matches 12, 123 and 1290.
			CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_NO_FSE like '" & PrepareForSQL(cFSE.Text) & "*')")
		End If
		
		If Len(cLot.Text) > 0 Then
            ' Exact lot match, on the internal lot alone or on either the internal or the
            ' transmitted lot.
            If NoLotInterneUniquement = True Then
                CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_NO_LOT = '" & PrepareForSQL(cLot.Text) & "')")
            Else
                CHEMINerr = AddWhereClause(CHEMINerr, "AND", "(ERREURS_RSP.ERSP_NO_LOT = '" & PrepareForSQL(cLot.Text) & "' or ERREURS_RSP.ERSP_NO_LOT_TRANS = '" & PrepareForSQL(cLot.Text) & "')")
            End If
		End If
		
		' AddWhereClause is called once more with DBNull arguments before the accumulated clause
		' is used.
		CHEMINerr = AddWhereClause(CHEMINerr, DBNull.Value, DBNull.Value)
		If Len(CHEMINerr) > 0 Then
			Filtres = Filtres & " WHERE " & CHEMINerr
		End If
		
		' Newest errors come first, and ties are ordered by FSE number.
		Filtres = Filtres & " ORDER BY ERREURS_RSP.ERSP_DATE_RSP DESC , ERREURS_RSP.ERSP_NO_FSE "
		
		' The previous recordset is closed before being replaced. The dynaset is updatable, which
		' Command1_Click's Edit/Update relies on.
		If Not rsListeErreur Is Nothing Then rsListeErreur.Close()
		rsListeErreur = base_envoi.OpenRecordset(Filtres, DAO.RecordsetTypeEnum.dbOpenDynaset)
		
		
		noenr = 0
		' The bulk-correction button needs both rows and the uncorrected-only filter.
		If rsListeErreur.EOF Or CKNCORN.CheckState = 0 Then
			Command1.Enabled = False
		Else
			Command1.Enabled = True
		End If
		
		' noenr is the grid row index and advances in step with the recordset, so row n shows the
		' nth record.
		Do Until rsListeErreur.EOF
			listeerreur.Rows.Add()
			' When lot, transmitted lot and FSE all give "?", column 0 is labelled from the first
			' three letters of the file name, matched case-insensitively under Option Compare
			' Text. Otherwise the label reads "lot/lottrans [fse]", so lot 12, transmitted lot 0
			' and FSE 345 give "12/? [345]".
			If PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) = "?" And PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) = "?" And PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) = "?" Then
				Select Case Strings.Left(rsListeErreur.Fields("ERSP_NOM_FICHIER").Value, 3)
					Case "FIC"
						listeerreur.Rows(noenr).Cells(0).Value = "(Fichier)"
					Case "MES"
						listeerreur.Rows(noenr).Cells(0).Value = "(Message)"
					Case "VIR"
						listeerreur.Rows(noenr).Cells(0).Value = "(Virus)"
					Case "ARP"
						listeerreur.Rows(noenr).Cells(0).Value = "(ARL provisoire)"
					Case "XXX"
						listeerreur.Rows(noenr).Cells(0).Value = "(Service?)"
					Case Else
						listeerreur.Rows(noenr).Cells(0).Value = PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) & "/" & PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) & " [" & PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) & "]"
				End Select
			Else
				listeerreur.Rows(noenr).Cells(0).Value = PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) & "/" & PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) & " [" & PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) & "]"
			End If
			
			If Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_RSP").Value) Then
				listeerreur.Rows(noenr).Cells(1).Value = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_RSP"))
			End If
			
			If Not IsDBNull(rsListeErreur.Fields("ERSP_LIBELLE").Value) Then
				listeerreur.Rows(noenr).Cells(2).Value = NullDonneVide(rsListeErreur.Fields("ERSP_LIBELLE"))
			End If
			
			' Any true ERSP_CORRIGEE value shows "Oui", and anything else shows "Non".
			If rsListeErreur.Fields("ERSP_CORRIGEE").Value Then
				listeerreur.Rows(noenr).Cells(3).Value = ("Oui")
			Else
				listeerreur.Rows(noenr).Cells(3).Value = ("Non")
			End If
			
			If Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_CORR").Value) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object rsListeErreur().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				listeerreur.Rows(noenr).Cells(4).Value = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_CORR"))
			End If
			
			
			If Not IsDBNull(rsListeErreur.Fields("ERSP_REMARQUES").Value) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object rsListeErreur().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				listeerreur.Rows(noenr).Cells(5).Value = NullDonneVide(rsListeErreur.Fields("ERSP_REMARQUES"))
			End If
			
			
			If Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_SIGN").Value) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object rsListeErreur().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				listeerreur.Rows(noenr).Cells(6).Value = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_SIGN"))
			End If
			
			
			listeerreur.Rows(noenr).Cells(7).Value = rsListeErreur.Fields("ERSP_IDENT").Value
			
			rsListeErreur.MoveNext()
			noenr = noenr + 1
		Loop 
		
		' The loop has visited every record, so the DAO dynaset's RecordCount holds the full count
		' here. When there are rows, the first one is selected.
		If rsListeErreur.RecordCount = 0 Then
			Me.Text = "Aucune erreur de traitement"
		Else
			listeerreur.Rows(0).Selected = True
            Me.Text = "Erreurs de traitement [" & rsListeErreur.RecordCount & " erreur(s)]"
		End If
		
		bSelectChange = 0
	End Sub
	
    ''' <summary>
    ''' Enables the ARL and correction buttons only when the recordset has records. A nonzero
    ''' argument also moves the recordset to the selected grid row. Any error, for example when no
    ''' row is selected, disables both buttons.
    ''' </summary>
    Public Sub PositionnerBoutons(ByRef bClickOnListe As Short)
		Dim lngNoEnr As Short
		On Error GoTo PBerr
		
		'Positionner les boutons
		If rsListeErreur.EOF And rsListeErreur.BOF Then GoTo PBerr
		bARL.Enabled = True
		bCorrection.Enabled = True
		
		' Retrouver l'enregistrement correspondant
		If bClickOnListe Then
			lngNoEnr = Me.listeerreur.SelectedRows(0).Index
			If rsListeErreur.EOF And rsListeErreur.BOF Then
				GoTo PBerr
			End If
			rsListeErreur.FindFirst("ERSP_IDENT = " & Me.listeerreur.Rows(lngNoEnr).Cells(7).Value)
		End If
		Exit Sub
PBerr: 
		bARL.Enabled = False
		bCorrection.Enabled = False
		Exit Sub
	End Sub
	
	'UPGRADE_WARNING: Event Timer1.Tick may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		' Reloads only when a filter change is pending, with a wait cursor during the query. The
		' buttons are then refreshed and the flag cleared.
		If bSelectChange Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadErreur()
			Me.Cursor = System.Windows.Forms.Cursors.Default
            PositionnerBoutons(0)
			bSelectChange = 0
		End If
	End Sub
	
	''' <summary>
	''' Returns the raw field value when NullDonneZero gives a string or a nonzero value. It returns
	''' "?" when that result equals 0.
	''' </summary>
	Function PointInterro(ByVal p As Object) As String
		If TypeOf NullDonneZero(p) Is String Then
			PointInterro = p.value
		ElseIf NullDonneZero(p) = 0 Then 
			PointInterro = "?"
		Else
			PointInterro = p.value
		End If
	End Function
	
	
	Private Sub listeerreur_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub
	
	Private Sub Listeerreur_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Listeerreur.CellMouseClick
        ' A cell click moves the shared recordset to the clicked row's record and refreshes the
        ' buttons.
        PositionnerBoutons(-1)
	End Sub
	
	
	Private Sub CKNCORN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CKNCORN.CheckedChanged
		
	End Sub
	
	Private Sub Listeerreur_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Listeerreur.CellMouseDoubleClick
		' A RowIndex of -1 is a header double-click and is ignored. Otherwise the correction
		' dialog opens only if positioning on the row succeeded.
		If e.RowIndex = -1 Then Exit Sub
		
        PositionnerBoutons(-1)
		If bCorrection.Enabled Then
			ErreurCorrection.erreurstrans = Me
			ErreurCorrection.ShowDialog()
			ErreurCorrection = Nothing
		End If
	End Sub
	
	Private Sub Listeerreur_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listeerreur.CellContentClick
		
	End Sub
	
	Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
		
	End Sub
End Class
