' Fills the tiers-payant follow-up grid with one line per invoice that still has an amount due to
' the CPAM or to the complementary payer. LoadFS builds a Jet SQL query from the form's filter
' controls and reads it through the shared DAO database object bdd. For each invoice code it reads
' the due amounts from paiements and settlement details from montanttotalregle. It then colours
' and labels the amount cells from those results. The query recordset is kept in the form field
' rsfse while the loop runs and is closed at the end.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Data.SqlClient

Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds Listefs from scratch on each call, so the grid's row index i always matches the row
    ''' just added. Listerejets, Listereglements and Nonaffectes are emptied here but not refilled.
    ''' </summary>
    Sub LoadFS()

        Dim requeteSelect As String
        Dim i As Short = 0
        Dim liste As String = ""
        Dim typefacture As String = ""
        Dim requetepaiement As String = ""
        Dim rspaiement As DAO.Recordset
        Dim type As String = ""
        Dim pasloaderejboucleliste As Boolean = False
        Dim numerofsesanisprinc As Long = 0
        Dim montanttotalFSE As Double
        Dim montantdu As Double = 0
        Dim montantdu2 As Double = 0
        Dim AMOrejete As Boolean
        Dim COMPrejetee As Boolean
        Dim differe As Boolean
        Dim differe2 As Boolean
        Dim dreAnnulee As Boolean
        Dim RembourseAMO As Boolean
        Dim RembourseCOMP As Boolean
        ' These amounts are Single, and later tests compare them for exact equality with the due
        ' amounts converted by CSng.
        Dim montantrestant As Single
        Dim montantregle1 As Single
        Dim montantregle2 As Single
        Dim montantregle3 As Single
        Dim montantregle4 As Single
        Dim montantregle5 As Single
        Dim montantregle6 As Single
        Dim Aucreferencedre As Boolean
        Dim montantreghorsvir As Double
        Dim idlot As String = ""
        Dim recherchenoproprio As Boolean
        Dim motifFacture As String = ""


        ' Returns early when the grid is missing or has no columns yet, because every later step
        ' writes cells by column index 0 to 10.
        If Listefs Is Nothing Then Exit Sub

        If Listefs.ColumnCount = 0 Then Exit Sub

        Listefs.Rows.Clear()
        Listerejets.Rows.Clear()
        Listereglements.Rows.Clear()
        Nonaffectes.Rows.Clear()

        liste = ""
        ' Left joins keep invoices that have no retourpaiements or ENVOI_LOT row, and give those
        ' columns Null. Several matching retourpaiements rows can return one invoice more than
        ' once, which the loop below handles.
        requeteSelect = "SELECT DISTINCT stockage_DES.*, praticien.noidentfac, praticien.cleidentfac, praticien.nomps, praticien.prenomps, retourpaiements.retourtraite " _
                & "FROM ((stockage_DES INNER JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN retourpaiements ON stockage_DES.SDES_CODE = retourpaiements.FSECREATION) LEFT JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "

        ' Index 0 of comboPrat means every practitioner. Index n selects record n-1 of
        ' rsPraticien, so the combo must list practitioners in the same order as that recordset.
        If comboPrat.SelectedIndex > 0 Then
            rsPraticien.MoveFirst()
            rsPraticien.Move(comboPrat.SelectedIndex - 1)
            liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_CODE_PRATICIEN = " & rsPraticien("idps").Value & ")")
        End If

        ' Only invoices stored with type '1' are listed.
        liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_TYPE_FACTURE = '1')")

        ' A missing retourpaiements row gives a Null retourtraite, so invoices never returned fall
        ' under "non rapprochées". The other choice keeps only statuses P and T.
        If Not RBToutes.Checked Then
            If RBnonrapprochees.Checked Then
                liste = AddWhereClause(liste, "AND", "(retourpaiements.retourtraite = '' or retourpaiements.retourtraite is null or retourpaiements.retourtraite = 'N' or retourpaiements.retourtraite = 'R' or retourpaiements.retourtraite = 'D')")
            Else
                liste = AddWhereClause(liste, "AND", "(retourpaiements.retourtraite = 'P' or retourpaiements.retourtraite = 'T')")
                liste = AddWhereClause(liste, "AND", "(retourpaiements.retourtraite <> 'S')")
            End If
        End If


        If Len(cPatient.Text) > 0 Then
            ' With no space, or only a trailing space, the text is a prefix of the last name.
            ' Otherwise, "DUPONT JEAN" also matches last name 'DUPONT*' together with first name
            ' 'JEAN*', splitting at the last space. The * is the Jet wildcard.
            If InStrRev(PrepareForSQL(cPatient.Text), " ") = 0 Or InStrRev(PrepareForSQL(cPatient.Text), " ") = Len(PrepareForSQL(cPatient.Text)) Then
                liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*')")
            Else
                liste = AddWhereClause(liste, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*') OR (stockage_DES.SDES_NOMPATIENT like '" & Mid(PrepareForSQL(cPatient.Text), 1, InStrRev(PrepareForSQL(cPatient.Text), " ") - 1) & "*' and stockage_DES.SDES_PRENOMPATIENT like '" & Mid(PrepareForSQL(cPatient.Text), InStrRev(PrepareForSQL(cPatient.Text), " ") + 1, Len(PrepareForSQL(cPatient.Text))) & "*'))")
            End If
        End If

        If Len(cNoSS.Text) > 0 Then
            liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_NOSECU like '" & PrepareForSQL(cNoSS.Text) & "*')")
        End If

        ' Val reads the leading digits, so "123abc" searches 123 and text with no leading number
        ' is ignored. The number is matched against the invoice code, the TLA invoice number or
        ' the associated FSE number.
        If Len(cNoFSE.Text) > 0 And Val(PrepareForSQL(cNoFSE.Text)) > 0 Then
            liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_CODE =" & CStr(Val(PrepareForSQL(cNoFSE.Text))) & " or stockage_DES.SDES_NO_FACT_TLA =" & CStr(Val(PrepareForSQL(cNoFSE.Text))) & " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & CStr(Val(PrepareForSQL(cNoFSE.Text))) & ")")
        End If

        If Len(cNoLot.Text) > 0 Then
            ' Text without a leading number is taken as a DRE lot label and compared in upper
            ' case. A number is matched against either the stored lot code or the ARL lot number.
            If Val(PrepareForSQL(cNoLot.Text)) = 0 Then
                liste = AddWhereClause(liste, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
            Else
                liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_NO_LOT = " & CStr(Val(PrepareForSQL(cNoLot.Text))) & " or ENVOI_LOT.ENV_ARL_NO_LOT = " & CStr(Val(PrepareForSQL(cNoLot.Text))) & ")")
            End If
        End If


        ' Jet date literals need the month first, hence the mm/dd/yyyy format between # signs. A
        ' valid date in year 1900 or earlier adds no lower bound at all.
        If Len(cDateFSE.Text) > 0 And IsDate(cDateFSE.Text) Then
            If CDate(cDateFSE.Text).Year > 1900 Then
                liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_DATFSE >=#" & VB6.Format(CDate(cDateFSE.Text), "mm/dd/yyyy") & "#)")
            End If
        Else
            ' When the start field is empty or not a date, a fixed lower bound from the code is
            ' used, so the grid never lists every invoice ever stored.
            liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_DATFSE >=#01/01/2018#)")
        End If


        ' The end day is included by adding one day and using a strict "less than", so invoices
        ' timed on the last day still match.
        If Len(Text1.Text) > 0 And IsDate(Text1.Text) Then
            If CDate(Text1.Text).Year > 1900 Then
                liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_DATFSE <#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(Text1.Text)), "mm/dd/yyyy") & "#)")
            End If
        End If


        liste = AddWhereClause(liste, "AND", "(stockage_DES.SDES_ANNULEE = False)")
        liste = AddWhereClause(liste, System.DBNull.Value, System.DBNull.Value)


        ' WHERE and ORDER BY are only added when liste holds text. The duplicate-skipping in the
        ' loop relies on the ORDER BY SDES_CODE.
        If Len(liste) > 0 Then requeteSelect = requeteSelect & " WHERE " & liste & " ORDER BY SDES_CODE"
        rsfse = bdd.OpenRecordset(requeteSelect)


        ' numerofsesanisprinc holds the last invoice code processed. Because rows are sorted by
        ' code, a repeat of the same code from the joins is skipped.
        i = 0
        pasloaderejboucleliste = False
        Aucreferencedre = False
        numerofsesanisprinc = 0
        While rsfse.EOF = False
            If Not rsfse("SDES_CODE").Value = numerofsesanisprinc Then
                dreAnnulee = False
                numerofsesanisprinc = rsfse("SDES_CODE").Value
                ' The "########0" format writes the code as a plain integer without separators or
                ' decimals, as the SQL number literal needs.
                requetepaiement = "select montanttotal, montantdu, typetierspayant from paiements where nofse=" & VB6.Format(rsfse("SDES_CODE").Value, "########0") & " order by nofse"
                rspaiement = bdd.OpenRecordset(requetepaiement)
                ' EOF and BOF both true means the invoice has no paiements rows. Such invoices are
                ' left out of the grid.
                If Not (rspaiement.EOF And rspaiement.BOF) Then

                    montanttotalFSE = 0
                    montantdu = 0
                    montantdu2 = 0
                    While rspaiement.EOF = False

                        ' montanttotal is overwritten on each row, so the last row's value is
                        ' kept. If several rows share a payer type, the last one also wins for
                        ' that payer's due amount.
                        montanttotalFSE = rspaiement("montanttotal").Value
                        If videsinull(rspaiement.Fields("typetierspayant")) = "CPAM" Then
                            montantdu = rspaiement("montantdu").Value
                        End If
                        If videsinull(rspaiement.Fields("typetierspayant")) = "COMP" Then
                            montantdu2 = rspaiement("montantdu").Value
                        End If
                        rspaiement.MoveNext()
                    End While

                    ' An invoice with nothing due from either payer gets no grid line and does not
                    ' advance i.
                    If montantdu > 0 Or montantdu2 > 0 Then
                        Listefs.Rows.Add()
                        ' typefacture first holds one flag character taken from SDES_REGROUP_LOT:
                        ' position 43 for type 2, none for type 3, position 21 otherwise. It is
                        ' then reused for the DRE/FAC/FSE label.
                        If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                            typefacture = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 43, 1))
                        ElseIf NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 3 Then
                            typefacture = ""
                        Else
                            typefacture = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 21, 1))
                        End If
                        ' A D or T flag from the grouping string takes priority. SDES_TYPE_FLUX is
                        ' used only when that character is neither.
                        If typefacture = "D" Then
                            type = "D"
                        ElseIf typefacture = "T" Then
                            type = "T"
                        Else
                            If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "T" Then
                                type = "T"
                            ElseIf videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "D" Then
                                type = "D"
                            Else
                                type = ""
                            End If
                        End If
                        ' Select Case converts the numeric result of NullDonneZero to compare it
                        ' with the string cases.
                        Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                            Case "2" 'Cas d'une facture DRE
                                typefacture = "DRE"
                            Case "3" 'Cas d'une facture Patient
                                typefacture = "FAC"
                            Case Else ' Cas d'une FSE
                                typefacture = "FSE"
                        End Select
                        If IsDBNull(rsfse("SDES_DATFSE").Value) Then
                            Listefs.Rows(i).Cells(0).Value = ""
                        Else
                            Listefs.Rows(i).Cells(0).Value = Format(rsfse("SDES_DATFSE").Value, "dd/MM/yyyy")
                        End If
                        ' A lot code of Null or 0 leaves idlot empty. Otherwise idlot is replaced
                        ' by the ARL lot number read from ENVOI_LOT, or emptied if that lot row is
                        ' not found.
                        If IsDBNull(rsfse("SDES_NO_LOT").Value) Then
                            idlot = ""
                        ElseIf rsfse("SDES_NO_LOT").Value = 0 Then
                            idlot = ""
                        Else
                            idlot = rsfse("SDES_NO_LOT").Value
                            Dim requetelot As String
                            Dim rslot As DAO.Recordset
                            requetelot = "select ENV_ARL_NO_LOT from ENVOI_LOT where ENV_CODE=" & idlot
                            rslot = bdd.OpenRecordset(requetelot)
                            If (rslot.EOF And rslot.BOF) Then
                                idlot = ""
                            Else
                                'Rustine pour numéro de lot non cohérent
                                idlot = rslot("ENV_ARL_NO_LOT").Value
                            End If
                            rslot.Close()
                        End If
                        ' The reference reads code + D/T flag + "/" + label + number + optional
                        ' [lot]. For example, code 1234, flag T, FSE, TLA number 56 and lot 789
                        ' give "1234T/FSE56 [789]". The number is the TLA number when non-zero,
                        ' then the associated FSE number for type 2, else the invoice code itself.
                        If NullDonneZero(rsfse.Fields("SDES_NO_FACT_TLA")) <> 0 Then
                            Listefs.Rows(i).Cells(1).Value = rsfse("SDES_CODE").Value & type & "/" & typefacture & rsfse("SDES_NO_FACT_TLA").Value & IIf(idlot = "", "", " [" & idlot & "]")
                        ElseIf NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                            If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                                Listefs.Rows(i).Cells(1).Value = rsfse("SDES_CODE").Value & type & "/" & typefacture & rsfse("SDES_NO_FSE_ASSOCIEE").Value & IIf(idlot = "", "", " [" & idlot & "]")
                            Else
                                Listefs.Rows(i).Cells(1).Value = rsfse("SDES_CODE").Value & type & "/" & typefacture & rsfse("SDES_CODE").Value & IIf(idlot = "", "", " [" & idlot & "]")
                            End If
                        Else
                            Listefs.Rows(i).Cells(1).Value = rsfse("SDES_CODE").Value & type & "/" & typefacture & rsfse("SDES_CODE").Value & IIf(idlot = "", "", " [" & idlot & "]")
                        End If

                        Listefs.Rows(i).Cells(2).Value = rsfse("noidentfac").Value & rsfse("cleidentfac").Value & "-" & rsfse("nomps").Value & " " & rsfse("prenomps").Value
                        Listefs.Rows(i).Cells(3).Value = Trim(rsfse("SDES_NOMPATIENT").Value) & " " & rsfse("SDES_PRENOMPATIENT").Value
                        Listefs.Rows(i).Cells(4).Value = NullDonneVide(rsfse.Fields("SDES_NOSECU"))
                        ' Characters 12–13 and 14–16 of the grouping string are shown with the
                        ' computing centre. The length test keeps Mid within a string long enough
                        ' for both slices.
                        If Len(videsinull(rsfse.Fields("SDES_REGROUP_LOT"))) >= 16 Then

                            Listefs.Rows(i).Cells(5).Value = Mid(rsfse("SDES_REGROUP_LOT").Value, 12, 2) & "/" & Mid(rsfse("SDES_REGROUP_LOT").Value, 14, 3) & "/" & videsinull(rsfse.Fields("SDES_CENTREINFO"))
                        End If
                        Listefs.Rows(i).Cells(6).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Dim rsdre As DAO.Recordset
                        ' For an invoice linked to a DRE, cell 6 shows characters 12–21 of the
                        ' DRE's grouping string, when it has at least 20 characters. dreAnnulee is
                        ' set here and later drives the black "DRE Annulée" cell.
                        If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                            rsdre = bdd.OpenRecordset("select SDES_REGROUP_LOT from stockage_des where sdes_code=" & rsfse("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If Not (rsdre.EOF And rsdre.BOF) Then
                                If Len(videsinull(rsdre.Fields("SDES_REGROUP_LOT"))) >= 20 Then

                                    Listefs.Rows(i).Cells(6).Value = Mid(rsdre("SDES_REGROUP_LOT").Value, 12, 10)
                                End If
                            End If
                            rsdre.Close()
                            rsdre = Nothing
                            dreAnnulee = AUneDreAnnulee(rsfse)
                        End If

                        ' "####0.00" gives at least one integer digit and two decimals, so 12.5
                        ' shows as "12.50" and 0 as "0.00".
                        Listefs.Rows(i).Cells(7).Value = VB6.Format(montantdu, "####0.00")
                        Listefs.Rows(i).Cells(8).Value = VB6.Format(montantdu2, "####0.00")
                        Listefs.Rows(i).Cells(9).Value = VB6.Format(montanttotalFSE, "####0.00")

                        motifFacture = "" 'pour éviter la remontée du propriétaire quand récupération manuelle ou différée
                        recherchenoproprio = False

                        ' montantrestant is the total due from both payers minus what
                        ' montanttotalregle returns. The colouring below reads the settled amounts
                        ' 1–6, the rejection and deferral flags, Aucreferencedre,
                        ' pasloaderejboucleliste, motifFacture, RembourseAMO and montantreghorsvir
                        ' after this call.
                        montantrestant = montantdu + montantdu2 - montanttotalregle(rsfse.Fields("SDES_CODE").Value, montantregle1, montantregle2, montantregle3, montantregle4, AMOrejete, COMPrejetee, differe, differe2, montantregle5, montantregle6, Aucreferencedre, pasloaderejboucleliste, motifFacture, RembourseAMO, RembourseCOMP, montantreghorsvir)
                        ' Without a linked DRE, cell 6 shows motifFacture instead.
                        ' recherchenoproprio then lets an AMO rejection alone mark the
                        ' complementary part and the invoice as rejected further down.
                        If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0 Then
                            Listefs.Rows(i).Cells(6).Value = motifFacture
                            recherchenoproprio = True 'Autorise à rechercher le numéro de propriétaire associé
                        End If

                        'TT 111 (payé par vir RSPT)
                        If montantregle1 + montantregle3 + montantregle2 + montantregle4 + montantregle5 + montantregle6 = CSng(montantdu + montantdu2) Then
                            ' When the six settled amounts add up exactly to the total due (for
                            ' example 15 + 5 + 5 against 20 + 5), earlier rejections no longer
                            ' count.
                            AMOrejete = False
                            COMPrejetee = False
                        End If


                        ' An invoice not requested for transmission, or with no lot, only gets
                        ' "Non transmise" tooltips. Its cells keep default colours and cell 10
                        ' stays empty.
                        If rsfse.Fields("SDES_TRANS_DEMANDEE").Value = False Or zerosinull(rsfse.Fields("SDES_NO_LOT")) = 0 Then
                            Listefs.Rows(i).Cells(7).ToolTipText = "Non transmise"
                            Listefs.Rows(i).Cells(8).ToolTipText = "Non transmise"
                            Listefs.Rows(i).Cells(9).ToolTipText = "Non transmise"
                            Listefs.Rows(i).Cells(10).ToolTipText = "Non transmise"

                        ElseIf videsinull(rsfse.Fields("retourtraite")) = "T" Then
                            ' Status T marks manual reconciliation and takes priority over every
                            ' amount-based test below.
                            Listefs.Rows(i).Cells(7).Style.BackColor = Gold
                            Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                            Listefs.Rows(i).Cells(9).Style.BackColor = colorlimegreen
                            Listefs.Rows(i).Cells(10).Style.BackColor = colorlimegreen
                            Listefs.Rows(i).Cells(7).ToolTipText = "Fse rapprochée manuellement"
                            Listefs.Rows(i).Cells(8).ToolTipText = "Fse rapprochée manuellement"
                            Listefs.Rows(i).Cells(9).ToolTipText = "Fse rapprochée manuellement"
                            Listefs.Rows(i).Cells(10).ToolTipText = "Fse rapprochée manuellement"
                        ElseIf montantregle1 = 0 And montantregle2 = 0 And montanttotalFSE > 0 AndAlso Not IsDBNull(rsfse("SDES_DATFSE").Value) AndAlso DateDiff(DateInterval.Day, CDate(rsfse("SDES_DATFSE").Value), Now) < 8 Then
                            Listefs.Rows(i).Cells(7).Style.BackColor = colorlightyellow
                            Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                            Listefs.Rows(i).Cells(9).Style.BackColor = Gold
                            Listefs.Rows(i).Cells(10).Style.BackColor = Gold
                            Listefs.Rows(i).Cells(7).ToolTipText = "En attente de règlement"
                            Listefs.Rows(i).Cells(8).ToolTipText = "En attente de règlement"
                            Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                            Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                            Listefs.Rows(i).Cells(10).Value = Format(montantrestant, "####0.00")
                            ' The checks below run in order and each can recolour cell 7 or 8. A
                            ' deferral therefore overrides a rejection or an anomaly on the same
                            ' cell.
                            If AMOrejete Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO rejetée"
                            End If
                            If RembourseAMO Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                            End If
                            ' Cells 9 and 10 turn to "Facture rejetée" only when both the AMO and
                            ' complementary parts are rejected.
                            If COMPrejetee Then
                                Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(8).ToolTipText = "Part complémentaire rejetée"
                                If AMOrejete Then
                                    Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(9).ToolTipText = "Facture rejetée"
                                    Listefs.Rows(i).Cells(10).ToolTipText = "Facture rejetée"
                                End If
                            End If
                            ' Cells 9 and 10 show a deferral only when both parts are deferred.
                            If differe Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = ColorPaleVioletRed
                                Listefs.Rows(i).Cells(7).ToolTipText = "Règlement différé"
                            End If
                            If differe2 Then
                                Listefs.Rows(i).Cells(8).Style.BackColor = ColorPaleVioletRed
                                Listefs.Rows(i).Cells(8).ToolTipText = "Règlement différé"
                                If differe Then
                                    Listefs.Rows(i).Cells(9).Style.BackColor = ColorPaleVioletRed
                                    Listefs.Rows(i).Cells(10).Style.BackColor = ColorPaleVioletRed
                                    Listefs.Rows(i).Cells(9).ToolTipText = "Règlement différé"
                                    Listefs.Rows(i).Cells(10).ToolTipText = "Règlement différé"
                                End If
                            End If

                        Else
                            ' In the general case, later assignments overwrite earlier ones on the
                            ' same cell. The order of these blocks decides the final colour and
                            ' tooltip.
                            If COMPrejetee Or (AMOrejete And recherchenoproprio) Then
                                Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                                Listefs.Rows(i).Cells(8).ToolTipText = "Part complémentaire rejetée"
                                If AMOrejete Then
                                    Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(9).ToolTipText = "Facture rejetée"
                                    Listefs.Rows(i).Cells(10).ToolTipText = "Facture rejetée"
                                End If
                            End If
                            ' The AMO part counts as paid when settled amounts 1 and 5 together
                            ' equal the CPAM due amount exactly, compared as Single.
                            If CSng(montantdu) = montantregle1 + montantregle5 Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = colorlightgreen
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO payée"
                            Else
                                ' An unpaid AMO part shows deferred first. Otherwise a missing DRE
                                ' reference means rejected if AMOrejete is set, else anomaly.
                                ' Failing both, it shows waiting.
                                If differe Then
                                    Listefs.Rows(i).Cells(7).Style.BackColor = ColorPaleVioletRed
                                    Listefs.Rows(i).Cells(7).ToolTipText = "Règlement différé"
                                ElseIf Aucreferencedre Then
                                    If AMOrejete Then
                                        Listefs.Rows(i).Cells(7).Style.BackColor = colorlightcoral
                                        Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO rejetée"
                                        Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                                        Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                                        Listefs.Rows(i).Cells(9).ToolTipText = "Paiement rejeté"
                                        Listefs.Rows(i).Cells(10).ToolTipText = "Paiement rejeté"
                                    Else
                                        Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                        Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                                        Listefs.Rows(i).Cells(9).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                        Listefs.Rows(i).Cells(9).ToolTipText = "Facture en anomalie"
                                        Listefs.Rows(i).Cells(10).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                        Listefs.Rows(i).Cells(10).ToolTipText = "Facture en anomalie"
                                    End If
                                Else
                                    Listefs.Rows(i).Cells(7).Style.BackColor = colorlightyellow
                                    Listefs.Rows(i).Cells(7).ToolTipText = "En attente de règlement"
                                End If
                            End If
                            ' RembourseAMO is applied after the AMO block, so its anomaly colours
                            ' override the paid, deferred or rejected state set just above.
                            If RembourseAMO Then
                                Listefs.Rows(i).Cells(7).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                Listefs.Rows(i).Cells(7).ToolTipText = "Part AMO en anomalie"
                                Listefs.Rows(i).Cells(9).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                Listefs.Rows(i).Cells(9).ToolTipText = "Facture en anomalie"
                                Listefs.Rows(i).Cells(10).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                Listefs.Rows(i).Cells(10).ToolTipText = "Facture en anomalie"
                            End If
                            ' The complementary part counts as paid when settled amounts 2 and 6
                            ' equal its due amount and the linked DRE is not cancelled. If the AMO
                            ' part is still open with no deferral or reference issue, the invoice
                            ' shows as in progress.
                            If CSng(montantdu2) = montantregle2 + montantregle6 And dreAnnulee = False Then
                                Listefs.Rows(i).Cells(8).Style.BackColor = colorlightgreen
                                Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP payée"
                                If CSng(montantdu) <> montantregle1 + montantregle5 And differe = False And Aucreferencedre = False Then
                                    Listefs.Rows(i).Cells(9).Style.BackColor = Gold
                                    Listefs.Rows(i).Cells(10).Style.BackColor = Gold
                                    Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                                    Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                                End If
                            ElseIf dreAnnulee Then
                                ' White text on black marks a cancelled DRE on the complementary
                                ' cell only.
                                Listefs.Rows(i).Cells(8).Style.BackColor = Black
                                Listefs.Rows(i).Cells(8).Style.ForeColor = White
                                Listefs.Rows(i).Cells(8).ToolTipText = "DRE Annulée"
                            ElseIf pasloaderejboucleliste Or (AMOrejete And recherchenoproprio) Then
                                If COMPrejetee Or (AMOrejete And recherchenoproprio) Then
                                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(9).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(10).Style.BackColor = colorlightcoral
                                    Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP rejetée"
                                    Listefs.Rows(i).Cells(9).ToolTipText = "Paiement rejeté"
                                    Listefs.Rows(i).Cells(10).ToolTipText = "Paiement rejeté"
                                Else
                                    Listefs.Rows(i).Cells(8).Style.BackColor = Colorenanomalie 'Ancien 8 orange
                                    Listefs.Rows(i).Cells(8).ToolTipText = "Part COMP en anomalie"
                                End If
                            Else
                                ' A complementary part still waiting keeps its rejection colour if
                                ' COMPrejetee is set. Cells 9 and 10 show the invoice as in
                                ' progress.
                                If COMPrejetee = False Then
                                    Listefs.Rows(i).Cells(8).Style.BackColor = colorlightyellow
                                End If
                                Listefs.Rows(i).Cells(9).Style.BackColor = Gold
                                Listefs.Rows(i).Cells(10).Style.BackColor = Gold
                                Listefs.Rows(i).Cells(8).ToolTipText = "En attente de règlement COMP"
                                Listefs.Rows(i).Cells(9).ToolTipText = "En Cours"
                                Listefs.Rows(i).Cells(10).ToolTipText = "En Cours"
                            End If
                            ' This final check overrides every colour above. If the remaining
                            ' amount minus montantreghorsvir rounds to 0 through arrondi1_lib, all
                            ' four cells turn green and cell 10 is blank. For example, remaining
                            ' 5.00 with 5.00 settled outside the transfers counts as paid.
                            If arrondi1_lib(montantrestant - montantreghorsvir) = 0 Then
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
                                Listefs.Rows(i).Cells(10).Value = Format(montantrestant, "####0.00")
                            End If
                        End If
                        ' The line cap is read from the tableausuivitierspayants section of the
                        ' INI file in tcecini on each added line, with 99999 as the default.
                        i = i + 1
                        If i > GetPrivateProfileint("tableausuivitierspayants", "nbmaxlignestableau", 99999, tcecini) Then
                            ' Exit While leaves the outer invoice loop and skips the close below,
                            ' so the payment recordset is closed here first.
                            rspaiement.Close()
                            rspaiement = Nothing
                            Exit While
                        End If
                    End If
                End If
                ' Every invoice whose code is processed opens a payment recordset, and it is
                ' released here whether or not a line was added.
                rspaiement.Close()
                rspaiement = Nothing
            End If


            ' Duplicate rows with an already processed code fall straight through to here.
            rsfse.MoveNext()
        End While
        ' The title shows rsfse.RecordCount, not i. Skipped invoices and duplicate rows are
        ' included, so the count can exceed the number of lines in the grid.
        Me.Text = "Tableau de suivi des tiers payants [" & rsfse.RecordCount & " facture(s)] - " & VB6.Format(Now, "dd mmmm yyyy")
        rsfse.Close()
        rsfse = Nothing
    End Sub

End Class
