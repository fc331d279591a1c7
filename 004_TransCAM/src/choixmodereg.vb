' Lets the user pick a payment mode from the entries listed on the shared Formsoin instance, and
' closes once setReglement accepts the chosen index.
Option Strict Off
Option Explicit On
Imports TransCAM_Library
Friend Class choixmodereg
	Inherits System.Windows.Forms.Form
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If interface_entree_reglement.setReglement(CShort(Comboreglement.SelectedIndex)) Then
            Me.Close()
        End If
	End Sub
	
	Private Sub choixmodereg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim NombreRegl As Integer
		Dim i As Integer
		
		Comboreglement.Items.Clear()
		
		NombreRegl = Formsoin.FormSoin_Instance.Comboreglement.Items.Count
		For i = 0 To NombreRegl - 1
			' Display text is copied in source order, so each index here matches the same entry in
			' the source combo.
			Comboreglement.Items.Add(Formsoin.FormSoin_Instance.Comboreglement.GetItemText(Formsoin.FormSoin_Instance.Comboreglement.Items.Item(i)))
		Next 
		
		' An empty source list makes index 0 out of range here.
		Comboreglement.SelectedIndex = 0
		
	End Sub
End Class
