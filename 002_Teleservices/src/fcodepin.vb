' Dialog that collects a numeric PIN and passes it to ServiceCommon.lireCartePS_CodePin, leaving
' the outcome in the shared flags lectureOK and annuleCPS. The caller reads these flags after the
' form closes. Validate stays disabled until enough digits are typed, and Cancel sets both flags
' without any reading. A separate button opens a terms document externally.
Option Compare Text
Option Strict Off
Option Explicit On
Public Class fcodepin
	Inherits System.Windows.Forms.Form
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim MDPCarte As String = ""
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Blank or whitespace-only text sends Nothing instead of the typed string to the reading
        ' call.
        If Trim(Text1.Text) = "" Then
            MDPCarte = Nothing
        Else
            MDPCarte = Text1.Text
        End If
        lectureOK = ServiceCommon.lireCartePS_CodePin(MDPCarte)
        ' annuleCPS is cleared only on success. On failure it keeps whatever value it had before
        ' the dialog opened.
        If lectureOK = True Then
            annuleCPS = False
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.Close()
    End Sub

	Private Sub Command1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Command1.MouseMove
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		If Me.Cursor <> System.Windows.Forms.Cursors.Arrow Then Me.Cursor = System.Windows.Forms.Cursors.Arrow
	End Sub
	
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        lectureOK = False
        annuleCPS = True
        Me.Close()
    End Sub

    Private Sub fcodepin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The form disposes itself on close, so each use needs a new instance.
        Me.Dispose()
    End Sub

    Private Sub fcodepin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Validate stays off until TextChanged sees at least four characters.
        Command1.Enabled = False
        Label3.Text = Now.ToString("dddd dd MMMM yyyy")
        btCGU_PSC.Visible = True
    End Sub

    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        ' For example, "123" keeps Validate disabled, while "1234" enables it.
        If Len(Text1.Text) > 3 Then
            Command1.Enabled = True
        Else
            Command1.Enabled = False
        End If
    End Sub

	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Keys.D0 to Keys.D9 equal the codes of '0' to '9' (48–57), and Keys.Back is 8. Any other
		' key beeps and is rejected.
		If (KeyAscii > System.Windows.Forms.Keys.D9 Or KeyAscii < System.Windows.Forms.Keys.D0) And KeyAscii <> System.Windows.Forms.Keys.Back Then
			Beep()
			KeyAscii = 0
		End If
		' A key zeroed above becomes Chr(0) with Handled set, so the TextBox inserts nothing.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Text1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Text1.MouseMove
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		If Me.Cursor <> System.Windows.Forms.Cursors.Arrow Then Me.Cursor = System.Windows.Forms.Cursors.Arrow
	End Sub

    Private Sub btCGU_PSC_Click(sender As Object, e As EventArgs) Handles btCGU_PSC.Click
        ' Any exception from starting the process is caught and ignored, so a failure to open the
        ' document shows no message.
        Try
            Dim newProcess As New System.Diagnostics.Process
            newProcess.StartInfo.FileName = "https://industriels.esante.gouv.fr/sites/default/files/media/document/202109_CGU_ProSanteConnect_FS.pdf"
            newProcess.StartInfo.Arguments = ""
            newProcess.EnableRaisingEvents = False
            newProcess.Start()
        Catch ex As Exception
        End Try
    End Sub
End Class
