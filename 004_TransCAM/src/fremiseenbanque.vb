Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The deposit at the bank of the payments received: the patients' payments of the current
''' practitioner not yet deposited, and the practitioner's bank they go to. The rows selected are
''' marked deposited ("R"). The practitioner's banks are opened (ouvrirRemiseEnBanque) before the
''' form is.
''' </summary>
Friend Class fremiseenbanque
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The payments shown, row for row in the grid's order.
	''' </summary>
	Private paiements As DAO.Recordset

	Private Sub fremiseenbanque_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Gridreb.Columns.Add("Col0", "Date")
		Gridreb.Columns.Add("Col1", "Patient")
		Gridreb.Columns.Add("Col2", "Payeur")
		Gridreb.Columns.Add("Col3", "Banque")
		Gridreb.Columns.Add("Col4", "Montant")
		Labelbanque.Text = interface_entree_reglement.getlibelleBanqueCourante()
		chargerPaiements()
	End Sub

	''' <summary>
	''' The payments with no third-party payer, of an amount, that no deposit has marked.
	''' </summary>
	Private Sub chargerPaiements()
		Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pps Long; SELECT * FROM paiements WHERE identps = [pps] AND typetierspayant = '' AND montantpaye <> 0 AND (remisenbanque IS NULL OR remisenbanque <> 'R') ORDER BY datepaiement, identpaiement")
		qd.Parameters("pps").Value = identtableprat
		paiements = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
		Gridreb.Rows.Clear()
		Do Until paiements.EOF
			Gridreb.Rows.Add(Format(paiements.Fields("datepaiement").Value, "dd/MM/yyyy"), videsinull(paiements.Fields("patient")), videsinull(paiements.Fields("payeur")), videsinull(paiements.Fields("banquepayeur")), Format(zerorsinull(paiements.Fields("montantpaye")), "0.00"))
			paiements.MoveNext()
		Loop
	End Sub

	Private Sub cmdPrecedente_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrecedente.Click
		interface_entree_reglement.selectBanquePrecedente()
		Labelbanque.Text = interface_entree_reglement.getlibelleBanqueCourante()
	End Sub

	Private Sub cmdSuivante_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSuivante.Click
		interface_entree_reglement.selectBanqueSuivante()
		Labelbanque.Text = interface_entree_reglement.getlibelleBanqueCourante()
	End Sub

	Private Sub cmdRemettre_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemettre.Click
		' The library reads tabsel from 1, in the recordset's order: tabsel(i) is the grid's row i - 1.
		Dim tabsel(Gridreb.Rows.Count) As Boolean
		For i As Integer = 0 To Gridreb.Rows.Count - 1
			tabsel(i + 1) = Gridreb.Rows(i).Selected
		Next
		If interface_entree_reglement.remettreEnBanqueEnregistrements(paiements, tabsel) Then
			chargerPaiements()
		Else
			MsgBox("Sélectionnez les règlements à remettre en banque", MsgBoxStyle.Information)
		End If
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
