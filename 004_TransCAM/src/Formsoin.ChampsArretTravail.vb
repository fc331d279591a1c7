Option Compare Text
Option Strict Off
Option Explicit On

Imports Teleservices.ImprimanteUtil
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library

Partial Friend Class Formsoin

	' The t fields: t(2) the patient's name, t(3) the first name, t(4) the number of days of
	' work stoppage, t(5) its end date (afffds fills t(4) and t(5) from facfse.ident).

	Private Sub t_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles t.KeyPress
		Dim Index As Short = t.GetIndex(eventSender)
		Select Case Index
			Case 2, 3
				eventArgs.KeyChar = UCase(eventArgs.KeyChar)
			Case 4
				' A number of days: digits only.
				If Not Char.IsDigit(eventArgs.KeyChar) And Not Char.IsControl(eventArgs.KeyChar) Then
					eventArgs.Handled = True
				End If
			Case 5
				' A date, changed with + and - as the sheet's other dates.
				Call conv_keyascii(eventArgs)
				eventSender.Text = trtpmdate(eventSender, eventArgs)
		End Select
	End Sub

	Private Sub t_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles t.Leave
		Dim Index As Short = t.GetIndex(eventSender)
		Select Case Index
			Case 4
				facfse.ident.atnbjours = Trim(t(4).Text)
			Case 5
				' Text that is not a date leaves the end date as it was and is shown in red.
				If t(5).Text = "" Or IsDate(t(5).Text) Then
					facfse.ident.atdatefin = t(5).Text
					t(5).ForeColor = ColorTranslator.FromOle(vbWindowText)
				Else
					t(5).ForeColor = ColorTranslator.FromOle(vbRed)
				End If
		End Select
	End Sub

	Private Sub t_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles t.MouseDown
		Dim Index As Short = t.GetIndex(eventSender)
		' A right click on the end date opens the calendar, as on the sheet's other dates.
		If Index = 5 And eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			t(5).Enabled = False
			t(5).Enabled = True
			Call AfficherMiniCal(t(5), CInt(_PixelsToTwipsY(t(5).Top) + _PixelsToTwipsY(SSPanel12.Top) + _PixelsToTwipsY(SSPanelverso.Top) + 1000), CInt(_PixelsToTwipsX(t(5).Left) + _PixelsToTwipsX(SSPanel12.Left) + _PixelsToTwipsX(SSPanelverso.Left) - 4500), 0, 0)
		End If
	End Sub

	' The two faces of the sheet.

	Private Sub btrecto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btrecto.Click
		btrectoclick()
	End Sub

	Private Sub btverso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btverso.Click
		btversoclick()
	End Sub
End Class
