Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The bank transfers screen. With retoursreglement (Retours règlements, Tableau des virements) it
''' lists the transfers received over the period, one a return (RSP), and the lines of the transfer
''' chosen; without it (Retours TP) the returns of the period, one line a care sheet.
''' </summary>
Friend Class ftableaudesvirements
	Inherits System.Windows.Forms.Form

	' The transfers listed, in the order of the library's open selection.
	Private virements As List(Of infosRetourReglement)

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub

	Private Sub ftableaudesvirements_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		dateDebut.Value = Today.AddMonths(-1)
		dateFin.Value = Today
		afficher()
	End Sub

	Private Sub dates_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateDebut.ValueChanged, dateFin.ValueChanged
		If Visible Then afficher()
	End Sub

	Private Sub afficher()
		Dim trop As Boolean
		Listevirements.Items.Clear()
		Listedetail.Items.Clear()
		If declare32.retoursreglement Then
			virements = interface_entree_Transmission.selectionRetourRetRSP(True, True, dateDebut.Value.ToString("dd/MM/yyyy"), dateFin.Value.ToString("dd/MM/yyyy"), trop)
			For Each v In virements
				Listevirements.Items.Add(v.dateReceptionRsp.ToString("dd/MM/yyyy") & vbTab & v.organisme & vbTab & v.numRsp & vbTab & v.libelle1 & vbTab & v.totalRegle.ToString("0.00"))
			Next
		Else
			For Each r In interface_entree_Transmission.selectionRetour(True, True, True, True, True, True, dateDebut.Value.ToString("dd/MM/yyyy"), dateFin.Value.ToString("dd/MM/yyyy"), "", "", "", "")
				Listevirements.Items.Add(r.dateRetour & vbTab & r.nomPatient & " " & r.prenomPatient & vbTab & "FSE " & r.numFse & vbTab & r.dateFacturation & vbTab & r.regleAMO & vbTab & r.regleComplementaire)
			Next
		End If
	End Sub

	' A transfer chosen: its header and its lines, one a care sheet paid.
	Private Sub Listevirements_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Listevirements.SelectedIndexChanged
		If Not declare32.retoursreglement OrElse Listevirements.SelectedIndex < 0 Then Exit Sub
		Dim trop As Boolean
		Dim tabsel(virements.Count - 1) As Boolean
		tabsel(Listevirements.SelectedIndex) = True
		Listedetail.Items.Clear()
		For Each l In interface_entree_Transmission.selectionRetourDetailRSP(True, trop, tabsel, virements.Count)
			If l.memeRsp Then
				Listedetail.Items.Add("    " & l.dateDesSoins & vbTab & l.organisme & vbTab & "FSE " & l.identFse & vbTab & l.totalDepense.ToString("0.00"))
			Else
				Listedetail.Items.Add(l.organisme & vbTab & l.numRsp & vbTab & l.libelle1 & vbTab & l.libelle2)
			End If
		Next
	End Sub
End Class
