' Two button handlers on the signing form share the recordset rsfse and the grid ListeFS. The ARL
' button finds the record of the selected row and passes its code to TransVisuARL. The Auto button
' walks every record and marks eligible rows green with "Oui".
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form

#Region "Click"
	Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click
		
		' BOF and EOF both true means the recordset is empty.
		If rsfse.EOF And rsfse.BOF Then Exit Sub
		
		' This assumes a row is selected and that its first cell holds the numeric code.
		Call rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value), "0"))
		Call TransVisuARL(rsfse.Fields("SDES_CODE").Value, Nothing)
	End Sub
	
	Private Sub bAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bAuto.Click
		
		On Error GoTo signerreur
		
		Dim nTmp As Short
		
		If rsfse.EOF And rsfse.BOF Then
			PositionnerBoutons((False))
			GoTo sortir
		End If
		
		rsfse.MoveFirst()
		nTmp = 0
		
		Do While Not rsfse.EOF
			
			' A row is eligible only if it is signed and not transmitted, requested or cancelled.
			If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
				If rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G" Then
					ListeFS.Rows(nTmp).Cells(7).Value = "Oui"
					ListeFS.Rows(nTmp).Cells(7).Style.BackColor = System.Drawing.Color.LightGreen
				End If
			End If
			
			Call rsfse.MoveNext()
			' This relies on grid rows following the recordset order.
			nTmp = nTmp + 1
		Loop 
		ListeFS.ClearSelection()
		
		PositionnerBoutons((False))
		GoTo sortir
		
signerreur: 
		ListeFS.ClearSelection()
		PositionnerBoutons((False))
		
sortir: 
	End Sub
#End Region
End Class
