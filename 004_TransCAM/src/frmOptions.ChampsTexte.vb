Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form

	'UPGRADE_WARNING: L'événement Text10.TextChanged a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text10.TextChanged
		
		'UPGRADE_WARNING: La propriété Text ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		If IsNumeric(Text10.Text) = False Then
			Beep()
			' RGB(255, 0, 0) gives the OLE value 255. The Leave handler tests for exactly that
			' value, so both places must use the same red.
			Text10.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
		Else
			' &H80000008 is an OLE system colour (window text), not a plain RGB value. Its OLE
			' value is never 255, so Leave keeps the text.
			Text10.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		
	End Sub
	
	'UPGRADE_WARNING: L'événement Text10.KeyPress a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text10.KeyPress
		TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
	End Sub
	
	'UPGRADE_WARNING: L'événement Text10.Leave a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text10_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text10.Leave
		'UPGRADE_WARNING: La propriété ForeColor ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		If System.Drawing.ColorTranslator.ToOle(Text10.ForeColor) = 255 Then
			' Red text means the entry is not numeric, so leaving the box puts back the value kept
			' in Tag. This assignment fires TextChanged again, which turns the text back to the
			' normal colour when Tag holds a number.
			Text10.Text = Text10.Tag
		End If
	End Sub
	
	'UPGRADE_WARNING: L'événement Text11.TextChanged a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text11.TextChanged
		
		'UPGRADE_WARNING: La propriété Text ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		If IsNumeric(Text11.Text) = False Then
			Beep()
			Text11.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
		Else
			Text11.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		
	End Sub
	
	'UPGRADE_WARNING: L'événement Text11.KeyPress a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text11.KeyPress
		TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
	End Sub
	
	'UPGRADE_WARNING: L'événement Text11.Leave a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text11_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text11.Leave
		'UPGRADE_WARNING: La propriété ForeColor ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		If System.Drawing.ColorTranslator.ToOle(Text11.ForeColor) = 255 Then
			' This restores the saved Tag value in the same way as Text10.
			Text11.Text = Text11.Tag
		End If
	End Sub
	
	'UPGRADE_WARNING: L'événement Text1.KeyUp a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub Text1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' This shifts the modifier bits of KeyData down to the VB6 Shift form. For example,
		' Ctrl+Shift gives &H30000 \ &H10000 = 3.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		'UPGRADE_WARNING: Remplacez GoTo par la structure Try...Catch pour activer la gestion des erreurs. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FBBAA20D-8A7F-446D-BE79-ACA8D73826C3"'
		On Error GoTo erreur_base_access
		'UPGRADE_WARNING: La propriété Text ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		If Dir(Text1.Text) <> "" Then
			' The lookup runs on every key release, but only once the typed path exists and ends
			' in MDB, in any case.
			If UCase(VB.Right(Text1.Text, 3)) = "MDB" Then
				'UPGRADE_WARNING: La propriété Text ne prend pas en charge une plage de valeurs par défaut. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				Text14.Text = TransCAM_Library.interface_entree_reglement.CompteHonorairesParDefautAg7(Text1.Text)
			End If
		End If
		' The normal path must leave here, or it would fall into the error handler.
		Return
erreur_base_access: 
		' Errors from Dir or the account lookup land here. Text14 then keeps its previous value.
		MsgBox(Err.Description)
		Exit Sub
	End Sub
End Class
