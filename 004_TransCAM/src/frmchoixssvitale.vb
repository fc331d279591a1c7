Option Strict Off
Option Explicit On
''' <summary>
''' Asked when a sheet is made without the patient's card or the practitioner's: the care sheet
''' reads the answer in repssvitale, 6 for a sheet without Vitale, 7 for a sheet left unvalidated.
''' Closed otherwise, repssvitale keeps the value the sheet gave it.
''' </summary>
Friend Class frmchoixssvitale
	Inherits System.Windows.Forms.Form

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If Option1.Checked Then repssvitale = 6 Else repssvitale = 7
		Me.Close()
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
End Class
