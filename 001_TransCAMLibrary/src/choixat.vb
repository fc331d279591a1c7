' Lets the user pick which work-accident record from the VITALE card the invoice is sent under,
' then hands the result to interface_librairie.choixAccidentDeTravail and closes. On load, the
' form labels Option1 from fields 3–5 and Option2 from fields 6–8 of VITALE.accidenttravail,
' hiding either one when its fields are empty, and shows field 0 as the default destination.
' Command1 decodes the checked option into a tChoixAt: the organism split into regime, caisse and
' centre, plus accident number, key and date. Command2 reports a cancel, and the Option handlers
' only retitle Label1.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class choixat
	Inherits System.Windows.Forms.Form

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim myChoix As tChoixAt
		Dim Mois, JOUR, ANNEE As String
		' choixatencours stays True only while the choice is being decoded; it is reset before the
		' callback runs.
		choixatencours = True
		myChoix.premiersSoins = ""
		myChoix.noacc = ""
		myChoix.cleacc = ""
		myChoix.dateacc = ""
		' Option1 reads the first card record: field 3 is the organism and field 5 the accident
		' number or date. Option2 below does the same on fields 6 and 8. naturePieceJointeAdr is
		' overwritten only when statutAdr is Succès and useDifferencesAt is set.
		If Option1.Checked = True Then
			If statutAdr = statutAdrType.Succès And useDifferencesAt Then
				facfse.ident.naturePieceJointeAdr = ADR_codePresentationSupportAmoAT(1)
			End If
			' The organism is zero-padded to 9 digits and cut 2/3/4. For example 11234567 becomes
			' "011234567", giving regacc "01", caisseacc "123" and centacc "4567".
			myChoix.regacc = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 2)
			myChoix.caisseacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 3, 3)
			myChoix.centacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 6, 4)

			' With Option Strict Off, regacc "01" compares numerically equal to 1. Regime 01
			' stores a 9-digit number laid out as YY DD MM plus digits. Example: 243205123 gives
			' year 24, day 32 reduced by 20 to 12, month 05, noacc 24320512 and cleacc 3.
			If myChoix.regacc = 1 Then
				myChoix.noacc = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 8)
				myChoix.cleacc = Strings.Right(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 1)
				Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 5, 2)
				JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 3, 2)
				If JOUR > 20 Then
					JOUR = JOUR - 20
				End If
				ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 2)
				' The date string is assembled in month/day/year order before being passed through
				' VB6.Format.
				myChoix.dateacc = VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			Else
				' Other regimes hold the date as YYYYMMDD, and noacc and cleacc stay empty.
				' Characters 7–8, 5–6 and 1–4 give day, month and year, so 20240512 builds
				' "12/05/2024".
				myChoix.dateacc = VB6.Format(Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 7, 2) & "/" & Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 4), "dd/mm/yyyy")
				' A value that does not parse as a date leaves dateacc empty.
				If Not IsDate(myChoix.dateacc) Then myChoix.dateacc = ""
			End If
		End If
		If Option2.Checked = True Then
			If statutAdr = statutAdrType.Succès And useDifferencesAt Then
				facfse.ident.naturePieceJointeAdr = ADR_codePresentationSupportAmoAT(2)
			End If
			myChoix.regacc = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 2)
			myChoix.caisseacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 3, 3)
			myChoix.centacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 6, 4)

			If myChoix.regacc = 1 Then
				myChoix.noacc = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 8)
				myChoix.cleacc = Strings.Right(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 1)
				Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 5, 2)
				JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 3, 2)
				If JOUR > 20 Then
					JOUR = JOUR - 20
				End If
				ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 2)
				myChoix.dateacc = VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			Else
				myChoix.dateacc = VB6.Format(Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 7, 2) & "/" & Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 4), "dd/mm/yyyy")
				If Not IsDate(myChoix.dateacc) Then myChoix.dateacc = ""
			End If
		End If
		' Option3 clears every accident field and marks premiersSoins "O".
		If Option3.Checked = True Then
			myChoix.premiersSoins = "O"
			myChoix.regacc = ""
			myChoix.caisseacc = ""
			myChoix.centacc = ""
			myChoix.noacc = ""
			myChoix.cleacc = ""
			myChoix.dateacc = ""
		End If

		' Option4 ignores both card records. premiersSoins becomes "N" and only the organism from
		' field 0 is kept; an all-zero field 0 leaves the organism empty.
		If Option4.Checked = True Then
			If statutAdr = statutAdrType.Succès And useDifferencesAt Then
				facfse.ident.naturePieceJointeAdr = ADR_codePresentationSupportAmoAT(0)
			End If
			myChoix.premiersSoins = "N"
			If VB6.Format(VITALE.accidenttravail.Fields(0), "000000000") <> "000000000" Then
				myChoix.regacc = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(0), "000000000"), 2)
				myChoix.caisseacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(0), "000000000"), 3, 3)
				myChoix.centacc = Mid(VB6.Format(VITALE.accidenttravail.Fields(0), "000000000"), 6, 4)
			Else
				myChoix.regacc = ""
				myChoix.caisseacc = ""
				myChoix.centacc = ""
			End If
			myChoix.noacc = ""
			myChoix.cleacc = ""
			myChoix.dateacc = ""
		End If
		choixatencours = False

		' Each option is tested by a separate If, so the fields come from whichever options are
		' checked. If none is checked, only the four fields cleared at the top are assigned.
		' Command1 passes False here, whereas Command2 passes True.
		interface_librairie.choixAccidentDeTravail(False, myChoix)
		Me.Close()

	End Sub

	''' <summary>
	''' Cancel path: reports True with a tChoixAt that is never filled, then closes the form.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim myChoix As tChoixAt
		interface_librairie.choixAccidentDeTravail(True, myChoix)
		Me.Close()
	End Sub


	Private Sub choixat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Y As String
		Dim i As Object
		Dim Mois, JOUR, ANNEE As String

		' Field 0 is shown as the destination until another option is picked. Option3 is hidden,
		' so it cannot be chosen from this form.
		Label1.Text = "Flux envoyé par défaut à " & VITALE.accidenttravail.Fields(0)
		Option3.Visible = False
		Option4.Text = "Autre AT non présent en carte"

		For i = 0 To 8
			Y = VITALE.accidenttravail.Fields(i)
		Next i
		' Option1 stays visible if field 4 is set, or if fields 3 and 5 are both set. Field 5 is
		' first read as YYYYMMDD. When field 4 is "01" or that reading is not a date, it is reread
		' as the 9-digit YY DD MM number, with days above 20 lowered by 20, and the label also
		' shows that number.
		If VITALE.accidenttravail.Fields(4) <> "" Or (VITALE.accidenttravail.Fields(3) <> "" And VITALE.accidenttravail.Fields(5) <> "") Then
			Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 7, 2)
			JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 5, 2)
			ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 4)
			Y = VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			If VITALE.accidenttravail.Fields(4) = "01" Or Not IsDate(Y) Then
				Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 5, 2)
				JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 3, 2)
				If JOUR > 20 Then
					JOUR = JOUR - 20
				End If
				ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"), 2)
				Option1.Text = VITALE.accidenttravail.Fields(3) & " " & VITALE.accidenttravail.Fields(4) & " n° " & VB6.Format(VITALE.accidenttravail.Fields(5), "000000000") & " du " & VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			Else
				Option1.Text = VITALE.accidenttravail.Fields(3) & " " & VITALE.accidenttravail.Fields(4) & " du " & Y
			End If

		Else
			Option1.Visible = False
		End If
		' The second record on fields 6–8 is labelled the same way. Without field 7, a field 8 of
		' "0" keeps Option2 hidden.
		If VITALE.accidenttravail.Fields(7) <> "" Or (VITALE.accidenttravail.Fields(6) <> "" And VITALE.accidenttravail.Fields(8) <> "" And VITALE.accidenttravail.Fields(8) <> "0") Then
			Option2.Visible = True
			Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 7, 2)
			JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 5, 2)
			ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 4)
			Y = VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			If VITALE.accidenttravail.Fields(7) = "01" Or Not IsDate(Y) Then
				Mois = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 5, 2)
				JOUR = Mid(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 3, 2)
				If JOUR > 20 Then
					JOUR = JOUR - 20
				End If
				ANNEE = Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"), 2)
				Option2.Text = VITALE.accidenttravail.Fields(6) & " " & VITALE.accidenttravail.Fields(7) & " n° " & VB6.Format(VITALE.accidenttravail.Fields(8), "000000000") & " du " & VB6.Format(Mois & "/" & JOUR & "/" & ANNEE, "dd/mm/yyyy")
			Else
				Option2.Text = VITALE.accidenttravail.Fields(6) & " " & VITALE.accidenttravail.Fields(7) & " du " & Y
			End If
		Else
			Option2.Visible = False
		End If
	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		If eventSender.Checked Then
			' Shows the chosen organism in the same 2/3/4 grouping that Command1 stores, for
			' example "01 123 4567".
			Label1.Text = "Flux envoyé à " & Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 2) & " " & Mid(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 3, 3) & " " & Mid(VB6.Format(VITALE.accidenttravail.Fields(3), "000000000"), 6, 4)
		End If
	End Sub

	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		If eventSender.Checked Then
			' Same split, applied to the second record's organism in field 6.
			Label1.Text = "Flux envoyé à " & Strings.Left(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 2) & " " & Mid(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 3, 3) & " " & Mid(VB6.Format(VITALE.accidenttravail.Fields(6), "000000000"), 6, 4)
		End If
	End Sub
End Class
