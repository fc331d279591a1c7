' Builds and fills a twelve-column invoice management grid from DAO data. InitGridIris clears and
' recreates the columns, sets their alignment and date format, and reads each column width from
' the "gestionfse" section of the ini file named by tcecini. chargerLigneGrilleDeFse takes the
' current record of an invoice recordset and writes one display value into each cell of a given
' grid row. It queries the paiements table for the amounts. It addresses cells by index 0 to 11,
' so the row must come from a grid whose columns InitGridIris has already created.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Module mGestionGrille

    ' Objectif : défini les colonnes de la grille gestion
    Public Sub InitGridIris(ByRef Listefs As Fisigrille.Fisigrille)
        Dim col As Object
        Dim expr As String
        Dim suf As String
        Dim var As String
        Dim k As Integer

        ' Any failing step is skipped and the next one runs, so a bad ini value or a missing
        ' column does not stop the remaining columns from being set up.
        On Error Resume Next
        Listefs.Columns.Clear()
        Listefs.Columns.Add("column0", "Facture")
        Listefs.Columns.Add("column1", "Lot")
        Listefs.Columns.Add("column2", "Praticien    ")
        Listefs.Columns.Add("column3", "Patient           ")
        Listefs.Columns.Add("column4", "N° sécu        ")
        Listefs.Columns.Add("column5", "Date FS     ")
        Listefs.Columns.Add("column6", "Type/Etat      ")
        Listefs.Columns.Add("column7", "Montant FS ")
        Listefs.Columns.Add("column8", "Remb AMO ")
        Listefs.Columns.Add("column9", "R. COMP")
        Listefs.Columns.Add("column10", "Dest")
        Listefs.Columns.Add("column11", "Sél")
        Listefs.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Listefs.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Listefs.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Listefs.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The date format only takes effect when the cell holds a Date, which is the case when
        ' chargerLigneGrilleDeFse copies SDES_DATFSE as is.
        Listefs.Columns(5).DefaultCellStyle.Format = "dd/MM/yyyy"

        For k = 0 To 11
            'Fichier .ini standard
            expr = "gestionfse"
            suf = "col" & Trim(Str(k + 1)) & "width"
            col = CDbl(GetPrivateProfileint(expr, suf, 900, tcecini))
            var = "col" & Trim(Str(k)) & "widthn"
            col = CDbl(GetPrivateProfileint("gestionfse", var, 587, tcecini))
            expr = "gestionfse"
            suf = "col" & Trim(Str(k)) & "widthn"
            col = CDbl(GetPrivateProfileint(expr, suf, CInt((GetPrivateProfileint("gestionfse", "col" & Trim(Str(k + 1)) & "width", 900, tcecini)) / 15), tcecini))
            ' The width comes from the 0-based key colKwidthn. Its fallback is the 1-based key
            ' col(K+1)width, itself defaulting to 900, divided by 15 and rounded by CInt. With
            ' neither key set, the width is 900/15 = 60. With col3width=1000 and no col2widthn,
            ' column 2 gets 67.
            Listefs.Columns(k).Width = GetPrivateProfileint("gestionfse", "col" & Trim(Str(k)) & "widthn", CInt(GetPrivateProfileint("gestionfse", "col" & Trim(Str(k + 1)) & "width", 900, tcecini) / 15), tcecini)
        Next
    End Sub
    ''' <summary>
    ''' Fills every cell of row from the current record of rsfse, plus one query on paiements. It
    ''' returns row.Cells, the same collection it wrote to, so the caller's row already holds the
    ''' values.
    ''' </summary>
    Public Function chargerLigneGrilleDeFse(ByRef row As DataGridViewRow, ByRef rsfse As DAO.Recordset) As DataGridViewCellCollection
        Dim codeDest As String = ""
        Dim origineFactServeur As String = ""
        Dim typefse As String = ""
        Dim regroupLot As String = ""
        Dim montantfs, remb, rempc As Double

        Dim grilleRow As DataGridViewCellCollection = row.Cells

        'ligne 0 : facture / code destinataire
        'le destinataire est fonction du regroupement de lot DRE
        'DESTINATAIRE
        If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
            ' The position of the destination flag inside SDES_REGROUP_LOT depends on the invoice
            ' type: character 43 for type 2, none for type 3, character 21 otherwise. Mid returns
            ' an empty string when the text is shorter than that position.
            regroupLot = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 43, 1))
        ElseIf NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 3 Then
            regroupLot = ""
        Else
            regroupLot = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 21, 1))
        End If
        ' Only "D" or "T" taken from the lot grouping decides the destination. Anything else,
        ' including the empty string, falls back to SDES_TYPE_FLUX, and a flux other than T or D
        ' leaves the code empty.
        Select Case regroupLot
            Case "D"
                codeDest = "D"
            Case "T"
                codeDest = "T"
            Case Else
                If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "T" Then
                    codeDest = "T"
                ElseIf videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "D" Then
                    codeDest = "D"
                Else
                    codeDest = ""
                End If
        End Select

        'ORIGINE
        Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
            ' Type 2 is shown as DRE, type 3 as FAC, and every other type as FSE.
            Case "2"
                origineFactServeur = "DRE"
            Case "3"
                origineFactServeur = "FAC"
            Case Else
                origineFactServeur = "FSE"
        End Select

        ' The invoice label is code + destination + "/" + origin + a number. That number is the
        ' TLA number when non-zero. For DRE it is the associated FSE number when non-zero.
        ' Otherwise it is the code again. For example, code 1234, dest T, TLA 56 gives
        ' "1234T/FSE56", and a FAC without TLA gives "1234/FAC1234".
        If NullDonneZero(rsfse.Fields("SDES_NO_FACT_TLA")) <> 0 Then
            grilleRow(0).Value = rsfse.Fields("SDES_CODE").Value & codeDest & "/" & origineFactServeur & rsfse.Fields("SDES_NO_FACT_TLA").Value
        Else
            If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    grilleRow(0).Value = rsfse.Fields("SDES_CODE").Value & codeDest & "/" & origineFactServeur & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value
                Else
                    grilleRow(0).Value = rsfse.Fields("SDES_CODE").Value & codeDest & "/" & origineFactServeur & rsfse.Fields("SDES_CODE").Value
                End If
            Else
                grilleRow(0).Value = rsfse.Fields("SDES_CODE").Value & codeDest & "/" & origineFactServeur & rsfse.Fields("SDES_CODE").Value
            End If
        End If

        'ligne 1 : no lot / code destinataire
        'le destinataire est fonction du regroupement de lot DRE
        If NullDonneZero(rsfse.Fields("SDES_NO_LOT")) <> 0 Then
            ' The lot cell stays empty without a lot number. Otherwise it shows lot + destination
            ' + "/" + ARL lot, taking ENV_ARL_NO_LOT when positive and the DRE one otherwise. For
            ' example, lot 12, dest D, ARL 3 gives "12D/3".
            If NullDonneZero(rsfse.Fields("ENV_ARL_NO_LOT")) > 0 Then
                grilleRow(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & codeDest & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT"))
            Else
                grilleRow(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & codeDest & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT_DRE"))
            End If
        Else
            grilleRow(1).Value = ""
        End If

        'ligne 2 : praticien
        grilleRow(2).Value = rsfse.Fields("nomps").Value & Chr(32) & rsfse.Fields("prenomps").Value

        'ligne 3 : patient
        grilleRow(3).Value = Trim(videsinull(rsfse.Fields("SDES_NOMPATIENT"))) & " " & videsinull(rsfse.Fields("SDES_PRENOMPATIENT"))

        'ligne 4 : no sécu
        grilleRow(4).Value = NullDonneVide(rsfse.Fields("SDES_NOSECU"))

        'ligne 5 : date fse
        If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
            grilleRow(5).Value = ""
        Else
            grilleRow(5).Value = rsfse.Fields("SDES_DATFSE").Value
        End If
        'ligne 6 : Stat traitement fse
        grilleRow(6).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        typefse = ""
        ' Unknown or empty type codes display "?" in front of the status.
        Select Case rsfse.Fields("SDES_TYPE_FSE").Value
            Case "I"
                typefse = "Non Séc."
            Case "S"
                typefse = "Sans Vitale"
            Case "T"
                typefse = "TLA"
            Case "E"
                typefse = "Sécurisé"
            Case "D"
                typefse = "Désync."
            Case "G"
                typefse = "Dégradé"
            Case Else
                typefse = "?"
        End Select
        ' For TLA, cancellation is checked first. Then state 0 means "to load" or "to reload"
        ' depending on whether the load count is 0. State 1 means loaded when the count is exactly
        ' 1 and reloaded for any other count. Any other state shows "To do".
        If typefse = "TLA" Then
            If CBool(rsfse.Fields("SDES_ANNULEE").Value) Then
                grilleRow(6).Value = "TLA / Annulée"
            Else

                Select Case NullDonneZero(rsfse.Fields("SDES_ETAT_TLA"))
                    Case 0S
                        If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 0 Then
                            grilleRow(6).Value = "TLA / A Charger"
                        Else
                            grilleRow(6).Value = "TLA / A Recharger"
                        End If
                    Case 1S
                        If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 1 Then
                            grilleRow(6).Value = "TLA / Chargée"
                        Else
                            grilleRow(6).Value = "TLA / Rechargée"
                        End If
                    Case Else
                        grilleRow(6).Value = "TLA / To do"
                End Select
            End If
        Else
            ' Non-TLA statuses are tested in a fixed priority, and the first true flag wins:
            ' cancelled (with its manual-processing sub-states), acknowledgment received (accepted
            ' or refused), transmitted, transmission requested, signed, unsigned.
            If CBool(rsfse.Fields("SDES_ANNULEE").Value) Then
                If CBool(rsfse.Fields("SDES_TRAITEMAN").Value) Then
                    grilleRow(6).Value = typefse & " / Traitée manuellement"
                Else
                    If CBool(rsfse.Fields("SDES_ATRAITERMAN").Value) Then
                        grilleRow(6).Value = typefse & " / A traiter manuellement"
                    Else
                        grilleRow(6).Value = typefse & " / Annulée"
                    End If
                End If
            Else
                If CBool(rsfse.Fields("SDES_ARL").Value) Then
                    If CBool(rsfse.Fields("SDES_ACCEPTEE").Value) Then
                        grilleRow(6).Value = typefse & " / Transmise"
                    Else
                        grilleRow(6).Value = typefse & " / Refusée"
                    End If
                Else
                    If CBool(rsfse.Fields("SDES_TRANSMISE").Value) Then
                        grilleRow(6).Value = typefse & " / Trans. en cours"
                    Else
                        If CBool(rsfse.Fields("SDES_TRANS_DEMANDEE").Value) Then
                            grilleRow(6).Value = typefse & " / Trans. demandée"
                        Else
                            If CBool(rsfse.Fields("SDES_FSE_SIGNEE").Value) Then
                                ' A signed record of type D is shown as pre-signed rather than
                                ' signed.
                                If rsfse.Fields("SDES_TYPE_FSE").Value = "D" Then
                                    grilleRow(6).Value = typefse & " / Pré-signée"
                                Else
                                    grilleRow(6).Value = typefse & " / Signée"
                                End If
                            Else
                                grilleRow(6).Value = typefse & " / Non signée"
                            End If
                        End If
                    End If
                End If
            End If
        End If

        'ligne 7 : montantfs
        montantfs = 0
        remb = 0
        rempc = 0
        Dim sqlMontant As String = ""
        Dim rsMontant As DAO.Recordset

        ' The invoice code is formatted without decimals so it can be placed directly into the SQL
        ' filter.
        sqlMontant = "select montanttotal, montantdu, typetierspayant from paiements where nofse=" & VB6.Format(rsfse.Fields("SDES_CODE").Value, "#####0") & " order by nofse"
        rsMontant = bdd.OpenRecordset(sqlMontant)
        ' EOF and BOF both true means no payment rows, so all three amounts stay 0 and display as
        ' "0.00".
        If Not (rsMontant.EOF And rsMontant.BOF) Then
            Do Until rsMontant.EOF
                ' Each payment row overwrites the previous values. The total comes from the last
                ' row read, and each reimbursement from the last row of its type (CPAM or COMP).
                ' Other types are ignored.
                montantfs = rsMontant.Fields("montanttotal").Value
                If videsinull(rsMontant.Fields("typetierspayant")) = "CPAM" Then
                    remb = rsMontant.Fields("montantdu").Value
                End If

                If videsinull(rsMontant.Fields("typetierspayant")) = "COMP" Then
                    rempc = rsMontant.Fields("montantdu").Value
                End If
                rsMontant.MoveNext()
            Loop
        End If
        ' The payment recordset is closed on every call, so a new one is opened per grid row.
        rsMontant.Close()
        rsMontant = Nothing

        ' Amounts always show two decimals, for example 12.5 becomes "12.50" and 0 becomes "0.00".
        grilleRow(7).Value = VB6.Format(montantfs, "####0.00")

        'ligne 8 : remb amo
        grilleRow(8).Value = VB6.Format(remb, "####0.00")

        'ligne 9 : remb comp
        grilleRow(9).Value = VB6.Format(rempc, "####0.00")

        'ligne 10 : Destinataire
        grilleRow(10).Value = ""
        ' The destination cell needs at least 16 characters of lot grouping. It shows characters
        ' 12–13, then 14–16, then the computer centre, separated by "/".
        If Len(videsinull(rsfse.Fields("SDES_REGROUP_LOT"))) >= 16 Then
            grilleRow(10).Value = Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 12, 2) & "/" & Mid(rsfse.Fields("SDES_REGROUP_LOT").Value, 14, 3) & "/" & videsinull(rsfse.Fields("SDES_CENTREINFO"))
        End If

        'ligne 11 : sélection
        grilleRow(11).Value = ""

        ' The selection cell is always left empty here, so any selection is set elsewhere.
        Return grilleRow

    End Function
End Module
