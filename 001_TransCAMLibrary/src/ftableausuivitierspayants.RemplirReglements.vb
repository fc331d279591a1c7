' Fills the Listereglements grid with the payment returns recorded against one invoice, read
' through the DAO database object bdd from the retourpaiements table. A first pass over the
' invoice's rows adds one grid row for each row that carries a nonzero amount. It also notes each
' type 05 row with a montantsup amount in two parallel arrays, one of labels and one of payment
' ids. A second pass then queries type 05 rows from other invoices that share one of those payment
' ids, and appends those whose label matches, using the same column layout. The row counter i is
' shared by both passes and points at the row just added, because the grid is cleared first.
Imports ADODB

Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form


#Region "Remplir reglements"
    ''' <summary>
    ''' nofact is matched against fsecreation. The grid is rebuilt from scratch on each call, so an
    ''' invoice with no qualifying rows leaves it empty.
    ''' </summary>
    Private Sub remplirreglements(ByVal nofact As Integer)
        Dim i As Integer = 0
        Dim montantretour As Double
        Dim j As Integer
        ' ListeDep and ListeID stay Nothing until the first type 05 supplement row is seen. They
        ' then grow together, so index j in one refers to the same source row in the other.
        Dim ListeDep() As String = Nothing
        Dim ListeID() As Integer = Nothing

        Listereglements.Rows.Clear()

        Dim rstr As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
        Do Until rstr.EOF
            ' A row is shown only when its ident is nonzero and at least one of montantact, mtcomp
            ' or mtalsace is nonzero, or when montantsup is nonzero on a type 05 return. A row
            ' with only a montantsup on another return type is skipped and does not advance i.
            If rstr.Fields("ident").Value <> 0 AndAlso (rstr.Fields("montantact").Value <> 0 Or rstr.Fields("mtcomp").Value <> 0 Or rstr.Fields("mtalsace").Value <> 0 Or (rstr.Fields("montantsup").Value <> 0 And videsinull(rstr.Fields("typeretour")) = "05")) Then
                Listereglements.Rows.Add()
                Listereglements.Rows(i).Cells(0).Value = Format(rstr.Fields("datecomptable").Value, "dd/MM/yyyy")
                If rstr.Fields("depense").Value <> 0 Then

                End If
                If rstr.Fields("montantact").Value <> 0 Then
                    Listereglements.Rows(i).Cells(1).Value = Format(rstr.Fields("montantact").Value, "#####0.00")
                End If
                If rstr.Fields("montantsup").Value <> 0 Then
                    Listereglements.Rows(i).Cells(3).Value = Format(rstr.Fields("montantsup").Value, "#####0.00")
                End If

                If rstr.Fields("mtcomp").Value <> 0 Then
                    Listereglements.Rows(i).Cells(2).Value = Format(rstr.Fields("mtcomp").Value, "#####0.00")
                End If
                ' Both montantsup and mtalsace write column 3, so when both are nonzero the grid
                ' shows the later mtalsace value.
                If rstr.Fields("mtalsace").Value <> 0 Then
                    Listereglements.Rows(i).Cells(3).Value = Format(rstr.Fields("mtalsace").Value, "#####0.00")
                End If

                ' Column 4 totals the four amounts over every row sharing this row's identrsp,
                ' whatever invoice they belong to, so the total includes this row. For example,
                ' two rows of 10.00 and 5.50 under one identrsp show 15.50 on each of them.
                montantretour = 0
                Dim rstr1 As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rstr.Fields("identrsp").Value & " order by ident")
                If Not (rstr1.EOF And rstr1.BOF) Then
                    Do Until rstr1.EOF
                        montantretour = montantretour + rstr1.Fields("montantact").Value + rstr1.Fields("mtcomp").Value + rstr1.Fields("mtalsace").Value + rstr1.Fields("montantsup").Value
                        rstr1.MoveNext()
                    Loop
                    Listereglements.Rows(i).Cells(4).Value = Format(montantretour, "#####0.00")
                End If

                ' One inner recordset is opened for each displayed row, so it is closed here each
                ' time.
                rstr1.Close()
                rstr1 = Nothing

                Listereglements.Rows(i).Cells(5).Value = videsinull(rstr.Fields("typeretour"))
                ' Column 6 names the payer. For regime 01 it is libellevir1, or
                ' regime/caisse/centre joined by slashes when that label is empty.
                If videsinull(rstr.Fields("regimeemetteur")) = "01" Then
                    If videsinull(rstr.Fields("libellevir1")) = "" Then
                        Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("regimeemetteur")) & "/" & videsinull(rstr.Fields("caisseemetteur")) & "/" & videsinull(rstr.Fields("centreemetteur"))
                    Else
                        Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("libellevir1"))
                    End If
                ElseIf videsinull(rstr.Fields("regimeemetteur")) = "02" And Len(videsinull(rstr.Fields("libellevir1"))) > 12 Then
                    ' Mid starts at character 12 and takes Len minus 12 characters, so it stops
                    ' one short of the end. A 20-character label yields characters 12 to 19, and
                    ' the length check guarantees at least one character.
                    Listereglements.Rows(i).Cells(6).Value = Mid(videsinull(rstr.Fields("libellevir1")), 12, Len(videsinull(rstr.Fields("libellevir1"))) - 12)
                Else
                    ' Any other regime falls back to payeur. With no payeur, the code triple is
                    ' shown only when montantact is nonzero; otherwise the cell stays empty.
                    If videsinull(rstr.Fields("payeur")) = "" Then
                        If rstr.Fields("montantact").Value <> 0 Then
                            Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("regimeemetteur")) & "/" & videsinull(rstr.Fields("caisseemetteur")) & "/" & videsinull(rstr.Fields("centreemetteur"))
                        End If
                    Else
                        Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("payeur"))
                    End If
                End If

                ' Column 8 holds libellevir2 alone for regime 01 and otherwise both transfer
                ' labels, with a space between them only when the first is present.
                If videsinull(rstr.Fields("regimeemetteur")) = "01" Then
                    Listereglements.Rows(i).Cells(8).Value = videsinull(rstr.Fields("libellevir2"))
                Else
                    Listereglements.Rows(i).Cells(8).Value = videsinull(rstr.Fields("libellevir1")) & IIf(videsinull(rstr.Fields("libellevir1")) <> "", " ", "") & videsinull(rstr.Fields("libellevir2"))
                End If

                ' Column 7 shows archivage when libellevir1 is empty. In the other branch
                ' libellevir1 is known to be non-empty, so the joining space is always added.
                If videsinull(rstr.Fields("libellevir1")) = "" Then
                    Listereglements.Rows(i).Cells(7).Value = videsinull(rstr.Fields("archivage"))
                Else
                    Listereglements.Rows(i).Cells(7).Value = videsinull(rstr.Fields("libellevir1")) & IIf(videsinull(rstr.Fields("libellevir1")) <> "", " ", "") & videsinull(rstr.Fields("libellevir2"))
                End If

                Listereglements.Rows(i).Cells(9).Value = videsinull(rstr.Fields("detlibelle"))

                ' Remarques starting with 250 carry two three-character codes at fixed positions:
                ' nd at characters 24 to 26 and nr at 27 to 29. Each code is shown beside the
                ' label returned by its lookup, and a remarque too short for these positions gives
                ' Mid empty strings rather than an error.
                Dim remarques As String = videsinull(rstr.Fields("remarques"))
                If remarques.Length > 0 Then
                    If Microsoft.VisualBasic.Left(remarques, 3) = "250" Then
                        Dim nd As String = Mid(remarques, 24, 3)
                        Listereglements.Rows(i).Cells(10).Value = nd
                        Listereglements.Rows(i).Cells(11).Value = getLibelleNatureDette(nd)
                        Dim nr As String = Mid(remarques, 27, 3)
                        Listereglements.Rows(i).Cells(12).Value = nr
                        Listereglements.Rows(i).Cells(13).Value = getLibelleNatureRecuperations(nr)
                    End If
                End If

                ' Type 05 rows with a montantsup are remembered so the second pass can look for
                ' rows with the same label and payment id on other invoices.
                If rstr.Fields("montantsup").Value <> 0 And videsinull(rstr.Fields("typeretour")) = "05" Then
                    If ListeDep Is Nothing Then
                        ReDim ListeDep(0)
                        ReDim ListeID(0)
                    Else
                        ReDim Preserve ListeDep(UBound(ListeDep) + 1)
                        ' ListeID is sized from ListeDep's new upper bound, which keeps both
                        ' arrays the same length.
                        ReDim Preserve ListeID(UBound(ListeDep))
                    End If
                    ListeDep(UBound(ListeDep)) = videsinull(rstr.Fields("detlibelle"))
                    ' identrsp is kept as an Integer so it can be compared with the field value
                    ' later and joined into the IN list.
                    ListeID(UBound(ListeDep)) = CInt(videsinull(rstr.Fields("identrsp")))
                End If

                ' i advances only for rows actually added, so it stays equal to the index of the
                ' next grid row.
                i = i + 1
            End If
            rstr.MoveNext()
        Loop
        rstr.Close()
        rstr = Nothing

        ' The second pass runs only when at least one type 05 supplement was noted.
        If Not ListeDep Is Nothing Then
            Dim ids As String = ""
            For j = 0 To UBound(ListeID)
                If j = 0 Then
                    ' Str leaves a leading space before a positive number, which Trim removes. The
                    ' ids 105 and 230 give the list "105, 230" for the IN clause, and a payment id
                    ' noted twice appears twice in it.
                    ids = Trim(Str(ListeID(j)))
                Else
                    ids = ids & ", " & Trim(Str(ListeID(j)))
                End If
            Next

            ' Excluding fsecreation = nofact keeps rows already listed in the first pass from
            ' being added again.
            rstr = bdd.OpenRecordset("Select * from retourpaiements where identrsp In (" & ids & ") And typeretour='05' and fsecreation <> " & nofact & " order by ident")
            Do Until rstr.EOF
                ' Only rows with a nonzero montantsup are considered, which mirrors what the first
                ' pass noted.
                If rstr.Fields("montantsup").Value <> 0 Then
                    For j = 0 To UBound(ListeDep)
                        ' Rows are matched on the trimmed label and the payment id recorded with
                        ' it, and are added once at most, even when a label was recorded twice.
                        If Trim(ListeDep(j)) = Trim(videsinull(rstr.Fields("detlibelle"))) And ListeID(j) = rstr.Fields("identrsp").Value Then
                            ' The appended row reuses the first-pass layout but writes only column
                            ' 3 among the amount columns. The total, payer, labels and remarque
                            ' codes follow the same rules as in the first pass.
                            Listereglements.Rows.Add()
                            Listereglements.Rows(i).Cells(0).Value = Format(rstr.Fields("datecomptable").Value, "dd/MM/yyyy")
                            If rstr.Fields("montantsup").Value <> 0 Then
                                Listereglements.Rows(i).Cells(3).Value = Format(rstr.Fields("montantsup").Value, "#####0.00")
                            End If
                            montantretour = 0
                            Dim rstr1 As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rstr.Fields("identrsp").Value & " order by ident")
                            If Not (rstr1.EOF And rstr1.BOF) Then
                                Do Until rstr1.EOF
                                    montantretour = montantretour + rstr1.Fields("montantact").Value + rstr1.Fields("mtcomp").Value + rstr1.Fields("mtalsace").Value + rstr1.Fields("montantsup").Value
                                    rstr1.MoveNext()
                                Loop
                                Listereglements.Rows(i).Cells(4).Value = Format(montantretour, "#####0.00")
                            End If

                            rstr1.Close()
                            rstr1 = Nothing

                            Listereglements.Rows(i).Cells(5).Value = videsinull(rstr.Fields("typeretour"))
                            If videsinull(rstr.Fields("regimeemetteur")) = "01" Then
                                If videsinull(rstr.Fields("libellevir1")) = "" Then
                                    Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("regimeemetteur")) & "/" & videsinull(rstr.Fields("caisseemetteur")) & "/" & videsinull(rstr.Fields("centreemetteur"))
                                Else
                                    Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("libellevir1"))
                                End If
                            ElseIf videsinull(rstr.Fields("regimeemetteur")) = "02" And Len(videsinull(rstr.Fields("libellevir1"))) > 12 Then
                                Listereglements.Rows(i).Cells(6).Value = Mid(videsinull(rstr.Fields("libellevir1")), 12, Len(videsinull(rstr.Fields("libellevir1"))) - 12)
                            Else
                                If videsinull(rstr.Fields("payeur")) = "" Then
                                    If rstr.Fields("montantact").Value <> 0 Then
                                        Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("regimeemetteur")) & "/" & videsinull(rstr.Fields("caisseemetteur")) & "/" & videsinull(rstr.Fields("centreemetteur"))
                                    End If
                                Else
                                    Listereglements.Rows(i).Cells(6).Value = videsinull(rstr.Fields("payeur"))
                                End If
                            End If

                            If videsinull(rstr.Fields("regimeemetteur")) = "01" Then
                                Listereglements.Rows(i).Cells(8).Value = videsinull(rstr.Fields("libellevir2"))
                            Else
                                Listereglements.Rows(i).Cells(8).Value = videsinull(rstr.Fields("libellevir1")) & IIf(videsinull(rstr.Fields("libellevir1")) <> "", " ", "") & videsinull(rstr.Fields("libellevir2"))
                            End If

                            If videsinull(rstr.Fields("libellevir1")) = "" Then
                                Listereglements.Rows(i).Cells(7).Value = videsinull(rstr.Fields("archivage"))
                            Else
                                Listereglements.Rows(i).Cells(7).Value = videsinull(rstr.Fields("libellevir1")) & IIf(videsinull(rstr.Fields("libellevir1")) <> "", " ", "") & videsinull(rstr.Fields("libellevir2"))
                            End If

                            Listereglements.Rows(i).Cells(9).Value = videsinull(rstr.Fields("detlibelle"))

                            Dim remarques As String = videsinull(rstr.Fields("remarques"))
                            If remarques.Length > 0 Then
                                If Microsoft.VisualBasic.Left(remarques, 3) = "250" Then
                                    Dim nd As String = Mid(remarques, 24, 3)
                                    Listereglements.Rows(i).Cells(10).Value = nd
                                    Listereglements.Rows(i).Cells(11).Value = getLibelleNatureDette(nd)
                                    Dim nr As String = Mid(remarques, 27, 3)
                                    Listereglements.Rows(i).Cells(12).Value = nr
                                    Listereglements.Rows(i).Cells(13).Value = getLibelleNatureRecuperations(nr)
                                End If
                            End If

                            ' i keeps counting on from the first pass, so Rows(i) stays the row
                            ' just added.
                            i = i + 1
                            Exit For
                        End If
                    Next
                End If

                rstr.MoveNext()
            Loop
            ' The grid ends up with the invoice's own rows first, followed by the matched rows
            ' from other invoices in ident order.
            rstr.Close()
            rstr = Nothing
        End If
    End Sub
#End Region


End Class
