Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The patient signs with the mouse or the signature pad; Valider leaves the signature in bmp,
''' Annuler leaves bmp empty (Nothing).
''' </summary>
Friend Class SignaturePatient
	Inherits System.Windows.Forms.Form
	Public bmp As Bitmap

	Private Sub cmdEffacer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEffacer.Click
		Signature1.effacer()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		bmp = Signature1.bmp
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		bmp = Nothing
		Me.Close()
	End Sub

	Private Sub SignaturePatient_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Signature1.close()
	End Sub
End Class
