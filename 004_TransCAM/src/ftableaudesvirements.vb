Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The bank transfers screen.
''' </summary>
Friend Class ftableaudesvirements
	Inherits System.Windows.Forms.Form

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
