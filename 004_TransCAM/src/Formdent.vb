Option Strict Off
Option Explicit On
''' <summary>
''' The teeth, to pick the one an act of the detail screen (frmdetailCCAM) is for, on the row that
''' opened it (indjust). For an NGAP act the tooth replaces the text of the row; a CCAM act may
''' concern several teeth, added one after the other.
''' </summary>
Friend Class Formdent
	Inherits System.Windows.Forms.Form

	Public Enum tprov
		ngap
		ccam
	End Enum

	Public provenance As tprov

	Private Sub Formdent_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim quadrant As Integer
		Dim dent As Integer
		List1.Items.Clear()
		' Permanent teeth 11 to 48, then milk teeth 51 to 85.
		For quadrant = 1 To 8
			For dent = 1 To IIf(quadrant <= 4, 8, 5)
				List1.Items.Add(CStr(quadrant * 10 + dent))
			Next dent
		Next quadrant
	End Sub

	Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick
		Command1_Click(Command1, eventArgs)
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If List1.SelectedIndex < 0 Then Exit Sub
		Dim dent As String = List1.GetItemText(List1.SelectedItem)
		Dim ligne As Short = Teleservices.Vitale_declaration.indjust
		If provenance = tprov.ccam Then
			If Trim(frmdetailCCAM.dentccam(ligne).Text) = "" Then
				frmdetailCCAM.dentccam(ligne).Text = dent
			Else
				frmdetailCCAM.dentccam(ligne).Text = Trim(frmdetailCCAM.dentccam(ligne).Text) & " " & dent
			End If
		Else
			frmdetailCCAM.nomenc(ligne).Text = dent
		End If
		Me.Close()
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
End Class
