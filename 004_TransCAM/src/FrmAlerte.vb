' Shows a weekly news page in an embedded browser unless the user has opted out or has already
' seen this week's page. Both of those states are kept in the actualites section of the tcecini
' profile file. A caller runs navigate, which either arms Timerunload to close the form or loads a
' page named from the year and week number. WebBrowser1_Navigated then decides whether to show the
' form and restores its saved position and size, which are stored in twips.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports TransCAM_Library
Imports Teleservices.ImprimanteUtil

Friend Class frmalerte
	Inherits System.Windows.Forms.Form
	
	Private montrer_comme_dialog As Boolean
	
	Private Sub Timer1_Timer()
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim semaine As Integer
		Dim valeur As Integer
		
		Dim MonDateInfo As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
		Dim MonCalendrier As System.Globalization.Calendar = CType(MonDateInfo.Calendar, System.Globalization.Calendar)
		' This week rule, with weeks starting on Sunday, must match the one in navigate, because
		' the stored value is compared against the value navigate computes.
		semaine = MonCalendrier.GetWeekOfYear(Now, System.Globalization.CalendarWeekRule.FirstDay, System.DayOfWeek.Sunday)
		
		'Fermeture de ce dialogue et écriture sur l'ini
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Stores the year followed by a two-digit week, so week 7 becomes the four-digit year
			' then "07". The resulting six-digit number grows with every later week and year.
			valeur = WritePrivateProfileString("actualites", "dejavu", Now.ToString("yyyy") & semaine.ToString("00"), tcecini)
		End If
		If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Once aucune is 1, navigate never shows the page again, and nothing in this form
			' resets it.
			valeur = WritePrivateProfileString("actualites", "aucune", "1", tcecini)
		End If
		Me.Close()
	End Sub
	
	Public Sub navigate(ByVal show_dialog As Boolean)
		Dim semaine As Integer
		Dim fichier As String
		
		Dim MonDateInfo As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
		Dim MonCalendrier As System.Globalization.Calendar = CType(MonDateInfo.Calendar, System.Globalization.Calendar)
		semaine = MonCalendrier.GetWeekOfYear(Now, System.Globalization.CalendarWeekRule.FirstDay, System.DayOfWeek.Sunday)
		
		' Both skip paths disable the display timer and enable Timerunload, whose tick closes the
		' form without any navigation.
		If GetPrivateProfileInt("actualites", "aucune", 0, tcecini) = 1 Then
			Me.Timeraffichage.Enabled = False
			Me.Timerunload.Enabled = True
		Else
			' Compares yyyyww values numerically, so a dejavu equal to this week or later means
			' the page was already dismissed. An absent key reads as 0 and never matches.
			If GetPrivateProfileInt("actualites", "dejavu", 0, tcecini) >= Val(Now.ToString("yyyy") & semaine.ToString("00")) Then
				Me.Timeraffichage.Enabled = False
				Me.Timerunload.Enabled = True
				Exit Sub
			End If
			montrer_comme_dialog = show_dialog
			Me.WebBrowser1.Visible = True
			fichier = "www.actualites.example/" & Now.ToString("yyyy") & semaine.ToString("00") & ".htm"
			Me.WebBrowser1.Navigate(fichier)
		End If
	End Sub
	
	Private Sub frmalerte_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub
	
	Private Sub frmalerte_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		If Me.WebBrowser1.Visible Then
			' All layout is in twips: the form is at least 5000 wide, the browser leaves 1000
			' below and 400 beside it, and the controls sit 500 above the bottom edge.
			If _PixelsToTwipsX(Me.Width) < 5000 Then
				Me.Width = _TwipsToPixelsX(5000)
			End If
			Me.WebBrowser1.Height = _TwipsToPixelsY(_PixelsToTwipsY(Me.Height) - 1000)
			Me.WebBrowser1.Width = _TwipsToPixelsX(_PixelsToTwipsX(Me.Width) - 400)
			Me.Check1.Top = _TwipsToPixelsY(_PixelsToTwipsY(Me.Height) - _PixelsToTwipsY(Me.Check1.Height) - 500)
			Me.Check2.Top = Me.Check1.Top
			Me.Command1.Top = Me.Check1.Top
		End If
	End Sub
	
	Private Sub frmalerte_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim valeur As String
		Dim res As Integer
		
		' Bounds are saved only for a normal window, so a minimized or maximized form leaves the
		' earlier geometry in the file.
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			valeur = Trim(Str(_PixelsToTwipsX(Me.Width)))
			res = WritePrivateProfileString("actualites", "width", valeur, tcecini)
			valeur = Trim(Str(_PixelsToTwipsY(Me.Height)))
			res = WritePrivateProfileString("actualites", "height", valeur, tcecini)
			valeur = Trim(Str(_PixelsToTwipsY(Me.Top)))
			res = WritePrivateProfileString("actualites", "top", valeur, tcecini)
			valeur = Trim(Str(_PixelsToTwipsX(Me.Left)))
			res = WritePrivateProfileString("actualites", "left", valeur, tcecini)
		End If
	End Sub
	
	Private Sub Timerunload_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerunload.Tick
		Me.Close()
	End Sub
	
	Private Sub WebBrowser1_FileDownload(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.FileDownload
	End Sub
	
	Private Sub WebBrowser1_Navigated(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
		Dim ChaineWeb As String
		ChaineWeb = eventArgs.Url.ToString
		
		' Missing pages are detected by text in the loaded document, and any of these phrases
		' closes the form instead of showing it.
		If (InStr(Me.WebBrowser1.DocumentText, "404 Not Found", CompareMethod.Text) <> 0) Or _
				(InStr(Me.WebBrowser1.DocumentText, "404 Non trouvé", CompareMethod.Text) <> 0) Or _
				 (InStr(Me.WebBrowser1.DocumentText, "Nous ne pouvons pas atteindre cette page", CompareMethod.Text) <> 0) Then
			Me.Close()
		Else
			Me.Visible = True
			Me.Show()
			' These keys differ in case from the ones written on close, which the Windows profile
			' functions treat as the same key. The defaults give a 4635 by 2175 twip window at
			' position 0,0.
			Me.Left = _TwipsToPixelsX(GetPrivateProfileInt("actualites", "Left", 0, tcecini))
			Me.Top = _TwipsToPixelsY(GetPrivateProfileInt("actualites", "Top", 0, tcecini))
			Me.Width = _TwipsToPixelsX(GetPrivateProfileInt("actualites", "Width", 4635, tcecini))
			Me.Height = _TwipsToPixelsY(GetPrivateProfileInt("actualites", "height", 2175, tcecini))
			Me.WebBrowser1.Visible = True
		End If
	End Sub
	
	Private Sub WebBrowser1_NavigateError(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
		' note: il ne detecte pas les adresses mal orthograffiés
		' on a donc Webbrowser.document.content = true
		' donc le formulaire est comme si de rien n'était
		' il faut traiter l'absence de page différement
		If StatusCode = 404 Then Me.Close()
	End Sub
	
	Private Sub WebBrowser1_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser1.NewWindow
		' Any attempt by the page to open a new window sets this shared flag and closes the form.
		structures_publiques_librairie.coderetourne = True
		Me.Close()
	End Sub
End Class
