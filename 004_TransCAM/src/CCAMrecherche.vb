Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The CCAM act search. Its settings are the CCAMmod ones that CCAM_Recherche sets (they are
''' read and written here under the CCAM_ names the callers use). An act chosen with
''' Sélectionner becomes oCCAM_ActeSelect; Détail opens CCAMdetail on it.
''' </summary>
Friend Class CCAMrecherche
	Inherits System.Windows.Forms.Form
	Private actes As List(Of TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect)

	Public Shared Property CCAM_TcsoinIni() As String
		Get
			Return CCAMmod.CCAM_TcsoinIni
		End Get
		Set(ByVal Value As String)
			CCAMmod.CCAM_TcsoinIni = Value
		End Set
	End Property
	Public Shared Property CCAM_bAvecSelection() As Boolean
		Get
			Return CCAMmod.CCAM_bAvecSelection
		End Get
		Set(ByVal Value As Boolean)
			CCAMmod.CCAM_bAvecSelection = Value
		End Set
	End Property
	Public Shared Property CCAM_bAvecModification() As Boolean
		Get
			Return CCAMmod.CCAM_bAvecModification
		End Get
		Set(ByVal Value As Boolean)
			CCAMmod.CCAM_bAvecModification = Value
		End Set
	End Property
	Public Shared Property CCAM_bAvecAutresDonnees() As Boolean
		Get
			Return CCAMmod.CCAM_bAvecAutresDonnees
		End Get
		Set(ByVal Value As Boolean)
			CCAMmod.CCAM_bAvecAutresDonnees = Value
		End Set
	End Property
	Public Shared Property CCAM_DefautCodeActivite() As String
		Get
			Return CCAMmod.CCAM_DefautCodeActivite
		End Get
		Set(ByVal Value As String)
			CCAMmod.CCAM_DefautCodeActivite = Value
		End Set
	End Property
	Public Shared Property CCAM_DefautCodePhase() As String
		Get
			Return CCAMmod.CCAM_DefautCodePhase
		End Get
		Set(ByVal Value As String)
			CCAMmod.CCAM_DefautCodePhase = Value
		End Set
	End Property
	Public Shared Property CCAM_DefautNoCaisseExecutant() As String
		Get
			Return CCAMmod.CCAM_DefautNoCaisseExecutant
		End Get
		Set(ByVal Value As String)
			CCAMmod.CCAM_DefautNoCaisseExecutant = Value
		End Set
	End Property
	Public Shared Property CCAM_DateReference() As Date
		Get
			Return CCAMmod.CCAM_DateReference
		End Get
		Set(ByVal Value As Date)
			CCAMmod.CCAM_DateReference = Value
		End Set
	End Property
	Public Shared Property CCAM_DefautSpecialite() As String
		Get
			Return CCAMmod.CCAM_DefautSpecialite
		End Get
		Set(ByVal Value As String)
			CCAMmod.CCAM_DefautSpecialite = Value
		End Set
	End Property

	Private Sub CCAMrecherche_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		cmdSelection.Visible = CCAM_bAvecSelection
		If Len(Trim(rcodeacte.Text)) > 0 Then rechercher()
	End Sub

	Private Sub rechercher()
		Listeactes.Items.Clear()
		actes = TransCAM_Library.interface_entree_CCAM.getListeRechercheCCAM(False, Trim(rcodeacte.Text), Trim(rlibelle.Text))
		For Each a As TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect In actes
			Listeactes.Items.Add(a.code & "  " & a.libelle)
		Next
	End Sub

	Private Sub cmdRechercher_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRechercher.Click
		rechercher()
	End Sub

	Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click, Listeactes.DoubleClick
		If Listeactes.SelectedIndex < 0 Then Exit Sub
		Dim detail As New CCAMdetail
		detail.CCAM_CodeActe = actes(Listeactes.SelectedIndex).code
		detail.ShowDialog()
	End Sub

	Private Sub cmdSelection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelection.Click
		If Listeactes.SelectedIndex < 0 Then Exit Sub
		Dim a As TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect = actes(Listeactes.SelectedIndex)
		oCCAM_ActeSelect.code = a.code
		oCCAM_ActeSelect.activite = a.activite
		oCCAM_ActeSelect.phase = a.phase
		oCCAM_ActeSelect.libelle = a.libelle
		oCCAM_ActeSelect.libellelong = a.libellelong
		oCCAM_ActeSelect.montant = a.montant
		Me.Close()
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
