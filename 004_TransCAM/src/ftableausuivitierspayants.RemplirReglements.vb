' Fills the Listereglements grid with the payment returns of one invoice, read from the
' retourpaiements table through DAO, with one grid row per qualifying record. A first pass reads
' records whose fsecreation equals the invoice number and, for each one, sums every record sharing
' its identrsp to show a settlement total. Type 05 records with a montantsup amount are remembered
' as label and identrsp pairs. A second pass then adds matching type 05 records booked under other
' invoices. Option Compare Text makes every string comparison here ignore case.
Option Compare Text

Imports System.ServiceModel.Description
Imports System.Security.Cryptography
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.CodeDom.Compiler

Partial Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

#Region "Déclarations des modules, variables et objets"
    ''' <summary>
    ''' nofact is concatenated straight into the SQL, so it must be the numeric invoice key. The
    ''' grid is cleared first, and index counts rows written, so index always equals the position of
    ''' the row just appended by Rows.Add. Both passes share index, so second-pass rows follow the
    ''' first-pass ones.
    ''' </summary>
    Private Sub remplirreglements(ByVal nofact As Integer)
        Dim rs1 As DAO.Recordset
        Dim rs2 As DAO.Recordset
        Dim index As Integer = 0
        Dim ish As Integer
        Dim montant As Double
        ' These are parallel arrays filled in the first pass: entry i holds the detlibelle and
        ' identrsp of one type 05 supplement row. They stay Nothing when no such row exists, which
        ' ends the method before the second query.
        Dim tlibellesval() As String = Nothing
        Dim tindicesval() As Integer = Nothing
        Dim lprtrib As String
        Dim locate As String
        Dim inom As String
        Listereglements.Rows.Clear()

        rs1 = accesbd32.bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
        lprtrib = ""
        inom = ""
        ' EOF and BOF both true means the query returned no record; the empty branch then leaves
        ' the grid empty.
        If rs1.EOF And rs1.BOF Then

        Else
            Do While Not rs1.EOF
                ' Records with ident 0 are skipped, and so are records whose amounts are all zero.
                ' The exception is montantsup, which only counts when typeretour is 05.
                If rs1.Fields("ident").Value <> 0 Then
                    If (rs1.Fields("montantact").Value <> 0 Or rs1.Fields("mtcomp").Value <> 0 Or rs1.Fields("mtalsace").Value <> 0 Or (rs1.Fields("montantsup").Value <> 0 And videsinull(rs1.Fields("typeretour")) = "05")) Then
                        Listereglements.Rows.Add()

                        Listereglements.Rows(index).Cells(0).Value = Format(rs1.Fields("datecomptable").Value, "dd/MM/yyyy")
                        If rs1.Fields("depense").Value <> 0 Then

                        End If
                        If rs1.Fields("montantact").Value <> 0 Then
                            Listereglements.Rows(index).Cells(1).Value = Format(rs1.Fields("montantact").Value, "#####0.00")
                        End If
                        ' Cell 3 is shared: montantsup is written first and mtalsace overwrites
                        ' it, so when both are non-zero the grid shows mtalsace. The #####0.00
                        ' format gives two decimals, e.g. 12.5 shows as 12.50.
                        If rs1.Fields("montantsup").Value <> 0 Then
                            Listereglements.Rows(index).Cells(3).Value = Format(rs1.Fields("montantsup").Value, "#####0.00")
                        End If
                        If rs1.Fields("mtcomp").Value <> 0 Then
                            Listereglements.Rows(index).Cells(2).Value = Format(rs1.Fields("mtcomp").Value, "#####0.00")
                        End If
                        If rs1.Fields("mtalsace").Value <> 0 Then
                            Listereglements.Rows(index).Cells(3).Value = Format(rs1.Fields("mtalsace").Value, "#####0.00")
                        End If

                        ' montant is reset for each row because the inner loop accumulates into
                        ' it. The inner query is not limited to this invoice: it totals all four
                        ' amount columns of every record with the same identrsp, e.g. records of
                        ' 100 and 20.5 give 120.50 in cell 4. If it finds nothing, cell 4 stays
                        ' empty.
                        montant = 0
                        rs2 = accesbd32.bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rs1.Fields("identrsp").Value & " order by ident")
                        If rs2.EOF And rs2.BOF Then

                        Else
                            Do While Not rs2.EOF
                                montant = montant + rs2.Fields("montantact").Value + rs2.Fields("mtcomp").Value + rs2.Fields("mtalsace").Value + rs2.Fields("montantsup").Value
                                rs2.MoveNext()
                            Loop
                            Listereglements.Rows(index).Cells(4).Value = Format(montant, "#####0.00")
                        End If
                        ' A new recordset is opened for every grid row, so rs2 is closed each time
                        ' before the next one.
                        rs2.Close()
                        rs2 = Nothing
                        Listereglements.Rows(index).Cells(5).Value = videsinull(rs1.Fields("typeretour"))
                        ' Cell 6 holds the payer. For regime 01 it shows libellevir1, or
                        ' regime/caisse/centre joined by slashes when that label is empty.
                        If videsinull(rs1.Fields("regimeemetteur")) = "01" Then
                            If videsinull(rs1.Fields("libellevir1")) = "" Then
                                Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("regimeemetteur")) & "/" & videsinull(rs1.Fields("caisseemetteur")) & "/" & videsinull(rs1.Fields("centreemetteur"))
                            Else
                                Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("libellevir1"))
                            End If
                        Else
                            ' For regime 02 with a label longer than 12 characters, Mid starts at
                            ' character 12 and drops the final character, so a 20-character label
                            ' yields characters 12 to 19. Otherwise payeur is used, falling back
                            ' to regime/caisse/centre only when montantact is non-zero; when
                            ' montantact is zero the cell stays blank.
                            If videsinull(rs1.Fields("regimeemetteur")) = "02" And Len(videsinull(rs1.Fields("libellevir1"))) > 12 Then
                                Listereglements.Rows(index).Cells(6).Value = Mid(videsinull(rs1.Fields("libellevir1")), 12, Len(videsinull(rs1.Fields("libellevir1"))) - 12)
                            ElseIf videsinull(rs1.Fields("payeur")) = "" Then
                                If rs1.Fields("montantact").Value <> 0 Then
                                    Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("regimeemetteur")) & "/" & videsinull(rs1.Fields("caisseemetteur")) & "/" & videsinull(rs1.Fields("centreemetteur"))
                                Else
                                End If
                            Else
                                Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("payeur"))

                            End If
                        End If

                        ' Cell 8 holds libellevir2 alone for regime 01. For any other regime it
                        ' holds both labels joined by a space, and the space is dropped when
                        ' libellevir1 is empty.
                        If videsinull(rs1.Fields("regimeemetteur")) = "01" Then
                            Listereglements.Rows(index).Cells(8).Value = videsinull(rs1.Fields("libellevir2"))
                        Else
                            Listereglements.Rows(index).Cells(8).Value = videsinull(rs1.Fields("libellevir1")) & IIf(videsinull(rs1.Fields("libellevir1")) = "", "", " ") & videsinull(rs1.Fields("libellevir2"))
                        End If
                        ' Cell 7 shows archivage when libellevir1 is empty, and the same
                        ' space-joined labels otherwise.
                        If videsinull(rs1.Fields("libellevir1")) = "" Then
                            Listereglements.Rows(index).Cells(7).Value = videsinull(rs1.Fields("archivage"))
                        Else
                            Listereglements.Rows(index).Cells(7).Value = videsinull(rs1.Fields("libellevir1")) & IIf(videsinull(rs1.Fields("libellevir1")) = "", "", " ") & videsinull(rs1.Fields("libellevir2"))
                        End If
                        Listereglements.Rows(index).Cells(9).Value = videsinull(rs1.Fields("detlibelle"))
                        ' This uses the same supplement clause as the row filter, so only type 05
                        ' rows with a montantsup are recorded for the second pass.
                        If rs1.Fields("montantsup").Value <> 0 And (videsinull(rs1.Fields("typeretour")) = "05") Then
                            If tlibellesval Is Nothing Then
                                ReDim tlibellesval(0)
                                ReDim tindicesval(0)
                            Else
                                ' tindicesval is resized after tlibellesval, to its new upper
                                ' bound, so both arrays keep equal length and share index i.
                                ' identrsp goes through videsinull before being stored in the
                                ' Integer array.
                                ReDim Preserve tlibellesval(UBound(tlibellesval) + 1)
                                ReDim Preserve tindicesval(UBound(tlibellesval))
                            End If
                            tlibellesval(UBound(tlibellesval)) = videsinull(rs1.Fields("detlibelle"))
                            tindicesval(UBound(tlibellesval)) = videsinull(rs1.Fields("identrsp"))

                        End If
                        index = index + 1
                    End If
                End If
                ' MoveNext runs for every record, skipped ones included, so the loop always
                ' advances.
                rs1.MoveNext()
            Loop
        End If
        rs1.Close()
        rs1 = Nothing
        ' When no supplement row was collected, the second query is skipped, since its IN list
        ' would be empty.
        If tlibellesval Is Nothing Then
            Exit Sub
        End If
        locate = ""
        ' Builds a comma-separated identrsp list for the IN clause, e.g. 12 and 40 give "12, 40".
        ' Str puts a leading space before positive numbers, hence the Trim. Repeated ids do no
        ' harm inside IN.
        For ish = 0 To UBound(tindicesval)
            If ish = 0 Then
                locate = Trim(Str(tindicesval(ish)))
            Else
                locate = locate & ", " & Trim(Str(tindicesval(ish)))
            End If
        Next ish
        ' Fetches type 05 records that share a collected identrsp but belong to other invoices.
        ' Records already listed in the first pass are therefore not repeated.
        rs1 = accesbd32.bdd.OpenRecordset("select * from retourpaiements where identrsp IN (" & locate & ") and typeretour='05' and fsecreation <> " & nofact & " order by ident")
        If rs1.EOF And rs1.BOF Then

        Else
            Do While Not rs1.EOF
                ' Records with a zero montantsup add no row, even when their label matches.
                If rs1.Fields("montantsup").Value <> 0 Then
                    For ish = 0 To UBound(tlibellesval)
                        ' Option Compare Text makes this comparison ignore case. A row is matched
                        ' on its label and the settlement id paired with it, and is added once at
                        ' most, even when the same label was collected twice.
                        If Trim(tlibellesval(ish)) = Trim(videsinull(rs1.Fields("detlibelle"))) And tindicesval(ish) = rs1.Fields("identrsp").Value Then
                            ' Rows from other invoices fill only the date, montantsup, the
                            ' settlement total and the label columns; cells 1 and 2 stay empty.
                            ' The total, payer and label rules repeat those of the first pass, so
                            ' a change to one block needs the same change in the other.
                            Listereglements.Rows.Add()
                            Listereglements.Rows(index).Cells(0).Value = Format(rs1.Fields("datecomptable").Value, "dd/MM/yyyy")

                            If rs1.Fields("montantsup").Value <> 0 Then
                                Listereglements.Rows(index).Cells(3).Value = Format(rs1.Fields("montantsup").Value, "#####0.00")
                            End If
                            montant = 0
                            ' This total again covers every record with the identrsp, including
                            ' those of the current invoice already shown above.
                            rs2 = accesbd32.bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rs1.Fields("identrsp").Value & " order by ident")
                            If rs2.EOF And rs2.BOF Then

                            Else
                                Do While Not rs2.EOF
                                    montant = montant + rs2.Fields("montantact").Value + rs2.Fields("mtcomp").Value + rs2.Fields("mtalsace").Value + rs2.Fields("montantsup").Value
                                    rs2.MoveNext()
                                Loop
                                Listereglements.Rows(index).Cells(4).Value = Format(montant, "#####0.00")
                            End If
                            rs2.Close()
                            rs2 = Nothing
                            Listereglements.Rows(index).Cells(5).Value = videsinull(rs1.Fields("typeretour"))
                            If videsinull(rs1.Fields("regimeemetteur")) = "01" Then
                                If videsinull(rs1.Fields("libellevir1")) = "" Then
                                    Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("regimeemetteur")) & "/" & videsinull(rs1.Fields("caisseemetteur")) & "/" & videsinull(rs1.Fields("centreemetteur"))
                                Else
                                    Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("libellevir1"))
                                End If
                            Else
                                If videsinull(rs1.Fields("regimeemetteur")) = "02" And Len(videsinull(rs1.Fields("libellevir1"))) > 12 Then
                                    Listereglements.Rows(index).Cells(6).Value = Mid(videsinull(rs1.Fields("libellevir1")), 12, Len(videsinull(rs1.Fields("libellevir1"))) - 12)
                                ElseIf videsinull(rs1.Fields("payeur")) = "" Then
                                    If rs1.Fields("montantact").Value <> 0 Then
                                        Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("regimeemetteur")) & "/" & videsinull(rs1.Fields("caisseemetteur")) & "/" & videsinull(rs1.Fields("centreemetteur"))
                                    Else
                                    End If
                                Else
                                    Listereglements.Rows(index).Cells(6).Value = videsinull(rs1.Fields("payeur"))

                                End If
                            End If

                            If videsinull(rs1.Fields("regimeemetteur")) = "01" Then
                                Listereglements.Rows(index).Cells(8).Value = videsinull(rs1.Fields("libellevir2"))
                            Else
                                Listereglements.Rows(index).Cells(8).Value = videsinull(rs1.Fields("libellevir1")) & IIf(videsinull(rs1.Fields("libellevir1")) = "", "", " ") & videsinull(rs1.Fields("libellevir2"))
                            End If
                            If videsinull(rs1.Fields("libellevir1")) = "" Then
                                Listereglements.Rows(index).Cells(7).Value = videsinull(rs1.Fields("archivage"))
                            Else
                                Listereglements.Rows(index).Cells(7).Value = videsinull(rs1.Fields("libellevir1")) & IIf(videsinull(rs1.Fields("libellevir1")) = "", "", " ") & videsinull(rs1.Fields("libellevir2"))
                            End If
                            Listereglements.Rows(index).Cells(9).Value = videsinull(rs1.Fields("detlibelle"))
                            index = index + 1
                            Exit For
                        End If
                    Next ish
                End If
                rs1.MoveNext()
            Loop
        End If
        ' rs1 was reused for the second query, so it is closed here a second time.
        rs1.Close()
        rs1 = Nothing

    End Sub


#End Region

End Class
