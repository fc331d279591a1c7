Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The answer of the complementary pricing assistance (STS): its errors and warnings, and each
''' group it returned with its fields. Valider writes the results into the invoice
''' (STS_SauvegarderResultatsDansFacture), Annuler leaves the invoice as it was. The results are
''' the sheet's (STS), or the library's when pourLibrairie is set.
''' </summary>
Friend Class frmSTS
	Inherits System.Windows.Forms.Form
	Public pourLibrairie As Boolean

	Private Sub frmSTS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		List1.Items.Clear()
		If pourLibrairie Then
			Text1.Text = TransCAM_Library.STS.STS_LibelleErreurRencontree
			Text2.Text = TransCAM_Library.STS.STS_LibelleWarningRencontre
			For i = 1 To TransCAM_Library.structures_publiques_sts.STS_NbResultats
				AjouterGroupe(TransCAM_Library.structures_publiques_sts.STS_Resultats(i).Type, TransCAM_Library.structures_publiques_sts.STS_Resultats(i).Fields, TransCAM_Library.structures_publiques_sts.STS_Resultats(i).FieldsCount)
			Next i
		Else
			Text1.Text = STS.STS_LibelleErreurRencontree
			Text2.Text = STS.STS_LibelleWarningRencontre
			For i = 1 To TransCAM_Library.structures_publiques_sts.STS_NbResultats
				AjouterGroupe(TransCAM_Library.structures_publiques_sts.STS_Resultats(i).Type, TransCAM_Library.structures_publiques_sts.STS_Resultats(i).Fields, TransCAM_Library.structures_publiques_sts.STS_Resultats(i).FieldsCount)
			Next i
		End If
	End Sub

	''' <summary>
	''' One line a group: its number, then its fields separated by " | ".
	''' </summary>
	Private Sub AjouterGroupe(ByVal typeGroupe As Integer, ByVal champs() As String, ByVal nbChamps As Integer)
		Dim ligne As String = CStr(typeGroupe) & " :"
		Dim c As Integer
		For c = 0 To nbChamps - 1
			ligne = ligne & IIf(c = 0, " ", " | ") & champs(c)
		Next c
		List1.Items.Add(ligne)
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If pourLibrairie Then
			TransCAM_Library.STS.STS_SauvegarderResultatsDansFacture()
		Else
			STS.STS_SauvegarderResultatsDansFacture()
		End If
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
