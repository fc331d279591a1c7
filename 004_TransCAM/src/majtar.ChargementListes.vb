Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class majtar

	' The lists are filled by initmajtar (tmajtar). Each tab reads the prices of the specialties
	' and zones selected in List1 and List2, then updates or deletes them for those selected in
	' List3 and List4, laid over the first two and starting from the same selection.

	Private Sub majtar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		initmajtar()
		initlist1()
		initlist2()
		Command1.Enabled = False
		Command2.Enabled = False
		Command3.Enabled = False
		Command13.Visible = False
		Command14.Visible = False
		Command5.Enabled = False
		Command6.Enabled = False
		Command7.Enabled = False
		Command8.Enabled = False
		SSTab1.SelectedIndex = 0
	End Sub

	Private Sub majtar_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		If Not dynatar Is Nothing Then dynatar.Close()
		If Not dynadep Is Nothing Then dynadep.Close()
		If Not snapspecia Is Nothing Then snapspecia.Close()
		dynatar = Nothing
		dynadep = Nothing
		snapspecia = Nothing
	End Sub

	Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
		Me.Close()
	End Sub

	''' <summary>
	''' The specialties: nothing selected, and their codes kept beside them (list1ItemData,
	''' list3ItemData).
	''' </summary>
	Public Sub initlist1()
		initliste(List1, list1ItemData)
		initliste(List3, list3ItemData)
	End Sub

	''' <summary>
	''' The zones, likewise (list2ItemData, list4ItemData).
	''' </summary>
	Public Sub initlist2()
		initliste(List2, list2ItemData)
		initliste(List4, list4ItemData)
	End Sub

	Private Sub initliste(ByVal liste As System.Windows.Forms.ListBox, ByVal itemData As List(Of Integer))
		Dim i As Integer
		itemData.Clear()
		For i = 0 To liste.Items.Count - 1
			liste.SetSelected(i, False)
			itemData.Add(VB6.GetItemData(liste, i))
		Next i
	End Sub

	' What is read is updated or deleted for the same specialties and zones, unless the user
	' changes them in the lists now in front.
	Private Sub reprendreSelection()
		Dim i As Integer
		For i = 0 To List1.Items.Count - 1
			List3.SetSelected(i, List1.GetSelected(i))
		Next i
		For i = 0 To List2.Items.Count - 1
			List4.SetSelected(i, List2.GetSelected(i))
		Next i
		List3.BringToFront()
		List4.BringToFront()
	End Sub

	' The act's prices.

	Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
		Command3.Enabled = Trim(Text1.Text) <> ""
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		lireTarif()
		reprendreSelection()
		Command1.Enabled = True
		Command2.Enabled = True
		Command3.Enabled = False
		Command13.Visible = True
		Command14.Visible = True
	End Sub

	' The travel allowances. Once done, the update and the deletion click the tab's buttons again
	' to start afresh, so those two are disabled first.

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		lireTarifDeplace()
		reprendreSelection()
		Command4.Enabled = False
		Command5.Enabled = True
		Command6.Enabled = True
	End Sub

	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		Command5.Enabled = False
		Command6.Enabled = False
		majTarifDeplace()
	End Sub

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		If MsgBox("Etes vous sur de vouloir supprimer un (ou plusieurs) enregistrement(s) ?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
		Command5.Enabled = False
		Command6.Enabled = False
		supTarifDeplace()
	End Sub

	' The personal acts.

	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		lireTarifPerso()
		Command7.Enabled = True
		Command8.Enabled = True
		Command9.Enabled = False
	End Sub

	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		majTarifPerso()
	End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		If MsgBox("Etes vous sur de vouloir supprimer un (ou plusieurs) enregistrement(s) ?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
		supTarifPerso()
	End Sub
End Class
