Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Whether the patients are managed in Clinadent: patientClinadent is read by the care sheet.
''' </summary>
Friend Class GestionDesPatientsClinadent
	Inherits System.Windows.Forms.Form
	Public Shared patientClinadent As Boolean

	''' <summary>
	''' The Clinadent patient the care sheet is made for.
	''' </summary>
	Public Structure infosPatientClinadent
		Dim identifiant As Integer
		Dim nom As String
		' The patient's doctor in Clinadent: his practitioner row gives the sheet's practitioner
		' and the Ag2035 options.
		Dim nomMedecin As String
		Dim prenomMedecin As String
	End Structure
	Public Shared infosPatientCourantClinadent As infosPatientClinadent

	''' <summary>
	''' Once its sheet is saved, the patient is no longer the one the care sheet is made for.
	''' </summary>
	Public Shared Sub supprimerPatient(ByVal identifiant As Integer)
		If infosPatientCourantClinadent.identifiant = identifiant Then infosPatientCourantClinadent = New infosPatientClinadent
	End Sub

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
