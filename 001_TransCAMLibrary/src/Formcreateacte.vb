' Edits one act and saves it to several tables in a single validated pass. The change handlers set
' the modifie, modifiet and modifiez flags whenever enchargement is not set. Command1_Click checks
' every input box first and stops at the first bad value, leaving the form open. It then writes
' through the majbase_* routines on the form's recordsets rsts, rspe, rspr, rspd and rspq, closes
' them, records FORCAGE parameters for the flags that are set, refreshes shared data and closes
' the form. Command3 switches between a compact layout and one that shows the SSTab1 tab control,
' and Load always opens in the compact layout.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class Formcreateacte
	Inherits System.Windows.Forms.Form

	Public WithEvents CheckEXCLUPS As System.Windows.Forms.CheckBox
	
    ''' <summary>
    ''' Each plain change handler follows the same pattern: the enchargement guard stops
    ''' programmatic fills from counting as user edits. The flag it sets decides what Command1_Click
    ''' does later: modifie affects the prestation code, while modifiet and modifiez each cause one
    ''' FORCAGE parameter to be written.
    ''' </summary>
    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check10_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check10.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check11_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check11.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check12_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check12.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check13_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check13.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check14_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check14.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check15_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check15.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check16_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check16.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check17_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check17.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check18_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check18.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check19_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check19.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    ''' <summary>
    ''' Fills default reimbursement rates and does not set any modified flag. Checked gives 100/100.
    ''' Unchecked gives 70/85 for a Prescripteur card type and 60/80 for any other type. Both boxes
    ''' are overwritten, so any rates typed earlier are lost when the box is toggled.
    ''' </summary>
    Private Sub Check20_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check20.CheckStateChanged
        If Check20.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text9.Text = "100"
            Text10.Text = "100"
        Else
            If getTypeCpsActuelle() = typeCps.Prescripteur Then
                Text9.Text = "70"
                Text10.Text = "85"
            Else
                Text9.Text = "60"
                Text10.Text = "80"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Check21 and Check22 feed modifiet, which makes the save write FORCAGET = "1".
    ''' </summary>
    Private Sub Check21_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check21.CheckStateChanged
        If Not enchargement Then
            modifiet = True
        End If
    End Sub

    Private Sub Check22_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check22.CheckStateChanged
        If Not enchargement Then
            modifiet = True
        End If
    End Sub

    Private Sub Check23_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check23.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check24_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check24.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check25_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check25.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check26_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check26.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    ''' <summary>
    ''' Check27 and Checksmg feed modifiez, which makes the save write FORCAGEZ = "1".
    ''' </summary>
    Private Sub Check27_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check27.CheckStateChanged
        If Not enchargement Then
            modifiez = True
        End If
    End Sub

    Private Sub Check28_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check28.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    ''' <summary>
    ''' Only the change to Checked is handled. It enables the two coefficient boxes Text7 and Text8
    ''' and marks the form modified. Unchecking runs none of these statements.
    ''' </summary>
    Private Sub Check5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check5.CheckStateChanged
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text7.Enabled = True
            Text8.Enabled = True
            If Not enchargement Then
                modifie = True
            End If
        End If
    End Sub

    Private Sub Check6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check6.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check7.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check8.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Check9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check9.CheckStateChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub CheckSMG_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checksmg.CheckStateChanged
        If Not enchargement Then
            modifiez = True
        End If
    End Sub

    Private Sub Combogfd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combogfd.TextChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Combogfg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combogfg.TextChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    Private Sub Combonomenc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combonomenc.TextChanged
        If Not enchargement Then
            modifie = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the inputs, then saves. Every Exit Sub happens before any write, so a rejected
    ''' entry leaves the recordsets open and the user can correct the value and click again.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Text1 must already be upper case. The KeyPress handler upper-cases typed characters, but
        ' text entered another way may not be, so "ab12" is rejected here.
        If UCase(Text1.Text) <> Text1.Text Then
            MsgBox("Les actes saisis doivent être en majuscule")
            Exit Sub
        End If
        ' Each code may be at most 8 characters after trimming. An empty code passes this check.
        If Len(Trim(UCase(CStr(Combonomenc.Text)))) > 8 Then
            MsgBox("Type de nomenclature invalide")
            Exit Sub
        End If
        If Len(Trim(UCase(CStr(Combogfg.Text)))) > 8 Then
            MsgBox("Groupe fonctionnel invalide")
            Exit Sub
        End If
        If Len(Trim(UCase(CStr(Combogfd.Text)))) > 8 Then
            MsgBox("Groupe fonctionnel invalide")
            Exit Sub
        End If

        ' The price in Text3 is required, because IsNumeric("") is False. Text4 and Text5 are
        ' optional and default to "0", so CDbl never sees an empty string.
        If Text3.Text <> "" Then
            Text3.Text = MontantPoint2Virgule(Text3.Text)
        End If
        If Not IsNumeric(Text3.Text) Then
            MsgBox("Prix invalide")
            Exit Sub
        End If
        If Text4.Text <> "" Then
            Text4.Text = MontantPoint2Virgule(Text4.Text)
            If Not IsNumeric(Text4.Text) Then
                MsgBox("Prix invalide")
                Exit Sub
            End If
        Else
            Text4.Text = "0"
        End If
        ' Coefficients are only checked when Check5 is ticked, and an empty coefficient is
        ' allowed. It later becomes the -1 default.
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text7.Text = MontantPoint2Virgule(Text7.Text)
            Text8.Text = MontantPoint2Virgule(Text8.Text)
            If (Text7.Text <> "" And Not IsNumeric((Text7.Text))) Or (Text8.Text <> "" And Not IsNumeric((Text8.Text))) Then
                MsgBox("Coefficient invalide")
                Exit Sub
            End If
        End If
        If Text5.Text <> "" Then
            Text5.Text = MontantPoint2Virgule(Text5.Text)
            If Not IsNumeric((Text5.Text)) Then
                MsgBox("Prix invalide")
                Exit Sub
            End If
        Else
            Text5.Text = "0"
        End If
        If Not IsDate(Text6.Text) Then
            MsgBox("Date de debut invalide")
            Exit Sub
        End If


        ' The first dot becomes a comma, but only if the text with all dots replaced by commas is
        ' numeric. For example, "72.5" becomes Left "72" & "," & Right "5", giving "72,5". The
        ' rate is still required, so an empty box fails the next check.
        If Text9.Text <> "" Then
            If (InStr(1, Text9.Text, ".") <> 0) Then
                If IsNumeric(Replace(Text9.Text, ".", ",")) Then
                    Text9.Text = VB.Left(Text9.Text, InStr(1, Text9.Text, ".") - 1) & "," & VB.Right(Text9.Text, Len(Text9.Text) - InStr(1, Text9.Text, "."))

                End If
            End If
        End If
        If Not IsNumeric((Text9.Text)) Then
            MsgBox("Taux de remboursement invalide")
            Exit Sub
        End If
        If Text10.Text <> "" Then
            If (InStr(1, Text10.Text, ".") <> 0) Then
                If IsNumeric(Replace(Text10.Text, ".", ",")) Then
                    Text10.Text = VB.Left(Text10.Text, InStr(1, Text10.Text, ".") - 1) & "," & VB.Right(Text10.Text, Len(Text10.Text) - InStr(1, Text10.Text, "."))

                End If
            End If
        End If
        If Not IsNumeric((Text10.Text)) Then
            MsgBox("Taux de remboursement CRPCEN invalide")
            Exit Sub
        End If

        ' Each age bound is optional. A bound that is filled in must be numeric, and it is passed
        ' on as raw text.
        If Text11.Text <> "" Then
            If Not IsNumeric((Text11.Text)) Then
                MsgBox("Age minimum invalide")
                Exit Sub
            End If
        End If
        If Text12.Text <> "" Then
            If Not IsNumeric((Text12.Text)) Then
                MsgBox("Age minimum invalide")
                Exit Sub
            End If
        End If
        If Text13.Text <> "" Then
            If Not IsNumeric((Text13.Text)) Then
                MsgBox("Age maximum invalide")
                Exit Sub
            End If
        End If
        If Text14.Text <> "" Then
            If Not IsNumeric((Text14.Text)) Then
                MsgBox("Age maximum invalide")
                Exit Sub
            End If
        End If

        ' Both EOF and BOF being true means rsts is empty, so there is no existing tariff. An
        ' existing row blocks the save if it ends before 31/12/2099 or starts after now. The text
        ' boxes already rewritten with commas keep their new values when this aborts.
        If Not (rsts.EOF And rsts.BOF) Then
            If rsts.Fields.Item("finvalid").Value < CDate("31/12/2099") Or rsts.Fields.Item("debutvalid").Value > Now Then
                MsgBox("Tarif SS existant pour cet acte. Mise à jour impossible")
                Exit Sub
            End If
        End If

        ' Writes the tariff row for the current card situation, situcps(situec). Text3, Text5 and
        ' Text4 are the amounts, validity runs from Text6 to 31/12/3999, and the date literals are
        ' written day first.
        majbase_majprixprest_selection(rsts, Trim(Text1.Text), situcps(situec).Fields(13), situcps(situec).Fields(14), CDbl(Text3.Text), 0, situcps(situec).Fields(12), CDbl(Text5.Text), CDbl(Text4.Text), CDate(Text6.Text), CDate("31/12/3999"), False)

        ' Val followed by the "#0" format turns field 13 into plain digits; for example, "07"
        ' becomes "7".
        majbase_majsaisieactes_selection(rspe, Trim(Text1.Text), Trim(Text1.Text), VB6.Format(Val(situcps(situec).Fields(13)), "#0"), Trim(Text1.Text), CDbl(Text3.Text), True, Date.MinValue, True, False, False, "", "", "")


        ' The prestation code is "A" when rspr has no row. It is "C" when a row exists, the form
        ' was modified and the forcage field is empty according to videsinull. Otherwise it stays
        ' "".
        Dim c As String = ""
		If rspr.EOF And rspr.BOF Then
			c = "A"
		Else 
			If modifie Then
				If videsinull(rspr.Fields.Item("forcage")) = "" Then
					c = "C"
				End If
			End If
		End If

        ' Option3, Option4 and Option5 map to "A", "S" and "D". If none of them is selected, the
        ' code is "K".
        Dim cp As String = ""
        If Option3.Checked Then
            cp = "A"
        ElseIf Option4.Checked Then
            cp = "S"
        ElseIf Option5.Checked Then
            cp = "D"
        Else
            cp = "K"
        End If
        majbase_majprestation_selection(rspr, Trim(Text1.Text), Trim(Text2.Text), c, Check22.Checked, cp, Trim(UCase(CStr(Combonomenc.Text))), Trim(UCase(CStr(Combogfg.Text))), Trim(UCase(CStr(Combogfd.Text))), Check28.Checked)

        ' -1 is the value passed when Check5 is unticked or the box is not numeric, for example
        ' empty. CSng narrows the typed value to Single.
        Dim seuil As Single = -1
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked And IsNumeric(Text7.Text) Then
            seuil = CSng(Text7.Text)
        End If

        Dim plafond As Single = -1
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked And IsNumeric(Text8.Text) Then
            plafond = CSng(Text8.Text)
        End If

        ' When Check20 is ticked, all four rates are 100. Otherwise tcp1 and tcp4 come from the
        ' text boxes, so "72,5" gives 72.5. tcp2 is 70 for a Prescripteur card type and 60 for any
        ' other type, and tcp3 is always 50. Note that tcp2 differs from the 85/80 default Check20
        ' puts in Text10.
        Dim tcp1 As Single
        Dim tcp2 As Single
        Dim tcp3 As Single
        Dim tcp4 As Single
        If Check20.CheckState = System.Windows.Forms.CheckState.Checked Then
            tcp1 = 100
            tcp2 = 100
            tcp3 = 100
            tcp4 = 100
        Else
            tcp1 = CDbl(Text9.Text)
            tcp4 = CDbl(Text10.Text)
            If getTypeCpsActuelle() = typeCps.Prescripteur Then
                tcp2 = 70
                tcp3 = 50
            Else
                tcp2 = 60
                tcp3 = 50
            End If
        End If

        ' Boolean options are sent as "O"/"N". Only Option1 is read; when Option2 is the selected
        ' one, this simply gives "N".
        majbase_majprestadiv_selection(rspd, Trim(Text1.Text), IIf(Check2.Checked, "O", "N"), IIf(Check3.Checked, "O", "N"), IIf(Check4.Checked, "O", "N"), IIf(Option1.Checked, "O", "N"), IIf(Check5.Checked, "O", "N"), seuil, plafond, IIf(Check1.Checked, "O", "N"), IIf(Check6.Checked, "O", "N"), tcp1, tcp2, tcp3, tcp4, Check27.Checked, Checksmg.Checked)

        majbase_majprestaqual_selection(rspq, Trim(Text1.Text), Check7.Checked, Check8.Checked, Check9.Checked, Check10.Checked, Check11.Checked, Check12.Checked, Check13.Checked, Check14.Checked, Check15.Checked, Check16.Checked, Check17.Checked, Check18.Checked, Check19.Checked, Check23.Checked, Check24.Checked, Check25.Checked, Check26.Checked, Text11.Text, Text12.Text, Text13.Text, Text14.Text)

        ' All five recordsets are closed and released after the writes. A second save from this
        ' form instance would therefore find them set to Nothing, which is why the method ends by
        ' closing the form.
        rspq.Close()
        rspq = Nothing
        rspd.Close()
        rspd = Nothing
        rspr.Close()
        rspr = Nothing
        rspe.Close()
        rspe = Nothing
        rsts.Close()
        rsts = Nothing

        ' Each flag set during editing writes its own parameter into bdd. modifien, when set,
        ' writes FORCAGEN the same way.
        If modifien Then
            EcrireParametre(bdd, "FORCAGEN", "1")
        End If
        If modifiet Then
            EcrireParametre(bdd, "FORCAGET", "1")
        End If
        If modifiez Then
            EcrireParametre(bdd, "FORCAGEZ", "1")
        End If

        ' Requeries the shared prestation recordset so that it reflects the rows just written.
        SPrestLib.SP_Rs.Requery()

        ' The CheckEXCLUPS state is passed on for this act, then refresh_bdd runs before the form
        ' closes.
        mettreAJour_15_3_Acte(Trim(Text1.Text), CheckEXCLUPS.Checked)
        refresh_bdd()

        Me.Close()

    End Sub

	''' <summary>
	''' Closes without writing anything; edits and open recordsets are left as they are.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' MouseDown fires before Click, so enquite is already True when the Cancel click closes the
    ''' form. The button, shift and twip values are computed but not used.
    ''' </summary>
    Private Sub Command2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Command2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = _PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = _PixelsToTwipsY(eventArgs.Y)
        enquite = True

    End Sub


	''' <summary>
	''' Toggles between the express and advanced layouts. The buttons go 150 twips below Command3,
	''' or below the tab when it is shown. The form height becomes the bottom of Command1 plus 550
	''' twips. The form also moves 1000 twips down when the tab is hidden and 1000 twips up when it
	''' is shown, so the two moves cancel out over a full toggle. Showing the tab always returns it
	''' to its first page.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		
		If SSTab1.Visible Then
			Command3.Text = "Configuration avancée..."
			Command1.Top = _TwipsToPixelsY(_PixelsToTwipsY(Command3.Top) + _PixelsToTwipsY(Command3.Height) + 150)
			Command2.Top = Command1.Top
			SSTab1.Visible = False
			Me.Height = _TwipsToPixelsY(_PixelsToTwipsY(Command1.Top) + _PixelsToTwipsY(Command1.Height) + 550)
			Me.Top = _TwipsToPixelsY(_PixelsToTwipsY(Me.Top) + 1000)
		Else 
			Command3.Text = "Retour configuration express"
			Command1.Top = _TwipsToPixelsY(_PixelsToTwipsY(Command3.Top) + 150 + _PixelsToTwipsY(SSTab1.Height) + _PixelsToTwipsY(Command3.Height) + 150)
			Command2.Top = Command1.Top
			SSTab1.SelectedIndex = 0
			SSTab1.Visible = True
			Me.Height = _TwipsToPixelsY(_PixelsToTwipsY(Command1.Top) + _PixelsToTwipsY(Command1.Height) + 550)
			Me.Top = _TwipsToPixelsY(_PixelsToTwipsY(Me.Top) - 1000)

            Framecategorie.Visible = True

        End If
	End Sub

	''' <summary>
	''' Starts in the same compact layout as the hiding branch of Command3 but leaves Me.Top
	''' unchanged. This means the first switch to advanced mode moves the form 1000 twips up from
	''' its opening position.
	''' </summary>
	Private Sub Formcreateacte_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		SSTab1.Visible = False
		Command1.Top = _TwipsToPixelsY(_PixelsToTwipsY(Command3.Top) + _PixelsToTwipsY(Command3.Height) + 150)
		Command2.Top = Command1.Top
		Me.Height = _TwipsToPixelsY(_PixelsToTwipsY(Command1.Top) + _PixelsToTwipsY(Command1.Height) + 550)
		Frame6.Visible = True
		Frame7.Visible = True
		Frame8.Visible = True

        Framecategorie.Visible = True

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio button losing the check and for the one gaining it.
    ''' Testing eventSender.Checked counts only the one gaining it. The test is late-bound because
    ''' eventSender is Object, which Option Strict Off allows.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        If eventSender.Checked Then
            If Not enchargement Then
                modifie = True
            End If
        End If
    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then
            If Not enchargement Then
                modifie = True
            End If
        End If
    End Sub

	''' <summary>
	''' Enter, key code 13, moves focus to the label box Text2 instead of submitting.
	''' </summary>
	Private Sub Text1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 13 Then
			Text2.Focus()
        End If
	End Sub
	
	''' <summary>
	''' Each typed character is upper-cased before it reaches the box, for example "é" to "É". A
	''' result of 0 marks the key as handled so that nothing is inserted.
	''' </summary>
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		KeyAscii = Asc(UCase(Chr(KeyAscii)))
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
