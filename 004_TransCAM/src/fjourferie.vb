Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The holidays of the jourferies table, one date a line (dd/mm/yyyy, the row's ident as item
''' data), as charger_liste_feries fills the list.
''' </summary>
Friend Class fjourferie
	Inherits System.Windows.Forms.Form

	Private Sub fjourferie_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		ssvfse.charger_liste_feries()
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
End Class
