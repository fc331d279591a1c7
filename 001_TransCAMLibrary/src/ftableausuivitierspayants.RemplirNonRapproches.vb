' Fills the grids of the third-party payer follow-up form from DAO recordsets opened on the shared
' `bdd` connection. `remplirnonrapproches` and `rempliroperationsponctuelles` read payment returns
' (`retourpaiements`) filtered by a two-character scheme code taken from column 5 of the current
' invoice-list row. They then run a second query per displayed row to total the amounts of the
' related returns. `remplirrejets` and `remplirRapportDeReclamation` load rejects and claim
' reports for one invoice number, and each switches `TabControl1` by whether it found rows, so the
' later call decides the visible page. Two event handlers start payment-return processing and
' offer manual matching from a right-click menu.
Option Strict Off
Option Explicit On
Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists payment returns still to be matched: rows with `retourtraite` 'N' or no invoice
    ''' (`fsecreation`=0). Types 01 and 02 are included, and type 04 only when `fsecreation`=0,
    ''' because AND binds tighter than OR in the WHERE clause. `Listefs` must have a current cell,
    ''' or reading `CurrentCell.RowIndex` fails.
    ''' </summary>
    Private Sub remplirnonrapproches(ByVal nir As String)
        Dim m As Integer
        Dim temp As Double
        Dim total As Double
        Dim montantsup As Double
        Dim montantcomp As Double
        Dim montantals As Double
        ' `subid` and `subfse` hold the (`identrsp`, `fsecreation`) pair of the last displayed
        ' group; both start at 0.
        Dim subid As Long
        Dim subfse As Long
        Dim dernierident As Long
        Dim derniertraite As Object
        Dim b As Boolean 'surlignage des réglés
        ' `m` is the index of the next grid row. It matches the row just added because the grid is
        ' emptied first and rows are only appended.
        m = 0
        b = False
        Nonaffectes.Rows.Clear()
        Nonaffectes.ClearSelection()
        ' The scheme code is the first two characters of column 5 of the selected invoice row.
        ' Single quotes are doubled so the value stays inside the SQL string literal.
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where ((retourtraite='N' or fsecreation=0)  and regimeemetteur='" & Replace(Mid(Listefs.Rows(Listefs.CurrentCell.RowIndex).Cells(5).Value, 1, 2), "'", "''") & "' and (typeretour='01' or typeretour='02' or typeretour='04' and fsecreation=0)) order by ident")
        Dim rs2 As DAO.Recordset
        subid = 0
        subfse = 0
        If rs.EOF And rs.BOF Then
        Else
            While Not rs.EOF
                ' Rows come ordered by `ident`, so consecutive returns with the same `identrsp`
                ' and `fsecreation` collapse into one grid row. For example, (7,0),(7,0),(8,0)
                ' give two rows. A pair seen again after a different pair starts a new row, and a
                ' first record whose pair is (0,0) adds no row.
                If subid = rs.Fields("identrsp").Value And subfse = rs.Fields("fsecreation").Value Then
                Else
                    subid = rs.Fields("identrsp").Value
                    subfse = rs.Fields("fsecreation").Value
                    Nonaffectes.Rows.Add()
                    Nonaffectes.Rows(m).Cells(0).Value = Format(rs.Fields("datecomptable").Value, "dd/MM/yyyy")
                    ' With no payer name, the issuing scheme/caisse/centre codes are shown joined
                    ' by slashes instead.
                    If videsinull(rs.Fields("payeur")) = "" Then
                        Nonaffectes.Rows(m).Cells(4).Value = videsinull(rs.Fields("regimeemetteur")) & "/" & videsinull(rs.Fields("caisseemetteur")) & "/" & videsinull(rs.Fields("centreemetteur"))
                    Else
                        Nonaffectes.Rows(m).Cells(4).Value = videsinull(rs.Fields("payeur"))
                    End If
                    Nonaffectes.Rows(m).Cells(3).Value = videsinull(rs.Fields("immatass"))
                    Nonaffectes.Rows(m).Cells(1).Value = rs.Fields("fsecreation").Value
                    Nonaffectes.Rows(m).Cells(2).Value = videsinull(rs.Fields("nompatient")) & " " & videsinull(rs.Fields("prenompatient"))

                    ' Column 9 falls back to the archive reference when the first transfer label
                    ' is empty.
                    If videsinull(rs.Fields("libellevir1")) = "" Then
                        Nonaffectes.Rows(m).Cells(9).Value = videsinull(rs.Fields("archivage"))
                    Else
                        Nonaffectes.Rows(m).Cells(9).Value = videsinull(rs.Fields("libellevir1"))
                    End If

                    Nonaffectes.Rows(m).Cells(10).Value = videsinull(rs.Fields("libellevir2"))
                    temp = 0
                    total = 0
                    montantsup = 0
                    montantcomp = 0
                    montantals = 0
                    b = False
                    ' The group is re-read without the `retourtraite` filter, so the totals also
                    ' count lines of the group that were already processed. A snapshot is enough
                    ' because nothing is written.
                    rs2 = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rs.Fields("identrsp").Value & " and fsecreation=" & rs.Fields("fsecreation").Value & " order by ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If rs2.EOF And rs2.BOF Then
                    Else
                        While Not rs2.EOF
                            ' `temp` sums all four amounts of every line, while `total` keeps only
                            ' `montantact`; the other amounts get their own accumulators.
                            temp = temp + rs2.Fields("montantact").Value + rs2.Fields("montantsup").Value + rs2.Fields("mtcomp").Value + rs2.Fields("mtalsace").Value
                            total = total + rs2.Fields("montantact").Value
                            ' One line with a positive `montantact` and status 'P' is enough to
                            ' colour the amount cells of the whole group light green.
                            If rs2.Fields("montantact").Value > 0 And rs2.Fields("retourtraite").Value = "P" Then
                                b = True
                            End If
                            montantcomp = montantcomp + rs2.Fields("mtcomp").Value
                            If rs2.Fields("mtcomp").Value > 0 And rs2.Fields("retourtraite").Value = "P" Then
                            End If
                            montantsup = montantsup + rs2.Fields("montantsup").Value
                            montantals = montantals + rs2.Fields("mtalsace").Value
                            rs2.MoveNext()
                        End While
                    End If
                    rs2.Close()
                    rs2 = Nothing
                    ' Column 5 shows `montantact` plus the Alsace amount and stays blank when that
                    ' is zero. For example, lines of 10.50 and 2.00 with 1.00 Alsace give 13.50.
                    ' Adding `mtcomp` 3.00 and `montantsup` 0.50 makes column 8 show 17.00.
                    If total + montantals <> 0 Then
                        Nonaffectes.Rows(m).Cells(5).Value = Format(total + montantals, "#####0.00")
                        If b = True Then
                            Nonaffectes.Rows(m).Cells(5).Style.BackColor = colorlightgreen
                        End If
                    End If
                    If montantcomp <> 0 Then
                        Nonaffectes.Rows(m).Cells(6).Value = Format(montantcomp, "#####0.00")
                        If b = True Then
                            Nonaffectes.Rows(m).Cells(6).Style.BackColor = colorlightgreen
                        End If
                    End If
                    If montantsup <> 0 Then
                        Nonaffectes.Rows(m).Cells(7).Value = Format(montantsup, "#####0.00")
                    End If
                    ' Column 8 is always written, even when the grand total is 0.00, unlike
                    ' columns 5 to 7.
                    Nonaffectes.Rows(m).Cells(8).Value = Format(temp, "#####0.00")
                    dernierident = rs.Fields("ident").Value
                    derniertraite = rs.Fields("retourtraite").Value
                    ' Column 12 keeps the group's `identrsp` so the grid row can be tied back to
                    ' its return lines.
                    Nonaffectes.Rows(m).Cells(12).Value = rs.Fields("identrsp").Value
                    m = m + 1
                End If
                rs.MoveNext()
            End While
        End If
        Nonaffectes.ClearSelection()
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Normalises an identifier to 15 characters. It keeps the part before the first hyphen, then
    ''' left-pads it with zeros or cuts it to its first 15 characters. For example, "12345-6"
    ''' becomes "000000000012345".
    ''' </summary>
    Private Function idsur15(ByVal id As String) As String
        Dim temp As Integer
        Dim id1 As String
        Dim id2 As String
        idsur15 = ""
        temp = InStr(id, "-")
        If temp <> 0 Then
            id1 = Mid(id, 1, temp - 1)
        Else
            id1 = id
        End If
        If Len(id1) < 15 Then
            id2 = "000000000000000" & id1
            ' Taking the last 15 characters of the zero-prefixed string gives the padding whatever
            ' the length of `id1`.
            idsur15 = Mid(id2, Len(id2) - 14, 15)
        ElseIf Len(id1) > 15 Then
            idsur15 = Mid(id1, 1, 15)
        Else
            idsur15 = id1
        End If
    End Function
    ''' <summary>
    ''' Lists one-off operations: every return not marked 'T' (a null status included) for the
    ''' scheme code of `listfs`'s current row and for recipient `idps` after `idsur15`. Type 03 is
    ''' always taken; type 05 only with a detail label and no invoice.
    ''' </summary>
    Private Sub rempliroperationsponctuelles(ByVal nir As String, ByVal listfs As Fisigrille.Fisigrille, ByVal idps As String)
        Dim m As Integer
        Dim temp As Single
        Dim flagrejet As Boolean
        Dim subid As Long
        Dim subfse As Object
        m = 0
        flagrejet = False
        ' Cleared first so that `Rows(m)` addresses the row `Rows.Add` has just appended.
        oponstuelles.Rows.Clear()
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite<>'T') and regimeemetteur='" & Replace(Mid(listfs.Rows(listfs.CurrentCell.RowIndex).Cells(5).Value, 1, 2), "'", "''") & "' and destinataire = '" & Replace(idsur15(idps), "'", "''") & "' and ((typeretour='03') or (typeretour='05' and detlibelle<>'' and fsecreation=0)) order by ident")
        Dim rs2 As DAO.Recordset
        If rs.EOF And rs.BOF Then
        Else
            While Not rs.EOF
                flagrejet = False
                ' A type 05 return is dropped when any other return (any type, different `ident`)
                ' for the same insured carries the same detail label.
                If videsinull(rs.Fields("typeretour")) = "05" Then
                    Dim rs3 As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where ident<>" & rs.Fields("ident").Value & " and immatass='" & Replace(videsinull(rs.Fields("immatass")), "'", "''") & "' and detlibelle='" & Replace(rs.Fields("detlibelle").Value & "", "'", "''") & "' order by ident")
                    If rs3.EOF And rs3.BOF Then
                    Else
                        flagrejet = True
                    End If
                    rs3.Close()
                    rs3 = Nothing
                End If
                If flagrejet = False Then
                    oponstuelles.Rows.Add()
                    oponstuelles.Rows(m).Cells(0).Value = Format(rs.Fields("datecomptable").Value, "dd/MM/yyyy")
                    If videsinull(rs.Fields("payeur")) = "" Then
                        oponstuelles.Rows(m).Cells(1).Value = videsinull(rs.Fields("regimeemetteur")) & "/" & videsinull(rs.Fields("caisseemetteur")) & "/" & videsinull(rs.Fields("centreemetteur"))
                    Else
                        oponstuelles.Rows(m).Cells(1).Value = videsinull(rs.Fields("payeur"))
                    End If
                    oponstuelles.Rows(m).Cells(2).Value = videsinull(rs.Fields("immatass"))
                    ' Column 3 is this single return's four-amount sum. Column 7 sums every return
                    ' sharing its `identrsp`, whatever the invoice, unlike the per-invoice
                    ' grouping in `remplirnonrapproches`.
                    oponstuelles.Rows(m).Cells(3).Value = Format(rs.Fields("montantact").Value + rs.Fields("montantsup").Value + rs.Fields("mtcomp").Value + rs.Fields("mtalsace").Value, "#####0.00")
                    oponstuelles.Rows(m).Cells(4).Value = videsinull(rs.Fields("typeretour"))
                    If videsinull(rs.Fields("libellevir1")) = "" Then
                        oponstuelles.Rows(m).Cells(5).Value = videsinull(rs.Fields("archivage"))
                    Else
                        oponstuelles.Rows(m).Cells(5).Value = videsinull(rs.Fields("libellevir1"))
                    End If
                    oponstuelles.Rows(m).Cells(6).Value = videsinull(rs.Fields("libellevir2"))
                    temp = 0
                    rs2 = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rs.Fields("identrsp").Value & " order by ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If rs2.EOF And rs2.BOF Then
                    Else
                        While Not rs2.EOF
                            temp = temp + rs2.Fields("montantact").Value + rs2.Fields("montantsup").Value + rs2.Fields("mtcomp").Value + rs2.Fields("mtalsace").Value
                            rs2.MoveNext()
                        End While
                        oponstuelles.Rows(m).Cells(7).Value = Format(temp, "#####0.00")
                    End If
                    rs2.Close()
                    rs2 = Nothing
                    subid = rs.Fields("ident").Value
                    subfse = rs.Fields("retourtraite").Value
                    oponstuelles.Rows(m).Cells(8).Value = videsinull(rs.Fields("detperiode"))
                    oponstuelles.Rows(m).Cells(9).Value = videsinull(rs.Fields("detdeb"))
                    oponstuelles.Rows(m).Cells(10).Value = videsinull(rs.Fields("detfin"))
                    oponstuelles.Rows(m).Cells(11).Value = videsinull(rs.Fields("detlibelle"))
                    ' The remarks field is read by fixed positions chosen by its first three
                    ' characters. With "261", characters 6 to 10 go to column 12. With "250",
                    ' characters 24 to 26 and 27 to 29 go to columns 12 and 14, with their labels
                    ' from `RSP` in 13 and 15. Any other prefix fills none of these.
                    Dim chaine As String = videsinull(rs.Fields("remarques"))
                    If chaine.Length > 0 Then
                        If Strings.Left(chaine, 3) = "261" Then
                            Dim nreadaptation As String = Mid(chaine, 6, 5)
                            oponstuelles.Rows(m).Cells(12).Value = nreadaptation
                        ElseIf Strings.Left(chaine, 3) = "250" Then
                            Dim natdette As String = Mid(chaine, 24, 3)
                            oponstuelles.Rows(m).Cells(12).Value = natdette
                            oponstuelles.Rows(m).Cells(13).Value = RSP.getLibelleNatureDette(natdette)
                            Dim natrecup As String = Mid(chaine, 27, 3)
                            oponstuelles.Rows(m).Cells(14).Value = natrecup
                            oponstuelles.Rows(m).Cells(15).Value = RSP.getLibelleNatureRecuperations(natrecup)
                        End If
                    End If
                    m = m + 1
                End If
                rs.MoveNext()
            End While
        End If
        oponstuelles.ClearSelection()
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Shows the reject records of invoice `nofact`, one grid row each in `ersp_ident` order. The
    ''' label is split on '#', and the first letter of its third part selects the layout.
    ''' </summary>
    Public Sub remplirrejets(ByVal nofact As Integer)
        Dim strresult As String
        Dim strtypeerreur As String
        Dim lig As Integer
        Dim tbdesordres() As String
        strresult = ""
        strtypeerreur = ""
        Listerejets.Rows.Clear()
        lig = 0
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from erreurs_rsp where ersp_no_fse = " & nofact & " order by ersp_ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
        Else
            While Not rs.EOF
                tbdesordres = Split(videsinull(rs.Fields("ersp_libelle")), "#")
                ' Fewer than three parts means no type letter, so the raw label is shown as is
                ' with an empty type.
                If UBound(tbdesordres) < 2 Then
                    strresult = videsinull(rs.Fields("ersp_libelle"))
                    strtypeerreur = ""
                Else
                    ' A letter other than F, L or A leaves the result empty and shows the bare
                    ' letter as the type.
                    strtypeerreur = Mid$(tbdesordres(2), 1, 1)
                    strresult = ""

                    Select Case strtypeerreur
                        Case "F"
                            strtypeerreur = "Facture"
                            'rrr/jjj/CIRCUIT pour éliminer la date pas forcement renseignée
                            strresult = tbdesordres(0) & "/" & tbdesordres(1) & " " & If(UBound(tbdesordres) > 2, tbdesordres(3), "")
                        Case "L"
                            strtypeerreur = "Ligne de prestation"
                            ' For example, "012#345#L#X#Y" gives "012/345/X Y", with the optional
                            ' fourth and fifth parts appended only when present.
                            strresult = tbdesordres(0) & "/" & tbdesordres(1) & "/" & If(UBound(tbdesordres) > 2, tbdesordres(3), "")

                            If UBound(tbdesordres) > 3 Then
                                strresult = strresult & " " & tbdesordres(4)
                            End If

                            If UBound(tbdesordres) > 4 Then
                                strresult = strresult & " " & tbdesordres(5)
                            End If
                        Case "A"
                            strtypeerreur = "Code affiné"

                            ' The code-refined layout skips part 3, puts part 4 after a slash and
                            ' appends parts 5 to 7 with spaces as far as they exist.
                            strresult = tbdesordres(0) & " " & tbdesordres(1)

                            If UBound(tbdesordres) > 3 Then
                                strresult = strresult & "/" & tbdesordres(4)
                            End If

                            If UBound(tbdesordres) > 4 Then
                                strresult = strresult & " " & tbdesordres(5)
                            End If

                            If UBound(tbdesordres) > 5 Then
                                strresult = strresult & " " & tbdesordres(6)
                            End If

                            If UBound(tbdesordres) > 6 Then
                                strresult = strresult & " " & tbdesordres(7)
                            End If

                    End Select

                End If

                Listerejets.Rows.Add()
                Listerejets.Rows(lig).Cells(0).Value = Format$(rs.Fields("ERSP_DATE_RSP").Value, "dd/MM/yyyy")

                Listerejets.Rows(lig).Cells(1).Value = strresult
                Listerejets.Rows(lig).Cells(2).Value = strtypeerreur

                '4: Dossier corrigé ?
                If rs.Fields("ersp_corrigee").Value Then
                    Listerejets.Rows(lig).Cells(4).Value = "X"
                Else
                    Listerejets.Rows(lig).Cells(4).Value = ""
                End If

                Listerejets.Rows(lig).Cells(5).Value = videsinull(rs.Fields("ersp_remarques"))
                lig = lig + 1
                rs.MoveNext()
            End While
        End If
        ' Page 0 is shown when at least one reject was found, otherwise page 1.
        ' `remplirRapportDeReclamation` applies the same rule, so whichever runs last sets the
        ' page.
        If lig = 0 Then
            TabControl1.SelectedIndex = 1
        Else
            TabControl1.SelectedIndex = 0
        End If

        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Lists the claim reports sent for invoice `nofact`, in the table's natural order since the
    ''' query has no ORDER BY.
    ''' </summary>
    Public Sub remplirRapportDeReclamation(ByVal nofact As Integer)
        Dim lig As Integer

        RapportsDeReclamation.Rows.Clear()

        lig = 0

        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from ENVOI_RR where env_no_fse = " & nofact, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
        Else
            While Not rs.EOF

                RapportsDeReclamation.Rows.Add()
                RapportsDeReclamation.Rows(lig).Cells(0).Value = NullDonneVide(rs.Fields("ENV_DATE_ENVOI"))
                RapportsDeReclamation.Rows(lig).Cells(1).Value = videsinull(rs.Fields("ENV_RSS_SUJET"))
                ' Only states 3, 4 and 5 get a label; any other value leaves column 2 empty.
                If rs.Fields("ENV_ETAT").Value = 3 Then
                    RapportsDeReclamation.Rows(lig).Cells(2).Value = "Envoyé"
                ElseIf rs.Fields("ENV_ETAT").Value = 4 Then
                    RapportsDeReclamation.Rows(lig).Cells(2).Value = "Accepté"
                ElseIf rs.Fields("ENV_ETAT").Value = 5 Then
                    RapportsDeReclamation.Rows(lig).Cells(2).Value = "Refusé"
                End If
                RapportsDeReclamation.Rows(lig).Cells(3).Value = NullDonneVide(rs.Fields("ENV_DATE_ARL"))

                '4:accepté ou refusé 
                RapportsDeReclamation.Rows(lig).Cells(4).Value = videsinull(rs.Fields("ENV_ACCEPTE"))

                ' The error text is appended only after an error code, giving for example "E12 :
                ' texte"; text with no code is not shown.
                If videsinull(rs.Fields("ENV_CODE_ERREUR")).Length > 0 Then
                    RapportsDeReclamation.Rows(lig).Cells(5).Value = videsinull(rs.Fields("ENV_CODE_ERREUR"))
                    If videsinull(rs.Fields("ENV_TEXTE_ERREUR")).Length > 0 Then
                        RapportsDeReclamation.Rows(lig).Cells(5).Value = RapportsDeReclamation.Rows(lig).Cells(5).Value & " : " & videsinull(rs.Fields("ENV_TEXTE_ERREUR"))
                    End If
                End If

                lig = lig + 1

                rs.MoveNext()
            End While
        End If
        If lig = 0 Then
            TabControl1.SelectedIndex = 1
        Else
            TabControl1.SelectedIndex = 0
        End If

        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' `bSelectChange` is raised only when `traitementRSP` reports success; otherwise it keeps its
    ''' previous value.
    ''' </summary>
    Private Sub BtnTRT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnTRT.Click
        If traitementRSP() = True Then
            bSelectChange = True
        End If
    End Sub
    ''' <summary>
    ''' The menu is rebuilt on every mouse-down in the grid and shown at the cursor whatever the
    ''' button. Its manual-matching entry is added only for a right click while the grid has a
    ''' selected row and the invoice list has a selected cell.
    ''' </summary>
    Private Sub Nonaffectes_CellMouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Nonaffectes.CellMouseDown
        ContextMenunonrapproches.Items.Clear()

        If eventArgs.Button = Windows.Forms.MouseButtons.Right Then
            If Nonaffectes.SelectedRows.Count > 0 Then
                If Listefs.SelectedCells.Count > 0 Then
                    ContextMenunonrapproches.Items.Add("Rapprocher manuellement le RSP", Nothing, AddressOf rapprochementmanuel)
                End If
            End If
        End If
        ContextMenunonrapproches.Show(Cursor.Position)
    End Sub
End Class
