Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The update assistant: lists the updates that apply (mAssistantMaj.listeApplicables) and
''' applies one or all of them through mAssistantMaj.appliquerMaj.
''' </summary>
Friend Class frmMaj
	Inherits System.Windows.Forms.Form

	Private Sub frmMaj_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		chargerListe()
	End Sub

	Private Sub chargerListe()
		Listemaj.Items.Clear()
		If mAssistantMaj.listeApplicables Is Nothing Then Exit Sub
		For Each desc As mAssistantMaj.descriptionMaj In mAssistantMaj.listeApplicables
			Listemaj.Items.Add(desc.titre)
		Next
	End Sub

	''' <summary>
	''' Applies one update and says whether it went through.
	''' </summary>
	Public Sub appliquerMajCDFichier(ByVal desc As mAssistantMaj.descriptionMaj)
		If mAssistantMaj.appliquerMaj(desc) Then
			MsgBox("Mise à jour appliquée : " & desc.titre, MsgBoxStyle.Information, "TransCAM")
		Else
			MsgBox("La mise à jour n'a pas pu être appliquée : " & desc.titre, MsgBoxStyle.Exclamation, "TransCAM")
		End If
	End Sub

	Private Sub btToutMettreAJour_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btToutMettreAJour.Click
		If mAssistantMaj.listeApplicables Is Nothing Then Exit Sub
		For Each desc As mAssistantMaj.descriptionMaj In mAssistantMaj.listeApplicables.ToArray()
			appliquerMajCDFichier(desc)
		Next
		chargerListe()
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
