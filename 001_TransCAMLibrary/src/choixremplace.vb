''' <summary>
''' Shows the CPS entries from Interface_entree_cps.getListeCPSRemplaces in ListView1 and reports
''' the user's choice back through Interface_entree_cps.selectionnerCPSRemplace before closing. Load
''' fills each row with the identifiantRemplace text, the situation and the name columns, and keeps
''' identifiant in Tag. Command1 returns the selected row's Tag, and Command2 returns -1.
''' </summary>
Public Class choixremplace
	Inherits System.Windows.Forms.Form
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		'remontée de l'identifiant du CPS ainsi associé vers l'interface
		
		If ListView1.SelectedItems.Count <> 0 Then
			
			' The displayed identifiantRemplace is not sent. CInt raises an exception if the Tag
			' cannot be converted to an integer.
			Interface_entree_cps.selectionnerCPSRemplace(CInt(ListView1.SelectedItems.Item(0).Tag))
			
			' The form stays open when no row is selected.
			Close()
			
		End If
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		' -1 reports that no CPS was chosen.
		Interface_entree_cps.selectionnerCPSRemplace(-1)
		Close()
		
	End Sub
	
	Private Sub choixremplace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim listeCPSsQuiRemplace As List(Of Interface_entree_cps.cpsRemplaceStr)
		Dim itm As System.Windows.Forms.ListViewItem
		Dim i As Short
		
		
		listeCPSsQuiRemplace = Interface_entree_cps.getListeCPSRemplaces()
		
		ListView1.Items.Clear()
		
		For i = 0 To listeCPSsQuiRemplace.Count - 1
			itm = ListView1.Items.Add("")
			itm.Text = listeCPSsQuiRemplace(i).identifiantRemplace
			itm.Tag = listeCPSsQuiRemplace(i).identifiant
			If itm.SubItems.Count > 1 Then
				itm.SubItems(1).Text = listeCPSsQuiRemplace(i).situationRemplace
			Else
				itm.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, listeCPSsQuiRemplace(i).situationRemplace))
			End If
			' An empty nomPs leaves both the nom and prenom columns blank.
			If listeCPSsQuiRemplace(i).nomPs.Length > 0 Then
				If itm.SubItems.Count > 2 Then
					itm.SubItems(2).Text = listeCPSsQuiRemplace(i).nomPs
				Else
					itm.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, listeCPSsQuiRemplace(i).nomPs))
				End If
				If itm.SubItems.Count > 3 Then
					itm.SubItems(3).Text = listeCPSsQuiRemplace(i).prenomPs
				Else
					itm.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, listeCPSsQuiRemplace(i).prenomPs))
				End If
			End If
		Next 
		
		' With a single entry, that row is preselected so Command1 works at once.
		If ListView1.Items.Count = 1 Then
			ListView1.Items.Item(0).Selected = True
			ListView1.Select()
		End If
		
	End Sub
End Class
