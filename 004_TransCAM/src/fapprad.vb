Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The radiology devices: pick one to change it, Nouveau for a new one. controleappareil
''' checks the fields before the library stores them (Interface_entree_librairie.majappareil).
''' </summary>
Friend Class fapprad
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The list is filled when the form opens, so it starts in new-device mode with empty fields.
	''' </summary>
	Private Sub fapprad_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		chargerListe()
	End Sub

	''' <summary>
	''' The list's positions are the indexes that getAppareil, majappareil and supprimerAppareil
	''' take, so the list is rebuilt after each store or delete and the form goes back to a new,
	''' empty device.
	''' </summary>
	Private Sub chargerListe()
		Dim courant As String = ""
		Listeappareils.Items.Clear()
		For Each l As String In TransCAM_Library.Interface_entree_librairie.getListeAppareils(courant)
			Listeappareils.Items.Add(l)
		Next
		nouveau()
	End Sub

	''' <summary>
	''' With appnouveau set, Enregistrer passes -1 to majappareil instead of a list position; the
	''' label can be typed only in this mode.
	''' </summary>
	Private Sub nouveau()
		appnouveau = True
		libelle.Text = "" : identification.Text = "" : discipline.Text = "" : Puissance.Text = ""
		zoneimplantation.Text = "" : modetraitement.Text = "" : Dateinstallation.Text = "" : numeroordre.Text = ""
		libelle.Enabled = True
	End Sub

	Private Sub Listeappareils_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Listeappareils.SelectedIndexChanged
		' Setting SelectedIndex to -1 in cmdNouveau also raises this event, and the early exit
		' keeps the fields that nouveau clears.
		If Listeappareils.SelectedIndex < 0 Then Exit Sub
		Dim app As TransCAM_Library.structures_publiques_librairie.tAppareil = TransCAM_Library.Interface_entree_librairie.getAppareil(Listeappareils.SelectedIndex)
		If app Is Nothing Then Exit Sub
		appnouveau = False
		libelle.Text = app.libelle
		identification.Text = app.identification
		discipline.Text = app.discipline
		Puissance.Text = app.puissance
		zoneimplantation.Text = app.zoneImplantation
		modetraitement.Text = app.modeTraitement
		Dateinstallation.Text = app.dateInstallation
		numeroordre.Text = app.numeroOrdre
		' An existing device's label is locked: only the other fields can change before it is
		' stored again.
		libelle.Enabled = False
	End Sub

	Private Sub cmdNouveau_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNouveau.Click
		' The selection is cleared first so that a later save cannot take the old position as the
		' device to update.
		Listeappareils.SelectedIndex = -1
		nouveau()
	End Sub

	Private Sub cmdEnregistrer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnregistrer.Click
		If Not controleappareil() Then Exit Sub
		Dim app As New TransCAM_Library.structures_publiques_librairie.tAppareil
		app.libelle = libelle.Text
		app.identification = identification.Text
		app.discipline = discipline.Text
		app.puissance = Puissance.Text
		app.zoneImplantation = zoneimplantation.Text
		app.modeTraitement = modetraitement.Text
		app.dateInstallation = Dateinstallation.Text
		app.numeroOrdre = numeroordre.Text
		' A new device gets -1; an existing one gets its list position, e.g. the third line
		' selected gives 2.
		TransCAM_Library.Interface_entree_librairie.majappareil(IIf(appnouveau, -1, Listeappareils.SelectedIndex), app)
		chargerListe()
	End Sub

	Private Sub cmdSupprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSupprimer.Click
		If Listeappareils.SelectedIndex < 0 Then Exit Sub
		' Only Yes deletes; No or closing the box leaves the device in place.
		If MsgBox("Supprimer l'appareil " & libelle.Text & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "TransCAM") <> MsgBoxResult.Yes Then Exit Sub
		TransCAM_Library.Interface_entree_librairie.supprimerAppareil(Listeappareils.SelectedIndex)
		chargerListe()
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
