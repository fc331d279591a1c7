' Works out the change owed on a payment between the amount billed and the amount handed over,
' each entered in euros or francs, and shows the result in both currencies. Any edit of either
' text box or any option change calls CmdCalcul_Click directly. The text handlers enable the
' calculate button only when both boxes pass CNumeric and IsNumeric. CmdCalcul_Click does nothing
' while the button is disabled, so option changes only recompute once the inputs are valid. On
' load, the billed amount is taken from the Formsoin form's paid amount.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library
Friend Class FrmFrEu
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Both amounts are brought to euros before subtracting. The billed amount is divided by
	''' 6.55957 unless OptEf(0) is checked, and the given amount unless OptEd(1) is checked.
	''' Example: billed 10 in euros, given 100 in francs: 100/6.55957 ≈ 15.2449, so Mtr ≈ 5.2449.
	''' That shows 5.24 euros and 34.40 francs to return.
	''' </summary>
	Sub CmdCalcul_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCalcul.Click
		
		Dim Mtf As Double
		Dim Mtd As Double
		Dim Mtr As Double
		
		Mtf = accesbd32.ZeroRsIVide(TxtMonFac(0).Text)
		Mtd = accesbd32.ZeroRsIVide(TxtMonDon(1).Text)
		
		If CmdCalcul.Enabled Then
			If OptEd(1).Checked And OptEf(0).Checked Then Mtr = Mtd - Mtf
			If OptEd(1).Checked = False And OptEf(0).Checked Then
				Mtd = Mtd / 6.55957
				Mtr = Mtd - Mtf
			End If
			If OptEd(1).Checked = False And OptEf(0).Checked = False Then
				Mtd = Mtd / 6.55957
				Mtf = Mtf / 6.55957
				Mtr = Mtd - Mtf
			End If
			If OptEd(1).Checked And OptEf(0).Checked = False Then
				Mtf = Mtf / 6.55957
				Mtr = Mtd - Mtf
			End If
			
			Dim Texte As String
			' The sign picks colour and wording: negative means the patient still owes money, and
			' OLE &HFF is red. This runs before the 0.03 rounding, so -0.02 is shown in red as
			' 0.00 owed.
			If Mtr < 0 Then
				LblRE.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
				LblRF.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
				Texte = " du par le patient "
			Else
				LblRE.ForeColor = System.Drawing.ColorTranslator.FromOle(&H0)
				LblRF.ForeColor = System.Drawing.ColorTranslator.FromOle(&H0)
				Texte = " à rendre au patient "
			End If
			' Differences under 0.03 euro are shown as zero in both currencies.
			If System.Math.Abs(Mtr) < 0.03 Then Mtr = 0
			LblRE.Text = "Montant" & Texte & "en Euro(s) " & Mtr.ToString("0.00")
			' The franc figure is the euro result multiplied back by 6.55957, not the raw
			' difference in francs.
			LblRF.Text = "Montant" & Texte & "en Franc(s) " & (Mtr * 6.55957).ToString("0.00")
		End If
		
	End Sub
	
	Private Sub CmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdFermer.Click
		
		Me.Close()
		
	End Sub
	
	
	Private Sub CmdReinit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdReinit.Click
		TxtMonFac(0).Text = ""
		TxtMonDon(1).Text = ""
		LblRF.Text = ""
		LblRE.Text = ""
		' Disabling the button stops later option changes from recomputing until both boxes are
		' valid again.
		CmdCalcul.Enabled = False
	End Sub
	
	Private Sub FrmFrEu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    MsgBox("a supprimer ?")
		
		OptEf(0).Checked = True
		OptEd(1).Checked = True
		CmdCalcul.Enabled = False
    ' Setting this text fires TxtMonFac_TextChanged. The given-amount box is still empty, so the
    ' button stays disabled.
    TxtMonFac(0).Text = CDbl(Formsoin.FormSoin_Instance.Montantregle.Text).ToString("0.00")
    If Formsoin.FormSoin_Instance.Labeleuro.Visible = True Then
      OptFf(0).Checked = True
    Else
      OptFd(1).Checked = True
    End If
	End Sub
	''' <summary>
	''' An empty string returns True because the loop never runs. Only digits, commas and dots are
	''' accepted, so a sign or a space fails.
	''' </summary>
	Function CNumeric(ByRef str_Renamed As String) As Boolean
		
		Dim i As Integer
		Dim Z As Object
		Dim OK As Boolean
		
		' fonction qui vérifie que la chaîne de caract d'en entrée ne contient
		' que des chiffres, ou la virgule ou le point... sinon elle renvoie False
		
		CNumeric = True
		OK = True
		For i = 1 To Len(str_Renamed)
			Z = Mid(str_Renamed, i, 1)
      If Not (Z = "0" Or Z = "1" Or Z = "2" Or Z = "3" Or Z = "4" Or Z = "5" Or Z = "6" Or Z = "7" Or Z = "8" Or Z = "9" Or Z = "," Or Z = ".") Then OK = False
		Next i
		If OK = False Then
			CNumeric = False
		Else
			'Numériske ok
		End If
		
	End Function
	Private Sub OptEd_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptEd.CheckedChanged
    ' Both the newly checked and the unchecked button raise this event; only the checked one
    ' triggers a recompute.
    If eventSender.Checked Then
      Dim Index As Short = OptEd.GetIndex(eventSender)
      CmdCalcul_Click(CmdCalcul, New System.EventArgs())
    End If
	End Sub
	
	Private Sub OptEf_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptEf.CheckedChanged
    If eventSender.Checked Then
      Dim Index As Short = OptEf.GetIndex(eventSender)
      CmdCalcul_Click(CmdCalcul, New System.EventArgs())
    End If
	End Sub
	
	Private Sub OptFd_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptFd.CheckedChanged
    If eventSender.Checked Then
      Dim Index As Short = OptFd.GetIndex(eventSender)
      CmdCalcul_Click(CmdCalcul, New System.EventArgs())
    End If
	End Sub
	
	Private Sub OptFf_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptFf.CheckedChanged
    If eventSender.Checked Then
      Dim Index As Short = OptFf.GetIndex(eventSender)
      CmdCalcul_Click(CmdCalcul, New System.EventArgs())
    End If
	End Sub
	
	Private Sub TxtMonDon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMonDon.TextChanged
    Dim Index As Short = TxtMonDon.GetIndex(eventSender)
    If (TxtMonFac(0).Text <> "" And TxtMonDon(1).Text <> "" And CNumeric(TxtMonFac(0).Text) = True And CNumeric(TxtMonDon(1).Text) = True) Then
      ' A trailing dot is turned into a comma. Assigning Text re-enters this handler once, which
      ' then finds the comma and goes on. The caret is moved back to the end so typing continues.
      If VB.Right(TxtMonDon(Index).Text, 1) = "." Then
        TxtMonDon(Index).Text = VB.Left(TxtMonDon(Index).Text, Len(TxtMonDon(Index).Text) - 1) & ","
        TxtMonDon(Index).SelectionStart = Len(TxtMonDon(Index).Text)
        TxtMonDon(Index).Focus()
      End If
      ' CNumeric lets through strings such as "1,2,3", so IsNumeric is still needed before
      ' enabling the calculation.
      If IsNumeric(TxtMonFac(0).Text) And IsNumeric(TxtMonDon(1).Text) Then
        CmdCalcul.Enabled = True
        CmdCalcul_Click(CmdCalcul, New System.EventArgs())
      Else
        CmdCalcul.Enabled = False
      End If
    Else
      CmdCalcul.Enabled = False
    End If
	End Sub
	
	Private Sub TxtMonFac_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMonFac.TextChanged
    Dim Index As Short = TxtMonFac.GetIndex(eventSender)
    If (TxtMonFac(0).Text <> "" And TxtMonDon(1).Text <> "" And CNumeric(TxtMonFac(0).Text) = True And CNumeric(TxtMonDon(1).Text) = True) Then
      ' Same dot-to-comma rewrite as for the given amount, applied to the billed box.
      If VB.Right(TxtMonFac(Index).Text, 1) = "." Then
        TxtMonFac(Index).Text = VB.Left(TxtMonFac(Index).Text, Len(TxtMonFac(Index).Text) - 1) & ","
        TxtMonFac(Index).SelectionStart = Len(TxtMonFac(Index).Text)
        TxtMonFac(Index).Focus()
      End If
      If IsNumeric(TxtMonFac(0).Text) And IsNumeric(TxtMonDon(1).Text) Then
        CmdCalcul.Enabled = True
        CmdCalcul_Click(CmdCalcul, New System.EventArgs())
      Else
        CmdCalcul.Enabled = False
      End If
    Else
      CmdCalcul.Enabled = False
    End If
	End Sub
	''' <summary>
	''' An empty string gives 0. Anything else is converted implicitly to Short under Option Strict
	''' Off.
	''' </summary>
	Function VideDonZero(ByRef str_Renamed As Object) As Short
		
		If str_Renamed = "" Then
			VideDonZero = 0
		Else
			VideDonZero = str_Renamed
		End If
		
	End Function
	
End Class
