Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Asks whether to install the available updates; rep holds the answer. A major update
''' (majeure) is said so in the question.
''' </summary>
Friend Class FrmMajDispo
	Inherits System.Windows.Forms.Form
	Public majeure As Boolean
	Public rep As Boolean

	Private Sub FrmMajDispo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If majeure Then
			lblmessage.Text = "Une mise à jour majeure de TransCAM est disponible." & vbCrLf & "Voulez-vous l'installer maintenant ?"
		Else
			lblmessage.Text = "Des mises à jour de TransCAM sont disponibles." & vbCrLf & "Voulez-vous les installer maintenant ?"
		End If
	End Sub

	Private Sub cmdOui_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOui.Click
		rep = True
		Me.Close()
	End Sub

	Private Sub cmdNon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNon.Click
		rep = False
		Me.Close()
	End Sub
End Class
