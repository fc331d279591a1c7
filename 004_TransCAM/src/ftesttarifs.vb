Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The tariff test screen.
''' </summary>
Friend Class ftesttarifs
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Clicking cmdFermer closes this form, and the handler does nothing else before closing it.
	''' </summary>
	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
