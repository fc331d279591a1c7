Option Compare Text
Option Strict Off
Option Explicit On
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports TransCAM_Library.interface_entree_tarifs
Imports TransCAM_Library.interface_entree_generale_librairie
Imports System.Collections.Generic
#End Region
Partial Friend Class majtar
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Edits rate records on a two-tab form. Tab 0 shows the dynatar fields prixconv, majornuit,
	''' majordjf and prixauto in Text2, Text3, Text4 and Text7, and tab 1 shows the six dynadep
	''' fields in tarifdep; on both tabs Text5 and Text6 hold debutvalid and finvalid. List1 to
	''' List4 get their text through the addItemList methods, which fill a parallel integer list for
	''' each box, and handlers read those integers by item index. Command1 and Command2 validate or
	''' confirm before calling majTarifs or supTarifs. Command13 and Command14 step through the
	''' recordset picked by the active tab. Command10 to Command12 and Check2 clear selections and
	''' fields and switch which buttons are usable.
	''' </summary>
	Public WithEvents Text7 As System.Windows.Forms.TextBox
	Public WithEvents Text4 As System.Windows.Forms.TextBox
	Public WithEvents Text3 As System.Windows.Forms.TextBox
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents List5 As System.Windows.Forms.ListBox
	Public WithEvents Text15 As System.Windows.Forms.TextBox
	Public WithEvents Text14 As System.Windows.Forms.TextBox
	Public WithEvents Text13 As System.Windows.Forms.TextBox
	Public WithEvents Text12 As System.Windows.Forms.TextBox
	Public WithEvents Text11 As System.Windows.Forms.TextBox
	Public WithEvents Text10 As System.Windows.Forms.TextBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Text9 As System.Windows.Forms.TextBox
	Public WithEvents Text8 As System.Windows.Forms.TextBox
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	''' <summary>
	''' Its SelectedIndex decides which recordset Command13 and Command14 move through: 0 for
	''' dynatar, 1 for dynadep, and any other index does nothing.
	''' </summary>
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Text6 As System.Windows.Forms.TextBox
	Public WithEvents Text5 As System.Windows.Forms.TextBox
	''' <summary>
	''' Item i of this list pairs with list1ItemData(i). Command12 and Command15 read the specialty
	''' number through that index, so both lists must only grow together.
	''' </summary>
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents List4 As System.Windows.Forms.ListBox
	Public WithEvents List2 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Adding the text and its data in one call keeps the two lists aligned. Selection code relies
    ''' on this.
    ''' </summary>
    Public Sub addItemList1(ByVal itemstring As String, ByVal itemdata As Integer)
        List1.Items.Add(itemstring)
        list1ItemData.Add(itemdata)
    End Sub
    ''' <summary>
    ''' Same pairing for List2 and list2ItemData. The index match holds only while every item is
    ''' added here, never through List2.Items.Add alone.
    ''' </summary>
    Public Sub addItemList2(ByVal itemstring As String, ByVal itemdata As Integer)
        List2.Items.Add(itemstring)
        list2ItemData.Add(itemdata)
    End Sub
    ''' <summary>
    ''' Same pairing for List3 and list3ItemData.
    ''' </summary>
    Public Sub addItemList3(ByVal itemstring As String, ByVal itemdata As Integer)
        List3.Items.Add(itemstring)
        list3ItemData.Add(itemdata)
    End Sub
    ''' <summary>
    ''' Same pairing for List4 and list4ItemData.
    ''' </summary>
    Public Sub addItemList4(ByVal itemstring As String, ByVal itemdata As Integer)
        List4.Items.Add(itemstring)
        list4ItemData.Add(itemdata)
    End Sub
    Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
        Dim i As Short
        Dim j As Object
        ' When checked, all selections are cleared and the selection lists are locked, so only
        ' Command9 stays usable. Unchecking restores List1 only.
        If Check2.CheckState = 1 Then
            List1.Enabled = False
            ' The counter is a Short, so CShort of Count - 1 overflows above 32767 items. An empty
            ' list gives -1 and the loop body never runs.
            For i = 0 To CShort(List1.Items.Count - 1)
                List1.SetSelected(i, False)
            Next i
            List3.Enabled = False
            For j = 0 To List3.Items.Count - 1
                List3.SetSelected(j, False)
            Next
            ' Only List2 and List4 are hidden. List1 and List3 stay on screen but disabled.
            List2.Visible = False
            List4.Visible = False
            Command9.Enabled = True
            Command7.Enabled = False
            Command8.Enabled = False
            Command12.Enabled = False
            Text8.Text = ""
            Text9.Text = ""
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Text10.Text = ""
            Text11.Text = ""
            Text12.Text = ""
            Text13.Text = ""
        Else
            ' List1 is raised above List3, which sits in the same place on the form, so it is the
            ' one the user sees again.
            List1.BringToFront()
            List1.Visible = True
            List1.Enabled = True
            List3.SendToBack()
        End If
    End Sub
    ''' <summary>
    ''' Validates the dates and the four amounts. After a Yes it calls majTarifs and then reloads
    ''' both lists. After a No it clears the inputs and returns without reloading.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim a As Object
		Dim l As Object
		Dim i As Object
		Dim j As Object
		Dim cr_saisie As String
		' The dates are checked before the amounts. Only the first failing field gets the focus.
		If Not IsDate(Text5.Text) Then
            MsgBox("Veuillez Entrer une Date Valide .SVP", MsgBoxStyle.OkOnly)
			Text5.Focus()
			Exit Sub
		Else
			' Text6 is tested only once Text5 has passed, so one click reports at most one bad
			' date.
			If Not IsDate(Text6.Text) Then
                MsgBox("Veuillez Entrer une Date Valide .SVP", MsgBoxStyle.OkOnly)
				Text6.Focus()
				Exit Sub
			End If
		End If
		' The amounts are checked in the order Text2, Text7, Text3, Text4. The first failure stops
		' the handler, and the fields after it keep their text unchanged.
		With Text2
            ' The field keeps the normalised text before IsNumeric runs. Whatever reads it later
            ' sees the normalised value, not what was typed.
            .Text = MontantPoint2Virgule(.Text)
            If Not IsNumeric(.Text) Then
                MsgBox("Montant non numerique")
                .Focus()
                Exit Sub
            End If
        End With
        With Text7
            .Text = MontantPoint2Virgule(.Text)
            If Not IsNumeric(.Text) Then
                MsgBox("Montant non numerique")
                .Focus()
                Exit Sub
            End If
        End With

        With Text3
            .Text = MontantPoint2Virgule(.Text)
            If Not IsNumeric(.Text) Then
                MsgBox("Montant non numerique")
                .Focus()
                Exit Sub
            End If
        End With

        With Text4
            .Text = MontantPoint2Virgule(.Text)
            If Not IsNumeric(.Text) Then
                MsgBox("Montant non numerique")
                .Focus()
                Exit Sub
            End If
        End With

        ' Both sides go through CStr, so comparing the dialog result with MsgBoxResult.Yes still
        ' works.
        cr_saisie = CStr(MsgBox("Etes vous sur de vouloir remplacer un (ou plusieurs) enregistrement(s) ?", MsgBoxStyle.YesNo))
		' The Yes branch has no Exit Sub, so control falls through to initlist1 and initlist2
		' after majTarifs returns.
		If cr_saisie = CStr(MsgBoxResult.Yes) Then
			majTarifs()
		Else
			' The No branch resets List3 and List4, the entry fields and the buttons. It then
			' exits, so the lists are not reloaded on this path.
			For j = 0 To List3.Items.Count - 1
				List3.SetSelected(j, False)
			Next
            For l = 0 To List4.Items.Count - 1
                List4.SetSelected(l, False)
            Next
            Text1.Text = ""
            Text7.Text = ""
            Text2.Text = ""
            Text3.Text = ""
			Text4.Text = ""
			Text5.Text = ""
			Command1.Enabled = False
			Command2.Enabled = False
			Command3.Enabled = True
			List1.BringToFront()
			For i = 0 To List1.Items.Count - 1
				List1.SetSelected(i, False)
			Next
			List2.BringToFront()
			For a = 0 To List2.Items.Count - 1
				List2.SetSelected(a, False)
			Next
			Exit Sub
		End If
		' These run only after majTarifs, because both other ways out of the handler exit earlier.
		initlist1()
		initlist2()
	End Sub
	''' <summary>
	''' Resets the tab 0 editing state and hides the two record-browsing buttons. It clears every
	''' selection and field, reloads List1 and List2, and disables Command1 to Command3.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		Command13.Visible = False
		Command14.Visible = False
		Dim a As Object
		Dim l As Object
		Dim i As Object
		Dim j As Object
		For j = 0 To List1.Items.Count - 1
			List1.SetSelected(j, False)
		Next
		For i = 0 To List2.Items.Count - 1
			List2.SetSelected(i, False)
		Next
		For a = 0 To List3.Items.Count - 1
			List3.SetSelected(a, False)
		Next
		For l = 0 To List4.Items.Count - 1
			List4.SetSelected(l, False)
		Next
		' Text6 is not among the cleared fields, so it keeps the last end date shown.
		Text1.Text = ""
		Text2.Text = ""
		Text3.Text = ""
		Text4.Text = ""
		Text5.Text = ""
		Text7.Text = ""
		initlist1()
		initlist2()
		Command1.Enabled = False
		Command2.Enabled = False
		Command3.Enabled = False
		List1.BringToFront()
		List2.BringToFront()
	End Sub
	''' <summary>
	''' Same reset for the tab 1 side. Command4 is enabled and Command5 and Command6 are disabled
	''' instead of Command1 to Command3.
	''' </summary>
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		Dim a As Object
		Dim l As Object
		Dim i As Object
		Dim j As Object
		Dim K As Object
		' The loop counters are declared As Object, so SetSelected is called late-bound under
		' Option Strict Off.
		For K = 0 To List1.Items.Count - 1
			List1.SetSelected(K, False)
		Next
		For j = 0 To List2.Items.Count - 1
			List2.SetSelected(j, False)
		Next
		For i = 0 To List3.Items.Count - 1
			List3.SetSelected(i, False)
		Next
		For l = 0 To List4.Items.Count - 1
			List4.SetSelected(l, False)
		Next
		' Clears all six mileage and allowance fields of tarifdep.
		For a = 0 To 5
			tarifdep(a).Text = ""
		Next
		Text5.Text = ""
		Command4.Enabled = True
		Command5.Enabled = False
		Command6.Enabled = False
		initlist1()
		initlist2()
		List1.BringToFront()
		List2.BringToFront()
	End Sub
	''' <summary>
	''' Cancels work in the List3 area. It puts List1 back on the specialty of the current situcps
	''' entry, clears the fields and both check boxes, restores Command7's caption, and hides the
	''' acts popup List5.
	''' </summary>
	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		Dim i As Object
		Dim j As Object
		For j = 0 To List1.Items.Count - 1
            List1.SetSelected(j, False)
            ' Reselects the specialty whose item data matches field 13 of the current situcps
            ' entry. Val gives 0 for non-numeric text, so such a value matches only an entry whose
            ' data is 0.
            If list1ItemData(j) = Val(situcps(situec).Fields(13)) Then
                List1.SetSelected(j, True)
            End If
        Next
		For i = 0 To List3.Items.Count - 1
			List3.SetSelected(i, False)
		Next
		Text5.Text = ""
		Text8.Text = ""
		Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		' If Check2 was checked, this change raises CheckStateChanged. Its Else branch then
		' re-enables List1 and brings it to the front.
		Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
		Text9.Text = ""
		Text10.Text = ""
		Text11.Text = ""
		Text12.Text = ""
		Text13.Text = ""
		Text14.Text = ""
		Text15.Text = ""
		Command7.Enabled = False
		' Puts back the default caption, which other code may have changed while List3 was being
		' edited.
		Command7.Text = "Mise à Jour"
		Command8.Enabled = False
		Command9.Enabled = True
		List1.BringToFront()
		List5.Visible = False
	End Sub
	''' <summary>
	''' Steps one record back in the recordset of the active tab and copies its fields into the text
	''' boxes.
	''' </summary>
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		' Tab 0 shows the specialty rates and tab 1 the mileage and allowance rates. On any other
		' tab the button does nothing.
		Select Case SSTab1.SelectedIndex
			Case 1
				' Already at BOF means there is no current record, so the move is skipped.
				If Not dynadep.BOF Then
					' Worked case: with the first record shown, MovePrevious reaches BOF. The
					' message appears and MoveFirst returns to that same record, so the boxes keep
					' showing it.
					dynadep.MovePrevious()
					If Not dynadep.BOF Then
                        tarifdep(0).Text = CStr(dynadep.Fields("prixik").Value)
                        tarifdep(1).Text = CStr(dynadep.Fields("prixikm").Value)
                        tarifdep(2).Text = CStr(dynadep.Fields("prixiks").Value)
                        tarifdep(3).Text = CStr(dynadep.Fields("indemid").Value)
                        tarifdep(4).Text = CStr(dynadep.Fields("indemif").Value)
                        tarifdep(5).Text = CStr(dynadep.Fields("indemifa").Value)
                        Text5.Text = CStr(dynadep.Fields("debutvalid").Value)
                        Text6.Text = CStr(dynadep.Fields("finvalid").Value)
                    Else
                        MsgBox("Pas de tarif suivant")
                        ' MovePrevious past the first record leaves the recordset at BOF with no
                        ' current record. MoveFirst puts it back on a valid record, so later moves
                        ' still work.
                        dynadep.MoveFirst()
                    End If
                Else
                    MsgBox("Pas de tarif suivant")
                End If
            Case 0
                If Not dynatar.BOF Then
                    dynatar.MovePrevious()
                    If Not dynatar.BOF Then
                        ' The fields fill in the same boxes that Command1 validates, so the values
                        ' shown can be edited and saved directly.
                        Text2.Text = CStr(dynatar.Fields("prixconv").Value)
                        Text3.Text = CStr(dynatar.Fields("majornuit").Value)
                        Text4.Text = CStr(dynatar.Fields("majordjf").Value)
                        Text5.Text = CStr(dynatar.Fields("debutvalid").Value)
                        Text6.Text = CStr(dynatar.Fields("finvalid").Value)
                        Text7.Text = CStr(dynatar.Fields("prixauto").Value)
                    Else
                        MsgBox("Pas de tarif suivant")
                        dynatar.MoveFirst()
                    End If
                Else
                    MsgBox("Pas de tarif suivant")
                End If
        End Select
    End Sub
	''' <summary>
	''' Mirror of Command13, stepping one record forward, with MoveNext, EOF and MoveLast in place
	''' of MovePrevious, BOF and MoveFirst.
	''' </summary>
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		Select Case SSTab1.SelectedIndex
			Case 1
				If Not dynadep.EOF Then
					' Worked case: with the last record shown, MoveNext reaches EOF. The message
					' appears and MoveLast returns to that record, and the boxes are left as they
					' were.
					dynadep.MoveNext()
					If Not dynadep.EOF Then
                        tarifdep(0).Text = CStr(dynadep.Fields("prixik").Value)
                        tarifdep(1).Text = CStr(dynadep.Fields("prixikm").Value)
                        tarifdep(2).Text = CStr(dynadep.Fields("prixiks").Value)
                        tarifdep(3).Text = CStr(dynadep.Fields("indemid").Value)
                        tarifdep(4).Text = CStr(dynadep.Fields("indemif").Value)
                        tarifdep(5).Text = CStr(dynadep.Fields("indemifa").Value)
                        Text5.Text = CStr(dynadep.Fields("debutvalid").Value)
                        Text6.Text = CStr(dynadep.Fields("finvalid").Value)
                    Else
                        MsgBox("Pas de tarif précédent")
                        ' MoveNext past the last record leaves the recordset at EOF. MoveLast
                        ' brings it back to the last valid record.
                        dynadep.MoveLast(0)
                    End If
                Else
                    MsgBox("Pas de tarif précédent")
                End If
            Case 0
                If Not dynatar.EOF Then
                    dynatar.MoveNext()
                    If Not dynatar.EOF Then
                        Text2.Text = CStr(dynatar.Fields("prixconv").Value)
                        Text3.Text = CStr(dynatar.Fields("majornuit").Value)
                        Text4.Text = CStr(dynatar.Fields("majordjf").Value)
                        Text5.Text = CStr(dynatar.Fields("debutvalid").Value)
                        Text6.Text = CStr(dynatar.Fields("finvalid").Value)
                        Text7.Text = CStr(dynatar.Fields("prixauto").Value)
                    Else
                        MsgBox("Pas de tarif précédent")
                        dynatar.MoveLast(0)
                    End If
                Else
                    MsgBox("Pas de tarif précédent")
                End If
        End Select
    End Sub

	''' <summary>
	''' Fills List5 with the NGAP acts of the selected specialty and shows it over Text8.
	''' </summary>
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		' The clear comes first, so clicking the button again replaces the lines instead of adding
		' more.
		List5.Items.Clear()
        Dim i As Object
        Dim trouve As Boolean
        ' Inside this method the local val hides the Visual Basic Val function, so Val cannot be
        ' called here under that name.
        Dim val As Integer
        Dim actes As List(Of tPrixActe)
        trouve = False
        val = 0
        ' Only the first selected specialty is used, through its item data. With nothing selected
        ' the acts list stays empty.
        For i = 0 To List1.Items.Count - 1
            If List1.GetSelected(i) Then
                ' DoEvents lets pending window messages run before the library call, which may
                ' take a while.
                System.Windows.Forms.Application.DoEvents()
                val = list1ItemData.Item(i)
                trouve = True
                Exit For
            End If
        Next i
        If Not trouve Then
            Exit Sub
        End If

        ' The specialty number is passed as text.
        actes = TransCAM_Library.interface_entree_tarifs.getListeActesNGAPSpecialite(CStr(val), False, "", False)
        ' An empty result returns before List5 is placed or shown, so the list stays cleared and
        ' keeps its earlier visibility.
        If actes.Count = 0 Then Exit Sub
        For i = 0 To actes.Count - 1
            ' When the entered code differs from the billed code, the line reads "code (billed
            ' code à price)", for example "X (Y à 10)". Otherwise it reads "X (10)".
            List5.Items.Add(actes(i).codeActeSaisi & " (" & IIf(actes(i).codeActeSaisi = actes(i).codeActe, "", actes(i).codeActe & " à ") & actes(i).prixActe & ")")
        Next i
		' The list is laid over Text8 at a fixed size. 1965 by 3180 twips is about 131 by 212
		' pixels at 96 DPI, since 1440 twips make one inch.
		List5.Left = Text8.Left
		List5.Top = Text8.Top
		List5.Width = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(1965))
		List5.Visible = True
		List5.Height = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(3180))
	End Sub
	''' <summary>
	''' Asks before deleting. Yes calls supTarifs and leaves at once. No clears selections and
	''' fields the same way Command1 does on No.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim a As Object
		Dim l As Object
		Dim i As Object
		Dim j As Object
		Dim cr_sup As String
        cr_sup = CStr(MsgBox("Etes vous sur de vouloir supprimer un (ou plusieurs) enregistrement(s) ?", MsgBoxStyle.YesNo))
		' Exit Sub after supTarifs means initlist1 and initlist2 below run only when the user
		' answers No.
		If cr_sup = CStr(MsgBoxResult.Yes) Then
			supTarifs()
			Exit Sub
		Else
			' This reset repeats the one in Command1, but it goes on to initlist1 and initlist2
			' instead of exiting.
			For j = 0 To List3.Items.Count - 1
				List3.SetSelected(j, False)
			Next
			For i = 0 To List4.Items.Count - 1
				List4.SetSelected(i, False)
			Next
			Text1.Text = ""
			Text7.Text = ""
			Text2.Text = ""
			Text3.Text = ""
			Text4.Text = ""
			Text5.Text = ""
			Command1.Enabled = False
			Command2.Enabled = False
			Command3.Enabled = True
			List1.BringToFront()
			For a = 0 To List1.Items.Count - 1
				List1.SetSelected(a, False)
			Next
			List2.BringToFront()
			For l = 0 To List2.Items.Count - 1
				List2.SetSelected(l, False)
			Next
		End If
        initlist1()
        initlist2()
    End Sub
End Class
