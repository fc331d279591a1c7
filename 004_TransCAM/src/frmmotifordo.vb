' Dialog for picking a reason code: loading fills the list and shows the current motif, OK stores
' the chosen code in Bordaccordo.motifa, and Command1 closes without storing.
Option Strict Off
Option Explicit On
Friend Class frmmotifordo
	Inherits System.Windows.Forms.Form
	Public nofse As String
	Public motif As String
	
	Private Sub cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        ' Keeps the first three characters, uppercased, so "AP - Accord préalable" gives "AP " and
        ' "    - Aucun" gives three spaces.
        Bordaccordo.motifa = UCase(Microsoft.VisualBasic.Left(Combo1.Text, 3))
		Me.Close()
	End Sub
	
	
	''' <summary>
	''' Leaves Bordaccordo.motifa unchanged.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
	
	Private Sub frmmotifordo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Combo1.Items.Clear()
		Combo1.Items.Add("    - Aucun")
		Combo1.Items.Add("AP - Accord préalable")
		Combo1.Items.Add("PFR - Paiement fractionné")
        Combo1.Text = motif
    End Sub
End Class
