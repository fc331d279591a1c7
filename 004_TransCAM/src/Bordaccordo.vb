Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The prior-approval slip. motifa is the reason chosen in frmmotifordo (three characters).
''' </summary>
Friend Class Bordaccordo
	Inherits System.Windows.Forms.Form
	Public motifa As String = ""

	Private Sub cmdMotif_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMotif.Click
		frmmotifordo.ShowDialog()
		frmmotifordo = Nothing
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
