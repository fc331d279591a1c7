Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Says that the support period has ended, or is ending, and offers to extend it through
''' prolongationAssistanceAdresse.
''' </summary>
Friend Class prolongationAssistanceExpiree
	Inherits System.Windows.Forms.Form

	Private Sub prolongationAssistanceExpiree_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lblmessage.Text = "Votre contrat d'assistance arrive à échéance ou a expiré." & vbCrLf & "Vous pouvez le prolonger."
	End Sub

	Private Sub cmdProlonger_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProlonger.Click
		Dim frm As New prolongationAssistanceAdresse
		frm.ShowDialog()
		Me.Close()
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
