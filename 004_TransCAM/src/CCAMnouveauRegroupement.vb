' Form for entering a grouping code, label and effective date, where the save button is enabled
' only while the date parses and both texts are non-empty. Each text change re-runs that check;
' saving sends the three texts to interface_entree_CCAM.modifierCodeRegroupement, flags the
' referential for saving, then closes.
Imports TransCAM_Library

Friend Class CCAMnouveauRegroupement
	Inherits System.Windows.Forms.Form

	Public date_effet As Date

	Private Sub Combo1_Click()
		VerifSaisie()
	End Sub

	Private Sub code_TextChanged( _
		ByVal eventSender As System.Object, _
		ByVal eventArgs As System.EventArgs _
	) Handles code.TextChanged
		Dim SelSt As Short
		Dim SelLg As Short 
		
		' Assigning Text moves the caret, so the selection is kept and restored around the
		' uppercasing.
		SelSt = code.SelectionStart
		SelLg = code.SelectionLength
		code.Text = UCase(code.Text)
		code.SelectionStart = SelSt
		code.SelectionLength = SelLg
		
		VerifSaisie()
	End Sub

	Private Sub Command1_Click( _
		ByVal eventSender As System.Object, _
		ByVal eventArgs As System.EventArgs _
	) Handles Command1.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Set date_effet before calling; filling effet raises its TextChanged and so re-checks the
	''' entry.
	''' </summary>
	Public Sub Afficher()
		Me.effet.Text = Me.date_effet.ToString("dd/MM/yyyy")
	End Sub

	Private Sub effet_TextChanged( _
		ByVal eventSender As System.Object, _
		ByVal eventArgs As System.EventArgs _
	) Handles effet.TextChanged
		VerifSaisie()
	End Sub

	Private Sub enreg_Click( _
		ByVal eventSender As System.Object, _
		ByVal eventArgs As System.EventArgs _
	) Handles enreg.Click
		Call interface_entree_CCAM.modifierCodeRegroupement((code.Text), lib_Renamed.Text, effet.Text)
		
		CCAM_ReferentielAsauver = True
		Me.Close()
	End Sub

	Public Sub VerifSaisie()
		
		If IsDate(effet.Text) And Len(code.Text) > 0 And Len(lib_Renamed.Text) > 0 Then
			enreg.Enabled = True
		Else
			enreg.Enabled = False
		End If
		
	End Sub

	Private Sub lib_Renamed_TextChanged( _
		ByVal eventSender As System.Object, _
		ByVal eventArgs As System.EventArgs _
	) Handles lib_Renamed.TextChanged
		VerifSaisie()
	End Sub

End Class
