' Shows a shared log window, appends messages to it, and can pause the caller until the user
' acknowledges them. The window's position and size come from an INI section named after the
' calling application plus "fenlog", and are saved back to it on each acknowledgement. Two shared
' flags link the static entry point to the form's event handlers: closing the form clears the
' shown flag, and the button sets the acknowledged flag. Calling with affichage False closes the
' window.
Option Strict Off
Option Explicit On

Friend Class fenetrelog
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' True while the default form instance is open; cleared by both the hide path and FormClosing.
	''' </summary>
	Private Shared logfenaffichee As Boolean
	''' <summary>
	''' Set only by Command1; reset after every call so each acknowledgement is waited for anew.
	''' </summary>
	Private Shared logfenvalide As Boolean

	Public Shared Sub logfenetre(ByRef captionfenetre As String, ByRef message As String, ByRef appliappelante As String, ByRef affichage As Boolean, ByRef validation As Boolean, ByRef inifile As String)
		Dim Value As Integer
		If affichage = True Then
			If logfenaffichee = True Then
			Else
                'Create the window
                My.Forms.fenetrelog.Text = captionfenetre
                My.Forms.fenetrelog.Left = DeclareCS32.GetPrivateProfileInt(appliappelante & "fenlog", "leftn", 0, inifile)
				' Only offsets past the screen's right edge are reset, e.g. a stored 2500 on a
				' 1920-wide screen becomes 0.
				If My.Forms.fenetrelog.Left > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                    My.Forms.fenetrelog.Left = 0
				End If
                My.Forms.fenetrelog.Top = DeclareCS32.GetPrivateProfileInt(appliappelante & "fenlog", "topn", 0, inifile)
                If My.Forms.fenetrelog.Top > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                    My.Forms.fenetrelog.Top = 0
				End If
                ' 280 and 533 apply when the INI has no such key.
                My.Forms.fenetrelog.Height = DeclareCS32.GetPrivateProfileInt(appliappelante & "fenlog", "heightn", 280, inifile)
                My.Forms.fenetrelog.Width = DeclareCS32.GetPrivateProfileInt(appliappelante & "fenlog", "widthn", 533, inifile)
                My.Forms.fenetrelog.Show()
				logfenaffichee = True
			End If
            ' Text accumulates for as long as the form stays open.
            My.Forms.fenetrelog.Text1.Text = My.Forms.fenetrelog.Text1.Text & message & vbCrLf
            My.Forms.fenetrelog.Text1.SelectionStart = Len(My.Forms.fenetrelog.Text1.Text)
            My.Forms.fenetrelog.Text1.ScrollToCaret()
			System.Windows.Forms.Application.DoEvents()
			'quelque fois le premier echangeoublie de metre a jour la fenetre
            System.Windows.Forms.Application.DoEvents()
			If validation = True Then
                ' Str puts a leading space before non-negative numbers, so Trim is needed before
                ' writing.
                Value = DeclareCS32.WritePrivateProfileString(appliappelante & "fenlog", "leftn", Trim(Str(My.Forms.fenetrelog.Left)), inifile)
                Value = DeclareCS32.WritePrivateProfileString(appliappelante & "fenlog", "Topn", Trim(Str(My.Forms.fenetrelog.Top)), inifile)
                Value = DeclareCS32.WritePrivateProfileString(appliappelante & "fenlog", "Heightn", Trim(Str(My.Forms.fenetrelog.Height)), inifile)
                Value = DeclareCS32.WritePrivateProfileString(appliappelante & "fenlog", "Widthn", Trim(Str(My.Forms.fenetrelog.Width)), inifile)
                My.Forms.fenetrelog.Command1.Visible = True
				' DoEvents lets the click or the closing handler change a flag; closing the window
				' also ends the wait.
				Do While ((logfenvalide = False) And (logfenaffichee = True))
                    System.Windows.Forms.Application.DoEvents()
				Loop 
				logfenvalide = False
			Else
				' A call without validation also clears the flag.
				logfenvalide = False
			End If
		Else
			If logfenaffichee = True Then
                ' Close also raises FormClosing, which clears the same flag.
                My.Forms.fenetrelog.Close()
				logfenaffichee = False
			End If
		End If
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        logfenvalide = True
    End Sub


    Private Sub fenetrelog_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        logfenaffichee = False
        ' Cancel is written back unchanged, so closing is never refused.
        eventArgs.Cancel = Cancel
    End Sub

End Class
