' Lets the user choose which work-accident record from the card data in
' vbcartevitale.VITALE.accidenttravail to apply to Formsoin. On load, Option1 is captioned from
' fields 3–5 and Option2 from fields 6–8; each is hidden when its fields are empty, and Option3 is
' always hidden. On confirmation, the chosen record's nine-digit organism code is split into
' region, caisse and centre, and the accident number, key and date are copied into Formsoin. The
' dependent totals are then recomputed and the form closes. Cancelling only unchecks
' Formsoin.Check1(1) and leaves Formsoin's fields unchanged.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class choixat
	Inherits System.Windows.Forms.Form
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The flag is True only while Formsoin's fields are being rewritten. It is set back to
        ' False before the recalculation calls at the end.
        choixatencours = True
		' Number, key and date are cleared first, so any branch that does not fill them leaves
		' them empty. This includes the case where no option is checked.
		Formsoin.noacc.Text = ""
		Formsoin.cleacc.Text = ""
		Formsoin.dateacc.Text = ""
		
		If Option1.Checked = True Then
            ' The ADR presentation code is replaced only when the ADR status is Succès and the
            ' differences form asks for it. Index 1 goes with the first card record, 2 with the
            ' second and 0 with Option4.
            If accesAdr.statutAdr = accesAdr.statutAdrType.Succès And My.Forms.frmDifferencesAdr.useDifferencesAt Then facfse.ident.naturePieceJointeAdr = accesAdr.ADR_codePresentationSupportAmoAT(1)
            ' The organism is padded to nine digits and split 2/3/4. For example, 011234567 gives
            ' region "01", caisse "123" and centre "4567".
            Formsoin.regacc.Text = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 2)
			Formsoin.caisseacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 3, 3)
			Formsoin.centacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 6, 4)
			
			' With Option Strict Off, the text is compared as a number, so region "01" matches 1.
			' In that case field 5 holds an eight-digit number plus a one-digit key. Otherwise it
			' holds a yyyymmdd date.
			If Formsoin.regacc.Text = 1 Then
				' For example, 231504127 gives number "23150412" and key "7".
				Formsoin.noacc.Text = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 8)
				Formsoin.cleacc.Text = Strings.Right(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 1)
                Dim jourat As String
                Dim moisat As String
				Dim anat As String
                ' Characters 5–6 and 3–4 of the padded number become the month and day parts, and
                ' the first two characters become the year.
                moisat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 5, 2)
                jourat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 3, 2)
                ' This is a numeric comparison. Values above 20 have 20 removed, so "35" becomes
                ' "15". CStr drops any leading zero, so "25" becomes "5".
                If jourat > 20 Then jourat = CStr(CDbl(jourat) - 20)
                anat = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 2)
				' The parts are joined in the order chars 5–6 / chars 3–4 / chars 1–2 and then
				' re-formatted. With 231504127, the string passed to Format is "04/15/23".
				Formsoin.dateacc.Text = VB6.Format(moisat & "/" & jourat & "/" & anat, "dd/mm/yyyy")
			Else
				' Field 5 is read as yyyymmdd and rearranged to dd/mm/yyyy. For example, 20230415
				' gives "15/04/2023".
				Formsoin.dateacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 7, 2) & "/" & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 4)
				Formsoin.dateacc.Text = VB6.Format(Formsoin.dateacc.Text, "dd/mm/yyyy")
				' A value that does not parse as a date is cleared rather than kept.
				If IsDate(Formsoin.dateacc.Text) = False Then Formsoin.dateacc.Text = ""
			End If
		End If
		
		If Option2.Checked = True Then
            ' This is the same sequence as the first record, but uses fields 6 and 8 and ADR index
            ' 2.
            If accesAdr.statutAdr = accesAdr.statutAdrType.Succès And My.Forms.frmDifferencesAdr.useDifferencesAt Then facfse.ident.naturePieceJointeAdr = accesAdr.ADR_codePresentationSupportAmoAT(2)
            Formsoin.regacc.Text = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 2)
			Formsoin.caisseacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 3, 3)
			Formsoin.centacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 6, 4)
            If Formsoin.regacc.Text = 1 Then
                Formsoin.noacc.Text = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 8)
                Formsoin.cleacc.Text = Strings.Right(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 1)

                Dim moisat As String
                Dim jourat As String
                Dim anat As String
                moisat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 5, 2)
                jourat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 3, 2)
                If jourat > 20 Then jourat = CStr(CDbl(jourat) - 20)
                anat = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 2)
                Formsoin.dateacc.Text = VB6.Format(moisat & "/" & jourat & "/" & anat, "dd/mm/yyyy")
            Else
                Formsoin.dateacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 7, 2) & "/" & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 4)
                Formsoin.dateacc.Text = VB6.Format(Formsoin.dateacc.Text, "dd/mm/yyyy")
                If IsDate(Formsoin.dateacc.Text) = False Then Formsoin.dateacc.Text = ""
            End If
		End If
		
		If Option3.Checked = True Then
			' Option3 ticks prems and blanks every accident field. Load hides this option.
			Formsoin.prems.CheckState = 1
			Formsoin.regacc.Text = ""
			Formsoin.caisseacc.Text = ""
			Formsoin.centacc.Text = ""
			Formsoin.noacc.Text = ""
			Formsoin.cleacc.Text = ""
			Formsoin.dateacc.Text = ""
		End If
		
		If Option4.Checked = True Then
            ' Option4 takes only the organism, from the default field 0. Number, key and date stay
            ' empty, and prems is unticked.
            If accesAdr.statutAdr = accesAdr.statutAdrType.Succès And My.Forms.frmDifferencesAdr.useDifferencesAt Then facfse.ident.naturePieceJointeAdr = accesAdr.ADR_codePresentationSupportAmoAT(0)

            Formsoin.prems.CheckState = 0
            ' When field 0 formats to nine zeros, the organism fields are blanked instead of being
            ' filled with zeros.
            If VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(0), "000000000") <> "000000000" Then
                Formsoin.regacc.Text = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(0), "000000000"), 2)
                Formsoin.caisseacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(0), "000000000"), 3, 3)
                Formsoin.centacc.Text = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(0), "000000000"), 6, 4)
            Else
                Formsoin.regacc.Text = ""
                Formsoin.caisseacc.Text = ""
                Formsoin.centacc.Text = ""
            End If
            Formsoin.noacc.Text = ""
            Formsoin.cleacc.Text = ""
            Formsoin.dateacc.Text = ""
		End If
        ' The recalculations and the partial-record display run only after the flag is reset, and
        ' in this order, before the dialog closes.
        choixatencours = False
        calculbasetauxremb()
        calcultotfds()
        voirenregpartiel()
        Me.Close()
    End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Cancelling touches none of the accident fields. It only unchecks item 1 of Check1 on
        ' Formsoin.
        Formsoin.Check1.Item(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.Close()
    End Sub

    Private Sub choixat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The caption starts with the default organism from field 0. The Option1 and Option2
        ' handlers replace it with the selected record's organism.
        Label1.Text = "Flux envoyé par défaut à " & vbcartevitale.VITALE.accidenttravail.Fields(0)
        Option3.Visible = False
        Option4.Text = "Autre AT non présent en carte"
        Dim cpt As Object
        Dim champ As Object
        Dim chainat As String
        Dim jourat As String
        Dim moisat As String
        Dim jourats As String
        Dim moisats As String
        Dim chainats As String
        Dim anat As String
        Dim anats As String

        For cpt = 0 To 8
            champ = vbcartevitale.VITALE.accidenttravail.Fields(cpt)
        Next cpt

        ' Option1 stays visible if field 4 is set, or if both the organism (3) and the number/date
        ' (5) are set.
        If vbcartevitale.VITALE.accidenttravail.Fields(4) <> "" Or (vbcartevitale.VITALE.accidenttravail.Fields(3) <> "" And vbcartevitale.VITALE.accidenttravail.Fields(5) <> "") Then
            ' This first tries to read field 5 as a yyyymmdd date. The result is empty or invalid
            ' when field 5 is an accident number.
            chainat = VB6.Format(Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 7, 2) & "/" & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000"), 4), "dd/mm/yyyy")
            ' Field 5 is decoded as a number when field 4 is "01" or when the date attempt failed.
            ' In that case chars 5–6 are the day, chars 3–4 the month (minus 20 above 20) and
            ' chars 1–2 the year, and the caption also shows the nine-digit number.
            If vbcartevitale.VITALE.accidenttravail.Fields(4) = "01" Or IsDate(chainat) = False Then
                jourat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 5, 2)
                moisat = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 3, 2)
                If moisat > 20 Then moisat = CStr(CDbl(moisat) - 20)
                anat = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000"), 2)
                Option1.Text = vbcartevitale.VITALE.accidenttravail.Fields(3) & " " & vbcartevitale.VITALE.accidenttravail.Fields(4) & " n° " & VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(5), "000000000") & " du " & VB6.Format(jourat & "/" & moisat & "/" & anat, "dd/mm/yyyy")
            Else
                ' For a valid date, the caption shows only the organism, field 4 and the
                ' dd/mm/yyyy date.
                Option1.Text = vbcartevitale.VITALE.accidenttravail.Fields(3) & " " & vbcartevitale.VITALE.accidenttravail.Fields(4) & " du " & chainat
            End If
        Else
            Option1.Visible = False
        End If
        ' The second record follows the same rules as the first, and is additionally rejected when
        ' field 8 is "0".
        If vbcartevitale.VITALE.accidenttravail.Fields(7) <> "" Or (vbcartevitale.VITALE.accidenttravail.Fields(6) <> "" And vbcartevitale.VITALE.accidenttravail.Fields(8) <> "" And vbcartevitale.VITALE.accidenttravail.Fields(8) <> "0") Then
            Option2.Visible = True
            chainats = VB6.Format(Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 7, 2) & "/" & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 5, 2) & "/" & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000"), 4), "dd/mm/yyyy")
            If vbcartevitale.VITALE.accidenttravail.Fields(7) = "01" Or IsDate(chainats) = False Then
                jourats = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 5, 2)
                moisats = Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 3, 2)
                If moisats > 20 Then moisats = CStr(CDbl(moisats) - 20)
                anats = Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000"), 2)
                Option2.Text = vbcartevitale.VITALE.accidenttravail.Fields(6) & " " & vbcartevitale.VITALE.accidenttravail.Fields(7) & " n° " & VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(8), "000000000") & " du " & VB6.Format(jourats & "/" & moisats & "/" & anats, "dd/mm/yyyy")
            Else
                Option2.Text = vbcartevitale.VITALE.accidenttravail.Fields(6) & " " & vbcartevitale.VITALE.accidenttravail.Fields(7) & " du " & chainats
            End If
        Else
            Option2.Visible = False
        End If

    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        If eventSender.Checked Then
            ' The label shows the first record's organism split 2/3/4 with spaces. For example,
            ' 011234567 gives "Flux envoyé à 01 123 4567".
            Label1.Text = "Flux envoyé à " & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 2) & " " & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 3, 3) & " " & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(3), "000000000"), 6, 4)
        End If
    End Sub
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then
            Label1.Text = "Flux envoyé à " & Strings.Left(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 2) & " " & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 3, 3) & " " & Mid(VB6.Format(vbcartevitale.VITALE.accidenttravail.Fields(6), "000000000"), 6, 4)
        End If
    End Sub

End Class
