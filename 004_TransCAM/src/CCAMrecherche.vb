Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The CCAM act search. Its settings are the ones that CCAM_Recherche sets (moved here from the
''' program's CCAMmod, the library's CCAMmod being the one built). An act chosen with
''' Sélectionner becomes oCCAM_ActeSelect; Détail opens CCAMdetail on it.
''' </summary>
Friend Class CCAMrecherche
	Inherits System.Windows.Forms.Form
	Private actes As List(Of TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect)

	' These settings are set by CCAM_Recherche, or by the caller before ShowDialog, so only one search
	' and the data form it opens can use them at a time.
	Public Shared CCAM_TcsoinIni As String
	Public Shared CCAM_bAvecSelection As Boolean
	Public Shared CCAM_bAvecModification As Boolean
	Public Shared CCAM_bAvecAutresDonnees As Boolean
	Public Shared CCAM_DefautCodeActivite As String
	Public Shared CCAM_DefautCodePhase As String
	Public Shared CCAM_DefautNoCaisseExecutant As String
	Public Shared CCAM_DateReference As Date
	Public Shared CCAM_DefautSpecialite As String
	Public Shared oCCAM_ActeSelect As TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect

	''' <summary>
	''' Stores the arguments in the settings above for the search form, then opens the database and brings
	''' the index up to date. It then shows the form modally. The result of CCAM_Indexation is ignored,
	''' so the form opens even if indexing failed.
	''' </summary>
	Public Shared Function CCAM_Recherche(ByRef TCsoinIni As String, ByRef bAvecSelection As Boolean, _
	                                ByRef bAvecModification As Boolean, ByRef bAvecAutresDonnees As Boolean, _
	                                ByRef DefautCodeActivite As String, ByRef DefautCodePhase As String, _
	                                ByRef DefautNoCaisseExecutant As String, ByRef DateReference As Date, ByRef specialite As String, ByRef bAvecFenetreReindex As Boolean, Optional ByRef PremieresLettresActe As String = "") As TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect

	    CCAM_TcsoinIni = TCsoinIni
	    CCAM_bAvecSelection = bAvecSelection
	    CCAM_bAvecModification = bAvecModification
	    CCAM_bAvecAutresDonnees = bAvecAutresDonnees
	    CCAM_DefautCodeActivite = DefautCodeActivite
	    CCAM_DefautCodePhase = DefautCodePhase
	    CCAM_DefautNoCaisseExecutant = DefautNoCaisseExecutant
	    CCAM_DateReference = DateReference
	    CCAM_DefautSpecialite = specialite

	    If CCAM_Init(TCsoinIni, "general", "baseccam") Then

	        Call CCAM_Indexation(False, bAvecFenetreReindex)

	        Dim f As New CCAMrecherche
	        If Len(Trim$(PremieresLettresActe)) > 0 Then

	            f.rcodeacte.Text = Trim$(PremieresLettresActe)

	        End If

	        f.ShowDialog()

	    End If

	    ' oCCAM_ActeSelect is never reset. When CCAM_Init fails, or the form does not set it,
	    ' the value from an earlier call is returned.
	    CCAM_Recherche = oCCAM_ActeSelect

	End Function

	Private Sub CCAMrecherche_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		cmdSelection.Visible = CCAM_bAvecSelection
		If Len(Trim(rcodeacte.Text)) > 0 Then rechercher()
	End Sub

	''' <summary>
	''' Searches the referential as the detailed entry's search does: by the key word typed as the
	''' label, else by the code's first letters, every act (2); a key word's acts keep the code typed.
	''' </summary>
	Private Sub rechercher()
		Dim codes As List(Of String)
		Listeactes.Items.Clear()
		actes = New List(Of TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect)
		If Len(Trim(rlibelle.Text)) > 0 Then
			codes = TransCAM_Library.interface_entree_CCAM.rechercheActeCCAM(Trim(rlibelle.Text), True, 2)
		Else
			codes = TransCAM_Library.interface_entree_CCAM.rechercheActeCCAM(Trim(rcodeacte.Text), False, 2)
		End If
		For Each code As String In codes
			If Strings.Left(code, Len(Trim(rcodeacte.Text))) = Trim(rcodeacte.Text) Then
				actes.Add(TransCAM_Library.interface_entree_CCAM.getInfosActeCCAM(code, CCAM_DefautCodeActivite, CCAM_DefautCodePhase))
				Listeactes.Items.Add(code & "  " & actes(actes.Count - 1).libelle)
			End If
		Next
	End Sub

	Private Sub cmdRechercher_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRechercher.Click
		rechercher()
	End Sub

	Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click, Listeactes.DoubleClick
		If Listeactes.SelectedIndex < 0 Then Exit Sub
		Dim detail As New CCAMdetail
		detail.CCAM_TcsoinIni = CCAM_TcsoinIni
		detail.CCAM_CodeActe = actes(Listeactes.SelectedIndex).code
		detail.CCAM_bAvecModification = CCAM_bAvecModification
		detail.CCAM_DefautCodeActivite = CCAM_DefautCodeActivite
		detail.CCAM_DefautCodePhase = CCAM_DefautCodePhase
		detail.CCAM_DefautNoCaisseExecutant = CCAM_DefautNoCaisseExecutant
		detail.CCAM_DateReference = CCAM_DateReference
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
