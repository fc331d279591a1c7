Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The choice of the complementary cover of a CMU or ACS beneficiary. OK gives the library the
''' kind chosen (setTypeCMU_ACS) and leaves the ACS contract in ACStypechoix (tens: A, B or C;
''' units: 1 with the TOP M, 2 without); Annuler leaves cmuabandon set.
''' </summary>
Friend Class frmcmu
	Inherits System.Windows.Forms.Form
	Public ACStypechoix As TransCAM_Library.structures_publiques_sts.ACStypechoixenum

	Private Sub frmcmu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Load resets the choice to ACS_aucun_choix, so a cover that is not an ACS one, or a
		' cancel, leaves no ACS contract from an earlier showing; Check1 starts disabled because
		' the default Option1 is not an ACS option.
		ACStypechoix = TransCAM_Library.structures_publiques_sts.ACStypechoixenum.ACS_aucun_choix
		Option1.Checked = True
		Check1.Enabled = False
	End Sub

	Private Sub OptionACS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option5.CheckedChanged, Option6.CheckedChanged, Option7.CheckedChanged
		' The handler recomputes from all three ACS options, so it gives the right state both for
		' the option losing its check and for the one gaining it.
		Check1.Enabled = Option5.Checked Or Option6.Checked Or Option7.Checked
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim typeComplementaire As Global.structures_publiques_cartevitale.typeComplementaireEnum
		' lettre stays -1 for the CMU kinds and becomes the tens digit of the ACS contract for A,
		' B or C.
		Dim lettre As Integer = -1
		If Option1.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse
		ElseIf Option2.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_Autre
		ElseIf Option3.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne
		ElseIf Option4.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU
		ElseIf Option5.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.ACS_A : lettre = 0
		ElseIf Option6.Checked Then
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.ACS_B : lettre = 1
		Else
			typeComplementaire = Global.structures_publiques_cartevitale.typeComplementaireEnum.ACS_C : lettre = 2
		End If
		' ACS_B with Check1 checked gives 1 * 10 + 1 = 11; ACS_A unchecked gives 0 * 10 + 2 = 2.
		If lettre >= 0 Then ACStypechoix = lettre * 10 + IIf(Check1.Checked, 1, 2)
		' Disabling Check1 does not clear it, so the lettre test keeps a leftover check from
		' counting for a CMU kind.
		Interface_entree_vitale.setTypeCMU_ACS(typeComplementaire, lettre >= 0 And Check1.Checked, Check2.Checked)
		' Clearing the flag lets the caller tell OK from Annuler once the form has closed.
		Global.structures_publiques_cartevitale.cmuabandon = False
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Global.structures_publiques_cartevitale.cmuabandon = True
		Me.Close()
	End Sub
End Class
