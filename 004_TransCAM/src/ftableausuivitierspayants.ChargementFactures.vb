' Loads the third-party payment tracking grid Listefs with one row per invoice that matches the
' form's filter controls. It builds a Jet SQL query over stockage_DES, praticien, retourpaiements
' and ENVOI_LOT from those controls, then reads each invoice's due amounts from paiements and
' drops invoices with nothing due. Each kept row gets its date, label, practitioner, patient,
' amounts and lot references. montanttotalregle then supplies the settled amounts and status
' flags, and a chain of colour rules sets each amount cell's background and tooltip. The recordset
' rsfse and the four grids are form-level state shared with the rest of the class.
Option Compare Text
Imports DAO
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Column layout filled below: 0 date, 1 invoice label, 2 practitioner, 3 patient, 4 social
    ''' security number, 5 and 6 lot references, 7 CPAM (AMO) due, 8 complementary due, 9 total, 10
    ''' remaining amount; background colours are applied to columns 7 to 10 only.
    ''' </summary>
    Public Sub LoadFS()

        ' Nothing is loaded when the grid is missing; the column check below matters because a
        ' DataGridView with no columns cannot take new rows.
        If Listefs Is Nothing Then
            Exit Sub
        End If
        If Listefs.ColumnCount = 0 Then Exit Sub


        Dim CouleurDRE As Color


        ' Status flags read after the montanttotalregle call; apart from the reset when the
        ' settled parts add up, this method only changes them through that call and never clears
        ' them between invoices.
        Dim CouleurComp As Boolean
        Dim CouleurAmo As Boolean
        Dim Couleurtotal As Boolean


        Dim NoLotTraitement As String = ""
        Dim CleComtpe As String = ""
        Dim DemoTest As String = ""
        Dim MessageAttestation As String = ""
        Dim NouMoyen As String = ""
        Dim strsql As String
        Dim rssav As Recordset
        Dim i As Short
        Dim NoFse As Long
        Dim Anomalie As Boolean
        Dim NumFacture As String = ""
        Dim strsql2 As String = ""
        Dim rs2 As Recordset
        Dim TotalMontant As Double
        Dim TotalDu As Double
        Dim TotalDuComp As Double
        Dim rsInfoFacture As Recordset
        Dim strInfoFacture As String
        Dim TxSV As GroupeSV
        ' The remaining, settled and Tierspaye amounts are Single while the dues are Double, which
        ' is why the equality tests further down convert the dues with CSng.
        Dim MontantRestant As Single
        Dim CouleurGrise As Boolean
        ' Set when any document linked to this invoice carries the cancelled-transaction marker;
        ' it is reset at the start of each invoice.
        Dim TransAMOAnnulee As Boolean
        Dim PossAnn As Boolean
        Dim MontantAregle As Double
        Dim montanttotalAregle As Single
        Dim TierspayeComp As Single
        Dim TierspayeAmo As Single
        Dim TierspayeRembAmo As Single
        Dim TierspayeRembComp As Single
        Dim TierspayeAutre1 As Single
        Dim TierspayeAutre2 As Single
        Dim AmoRembRegle As String
        Dim rsrecupref As Recordset
        Dim differee As Boolean
        Dim couleurdif As Boolean

        ' All four grids are emptied although only Listefs is filled here; the row counter i
        ' relies on Listefs starting empty so that Rows(i) is always the row just added.
        Listefs.Rows.Clear()
        Listerejets.Rows.Clear()
        Listereglements.Rows.Clear()
        Nonaffectes.Rows.Clear()
        Dim whereclause As String

        whereclause = ""
        ' The practitioner join is INNER, so invoices whose practitioner code has no praticien row
        ' never appear; DISTINCT still returns one invoice several times when it has several
        ' differing retourpaiements rows, which the loop handles by skipping repeated SDES_CODE
        ' values.
        strsql = "SELECT DISTINCT stockage_DES.*, praticien.noidentfac, praticien.cleidentfac, praticien.nomps, praticien.prenomps, retourpaiements.retourtraite FROM ((stockage_DES INNER JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN retourpaiements ON stockage_DES.SDES_CODE = retourpaiements.FSECREATION) LEFT JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "
        ' Index 0 of the practitioner combo applies no filter; index n selects the n-th record of
        ' rsPraticien, so the combo entries must follow that recordset's order. For example
        ' SelectedIndex 3 does MoveFirst then Move(2), landing on the third record.
        If comboPrat.SelectedIndex > 0 Then
            rsPraticien.MoveFirst()
            rsPraticien.Move(comboPrat.SelectedIndex - 1)
            whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_CODE_PRATICIEN = " & rsPraticien.Fields("idps").Value & ")")
        End If
        ' Only invoices stored with type '1' are listed.
        whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_TYPE_FACTURE = '1')")

        ' The first radio button adds no status filter; the second keeps invoices with no return
        ' row or a return code of '', N, R or D; otherwise only codes P and T are kept.
        If RBToutes.Checked Then
        ElseIf RBnonrapprochees.Checked Then
            whereclause = AddWhereClause(whereclause, "AND", "(retourpaiements.retourtraite = '' or retourpaiements.retourtraite is null or retourpaiements.retourtraite = 'N' or retourpaiements.retourtraite = 'R' or retourpaiements.retourtraite = 'D')")
        Else
            whereclause = AddWhereClause(whereclause, "AND", "(retourpaiements.retourtraite = 'P' or retourpaiements.retourtraite = 'T')")
            whereclause = AddWhereClause(whereclause, "AND", "(retourpaiements.retourtraite <> 'S')")
        End If

        ' Without an inner space the patient text is a last-name prefix match. With one, the part
        ' after the last space is also tried as a first-name prefix: "ABC DEF" gives NOM like 'ABC
        ' DEF*' OR (NOM like 'ABC*' and PRENOM like 'DEF*'). When the last space is the final
        ' character the simple prefix form is used; * is the Jet Like wildcard.
        If Len(cPatient.Text) > 0 Then
            If InStrRev(Mmain.PrepareForSQL(cPatient.Text), " ") = 0 _
            Or InStrRev(Mmain.PrepareForSQL(cPatient.Text), " ") = Len(Mmain.PrepareForSQL(cPatient.Text)) Then
                whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_NOMPATIENT like '" & Mmain.PrepareForSQL(cPatient.Text) & "*')")
            Else
                whereclause = AddWhereClause(whereclause, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & Mmain.PrepareForSQL(cPatient.Text) & "*') OR (stockage_DES.SDES_NOMPATIENT like '" & Mid(Mmain.PrepareForSQL(cPatient.Text), 1, InStrRev(Mmain.PrepareForSQL(cPatient.Text), " ") - 1) & "*' and stockage_DES.SDES_PRENOMPATIENT like '" & Mid(Mmain.PrepareForSQL(cPatient.Text), InStrRev(Mmain.PrepareForSQL(cPatient.Text), " ") + 1, Len(Mmain.PrepareForSQL(cPatient.Text))) & "*'))")
            End If
        End If

        If Len(cNoSS.Text) > 0 Then
            whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_NOSECU like '" & Mmain.PrepareForSQL(cNoSS.Text) & "*')")
        End If

        ' A number typed in the FSE field is matched against the invoice code, its TLA invoice
        ' number and its associated FSE number; text whose Val is 0 adds no filter.
        If Len(cNoFSE.Text) > 0 And VB.Val(Mmain.PrepareForSQL(cNoFSE.Text)) > 0 Then
            whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_CODE =" & VB.Val(Mmain.PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FACT_TLA =" & VB.Val(Mmain.PrepareForSQL(cNoFSE.Text)) & " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & VB.Val(Mmain.PrepareForSQL(cNoFSE.Text)) & ")")
        End If
        ' When Val of the lot text is 0, as for "A12" or "0", it is compared as upper-cased text
        ' with ENV_ARL_NO_LOT_DRE; a numeric entry such as "12" matches either the stored lot code
        ' or ENV_ARL_NO_LOT.
        If Len(cNoLot.Text) > 0 Then
            If VB.Val(Mmain.PrepareForSQL(cNoLot.Text)) = 0 Then
                whereclause = AddWhereClause(whereclause, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(Mmain.PrepareForSQL(cNoLot.Text)) & "')")
            Else
                whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_NO_LOT = " & VB.Val(Mmain.PrepareForSQL(cNoLot.Text)) & " or ENVOI_LOT.ENV_ARL_NO_LOT = " & VB.Val(Mmain.PrepareForSQL(cNoLot.Text)) & ")")
            End If

        End If
        ' Dates in years up to 1900 are ignored; the lower bound is inclusive and written as a Jet
        ' date literal in month/day/year order.
        If Len(cDateFSE.Text) > 0 And IsDate(cDateFSE.Text) Then
            If CDate(cDateFSE.Text).Year > 1900 Then
                whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_DATFSE >=#" & VB6.Format(CDate(cDateFSE.Text), "mm/dd/yyyy") & "#)")
            End If
        End If
        If Len(Text1.Text) > 0 And IsDate(Text1.Text) Then
            If CDate(Text1.Text).Year > 1900 Then
                ' The end date is moved one day forward and compared with <, so invoices stamped
                ' at any time of day on the end date are still included.
                whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_DATFSE <#" & VB6.Format(DateAdd(VB.DateInterval.Day, 1, CDate(Text1.Text)), "mm/dd/yyyy") & "#)")
            End If
        End If
        ' Cancelled invoices are always excluded.
        whereclause = AddWhereClause(whereclause, "AND", "(stockage_DES.SDES_ANNULEE = False)")
        whereclause = AddWhereClause(whereclause, System.DBNull.Value, System.DBNull.Value)
        ' ORDER BY SDES_CODE keeps the repeated rows of one invoice next to each other, which the
        ' skip test at the top of the loop depends on.
        If Len(whereclause) > 0 Then strsql = strsql & " WHERE " & whereclause & " ORDER BY SDES_CODE"
        ' rsfse is not a local variable; it is closed and released at the end of this method.
        rsfse = bdd.OpenRecordset(strsql)
        i = 0
        Anomalie = False
        Couleurtotal = False
        NoFse = 0
        ' i counts rows added to the grid, not records read, because skipped records never advance
        ' it.
        Do While Not rsfse.EOF
            ' Repeated rows of the same invoice are skipped; NoFse holds the code of the last
            ' invoice handled.
            If rsfse.Fields("SDES_CODE").Value = NoFse Then
                rsfse.MoveNext()
                Continue Do
            End If
            TransAMOAnnulee = False
            NoFse = rsfse.Fields("SDES_CODE").Value
            ' The code is formatted as a plain integer with no separators so it can be embedded in
            ' the SQL text.
            strsql2 = "select montanttotal, montantdu, typetierspayant from paiements where nofse=" & VB6.Format(rsfse.Fields("SDES_CODE").Value, "########0") & " order by nofse"
            rs2 = bdd.OpenRecordset(strsql2)
            ' A recordset with both BOF and EOF set is empty: invoices with no paiements rows are
            ' not shown.
            If rs2.EOF And rs2.BOF Then
                rs2.Close()
                rs2 = Nothing
                rsfse.MoveNext()
                Continue Do
            End If
            TotalMontant = 0
            TotalDu = 0
            TotalDuComp = 0
            ' Values are overwritten, not summed: TotalMontant ends with the last row's
            ' montanttotal, and TotalDu and TotalDuComp with the montantdu of the last CPAM and
            ' last COMP row; rows with another payer type only affect TotalMontant.
            Do While Not rs2.EOF
                TotalMontant = rs2.Fields("montanttotal").Value
                If videsinull(rs2.Fields("typetierspayant")) = "CPAM" Then TotalDu = rs2.Fields("montantdu").Value
                If videsinull(rs2.Fields("typetierspayant")) = "COMP" Then TotalDuComp = rs2.Fields("montantdu").Value
                rs2.MoveNext()
            Loop
            rs2.Close()
            rs2 = Nothing
            ' Invoices where neither the CPAM nor the COMP due is positive are left out of the
            ' grid.
            If Not (TotalDu > 0 Or TotalDuComp > 0) Then
                rsfse.MoveNext()
                Continue Do
            End If


            ' The new row sits at index i because the grid started empty and i counts the rows
            ' added so far.
            Listefs.Rows.Add()
            ' One character of SDES_REGROUP_LOT marks demo or test invoices, at position 43 for
            ' type 2 and 21 otherwise; type 3 has none. When that character is neither D nor T,
            ' SDES_TYPE_FLUX is checked for the same letters.
            If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                NouMoyen = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 43, 1)) ' Lecture et affectation des infos du fichier stokage_DES
            ElseIf NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 3 Then
                NouMoyen = ""
            Else
                NouMoyen = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 21, 1))
            End If

            Select Case NouMoyen
                Case "D"
                    DemoTest = " (Démo)"
                    CleComtpe = "D"
                Case "T"
                    DemoTest = " (Test)"
                    CleComtpe = "T"
                Case Else
                    If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "T" Then
                        DemoTest = " (Test)"
                        CleComtpe = "T"
                    ElseIf videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "D" Then
                        DemoTest = " (Démo)"
                        CleComtpe = "D"
                    Else
                        DemoTest = ""
                        CleComtpe = ""
                    End If
            End Select
            ' The invoice type picks the label prefix: DRE for 2, FAC for 3, FSE for any other
            ' value.
            Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                Case "2"
                    MessageAttestation = "DRE"
                Case "3"
                    MessageAttestation = "FAC"
                Case Else
                    MessageAttestation = "FSE"
            End Select

            If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
                Listefs.Rows(i).Cells(0).Value = ""
            Else
                Listefs.Rows(i).Cells(0).Value = Format(rsfse.Fields("SDES_DATFSE").Value, "dd/MM/yyyy")
            End If
            ' SDES_NO_LOT is an ENVOI_LOT code; the lot shown is that row's ENV_ARL_NO_LOT, left
            ' empty when the code is null, zero or has no matching lot.
            If IsDBNull(rsfse.Fields("SDES_NO_LOT").Value) Then
                NoLotTraitement = ""
            Else
                If rsfse.Fields("SDES_NO_LOT").Value = 0 Then
                    NoLotTraitement = ""
                Else
                    NoLotTraitement = rsfse.Fields("SDES_NO_LOT").Value
                    strInfoFacture = "select ENV_ARL_NO_LOT from ENVOI_LOT where ENV_CODE=" & NoLotTraitement
                    rsInfoFacture = bdd.OpenRecordset(strInfoFacture)
                    If rsInfoFacture.EOF And rsInfoFacture.BOF Then
                        NoLotTraitement = ""
                    Else
                        NoLotTraitement = rsInfoFacture.Fields("ENV_ARL_NO_LOT").Value
                    End If
                    rsInfoFacture.Close()
                End If
            End If
            ' The label is code, demo/test key, "/", type prefix, a number and an optional lot in
            ' brackets. The number is the TLA invoice number when set, else for type 2 the
            ' associated FSE number, else the invoice's own code: code 1520 in lot 87 with no TLA
            ' number gives "1520/FSE1520 [87]".
            If NullDonneZero(rsfse.Fields("SDES_NO_FACT_TLA")) <> 0 Then
                Listefs.Rows(i).Cells(1).Value = rsfse.Fields("SDES_CODE").Value & CleComtpe & "/" & MessageAttestation & rsfse.Fields("SDES_NO_FACT_TLA").Value & IIf(NoLotTraitement = "", "", " [" & NoLotTraitement & "]")
            ElseIf NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    Listefs.Rows(i).Cells(1).Value = rsfse.Fields("SDES_CODE").Value & CleComtpe & "/" & MessageAttestation & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value & IIf(NoLotTraitement = "", "", " [" & NoLotTraitement & "]")
                Else
                    Listefs.Rows(i).Cells(1).Value = rsfse.Fields("SDES_CODE").Value & CleComtpe & "/" & MessageAttestation & rsfse.Fields("SDES_CODE").Value & IIf(NoLotTraitement = "", "", " [" & NoLotTraitement & "]")
                End If
            Else
                Listefs.Rows(i).Cells(1).Value = rsfse.Fields("SDES_CODE").Value & CleComtpe & "/" & MessageAttestation & rsfse.Fields("SDES_CODE").Value & IIf(NoLotTraitement = "", "", " [" & NoLotTraitement & "]")
            End If
            ' Column 2 joins the practitioner identifier with its key, then "-" and the
            ' practitioner's last and first names.
            Listefs.Rows(i).Cells(2).Value = rsfse.Fields("noidentfac").Value & rsfse.Fields("cleidentfac").Value & "-" & rsfse.Fields("nomps").Value & " " & rsfse.Fields("prenomps").Value
            Listefs.Rows(i).Cells(3).Value = Trim(rsfse.Fields("SDES_NOMPATIENT").Value) & " " & rsfse.Fields("SDES_PRENOMPATIENT").Value
            Listefs.Rows(i).Cells(4).Value = NullDonneVide(rsfse.Fields("SDES_NOSECU"))
            ' Column 5 is filled only when SDES_REGROUP_LOT has at least 16 characters, from its
            ' characters 12-13 and 14-16 plus SDES_CENTREINFO, joined with "/".
            If Len(videsinull(rsfse.Fields("SDES_REGROUP_LOT"))) >= 16 Then Listefs.Rows(i).Cells(5).Value = Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 12, 2) & "/" & Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 14, 3) & "/" & videsinull(rsfse.Fields("SDES_CENTREINFO"))
            Listefs.Rows(i).Cells(6).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
            ' With an associated DRE, column 6 shows ten characters from position 12 of that DRE's
            ' SDES_REGROUP_LOT, provided it is at least 20 characters long; otherwise column 6 is
            ' filled after the settlement call.
            If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                rssav = bdd.OpenRecordset("select SDES_REGROUP_LOT from stockage_des where sdes_code=" & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, RecordsetTypeEnum.dbOpenSnapshot)
                If rssav.EOF And rssav.BOF Then
                Else
                    If Len(videsinull(rssav.Fields("SDES_REGROUP_LOT"))) >= 20 Then Listefs.Rows(i).Cells(6).Value = Mid(rssav.Fields("SDES_REGROUP_LOT").Value, 12, 10)
                End If
                rssav.Close()
                rssav = Nothing
                ' Every stockage_des record pointing back to this invoice through
                ' sdes_no_fse_associee has its stockage_fse blocks scanned for the cancellation
                ' marker tested below.
                rssav = bdd.OpenRecordset("select * from stockage_des where sdes_no_fse_associee=" & rsfse.Fields("SDES_CODE").Value, RecordsetTypeEnum.dbOpenSnapshot)
                If rssav.EOF And rssav.BOF Then
                    TransAMOAnnulee = False
                Else
                    Do While Not rssav.EOF
                        rsrecupref = bdd.OpenRecordset("select * from stockage_fse where sfse_code_stock=" & rssav.Fields("SDES_CODE").Value, RecordsetTypeEnum.dbOpenSnapshot)
                        If rsrecupref.EOF And rsrecupref.BOF Then
                        Else
                            Do While Not rsrecupref.EOF
                                ' Within one record's blocks, the scan stops at the first block
                                ' starting with "001410" or at a found marker; Exit Do leaves only
                                ' the inner loop, so the other linked records are still read, and
                                ' TransAMOAnnulee stays True once set.
                                If Len(rsrecupref.Fields("SFSE_SSVBLOC").Value) > 6 Then
                                    If Mid(rsrecupref.Fields("SFSE_SSVBLOC").Value, 1, 6) = "001321" Then
                                        ' The block is loaded into GroupeSV so that its field at
                                        ' index 4 can be read; the fourth character of that field
                                        ' is tested.
                                        TxSV = New GroupeSV
                                        TxSV.Buffer = rsrecupref.Fields("sfse_ssvbloc").Value
                                        If Mid(TxSV(4), 4, 1) = "2" Then ' TRANSAMO ANNULEE
                                            TransAMOAnnulee = True
                                            Exit Do
                                        End If
                                    End If
                                    If Mid(rsrecupref.Fields("SFSE_SSVBLOC").Value, 1, 6) = "001410" Then
                                        Exit Do
                                    End If
                                End If
                                rsrecupref.MoveNext()
                            Loop
                        End If
                        rsrecupref.Close()
                        rsrecupref = Nothing
                        rssav.MoveNext()
                    Loop
                End If
                rssav.Close()
                rssav = Nothing
            End If
            NumFacture = ""

            Select Case rsfse.Fields("SDES_TYPE_FSE").Value
                Case "I"
                    NumFacture = "Non Séc."
                Case "S"
                    NumFacture = "Sans Vitale"
                Case "T"
                    NumFacture = "TLA"
                Case "E"
                    NumFacture = "Sécurisé"
                Case "D"
                    NumFacture = "Désync."
                Case "G"
                    NumFacture = "Dégradé"
                Case Else
                    NumFacture = "?"
            End Select

            ' The three amount columns use two decimals with no thousands separator.
            Listefs.Rows(i).Cells(7).Value = VB6.Format(TotalDu, "####0.00")
            Listefs.Rows(i).Cells(8).Value = VB6.Format(TotalDuComp, "####0.00")
            Listefs.Rows(i).Cells(9).Value = VB6.Format(TotalMontant, "####0.00")
            AmoRembRegle = ""
            PossAnn = False
            CouleurDRE = Color.ForestGreen

            NoFse = rsfse.Fields("SDES_CODE").Value
            ' The remaining amount is both dues minus what montanttotalregle reports as settled:
            ' dues of 20.00 and 5.00 with 20.00 settled leave 5.00 for column 10.
            MontantAregle = (TotalDu + TotalDuComp)
            montanttotalAregle = montanttotalregle(rsfse.Fields("SDES_CODE").Value, TierspayeAmo, TierspayeComp, TierspayeAutre1, TierspayeAutre2, CouleurAmo, CouleurComp, differee, couleurdif, TierspayeRembAmo, TierspayeRembComp, Couleurtotal, Anomalie, AmoRembRegle, CouleurGrise)
            MontantRestant = MontantAregle - montanttotalAregle

            ' Without an associated DRE, column 6 shows the text returned by the settlement call.
            If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0 Then Listefs.Rows(i).Cells(6).Value = AmoRembRegle

            ' When the six settled parts add up exactly, at Single precision, to the total due,
            ' the AMO and COMP rejection flags are cleared: 15.50 + 4.50 against dues of 20.00 and
            ' 0.00 clears both.
            If TierspayeAmo + TierspayeAutre1 + TierspayeComp + TierspayeAutre2 + TierspayeRembAmo + TierspayeRembComp = CSng(TotalDu + TotalDuComp) Then
                CouleurAmo = False
                CouleurComp = False
            End If
            ' Status branches are tried in order: not transmitted (request flag off or no lot)
            ' only sets tooltips and keeps default colours; manual reconciliation (return code T)
            ' gets fixed colours; a recent unpaid invoice gets waiting colours; everything else
            ' goes through the full settlement rules.
            If rsfse.Fields("SDES_TRANS_DEMANDEE").Value = False Or zerosinull(rsfse.Fields("SDES_NO_LOT")) = 0 Then
                Listefs.Rows(i).Cells(7).ToolTipText = "Non transmise"
                Listefs.Rows(i).Cells(8).ToolTipText = "Non transmise"
                Listefs.Rows(i).Cells(9).ToolTipText = "Non transmise"
                Listefs.Rows(i).Cells(10).ToolTipText = "Non transmise"
            ElseIf videsinull(rsfse.Fields("retourtraite")) = "T" Then
                Listefs.Rows(i).Cells(7).Style.BackColor = Color.Gold
                Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                Listefs.Rows(i).Cells(9).Style.BackColor = colorlimegreen
                Listefs.Rows(i).Cells(10).Style.BackColor = colorlimegreen
                Listefs.Rows(i).Cells(7).ToolTipText = "Fse rapprochée manuellement"
                Listefs.Rows(i).Cells(8).ToolTipText = "Fse rapprochée manuellement"
                Listefs.Rows(i).Cells(9).ToolTipText = "Fse rapprochée manuellement"
                Listefs.Rows(i).Cells(10).ToolTipText = "Fse rapprochée manuellement"
            ElseIf TierspayeAmo = 0 And TierspayeComp = 0 And TotalMontant > 0 AndAlso Not IsDBNull(rsfse.Fields("SDES_DATFSE").Value) AndAlso DateDiff(VB.DateInterval.Day, rsfse.Fields("SDES_DATFSE").Value, Now) < 8 Then
                Listefs.Rows(i).Cells(7).Style.BackColor = colorlightyellow
                Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                Listefs.Rows(i).Cells(9).Style.BackColor = Color.Gold
                Listefs.Rows(i).Cells(10).Style.BackColor = Color.Gold

                Listefs.Rows(i).Cells(7).ToolTipText = "En attente de règlement"
                Listefs.Rows(i).Cells(8).ToolTipText = "En attente de règlement"
                Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                ' Later assignments win, so the order of the checks below matters: the anomaly
                ' colour overrides the AMO rejection, and the deferred colours override the
                ' rejection colours in columns 7 and 8.
                Listefs.Rows(i).Cells(10).Value = Format(MontantRestant, "####0.00")
                If CouleurAmo Then
                    Listefs.Rows(i).Cells(7).Style.BackColor = colorlightcoral
                    Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO rejetée"
                End If
                If CouleurGrise Then
                    Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie
                    Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                End If
                ' The total and remaining cells turn red only when both parts are rejected.
                If CouleurComp Then
                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                    Listefs.Rows(i).Cells(8).ToolTipText = "Part complémentaire rejetée"
                    If CouleurAmo Then
                        Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                        Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                        Listefs.Rows(i).Cells(9).ToolTipText = "Facture rejetée"
                        Listefs.Rows(i).Cells(10).ToolTipText = "Facture rejetée"
                    End If
                End If
                If differee Then
                    Listefs.Rows(i).Cells(7).Style.BackColor = ColorPaleVioletRed
                    Listefs.Rows(i).Cells(7).ToolTipText = "Règlement différé"
                End If
                If couleurdif Then
                    Listefs.Rows(i).Cells(8).Style.BackColor = ColorPaleVioletRed
                    Listefs.Rows(i).Cells(8).ToolTipText = "Règlement différé"
                    If differee Then
                        Listefs.Rows(i).Cells(9).Style.BackColor = ColorPaleVioletRed
                        Listefs.Rows(i).Cells(10).Style.BackColor = ColorPaleVioletRed
                        Listefs.Rows(i).Cells(9).ToolTipText = "Règlement différé"
                        Listefs.Rows(i).Cells(10).ToolTipText = "Règlement différé"
                    End If
                End If
            Else
                ' A rejected complementary part marks column 8; if the AMO part is rejected too,
                ' the total and remaining cells turn red.
                If CouleurComp Or (CouleurAmo And PossAnn) Then
                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                    Listefs.Rows(i).Cells(8).ToolTipText = "Part complémentaire rejetée"
                    If CouleurAmo Then
                        Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                        Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                        Listefs.Rows(i).Cells(9).ToolTipText = "Facture rejetée"
                        Listefs.Rows(i).Cells(10).ToolTipText = "Facture rejetée"
                    End If
                End If
                ' The AMO part counts as paid when its due equals AMO payments plus AMO
                ' reimbursements at Single precision. Otherwise a deferred settlement takes
                ' priority, then the overall flag (rejected if CouleurAmo, anomaly if not), then
                ' the plain waiting state.
                If CSng(TotalDu) = TierspayeAmo + TierspayeRembAmo Then
                    Listefs.Rows(i).Cells(7).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO payée"
                Else
                    If differee Then
                        Listefs.Rows(i).Cells(7).Style.BackColor = ColorPaleVioletRed
                        Listefs.Rows(i).Cells(7).ToolTipText = "Règlement différé"
                    Else
                        If Couleurtotal Then
                            If CouleurAmo Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO rejetée"
                                Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(9).ToolTipText = "Paiement rejeté"
                                Listefs.Rows(i).Cells(10).ToolTipText = "Paiement rejeté"
                            Else
                                Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                                Listefs.Rows(i).Cells(9).Style.BackColor = Colorenanomalie
                                Listefs.Rows(i).Cells(9).ToolTipText = "Facture en anomalie"
                                Listefs.Rows(i).Cells(10).Style.BackColor = Colorenanomalie
                                Listefs.Rows(i).Cells(10).ToolTipText = "Facture en anomalie"
                            End If
                        Else
                            Listefs.Rows(i).Cells(7).Style.BackColor = colorlightyellow
                            Listefs.Rows(i).Cells(7).ToolTipText = "En attente de règlement"
                        End If
                    End If
                End If
                ' CouleurGrise overrides whatever the AMO rules above set in columns 7, 9 and 10.
                If CouleurGrise Then
                    Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie
                    Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                    Listefs.Rows(i).Cells(9).Style.BackColor = Colorenanomalie
                    Listefs.Rows(i).Cells(9).ToolTipText = "Facture en anomalie"
                    Listefs.Rows(i).Cells(10).Style.BackColor = Colorenanomalie
                    Listefs.Rows(i).Cells(10).ToolTipText = "Facture en anomalie"
                End If

                ' The complementary part is shown as paid only when no cancelled transaction was
                ' found; a cancelled one turns column 8 black whatever the amounts. When COMP is
                ' paid but AMO is not, and no deferred or overall flag applies, the total cells
                ' show Gold "En Cours".
                If (CSng(TotalDuComp) = TierspayeComp + TierspayeRembComp) And Not TransAMOAnnulee Then
                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP payée"
                    If Not (CSng(TotalDu) = TierspayeAmo + TierspayeRembAmo) And Not differee And Not Couleurtotal Then
                        Listefs.Rows(i).Cells(9).Style.BackColor = Color.Gold
                        Listefs.Rows(i).Cells(10).Style.BackColor = Color.Gold
                        Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                        Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                    End If
                ElseIf TransAMOAnnulee Then
                    Listefs.Rows(i).Cells(8).Style.BackColor = Color.Black
                    Listefs.Rows(i).Cells(8).Style.ForeColor = Color.White
                    Listefs.Rows(i).Cells(8).ToolTipText = "DRE Annulée"
                Else
                    ' With the Anomalie flag, column 8 and the totals turn red if the COMP part is
                    ' rejected, else column 8 alone takes the anomaly colour; without it the
                    ' invoice waits for the COMP payment, and a red column 8 set earlier is kept.
                    If Anomalie Or (CouleurAmo And PossAnn) Then
                        If CouleurComp Or (CouleurAmo And PossAnn) Then
                            Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                            Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                            Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                            Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP rejetée"
                            Listefs.Rows(i).Cells(9).ToolTipText = "Paiement rejeté"
                            Listefs.Rows(i).Cells(10).ToolTipText = "Paiement rejeté"
                        Else
                            Listefs.Rows(i).Cells(8).Style.BackColor = Colorenanomalie
                            Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP en anomalie"
                        End If
                    Else
                        If Not CouleurComp Then
                            Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                        End If
                        Listefs.Rows(i).Cells(9).Style.BackColor = Color.Gold
                        Listefs.Rows(i).Cells(10).Style.BackColor = Color.Gold
                        Listefs.Rows(i).Cells(8).ToolTipText = "En attente de règlement COMP"
                        Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                        Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                    End If
                End If
                ' This final check overrides every colour above: when arrondi1 gives 0 for the
                ' remaining amount, all four amount cells turn green, the remaining cell is
                ' blanked and every tooltip says paid; otherwise column 10 shows the remaining
                ' amount.
                If arrondi1(MontantRestant) = 0 Then
                    Listefs.Rows(i).Cells(10).Value = ""
                    Listefs.Rows(i).Cells(7).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(9).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(10).Style.BackColor = colorlightgreen
                    Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO payée"
                    Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP payée"
                    Listefs.Rows(i).Cells(9).ToolTipText = "Facture payée"
                    Listefs.Rows(i).Cells(10).ToolTipText = "Facture payée"
                Else
                    Listefs.Rows(i).Cells(10).Value = Format(MontantRestant, "####0.00")
                End If
            End If
            i = i + 1
            ' The row cap comes from the nbmaxlignestableau key of the tableausuivitierspayants
            ' section in the tcecini file, defaulting to 99999, and is read on every row. The test
            ' follows the increment, so with a cap of 10 the loop ends once the eleventh row has
            ' been added.
            If i > GetPrivateProfileint("tableausuivitierspayants", "nbmaxlignestableau", 99999, tcecini) Then Exit Do
            rsfse.MoveNext()
        Loop
        ' The title uses the DAO RecordCount, which counts records read so far, so it includes
        ' repeated and skipped records rather than the number of rows shown.
        Me.Text = "Tableau de suivi des tiers payants [" & rsfse.RecordCount & " facture(s)]" & " - " & VB6.Format(Now, "dd mmmm yyyy")
        rsfse.Close()
        rsfse = Nothing
    End Sub

End Class
