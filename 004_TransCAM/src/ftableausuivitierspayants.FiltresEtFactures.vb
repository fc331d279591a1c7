' Handles the filter controls, the invoice grid and its context menu on this form, and totals the
' payment returns stored for one invoice. Each filter change sets bSelectChange and restarts
' Timer1, so a burst of clicks or keystrokes leads to a single reload when the timer ticks. The
' tick rebuilds the grid through LoadFS and refills the detail panels for the selected row.
' grilledonnefacture turns a grid row into an invoice number, and the tick, the mouse handler and
' every context-menu action start from it. Option Compare Text makes string tests here, such as
' the retourtraite codes and the trailing "T", case-insensitive.
Option Compare Text

Partial Friend Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    Private Sub RBToutes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RBToutes.CheckedChanged
        ' Events raised while enchargement is True are ignored. Turning the timer off and back on
        ' restarts its interval, so the reload waits until input has been quiet for a full
        ' interval. The handlers below use the same pattern.
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub

    Private Sub RBnonrapprochees_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RBnonrapprochees.CheckedChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub

    Private Sub RBrapprochees_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RBrapprochees.CheckedChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub comboPrat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboPrat.SelectedIndexChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Text filters restart the timer on every keystroke, so typing a whole name gives one reload
    ''' after the last key, not one per character.
    ''' </summary>
    Private Sub cPatient_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cPatient.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub cNoSS_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cNoSS.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub cDateFSE_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cDateFSE.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub Text1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Text1.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub cNoFSE_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cNoFSE.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub cNoLot_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cNoLot.TextChanged
        If enchargement = True Then Exit Sub
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Dim bOK As Boolean
        Dim nofactsel As Integer
        ' Only ticks that follow a filter change do any work; the timer is switched off at the
        ' end, so each change yields one reload.
        If bSelectChange = True Then
            Cursor = Windows.Forms.Cursors.WaitCursor
            LoadFS()
            PositionnerBoutons(False)
            ' The flag is cleared before the detail panels are filled. If the row cannot be parsed
            ' and the method exits early, the timer stays on, and the next tick finds the flag
            ' false and just disables it.
            bSelectChange = False
            If Listefs.SelectedCells.Count > 0 Then
                bOK = grilledonnefacture(Listefs, Listefs.SelectedCells(0).RowIndex, nofactsel)
                If bOK = False Then
                    Cursor = Windows.Forms.Cursors.Default
                    Exit Sub
                End If
                remplirreglements(nofactsel)
                ' Column 2 of the selected row is passed along with the parsed invoice number.
                rempliroperationsponctuelles(nofactsel, Listefs, Listefs.Rows(Listefs.SelectedCells(0).RowIndex).Cells(2).Value)
                remplirnonrapproches(nofactsel)
                remplirrejets(nofactsel)
            End If
            Cursor = Windows.Forms.Cursors.Default
        End If
        Timer1.Enabled = False
    End Sub

    Private Sub PositionnerBoutons(ByRef bClickOnListe)
        ' The argument is ignored, so Command2 ends up enabled whenever this runs.
        Command2.Enabled = True
    End Sub
    Public Function montanttotalregle(ByVal nofact As Long, ByRef regleamo As Single, ByRef reglecomp As Single, ByRef reglesup As Single, ByRef reglealsace As Single, _
     ByRef rejetamo As Boolean, ByRef rejetcomp As Boolean, ByRef differeamo As Boolean, ByRef differecomp As Boolean, ByRef regulAMO As Double, ByRef regulcomp As Double, _
    ByRef ilyarspamo As Boolean, ByRef ilyarspcomp As Boolean, ByRef amcdest As String, ByRef anoamo As Boolean) As Single
        Dim Rst As DAO.Recordset
        Dim vsup As Double
        Dim vamo As Double
        Dim vcomp As Double
        Dim valsace As Double

        ' Each return row for the invoice is read in ident order. Every ByRef output is reset
        ' first, so a call with no rows returns 0 with all flags false and amcdest empty.
        Rst = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
        regleamo = 0
        reglecomp = 0
        reglesup = 0
        reglealsace = 0
        rejetamo = False
        rejetcomp = False
        differeamo = False
        differecomp = False
        ilyarspamo = False
        ilyarspcomp = False
        anoamo = False
        regulAMO = 0
        regulcomp = 0
        amcdest = ""

        If Rst.EOF And Rst.BOF Then
            GoTo suite
        End If

        While Not Rst.EOF
            ' A retourtraite code of R, S, D or E only raises flags, and that row's amounts are
            ' not counted. Any other code, including "T" written by solderfacture, goes to the
            ' summing branch.
            If videsinull(Rst.Fields("retourtraite")) = "R" Or videsinull(Rst.Fields("retourtraite")) = "S" Or videsinull(Rst.Fields("retourtraite")) = "D" Or videsinull(Rst.Fields("retourtraite")) = "E" Then
                ' This test reads the raw field and is reached only after the outer test has
                ' matched one of the four codes.
                If Rst.Fields("retourtraite").Value = "R" Then
                    rejetamo = True
                    ilyarspamo = True
                End If
                If Rst.Fields("retourtraite").Value = "S" Then
                    rejetcomp = True
                    ilyarspcomp = True
                End If
                If Rst.Fields("retourtraite").Value = "D" Then differeamo = True
                If Rst.Fields("retourtraite").Value = "E" Then differecomp = True
            Else
                If Rst.Fields("montantact").Value <> 0 Then
                    ' A typeretour of "05" is skipped entirely. "04" goes to regulAMO rather than
                    ' regleamo, and any other value counts as a normal AMO payment.
                    If videsinull(Rst.Fields("typeretour")) = "05" Then
                    Else
                        If videsinull(Rst.Fields("typeretour")) = "04" Then
                            regulAMO = regulAMO + Rst.Fields("montantact").Value
                            ilyarspamo = True
                        Else
                            ' anoamo is set when a nonzero requested AMO amount and the depense
                            ' field differ after both pass through arrondi1.
                            If zerorsinull(Rst.Fields("mtamodemande")) <> 0 Then
                                If arrondi1(zerorsinull(Rst.Fields("mtamodemande"))) <> arrondi1(zerorsinull(Rst.Fields("depense"))) Then anoamo = True
                            End If
                            vamo = vamo + Rst.Fields("montantact").Value
                            ilyarspamo = True
                        End If
                    End If
                End If
                If Rst.Fields("montantsup").Value <> 0 Then
                    ' montantsup is added to the AMO total only on rows with an empty typeretour.
                    If videsinull(Rst.Fields("typeretour")) = "" Then
                        vamo = vamo + Rst.Fields("montantsup").Value
                        ilyarspamo = True
                    End If
                End If
                If Rst.Fields("mtcomp").Value <> 0 Then
                    If videsinull(Rst.Fields("typeretour")) = "05" Then
                    Else
                        If videsinull(Rst.Fields("typeretour")) = "04" Then
                            regulcomp = regulcomp + Rst.Fields("mtcomp").Value
                            ilyarspcomp = True
                            ' amcdest keeps the value from the last counted AMC row, so later rows
                            ' override earlier ones.
                            amcdest = videsinull(Rst.Fields("amcdest"))
                        Else
                            vcomp = vcomp + Rst.Fields("mtcomp").Value
                            ilyarspcomp = True
                            amcdest = videsinull(Rst.Fields("amcdest"))
                        End If
                    End If
                End If
                If Rst.Fields("mtalsace").Value <> 0 Then
                    valsace = valsace + Rst.Fields("mtalsace").Value
                    ilyarspamo = True
                End If
            End If
            Rst.MoveNext()
        End While
        regleamo = vamo
        reglecomp = vcomp
        reglesup = vsup
        reglealsace = valsace
