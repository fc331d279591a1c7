Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The proposals of the complete CCAM check (groups 3520: rule, label, whether it may be forced).
''' Those that may be forced are listed with a box ticked from CC_Force; OK writes the boxes back
''' to CC_Force, which the caller then applies to the acts. The proposals are the sheet's
''' (mControlesCCAM), or the library's when forcagesLibrairie is set.
''' </summary>
Friend Class frmControleComplet
	Inherits System.Windows.Forms.Form
	Public forcagesLibrairie As Boolean

	Private Sub frmControleComplet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		listF.Columns.Add("", listF.Width - 4)
		listNF.Columns.Add("", listNF.Width - 4)
		listF.Items.Clear()
		listNF.Items.Clear()
		If forcagesLibrairie Then
			Dim t() As TransCAM_Library.structures_publiques_librairie.tForcages = Interface_entree_librairie.getTabForcages()
			If t Is Nothing Then Exit Sub
			For i = 1 To UBound(t)
				AjouterProposition(i, t(i).Regle, t(i).libelle, t(i).Forcable, t(i).CC_Force)
			Next i
		Else
			For i = 1 To mControlesCCAM.nForcages
				With mControlesCCAM.tForcages_Renamed(i)
					AjouterProposition(i, .Regle, .libelle, .Forcable, .CC_Force)
				End With
			Next i
		End If
	End Sub

	''' <summary>
	''' The item's tag is the proposal's index (from 1) in the table it comes from.
	''' </summary>
	Private Sub AjouterProposition(ByVal indice As Integer, ByVal regle As String, ByVal libelle As String, ByVal forcable As Boolean, ByVal force As Boolean)
		Dim item As System.Windows.Forms.ListViewItem
		If forcable Then
			item = listF.Items.Add(regle & " - " & libelle)
			item.Checked = force
		Else
			item = listNF.Items.Add(regle & " - " & libelle)
		End If
		item.Tag = indice
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim item As System.Windows.Forms.ListViewItem
		If forcagesLibrairie Then
			Dim t() As TransCAM_Library.structures_publiques_librairie.tForcages = Interface_entree_librairie.getTabForcages()
			For Each item In listF.Items
				t(CInt(item.Tag)).CC_Force = item.Checked
			Next item
		Else
			For Each item In listF.Items
				mControlesCCAM.tForcages_Renamed(CInt(item.Tag)).CC_Force = item.Checked
			Next item
		End If
		Me.Close()
	End Sub
End Class
