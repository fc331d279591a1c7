Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The hand entry of the complementary cover (AMC). Shown with the sheet's values when
''' rechargerComplementaire or conserversaisie is set; OK keeps them on the sheet
''' (facfse.ident.cc), records the contract on the card data (forcecontratcomp) and leaves the
''' contract number in wcontratcompm; Annuler leaves wcontratcompm empty.
''' </summary>
Friend Class frmcompmanuel
	Inherits System.Windows.Forms.Form
	Public conserversaisie As Boolean
	Public rechargerComplementaire As Boolean
	Public chargerComplementaireQrCode As Boolean

	Private Sub frmcompmanuel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If rechargerComplementaire And Not conserversaisie Then
			If Text2.Text = "" Then Text2.Text = TransCAM_Library.Strfse.facfse.ident.cc.contrat
			If Text3.Text = "" Then Text3.Text = TransCAM_Library.Strfse.facfse.ident.cc.Routage
			Text1.Text = TransCAM_Library.Strfse.facfse.ident.cc.noadherent
			Text4.Text = TransCAM_Library.Strfse.facfse.ident.cc.domaine
			Text5.Text = TransCAM_Library.Strfse.facfse.ident.cc.indictrt
			Text6.Text = TransCAM_Library.Strfse.facfse.ident.cc.hote
			Text10.Text = TransCAM_Library.Strfse.facfse.ident.cc.aiguillage
			Text7.Text = TransCAM_Library.Strfse.facfse.ident.cc.identifiantassureAMC
			Text12.Text = TransCAM_Library.Strfse.facfse.ident.cc.typeconvention
			Text13.Text = TransCAM_Library.Strfse.facfse.ident.cc.criteresecondaire
		End If
		If Text2.Text = "" Then Text2.Text = wcontratcompm
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		TransCAM_Library.Strfse.facfse.ident.cc.noadherent = Text1.Text
		TransCAM_Library.Strfse.facfse.ident.cc.contrat = Text2.Text
		TransCAM_Library.Strfse.facfse.ident.cc.Routage = Text3.Text
		TransCAM_Library.Strfse.facfse.ident.cc.domaine = Text4.Text
		TransCAM_Library.Strfse.facfse.ident.cc.indictrt = Text5.Text
		TransCAM_Library.Strfse.facfse.ident.cc.hote = Text6.Text
		TransCAM_Library.Strfse.facfse.ident.cc.identifiantassureAMC = Text7.Text
		TransCAM_Library.Strfse.facfse.ident.cc.aiguillage = Text10.Text
		TransCAM_Library.Strfse.facfse.ident.cc.typeconvention = Text12.Text
		TransCAM_Library.Strfse.facfse.ident.cc.criteresecondaire = Text13.Text
		wcontratcompm = Text2.Text
		If Text2.Text <> "" And benec > 0 Then
			forcecontratcomp(benec, Text2.Text, TransCAM_Library.Strfse.facfse.ident.datfse, Me, "")
		End If
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		wcontratcompm = ""
		Me.Close()
	End Sub
End Class
