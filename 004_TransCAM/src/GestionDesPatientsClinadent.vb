Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Whether the patients are managed in Clinadent: patientClinadent is read by the care sheet.
''' </summary>
Friend Class GestionDesPatientsClinadent
	Inherits System.Windows.Forms.Form
	Public Shared patientClinadent As Boolean

	Private Sub GestionDesPatientsClinadent_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		chkClinadent.Checked = patientClinadent
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		patientClinadent = chkClinadent.Checked
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
