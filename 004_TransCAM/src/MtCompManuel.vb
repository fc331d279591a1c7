' Lets the user review and override the complementary (AMC) reimbursement amount for each billed
' act before it is recorded. chargerFacture walks saisiefse and facfse once, on first activation,
' and fills a list plus three parallel arrays indexed by 1-based list position. Selecting a list
' row shows that act's figures, and leaving the amount box validates the entry and stores it.
' Command1 commits the pending entry and passes every flagged amount to ajouteForcageAMC; Command2
' closes without saving.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.Interface_entree_librairie
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.Interface_entree_complementaire
Friend Class MtCompManuel
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Maps a 1-based list position to its saisiefse index (column 1) and its prestfac index within
	''' that entry (column 2); row 0 is never filled.
	''' </summary>
	Dim tabcorres(201, 2) As Short
	''' <summary>
	''' Amount proposed or entered for each list position, which may differ from facfse until saved.
	''' </summary>
	Dim mtcorres(201) As Double
	''' <summary>
	''' True marks a position whose amount EnregistrementMtComp will send to ajouteForcageAMC.
	''' </summary>
	Dim mtcorresforce(201) As Boolean
	Dim cur_index As Short
	Dim dejaCharge As Boolean
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Runs the same validation as leaving the box so the amount still being typed is stored
		' before saving.
		G1610C15_Leave(G1610C15, New System.EventArgs())
		EnregistrementMtComp()
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Activated fires every time the form regains focus, so the list and amounts are built from
	''' facfse only on the first activation after the form is shown.
	''' </summary>
	Private Sub MtCompManuel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If dejaCharge Then Exit Sub
		dejaCharge = True
		chargerFacture()
		If Lactes.Items.Count > 0 Then
			Lactes.SelectedIndex = 0
			cur_index = 1
		End If
	End Sub
	Private Sub MtCompManuel_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Cleared so that the next showing of the form rebuilds the list on activation.
		dejaCharge = False
	End Sub
	Private Sub chargerFacture()
		Dim cptsaisiefse, cptprestfac As Short
		Lactes.SelectedIndex = -1
		Lactes.Items.Clear()
		' Scanning stops at the first entry with an empty prestasaisie, and within an entry at the
		' first prestfac that points to an empty act code.
		For cptsaisiefse = 0 To 200
			If saisiefse(cptsaisiefse).prestasaisie = "" Then Exit For
			For cptprestfac = 0 To 200
				If facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).presta_Renamed = "" Then Exit For
				Lactes.Items.Add(saisiefse(cptsaisiefse).datesaisie & " - " & facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).presta_Renamed)
				' Items.Count right after Add is the new row's 1-based position, so slot 0 stays
				' unused.
				tabcorres(Lactes.Items.Count, 1) = cptsaisiefse
				tabcorres(Lactes.Items.Count, 2) = cptprestfac
				mtcorres(Lactes.Items.Count) = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembcomp
				' For "HN" acts the stored rembcomp is kept as is and only flagged when positive.
				If facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).presta_Renamed = "HN" Then
					If mtcorres(Lactes.Items.Count) > 0 Then mtcorresforce(Lactes.Items.Count) = True
				Else
					' Cap is the rounded baseremb minus rembamo minus mtm, e.g. 25.00 - 17.50 -
					' 1.00 gives 6.50; a zero or over-cap amount is flagged, but replaced by the
					' cap only when rembcomp is zero or rembamo + rembcomp exceeds montantpaye.
					If mtcorres(Lactes.Items.Count) = 0 Or mtcorres(Lactes.Items.Count) > arrondi1_lib(facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).baseremb - facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembamo - facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).mtm) Then
						If facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembcomp = 0 Or facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembamo + facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembcomp > facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).montantpaye Then mtcorres(Lactes.Items.Count) = arrondi1_lib(facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).baseremb - facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembamo - facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).mtm)
						mtcorresforce(Lactes.Items.Count) = True
					Else
						mtcorresforce(Lactes.Items.Count) = False
					End If
				End If
			Next 
		Next cptsaisiefse
		' Fields stay blank and the amount box disabled until a row is selected.
		EffacerMontants()
	End Sub
	Public Function DAMJ2D(ByRef p As String) As Date
		' Rearranges an 8-character year-month-day string into day/month/year text and parses it
		' with CDate under the current culture.
		DAMJ2D = CDate(Mid(p, 7, 2) & "/" & Mid(p, 5, 2) & "/" & VB.Left(p, 4))
	End Function
	
	Public Function MtC2MtE(ByRef p As String) As Double
        MtC2MtE = CDbl(p)
		' Input is in hundredths, so "1250" gives 12.5.
		MtC2MtE = MtC2MtE / 100
	End Function
	
	Private Sub G1610C15_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G1610C15.TextChanged
		If Not IsNumeric(MontantPoint2Virgule(G1610C15.Text)) Then
			G1610C15.ForeColor = System.Drawing.Color.Red
		Else
			G1610C15.ForeColor = System.Drawing.Color.Black
		End If
	End Sub
	
	Private Sub G1610C15_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles G1610C15.KeyPress
		conv_keyascii(eventArgs)
	End Sub
	
	Private Sub G1610C15_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G1610C15.Leave
		Dim cptsaisiefse, cptprestfac As Short
		Dim montantpaye As Double
		G1610C15.Text = Trim(G1610C15.Text)
		' An empty box is treated as a zero AMC amount.
		If Len(G1610C15.Text) = 0 Then G1610C15.Text = "0"
        If Not IsNumeric(MontantPoint2Virgule(G1610C15.Text)) Then
            MsgBox("Le montant saisi est invalide...", MsgBoxStyle.Exclamation, "TransCAM")
            G1610C15.Text = mtcorres(cur_index).ToString("0.00")
		Else
			cptsaisiefse = tabcorres(cur_index, 1)
			cptprestfac = tabcorres(cur_index, 2)
            ' Rewriting the text with two decimals raises TextChanged again, which recolours the
            ' box.
            G1610C15.Text = CDbl(MontantPoint2Virgule(G1610C15.Text)).ToString("0.00")
            montantpaye = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).montantpaye
			Dim rembamo As Double = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembamo
            Dim rembcomp As Double = CDbl(Trim(MontantPoint2Virgule(Me.G1610C15.Text)))
			' Both sides are rounded before comparing; with montantpaye 30.00 and rembamo 21.00,
			' entering 10 is refused (31 > 30) and 9 is accepted.
			If arrondi1_lib(rembcomp + rembamo) > arrondi1_lib(montantpaye) Then
                MsgBox("Le montant des remboursements AMO+AMC ne peut pas être supérieur au montant facturé de " & arrondi1_lib(montantpaye).ToString("0.00"), MsgBoxStyle.Exclamation, "TransCAM")
                G1610C15.Text = mtcorres(Me.cur_index).ToString("0.00")
            ElseIf rembcomp < 0 Then
                MsgBox("Le montant des remboursements AMC ne peut pas être négatif.", MsgBoxStyle.Exclamation, "TransCAM")
                G1610C15.Text = mtcorres(cur_index).ToString("0.00")
            Else
                ' Any accepted entry is flagged for saving, even when it equals the proposed
                ' amount.
                mtcorres(cur_index) = CDbl(Trim(MontantPoint2Virgule(G1610C15.Text)))
                mtcorresforce(cur_index) = True
			End If
		End If
	End Sub
	
	Private Sub Lactes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lactes.SelectedIndexChanged
		' List indexes start at 0 and the arrays at 1; a cleared selection (-1) gives 0, the
		' unused slot.
		cur_index = Lactes.SelectedIndex + 1
		AfficherMontants(cur_index)
	End Sub
	
	Function mtv2b(ByRef p As String) As String
		Dim index As Short
        mtv2b = ""
		Dim l As Short = Len(p)
        For index = 1 To l
            ' Drops every point and comma, so "12,50" becomes "1250", the hundredths form MtC2MtE
            ' expects.
            If Mid(p, index, 1) = "." Or Mid(p, index, 1) = "," Then
                mtv2b = mtv2b
            Else
                mtv2b = mtv2b & Mid(p, index, 1)
            End If
        Next
	End Function
	
	Sub AfficherMontants(ByRef ind As Short)
		Dim cptsaisiefse, cptprestfac As Short
		cptsaisiefse = tabcorres(ind, 1)
		cptprestfac = tabcorres(ind, 2)
		G1610C15.Enabled = True
		G1610C2.Text = saisiefse(cptsaisiefse).datesaisie
		G1610C4.Text = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).presta_Renamed
		G1610C8.Text = CStr(facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).coefficient)
		G1610C9.Text = CStr(facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).quantite)
		G1610C10.Text = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).montantpaye.ToString("0.00")
		G1610C12.Text = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).baseremb.ToString("0.00")
		G1610C13.Text = CStr(facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).tauxremb)
		G1610C14.Text = facfse.prest(saisiefse(cptsaisiefse).prestfac(cptprestfac)).rembamo.ToString("0.00")
		' The box shows the value held in mtcorres, not facfse, so earlier edits reappear when a
		' row is reselected.
		G1610C15.Text = mtcorres(ind).ToString("0.00")
	End Sub
	
	Sub EffacerMontants()
		G1610C15.Enabled = False
		G1610C2.Text = ""
		G1610C4.Text = ""
		G1610C8.Text = ""
		G1610C9.Text = ""
		G1610C10.Text = ""
		G1610C12.Text = ""
		G1610C13.Text = ""
		G1610C14.Text = ""
		G1610C15.Text = ""
	End Sub
	
	Sub EnregistrementMtComp()
		Dim index As Short
		' Unfilled positions keep their default False flag and are skipped.
		For index = 1 To 201
            If mtcorresforce(index) Then
                ajouteForcageAMC(tabcorres(index, 1), tabcorres(index, 2), mtcorres(index))
            End If
        Next
	End Sub
End Class