suite:
        ' The return value includes the regularisations, which the regle outputs leave out. For
        ' example, a row with empty typeretour, montantact 10, montantsup 2 and mtcomp 5 gives
        ' regleamo 12 and reglecomp 5. Adding a "04" row with montantact 3 gives regulAMO 3 and a
        ' total of 20.
        montanttotalregle = vamo + vsup + vcomp + valsace + regulcomp + regulAMO
        Rst.Close()
        Rst = Nothing
    End Function
    Private Sub visufacture()
        Dim bOK As Boolean
        Dim nofac As Long = 0

        ' Only invoice numbers above zero are opened.
        bOK = grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofac)
        If bOK = False Then Exit Sub
        If nofac > 0 Then VisualiserActes(nofac, False)
    End Sub
    Private Sub forceramopayee(ByVal sender As Object, ByVal e As EventArgs)
        Dim bOK As Boolean
        Dim nofactsel As Integer

        ' Every return row of the invoice is given retourtraite "T" through updateretoursunefse.
        ' The timer is then restarted so the grid reloads with the new state.
        bOK = grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofactsel)
        If bOK = False Then Exit Sub
        updateretoursunefse(nofactsel, "T")
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True

    End Sub
    Private Sub forceramcpayee(ByVal sender As Object, ByVal e As EventArgs)
        Dim bOK As Boolean
        Dim nofactsel As Integer

        ' Same steps as forceramopayee: mark every return row "T", then trigger a reload.
        bOK = grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofactsel)
        If bOK = False Then Exit Sub
        updateretoursunefse(nofactsel, "T")
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns False without touching nofac if the grid is Nothing, has no rows or columns, or the
    ''' row index is -1.
    ''' </summary>
    Private Function grilledonnefacture(ByVal listefsa As Fisigrille.Fisigrille, ByVal wrow As Integer, ByRef nofac As Long) As Boolean
        Dim nofastr As String
        Dim affig As String
        Dim bisnum As Integer
        Dim retour As Boolean
        retour = False
        If listefsa Is Nothing Then
            GoTo suite
        End If
        If listefsa.Rows.Count = 0 Then GoTo suite
        If listefsa.ColumnCount = 0 Then GoTo suite
        If wrow = -1 Then GoTo suite

        ' The invoice number is the text before the first "/" in column 1. For "1234T/2", InStr
        ' gives 6, the prefix is "1234T", the trailing T is dropped, and Val returns 1234.
        affig = Listefs.Rows(wrow).Cells(1).Value
        bisnum = InStr(affig, "/", CompareMethod.Text)
        ' This fails when there is no "/" (InStr returns 0) or when the slash comes first and
        ' leaves an empty prefix.
        If bisnum < 2 Then GoTo suite
        nofastr = Mid(affig, 1, bisnum - 1)
        If Mid(nofastr, Len(nofastr), 1) = "T" Then nofastr = Mid(nofastr, 1, Len(nofastr) - 1)
        If bisnum > 1 Then
            ' Val reads only the leading digits, so a prefix that does not start with a digit
            ' gives 0. visufacture screens out that value.
            nofac = Val(nofastr)
            retour = True
        End If

