Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The options of a practitioner card met for the first time: the coordination option (none,
''' OPTAM, OPTAM-CO) and the dates of first installation and of installation in an under-served
''' area. OK keeps them in the practitioner's values that are then written to his row
''' (optioncoordination, datepreminstall, dateinstallsm), here and in the library.
''' </summary>
Friend Class Formoptps1
	Inherits System.Windows.Forms.Form

	' The coordination option of each line of Combo1, as stored in the praticien row.
	Private ReadOnly codesOption() As String = {"N", "O", "C"}
	Private ReadOnly typesOption() As structures_publiques_cps.etypeOptionCoordination = { _
		structures_publiques_cps.etypeOptionCoordination.Aucun, _
		structures_publiques_cps.etypeOptionCoordination.Optam, _
		structures_publiques_cps.etypeOptionCoordination.OptamCo}

	Private Sub Formoptps1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Combo1.Items.Clear()
		Combo1.Items.Add("Aucune")
		Combo1.Items.Add("OPTAM")
		Combo1.Items.Add("OPTAM-CO")
		Combo1.SelectedIndex = Math.Max(0, Array.IndexOf(codesOption, Trim(vbcartecps.optioncoordination.Value)))
		Text1.Text = Trim(vbcartecps.datepreminstall.Value)
		Check1.Checked = Text1.Text <> ""
		Text2.Text = Trim(vbcartecps.dateinstallsm.Value)
		Check2.Checked = Text2.Text <> ""
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If (Check1.Checked And Not IsDate(Text1.Text)) Or (Check2.Checked And Not IsDate(Text2.Text)) Then
			MsgBox("Date invalide (jj/mm/aaaa)", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		Dim datepremiere As String = IIf(Check1.Checked, Text1.Text, "")
		Dim datezone As String = IIf(Check2.Checked, Text2.Text, "")
		vbcartecps.optioncoordination.Value = codesOption(Combo1.SelectedIndex)
		vbcartecps.datepreminstall.Value = datepremiere
		vbcartecps.dateinstallsm.Value = datezone
		Interface_entree_cps.maj_praticien(typesOption(Combo1.SelectedIndex), datepremiere, datezone)
		Me.Close()
	End Sub
End Class
