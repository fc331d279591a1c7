Option Strict Off
Option Explicit On
Imports Teleservices.ImprimanteUtil

Module mMiniCal
	''' <summary>
	''' Opens the calendar over D_Control; the date picked is written into it. The place is given
	''' in twips, from the main window (haut, gauche), or from the screen (hautEcran, gaucheEcran)
	''' when the first two are 0.
	''' </summary>
	Public Sub AfficherMiniCal(ByVal D_Control As System.Windows.Forms.Control, ByVal haut As Integer, ByVal gauche As Integer, ByVal hautEcran As Integer, ByVal gaucheEcran As Integer)
		Dim f As New minical
		f.D_Control = D_Control
		f.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		If haut <> 0 Or gauche <> 0 Then
			f.Top = frmMain.fMainForm.Top + CInt(_TwipsToPixelsY(haut))
			f.Left = frmMain.fMainForm.Left + CInt(_TwipsToPixelsX(gauche))
		Else
			f.Top = CInt(_TwipsToPixelsY(hautEcran))
			f.Left = CInt(_TwipsToPixelsX(gaucheEcran))
		End If
		If f.Top < 0 Then f.Top = 0
		If f.Left < 0 Then f.Left = 0
		f.RefreshCalendar()
		f.ShowDialog()
		f = Nothing
	End Sub
End Module
