' Fills the ListeFS grid with stored invoices. It builds a Jet SQL query on stockage_DES,
' left-joined to praticien and ENVOI_LOT. AddWhereClause adds filter clauses taken from the form's
' search fields and checkboxes. The result is opened into rsfse, and each record becomes one grid
' row, with number, practitioner, patient, date and status columns. Whether the selected tab's
' caption contains "TLA" is tested again and again, and it switches the header, the filters and
' how the lot and status cells are built. Option Compare Text makes string equality tests
' case-insensitive, so a flux value "t" matches "T" too.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class SignFSE
    Inherits System.Windows.Forms.Form

    Public Sub LoadFS()
        Dim typeflux As String
        Dim libelleflux As String
        Dim libelletypefacture As String
        Dim LotTransmission As String
        Dim rang As Integer
        Dim ordre As String
        Dim where As String
        Dim req As String
        Dim statuts As String
        Dim typeFSE As String
        Dim linkfield As String

        where = ""
        statuts = ""
        ordre = ""
        linkfield = ""
        libelleflux = ""
        typeflux = ""
        libelletypefacture = ""
        typeFSE = ""
        LotTransmission = ""

        ListeFS.Rows.Clear()
        ' Rows are cleared before this check, so a grid without columns is left empty and nothing
        ' is loaded.
        If ListeFS.ColumnCount = 0 Then Exit Sub
        ' Every TLA or non-TLA choice in this method is the same case-insensitive search for "TLA"
        ' in the selected tab's caption. Here it switches the header and label between a TLA
        ' serial number and a lot number.
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) Then
            Me.ListeFS.Columns(1).HeaderText = "No série TLA"
            Label6.Text = "N° TLA : "
        Else
            Me.ListeFS.Columns(1).HeaderText = "N° lot : "
            Label6.Text = "N° lot : "
        End If

        ' Both joins are LEFT JOINs, so an invoice with no matching practitioner or sent lot is
        ' still listed, with nomps and the ENVOI_LOT columns null.
        req = "SELECT stockage_DES.*, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps" _
            & " FROM (stockage_DES LEFT JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps)" _
            & " LEFT JOIN ENVOI_LOT" _
            & " ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "

        'critère sur le type de facture (FACT sinon FSE)
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
            ' Outside the TLA tab, invoices with a null location are kept; only the TLA and TMP
            ' locations are excluded.
            where = AddWhereClause(where, "AND", "(SDES_emplacement_facture is null" _
                & " or (SDES_emplacement_facture <> 'TLA' AND SDES_emplacement_facture <> 'TMP'))")
        Else
            where = AddWhereClause(where, "AND", "(SDES_emplacement_facture = 'TLA')")
        End If

        'Critère praticien
        If Me.comboPrat.SelectedIndex > 0 Then
            ' Index 0 of comboPrat means no practitioner filter. Index n is taken as record n-1 of
            ' rsPraticien, so the combo must list practitioners in the recordset's order. For
            ' example, index 3 moves to the first record and then two further, landing on the
            ' third.
            rsPraticien.MoveFirst()
            rsPraticien.Move(Me.comboPrat.SelectedIndex - 1)

            where = AddWhereClause(where, "AND", "(stockage_DES.SDES_CODE_PRATICIEN = " & rsPraticien.Fields("idps").Value & ")")
            'Si critère praticien remplacé
            If moderemplacement And rsPraticien.Fields("idps").Value = identtableprat Then
                ' In replacement mode the chosen practitioner's invoices are narrowed further by
                ' emitter number, built from identremplace followed by cleidentremplace.
                where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NO_EMETTEUR = '" & identremplace & cleidentremplace & "')")
            End If
        End If

        'critère sur le nom et prénom
        If (Len(cPatient.Text) > 0) Then
            ' With no space, the text is a last-name prefix, since * is the Jet LIKE wildcard.
            ' With a space, either the whole text is a last-name prefix or it is split at its last
            ' space into last and first name prefixes. For example, "AB CD EF" has its last space
            ' at 6, giving last name 'AB CD*' and first name 'EF*'.
            If InStrRev(PrepareForSQL(cPatient.Text), " ") = 0 Then
                where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*')")
            Else
                where = AddWhereClause(where, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & PrepareForSQL(cPatient.Text) & "*')" _
                & " OR (stockage_DES.SDES_NOMPATIENT like '" & Strings.Left(PrepareForSQL(cPatient.Text), InStrRev(PrepareForSQL(cPatient.Text), " ") - 1) _
                & "*' and stockage_DES.SDES_PRENOMPATIENT like '" & Strings.Right(PrepareForSQL(cPatient.Text), Len(PrepareForSQL(cPatient.Text)) - InStrRev(PrepareForSQL(cPatient.Text), " ")) _
                & "*'))")
            End If
        End If

        'Critère sur le N. SS
        If (Len(cNoSS.Text) > 0) Then
            ' The social security number is matched as a prefix, so a partial number finds every
            ' invoice starting with it.
            where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NOSECU like '" & PrepareForSQL(cNoSS.Text) & "*')")
        End If

        'Critère sur le numéro de facture ou de lot
        If (Len(cNoFSE.Text) > 0) And (Val(PrepareForSQL(cNoFSE.Text)) > 0) Then
            ' Val reads only the leading number, so "12ab" searches for 12, and text with no
            ' leading digits skips this filter. That one number is compared to the invoice code,
            ' the TLA invoice number and the associated FSE number.
            where = AddWhereClause(where, "AND", "(stockage_DES.SDES_CODE =" & Val(PrepareForSQL(cNoFSE.Text)) _
                & " or stockage_DES.SDES_NO_FACT_TLA =" & Val(PrepareForSQL(cNoFSE.Text)) _
                & " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & Val(PrepareForSQL(cNoFSE.Text)) & ")")
        End If

        If Len(cNoLot.Text) > 0 Then
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
                ' ModeRechercheLot 1 matches only the internal lot code. Any other mode matches a
                ' numeric entry against both the internal lot code and the ARL lot number. When
                ' Val gives 0 (no leading digits), it instead compares the upper-cased text to the
                ' DRE lot string.
                If ModeRechercheLot = 1 Then
                    where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & ")")
                Else
                    If Val(PrepareForSQL(cNoLot.Text)) = 0 Then
                        where = AddWhereClause(where, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
                    Else
                        where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) _
                        & " or ENVOI_LOT.ENV_ARL_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & ")")
                    End If
                End If
            Else
                ' On the TLA tab the serial number is prefix-matched on Val of the text, so
                ' leading zeros are dropped: "0123" searches '123*'.
                where = AddWhereClause(where, "AND", "(stockage_DES.SDES_NO_SERIE_TLA like '" & Val(PrepareForSQL(cNoLot.Text)) & "*')")
            End If
        End If

        'critère sur la date
        If (Len(cDateFSE.Text) > 0) Then
            ' The typed date goes into a LIKE prefix on SDES_DATFSE as entered, with no
            ' conversion.
            where = AddWhereClause(where, "AND", "(stockage_DES.SDES_DATFSE like '" & PrepareForSQL(cDateFSE.Text) & "*')")
        End If

        ' When Ckfs1 is checked, no type or state filter is added. Otherwise each checkbox group
        ' is joined with OR into statuts and then ANDed onto where. For example, CkFS2 plus CkFS4
        ' gives the type group (E or S) OR (D).
        If Ckfs1.Checked = False Then   'Cocher Toutes les FSE
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
                If CkFS2.Checked = True Then  'cocher Sécurisées
                    statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_TYPE_FSE = 'E' OR stockage_DES.SDES_TYPE_FSE = 'S')")  'SP, bug DRE sécurisé/sans Vitale
                End If

                If CkFS3.Checked = True Then  'cocher Dégradées
                    statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_TYPE_FSE = 'I' OR stockage_DES.SDES_TYPE_FSE = 'G')")
                End If

                If CkFS4.Checked = True Then  'cocher Désynchronisées
                    statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_TYPE_FSE = 'D')")
                End If

                'validation des critères
                statuts = AddWhereClause(statuts, DBNull.Value, DBNull.Value)
                If Len(statuts) > 0 Then
                    where = AddWhereClause(where, "AND", statuts)
                End If

                ' statuts is emptied so the state group is built apart from the type group; the
                ' two groups are then combined with AND rather than merged into one long OR.
                statuts = ""
                'critère sur l'état de restitution de la facture
                If ckFS5.Checked = True Then statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_FSE_SIGNEE = 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
                If Ckfs6.Checked = True Then statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_FSE_SIGNEE <> 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")

                If CkFS7.Checked = True Then statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_TRANSMISE <> 0 AND stockage_DES.SDES_ARL = 0)")

                ' Boxes 8 and 9 also take in cancelled invoices: 8 those already processed
                ' manually, 9 those still awaiting manual processing. This mirrors the status
                ' labels written further down.
                If CkFS8.Checked = True Then
                    statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE <> 0)")
                    statuts = AddWhereClause(statuts, "OR", "(SDES_ANNULEE <> 0 AND SDES_TRAITEMAN <> 0)")
                End If

                If CkFS9.Checked = True Then
                    statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE = 0)")
                    statuts = AddWhereClause(statuts, "OR", "(SDES_ANNULEE <> 0 AND SDES_ATRAITERMAN <> 0 AND SDES_TRAITEMAN = 0)")
                End If

                'validation des critères
                statuts = AddWhereClause(statuts, DBNull.Value, DBNull.Value)
                If Len(statuts) > 0 Then
                    where = AddWhereClause(where, "AND", statuts)
                End If
            Else 'TLA seulement
                ' The TLA tab always hides cancelled invoices, whatever the checkboxes say; for
                ' state filtering, a null TLA state counts the same as state 0.
                where = AddWhereClause(where, "AND", "(stockage_DES.SDES_ANNULEE = False)")
                'critère sur l'état de restitution de la facture
                statuts = ""
                If ckFS5.Checked = True Then statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ETAT_TLA is null OR stockage_DES.SDES_ETAT_TLA = 0)")
                If Ckfs6.Checked = True Then statuts = AddWhereClause(statuts, "OR", "(stockage_DES.SDES_ETAT_TLA = 1)")

                'validation des critères
                statuts = AddWhereClause(statuts, DBNull.Value, DBNull.Value)
                If Len(statuts) > 0 Then
                    where = AddWhereClause(where, "AND", statuts)
                End If
            End If
        End If

        where = AddWhereClause(where, DBNull.Value, DBNull.Value)
        If Len(where) > 0 Then
            ' ORDER BY is appended only together with WHERE, so without filters the row order is
            ' left to the database.
            req = req & " WHERE " & where & " ORDER BY SDES_CODE"
        End If
        ' rsfse is not declared in this method, so the opened dynaset stays reachable from the
        ' rest of the form afterwards.
        rsfse = bdd.OpenRecordset(req, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' rang is the index of the row just added; since the grid was cleared at the start, it
        ' stays in step with Rows.Add.
        rang = 0
        Do Until rsfse.EOF
            ListeFS.Rows.Add()
            ' One character of SDES_REGROUP_LOT marks a demo or test lot: position 43 for type 2
            ' and position 21 for other types, while type 3 has none. Mid returns an empty string
            ' when the text is too short, which falls back to SDES_TYPE_FLUX.
            If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                LotTransmission = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 43, 1))
            Else
                If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 3 Then
                    LotTransmission = ""
                Else
                    LotTransmission = UCase(Mid(NullDonneVide(rsfse.Fields("SDES_REGROUP_LOT")), 21, 1))
                End If
            End If

            ' The lot character takes priority over SDES_TYPE_FLUX. libelleflux is the letter
            ' placed in the number columns, and typeflux is the suffix added to the patient name.
            Select Case LotTransmission
                Case "D"
                    typeflux = " (Démo)"
                    libelleflux = "D"
                Case "T"
                    typeflux = " (Test)"
                    libelleflux = "T"
                Case Else
                    If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "T" Then
                        typeflux = " (Test)"
                        libelleflux = "T"
                    Else
                        If videsinull(rsfse.Fields("SDES_TYPE_FLUX")) = "D" Then
                            typeflux = " (Démo)"
                            libelleflux = "D"
                        Else
                            typeflux = ""
                            libelleflux = ""
                        End If
                    End If
            End Select

            'recherche du type de facture
            Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                ' Types 2 and 3 are labelled DRE and FAC; any other value is labelled FSE.
                Case "2"
                    libelletypefacture = "DRE"
                Case "3"
                   libelletypefacture = "FAC"
                Case Else
                   libelletypefacture = "FSE"
            End Select

            'affichage du N° de FSE / N° de lot dans colonne 1
            'affichage du N° de lot DRE / N° TLA dans colonne 2
            If NullDonneZero(rsfse.Fields("SDES_NO_FACT_TLA")) <> 0 Then
                ' Column 0 joins the code, flux letter, "/" and type label, then a second number.
                ' That number is the TLA invoice number when non-zero, else, for a DRE, its
                ' associated FSE number when non-zero, else the code again. For example, code 57
                ' with flux T, type 2 and associated FSE 40 shows "57T/DRE40".
                ListeFS.Rows(rang).Cells(0).Value = rsfse.Fields("SDES_CODE").Value _
                    & libelleflux & "/" & libelletypefacture _
                    & rsfse.Fields("SDES_NO_FACT_TLA").Value
            Else
                If NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE")) = 2 Then
                    If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                        ListeFS.Rows(rang).Cells(0).Value = rsfse.Fields("SDES_CODE").Value _
                            & libelleflux & "/" & libelletypefacture _
                            & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value
                    Else
                        ListeFS.Rows(rang).Cells(0).Value = rsfse.Fields("SDES_CODE").Value _
                            & libelleflux & "/" & libelletypefacture _
                            & rsfse.Fields("SDES_CODE").Value
                    End If
                Else
                    ListeFS.Rows(rang).Cells(0).Value = rsfse.Fields("SDES_CODE").Value _
                        & libelleflux & "/" & libelletypefacture _
                        & rsfse.Fields("SDES_CODE").Value
                End If
            End If
            ' Outside the TLA tab, column 1 holds the lot code, flux letter and "/", followed by
            ' the ARL lot number when positive, else the DRE lot string. Lot 12 with ARL lot 345
            ' and no flux shows "12/345"; a zero lot leaves the cell empty.
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
                If NullDonneZero(rsfse.Fields("SDES_NO_LOT")) <> 0 Then
                    If NullDonneZero(rsfse.Fields("ENV_ARL_NO_LOT")) > 0 Then
                        ListeFS.Rows(rang).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) _
                            & libelleflux & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT"))
                    Else
                        ListeFS.Rows(rang).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) _
                            & libelleflux & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT_DRE"))
                    End If
                Else
                    ListeFS.Rows(rang).Cells(1).Value = ""
                End If
            Else
                ListeFS.Rows(rang).Cells(1).Value = videsinull(rsfse.Fields("SDES_NO_SERIE_TLA"))
            End If

            ' nomps comes through the LEFT JOIN, so it can be null when no practitioner row
            ' matches; the emitter number follows in brackets.
            ListeFS.Rows(rang).Cells(2).Value = rsfse.Fields("nomps").Value & " (" & rsfse.Fields("sdes_no_emetteur").Value & ")"
            ' typeflux flags test and demo invoices in the patient column, for example a name
            ' followed by " (Test)".
            ListeFS.Rows(rang).Cells(3).Value = Trim(videsinull(rsfse.Fields("SDES_NOMPATIENT"))) & " " _
            & Trim(videsinull(rsfse.Fields("SDES_PRENOMPATIENT"))) & typeflux
            ListeFS.Rows(rang).Cells(4).Value = NullDonneVide(rsfse.Fields("SDES_NOSECU"))
            If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
                ListeFS.Rows(rang).Cells(5).Value = ""
            Else
                ListeFS.Rows(rang).Cells(5).Value = rsfse.Fields("SDES_DATFSE").Value
            End If
            ' The status cell's text colour is reset on every row.
            ListeFS.Rows(rang).Cells(6).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)

            typeFSE = ""
            ' An SDES_TYPE_FSE code not in this list shows "?" as its type label.
            Select Case rsfse.Fields("SDES_TYPE_FSE").Value
                Case "I"
                    typeFSE = "Non Séc."
                Case "S"
                    typeFSE = "Sans Vitale"
                Case "T"
                    typeFSE = "TLA"
                Case "E"
                    typeFSE = "Sécurisé"
                Case "D"
                    typeFSE = "Désync."
                Case "G"
                    typeFSE = "Dégradé"
                Case Else
                    typeFSE = "?"
            End Select
            ' TLA invoices use their own status ladder, with cancelled checked first. State 0
            ' shows "to load", or "to reload" when the load count is non-zero. State 1 shows
            ' "loaded" when the count is exactly 1 and "reloaded" otherwise; any other state shows
            ' "To do".
            If typeFSE = "TLA" Then
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    ListeFS.Rows(rang).Cells(6).Value = "TLA / Annulée"
                Else
                    Select Case NullDonneZero(rsfse.Fields("SDES_ETAT_TLA"))
                        Case 0
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 0 Then
                                ListeFS.Rows(rang).Cells(6).Value = "TLA / A Charger"
                            Else
                                ListeFS.Rows(rang).Cells(6).Value = "TLA / A Recharger"
                            End If
                        Case 1
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 1 Then
                                ListeFS.Rows(rang).Cells(6).Value = "TLA / Chargée"
                            Else
                                ListeFS.Rows(rang).Cells(6).Value = "TLA / Rechargée"
                            End If
                        Case Else
                            ListeFS.Rows(rang).Cells(6).Value = "TLA / To do"
                    End Select
                End If
            Else
                ' For other types the flags are tested in a fixed priority, and the first true one
                ' sets the status. The order is cancelled (manual-processing flags checked first),
                ' ARL received (accepted or refused), transmitted, transmission requested, signed,
                ' then not signed. So a record both transmitted and with an ARL shows Transmise or
                ' Refusée, not Trans. en cours.
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    If rsfse.Fields("SDES_TRAITEMAN").Value Then
                        ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Traitée manuellement"
                    Else
                        If rsfse.Fields("SDES_ATRAITERMAN").Value Then
                            ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / A traiter manuellement"
                        Else
                            ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Annulée"
                        End If
                    End If
                Else
                    If rsfse.Fields("SDES_ARL").Value Then
                        If rsfse.Fields("SDES_ACCEPTEE").Value Then
                            ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Transmise"
                        Else
                            ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Refusée"
                        End If
                    Else
                        If rsfse.Fields("SDES_TRANSMISE").Value Then
                            ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Trans. en cours"
                        Else
                            If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Then
                                ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Trans. demandée"
                            Else
                                If rsfse.Fields("SDES_FSE_SIGNEE").Value Then
                                    If rsfse.Fields("SDES_TYPE_FSE").Value = "D" Then   'pré-signature
                                        ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Pré-signée"
                                    Else
                                        ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Signée"
                                    End If
                                Else
                                    ListeFS.Rows(rang).Cells(6).Value = typeFSE & " / Non signée"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' rang and MoveNext advance together, which keeps the grid row and the current record
            ' matched.
            rang = rang + 1
            rsfse.MoveNext()
        Loop

        ' From here on errors are skipped, so a failure while building the caption leaves it
        ' unchanged. After the loop reaches EOF, the dynaset's RecordCount covers every record
        ' read, so the caption shows the number of listed invoices and the date with its full
        ' month name.
        On Error Resume Next
        Me.Text = "Préparation des factures [" & rsfse.RecordCount & " facture(s)] - " & VB6.Format(Now, "dd mmmm yyyy")
    End Sub

End Class