suite:
        grilledonnefacture = retour
    End Function

    Private Sub solderfacture()
        Dim Rst As DAO.Recordset
        Dim nofac As Long = 0
        Dim bOK As Boolean
        bOK = grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofac)
        If bOK = False Then Exit Sub

        ' Opened as a dynaset so the rows can be edited in place. Every return row of the invoice
        ' gets retourtraite "T", which moves it from the flag branch of montanttotalregle to its
        ' summing branch.
        Rst = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofac & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Rst.EOF And Rst.BOF Then
            GoTo suite
        End If

        While Not Rst.EOF
            Rst.Edit()
            Rst.Fields("retourtraite").Value = "T"
            Rst.Update()
            Rst.MoveNext()
        End While
suite:
        Rst.Close()
        Rst = Nothing
    End Sub
    Private Sub Listefs_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles Listefs.CellMouseDown
        Dim bOK As Boolean
        Dim nofactsel As Integer

        ' Header clicks report row -1 and are ignored.
        If e.RowIndex = -1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is rebuilt on each right-click, so its items always match the clicked row.
            ' "Solder la facture" is offered only when cell 6, 7 or 9 is pink or coral.
            ContextMenugrille.Items.Clear()
            ContextMenugrille.Items.Add("Visualiser la facture", Nothing, AddressOf visufacture)
            If Listefs.Rows(e.RowIndex).Cells(6).Style.BackColor = ColorLightPink Or _
                Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = ColorLightPink Or _
                Listefs.Rows(e.RowIndex).Cells(9).Style.BackColor = ColorLightPink Or _
                Listefs.Rows(e.RowIndex).Cells(6).Style.BackColor = colorlightcoral Or _
                Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = colorlightcoral Or _
                Listefs.Rows(e.RowIndex).Cells(9).Style.BackColor = colorlightcoral Then _
            ContextMenugrille.Items.Add("Solder la facture", Nothing, AddressOf solderfacture)

            ' Clicking column 8 or 7 offers only that column's force item. Any other column offers
            ' each force item whose cell, 7 or 8, is highlighted. Both items call forceramopayee.
            Select Case e.ColumnIndex
                Case 8
                    If Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = ColorLightPink Or Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = colorlightcoral Then ContextMenugrille.Items.Add("Forcer la part AMC à payée", Nothing, AddressOf forceramopayee)
                Case 7
                    If Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = ColorLightPink Or Listefs.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = colorlightcoral Then ContextMenugrille.Items.Add("Forcer la part AMO à payée", Nothing, AddressOf forceramopayee)
                Case Else
                    If Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = ColorLightPink Or Listefs.Rows(e.RowIndex).Cells(7).Style.BackColor = colorlightcoral Then ContextMenugrille.Items.Add("Forcer la part AMO à payée", Nothing, AddressOf forceramopayee)
                    If Listefs.Rows(e.RowIndex).Cells(8).Style.BackColor = ColorLightPink Or Listefs.Rows(e.RowIndex).Cells(8).Style.BackColor = colorlightcoral Then ContextMenugrille.Items.Add("Forcer la part AMC à payée", Nothing, AddressOf forceramopayee)
            End Select
            ContextMenugrille.Show(Cursor.Position)
        Else
            If 1 = 1 Then
                ' A non-right click refills the detail panels straight away, without the timer.
                ' Here the non-reconciled and one-off operation panels get the value of column 4,
                ' not the parsed invoice number.
                bOK = grilledonnefacture(Listefs, e.RowIndex, nofactsel)
                If bOK = False Then Exit Sub
                remplirreglements(nofactsel)
                remplirrejets(nofactsel)
                remplirnonrapproches(Listefs.Rows(e.RowIndex).Cells(4).Value)
                rempliroperationsponctuelles(Listefs.Rows(e.RowIndex).Cells(4).Value, Listefs, Listefs.Rows(e.RowIndex).Cells(2).Value)
            End If
        End If
    End Sub

End Class
