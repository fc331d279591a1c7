' Window for following third-party payments still to be received. On load it restores its size and
' position from the ini file in tcecini, builds the grid and the practitioner list, then restarts
' Timer1. On close it writes back its bounds and the column widths of four grids. The buttons
' close the window, print the grid (selection or all rows) or export it as tab-separated text.
' Double-clicking a row opens the acts of the FSE number read from its second cell.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports impgrid
Imports DAO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Friend Class ftableausuivitierspayants
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents cNoFSE As System.Windows.Forms.TextBox
	Public WithEvents cNoLot As System.Windows.Forms.TextBox
	Public WithEvents cPatient As System.Windows.Forms.TextBox
	Public WithEvents cNoSS As System.Windows.Forms.TextBox
	Public WithEvents cDateFSE As System.Windows.Forms.TextBox
	Public WithEvents comboPrat As System.Windows.Forms.ComboBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
#End Region

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		' imprimer le tableau de suivi
		ReDim Preserve tabsel(Listefs.RowCount)
		' The title contains the %date, %page and %totalpages tokens; export_selection prints only
		' what tabsel marks.
		Listefs.imprimergrille((New String() {"Suivi des Tiers payants à recevoir au : %date           page : %page / %totalpages"}), 60, 45, "Arial", 10, FisiGrille.Fisigrille.typeselectionexport.export_selection, tabsel)
	End Sub

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Dim texte As String
		texte = Listefs.Columns(1).HeaderText
		If Listefs.RowCount > 0 Then texte = Listefs.Rows(0).Cells(1).Value
		' Prints every row (export_tous), so no selection array is passed.
		Listefs.imprimergrille((New String() {"Suivi des Tiers payants à recevoir au : %date                                            page : %page / %totalpages", ""}), 60, 45, "Arial", 10, FisiGrille.Fisigrille.typeselectionexport.export_tous, Nothing)
	End Sub

	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		' exporter le tableau dans un fichier
		mi_nomfichierexport = My.Application.Info.DirectoryPath & "\suivitiers.txt"
		Listefs.exportergrille(mi_nomfichierexport, vbTab, False, FisiGrille.Fisigrille.typeselectionexport.export_tous, Nothing)
	End Sub

	Private Sub ftableausuivitierspayants_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Short
		' enchargement and bSelectChange are held for the whole setup and reset at the end of this
		' handler.
		enchargement = True
		' The DAO dbRefreshCache idle call makes the engine refresh its cache so the reads that
		' follow see current data.
		DAODBEngine_definst.Idle(IdleEnum.dbRefreshCache)
		Me.BackColor = Formsoin.Labpres(0).BackColor
		Me.Listefs.BackColor = Formsoin.Panelpai0.BackColor
		' "widthn" holds pixels; when it is absent, the older "width" key in twips is converted,
		' e.g. the default 7725 twips at 15 twips per pixel gives 515 pixels.
		Me.Width = GetPrivateProfileint("tableausuivitierspayants", "widthn", VB6.TwipsToPixelsX(GetPrivateProfileint("tableausuivitierspayants", "width", 7725, tcecini)), tcecini)
		Me.Height = GetPrivateProfileint("tableausuivitierspayants", "heightn", VB6.TwipsToPixelsY(GetPrivateProfileint("tableausuivitierspayants", "height", 6120, tcecini)), tcecini)
		Me.Top = GetPrivateProfileint("tableausuivitierspayants", "topn", 0, tcecini)
		Me.Left = GetPrivateProfileint("tableausuivitierspayants", "leftn", 0, tcecini)
		bSelectChange = False
		initgrid()
		LoadPraticien()
		' Eleven DoEvents passes let pending window messages run before the loading flags are
		' cleared.
		For i = 0 To 10
			System.Windows.Forms.Application.DoEvents()
		Next
		enchargement = False
		bSelectChange = True
		' Disabling then enabling restarts Timer1's interval from zero.
		Timer1.Enabled = False
		Timer1.Enabled = True
	End Sub

	Private Sub ftiers_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim i As Integer
		Dim nret As Integer
		' Bounds and widths are saved only in the Normal state, so a maximized or minimized size
		' is never stored.
		If (Me.WindowState = System.Windows.Forms.FormWindowState.Normal) Then
			nret = WritePrivateProfileString("tableausuivitierspayants", "widthn", Trim(Str(Me.Width)), tcecini)
			nret = WritePrivateProfileString("tableausuivitierspayants", "heightn", Trim(Str(Me.Height)), tcecini)
			nret = WritePrivateProfileString("tableausuivitierspayants", "topn", Trim(Str(Me.Top)), tcecini)
			nret = WritePrivateProfileString("tableausuivitierspayants", "leftn", Trim(Str(Me.Left)), tcecini)

			If Listefs.ColumnCount > 0 Then
				For i = 0 To Listefs.Columns.Count - 1
					' One key per column index, e.g. listefscolwidthn0, listefscolwidthn1; the
					' other grids use their own prefixes.
					nret = WritePrivateProfileString("tableausuivitierspayants", "listefscolwidthn" & i, CStr(Listefs.Columns(i).Width), tcecini)
				Next
			End If
			If Listereglements.ColumnCount > 0 Then
				For i = 0 To Listereglements.Columns.Count - 1
					nret = WritePrivateProfileString("tableausuivitierspayants", "listereglementscolwidthn" & i, CStr(Listereglements.Columns(i).Width), tcecini)
				Next
			End If
			If Nonaffectes.ColumnCount > 0 Then
				For i = 0 To Nonaffectes.Columns.Count - 1
					nret = WritePrivateProfileString("tableausuivitierspayants", "Nonaffectescolwidthn" & i, CStr(Nonaffectes.Columns(i).Width), tcecini)
				Next
			End If
			If Listerejets.ColumnCount > 0 Then
				For i = 0 To Listerejets.Columns.Count - 1
					nret = WritePrivateProfileString("tableausuivitierspayants", "Rejetscolwidthn" & i, CStr(Listerejets.Columns(i).Width), tcecini)
				Next
			End If
		End If
	End Sub

	Private Sub Gridreb_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellDoubleClick
		Dim texte As String
		Dim numfse As Long
		Dim nummois As String
		Dim numdois As Integer
		' A RowIndex of -1 is the header row, which holds no FSE number.
		If e.RowIndex = -1 Then Exit Sub
		texte = Listefs.Rows(e.RowIndex).Cells(1).Value
		numdois = InStr(texte, "/")
		' Exits when there is no slash (0) or it is the first character (1), so at least one
		' character precedes it.
		If numdois < 2 Then Exit Sub
		numfse = 0
		nummois = VB.Left(texte, numdois - 1)
		' Example: "123T/…" has the slash at 5, giving "123T"; the trailing T is dropped, leaving
		' "123" and numfse 123.
		If Mid(nummois, Len(nummois), 1) = "T" Then
			nummois = VB.Left(nummois, Len(nummois) - 1)
		End If
		If numdois > 1 Then
			numfse = Val(nummois)
		End If
		' Both checks are needed: Val returns 0 or a partial number for text that is not wholly
		' numeric.
		If IsNumeric(nummois) And numfse > 0 Then
			Call VisualiserActes(numfse, False)
		End If
	End Sub

	Private Sub Gridreb_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Listefs.Resize
	End Sub

End Class
