' Fills the SignFSE form's invoice grid and its practitioner list from the database. InitGrid must
' run first: it builds the eight ListeFS columns and sizes them from the INI settings, and LoadFS
' adds no rows while the grid has no columns. LoadPraticien fills comboPrat with a leading
' "(Tous)" entry, and LoadFS reads that combo's index back to pick the practitioner filter. LoadFS
' turns the filter controls and the active tab into a selection request, then walks the recordset
' kept in the shared field rsfse and writes one grid row per record, with codes and state labels
' built from its fields.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports System.Windows.Forms
Imports DAO
Imports System.Runtime.InteropServices

Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form

    '28/01/2007

    Sub InitGrid()
        '13/02/2006
        'Remplissage de la grille de liste des FSE

        On Error Resume Next

        ' Because of On Error Resume Next, any failing step below is skipped and the method goes
        ' on. Clearing first means a second call rebuilds the columns instead of adding
        ' duplicates.
        ListeFS.Columns.Clear()
        ListeFS.Columns.Add("Colums0", "Facture")
        ListeFS.Columns.Add("Colums1", "Lot")
        ListeFS.Columns.Add("Colums2", "Praticien")
        ListeFS.Columns.Add("Colums3", "Patient")
        ListeFS.Columns.Add("Colums4", "N° sécu")
        ListeFS.Columns.Add("Colums5", "Date FS")
        ListeFS.Columns.Add("Colums6", "Mode / Etat")
        ListeFS.Columns.Add("Colums7", "Sél")

        ' The "n" key is read first. If it is absent, the older key's value divided by 15 is the
        ' default, so an INI file with neither key gives 690 / 15 = 46 for this column and 1935 /
        ' 15 = 129 for the third.
        ListeFS.Columns(0).Width = GetPrivateProfileint _
        ("signfse", "col1widthn", GetPrivateProfileint("signfse", "col1width", 690, tcecini) / 15, tcecini)
        ListeFS.Columns(1).Width = GetPrivateProfileint _
        ("signfse", "col2widthn", GetPrivateProfileint("signfse", "col2width", 750, tcecini) / 15, tcecini)
        ListeFS.Columns(2).Width = GetPrivateProfileint _
        ("signfse", "col3widthn", GetPrivateProfileint("signfse", "col3width", 1935, tcecini) / 15, tcecini)
        ListeFS.Columns(3).Width = GetPrivateProfileint _
        ("signfse", "col4widthn", GetPrivateProfileint("signfse", "col4width", 1800, tcecini) / 15, tcecini)
        ListeFS.Columns(4).Width = GetPrivateProfileint _
        ("signfse", "col5widthn", GetPrivateProfileint("signfse", "col5width", 1335, tcecini) / 15, tcecini)
        ListeFS.Columns(5).Width = GetPrivateProfileint _
        ("signfse", "col6widthn", GetPrivateProfileint("signfse", "col6width", 750, tcecini) / 15, tcecini)
        ListeFS.Columns(6).Width = GetPrivateProfileint _
        ("signfse", "col7widthn", GetPrivateProfileint("signfse", "col7width", 1845, tcecini) / 15, tcecini)
        ListeFS.Columns(7).Width = GetPrivateProfileint _
        ("signfse", "col8widthn", GetPrivateProfileint("signfse", "col8width", 690, tcecini) / 15, tcecini)

        ' Column 5 holds the raw date from SDES_DATFSE, so this format shows it as day/month/year.
        ListeFS.Columns(5).DefaultCellStyle.Format = "dd/MM/yyyy"
    End Sub

    ''' <summary>
    ''' Rebuilds the grid rows from the filter controls. It also rewrites the lot column header and
    ''' Label6 for the current tab, and sets the window title to the record count.
    ''' </summary>
    Sub LoadFS()

        Dim iLigne As Integer
        Dim ModeTexte, EtatTexte As String, TypeFactTexte As String
        Dim EtatFacture As String

        Dim optionsSelectionFSE As New structures_publiques_fse.optionsSelectionFseStr

        ModeTexte = ""
        EtatTexte = ""
        TypeFactTexte = ""
        EtatFacture = ""

        ListeFS.Rows.Clear()

        ' This guard means LoadFS adds nothing until InitGrid has created the columns.
        If ListeFS.ColumnCount = 0 Then
            Exit Sub
        End If

        'Libellé de la facture selon qu'il s'agit d'une facture TLA
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 Then
            ListeFS.Columns(1).HeaderText = "No série TLA"
            Label6.Text = "N° TLA : "
        Else
            ListeFS.Columns(1).HeaderText = "N° lot : "
            Label6.Text = "N° lot : "
        End If

        'Définition des options de sélection
        With optionsSelectionFSE
            ' The filter values are passed as the raw control text. Any parsing or blank handling
            ' happens inside getFeuillesDeSoins.
            .numFse = cNoFSE.Text
            .numLot = cNoLot.Text
            .numSecSoc = cNoSS.Text
            .nomPatient = cPatient.Text
            .dateFse = cDateFSE.Text
            ' The index is shifted down by one because entry 0 of comboPrat is the "(Tous)" item
            ' added by LoadPraticien. The first practitioner, at combo index 1, is therefore asked
            ' for as 0.
            .pour_praticien = getIdentPraticien(comboPrat.SelectedIndex - 1)
            .modeRechercheLot = ModeRechercheLot

            .selectionToutesFse = Ckfs1.Checked
            .selectionSecuriseOuSsVitale = CkFS2.Checked
            .selectionNonSecuriseOuDegrades = CkFS3.Checked
            .selectionDesynchronisees = CkFS4.Checked
            .selectionNonSignees = ckFS5.Checked
            .selectionSignees = Ckfs6.Checked
            .selectionTransEnCours = CkFS7.Checked
            .selectionTraitees = CkFS8.Checked
            .selectionRefusees = CkFS9.Checked
        End With

        'Sélection du type de fse à visualiser
        If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") <> 0 Then
            ' fse_Tla is only set here, so on any other tab it keeps the value it gets when the
            ' structure is created.
            optionsSelectionFSE.fse_Tla = True
        End If

        'Exécution de la sélection de FSE
        rsfse = getFeuillesDeSoins(optionsSelectionFSE)

        ' iLigne follows the index of the row just added, so each Cells write below goes to the
        ' current record's row.
        iLigne = 0
        While Not rsfse.EOF
            ListeFS.Rows.Add()
            ModeTexte = getModeFse(rsfse)

            ' Test and demo records get their mode letter in the invoice and lot codes, and a
            ' marker after the patient name.
            Select Case ModeTexte
                Case "T"
                    EtatTexte = " (Test)"
                Case "D"
                    EtatTexte = " (Démo)"
                Case Else
                    EtatTexte = ""
            End Select

            ' The type code picks the suffix. For example, SDES_CODE 12 with mode "T" and type "2"
            ' gives "12T/DRE" followed by whatever getCodeAssocieFse returns. Any other type,
            ' including a null one, shows as FSE.
            Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                Case "2"
                    TypeFactTexte = "DRE"
                Case "3"
                    TypeFactTexte = "FAC"
                Case Else
                    TypeFactTexte = "FSE"
            End Select

            ListeFS.Rows(iLigne).Cells(0).Value = rsfse.Fields("SDES_CODE").Value & ModeTexte & "/" & _
            TypeFactTexte & getCodeAssocieFse(rsfse)

            ' On the lot tab, a nonzero SDES_NO_LOT is shown with the return lot number. For
            ' example, lot 5 with ARL lot 40 gives "5/40". When ENV_ARL_NO_LOT is not positive,
            ' ENV_ARL_NO_LOT_DRE is shown after the slash instead. The TLA tab shows the TLA
            ' serial number instead.
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") = 0 Then
                If NullDonneZero(rsfse.Fields("SDES_NO_LOT")) <> 0 Then
                    If NullDonneZero(rsfse.Fields("ENV_ARL_NO_LOT")) > 0 Then
                        ListeFS.Rows(iLigne).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & ModeTexte & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT"))
                    Else
                        ListeFS.Rows(iLigne).Cells(1).Value = NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & ModeTexte & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT_DRE"))
                    End If
                Else
                    ListeFS.Rows(iLigne).Cells(1).Value = ""
                End If
            Else
                ListeFS.Rows(iLigne).Cells(1).Value = videsinull(rsfse.Fields("SDES_NO_SERIE_TLA"))
            End If

            ListeFS.Rows(iLigne).Cells(2).Value = rsfse.Fields("nomps").Value & " (" & rsfse.Fields("sdes_no_emetteur").Value & ")"
            ListeFS.Rows(iLigne).Cells(3).Value = Trim(videsinull(rsfse.Fields("SDES_NOMPATIENT"))) & " " & Trim(videsinull(rsfse.Fields("SDES_PRENOMPATIENT"))) & EtatTexte
            ListeFS.Rows(iLigne).Cells(4).Value = NullDonneVide(rsfse.Fields("SDES_NOSECU"))

            ' A null date leaves the cell empty rather than writing DBNull into a date-formatted
            ' column.
            If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
                ListeFS.Rows(iLigne).Cells(5).Value = ""
            Else
                ListeFS.Rows(iLigne).Cells(5).Value = rsfse.Fields("SDES_DATFSE").Value
            End If

            'Par défaut
            ListeFS.Rows(iLigne).Cells(6).Style.ForeColor = ColorTranslator.FromOle(0)

            EtatFacture = ""
            ' Maps the one-letter FSE type to the label shown before the slash in the state
            ' column. Any unknown letter shows as "?".
            Select Case rsfse.Fields("SDES_TYPE_FSE").Value
                Case "I"
                    EtatFacture = "Non Séc."
                Case "S"
                    EtatFacture = "Sans Vitale"
                Case "T"
                    EtatFacture = "TLA"
                Case "E"
                    EtatFacture = "Sécurisé"
                Case "D"
                    EtatFacture = "Désync."
                Case "G"
                    EtatFacture = "Dégradé"
                Case Else
                    EtatFacture = "?"
            End Select

            ' For TLA records, a cancelled record wins over everything else. Otherwise
            ' SDES_ETAT_TLA together with the load count picks the label. State 0 with count 0
            ' gives "A Charger" and state 0 with any other count gives "A Recharger". State 1 with
            ' count 1 gives "Chargée" and state 1 with any other count gives "Rechargée".
            If EtatFacture = "TLA" Then
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    ListeFS.Rows(iLigne).Cells(6).Value = "TLA / Annulée"
                Else
                    Select Case NullDonneZero(rsfse.Fields("SDES_ETAT_TLA"))
                        Case 0S
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 0 Then
                                ListeFS.Rows(iLigne).Cells(6).Value = "TLA / A Charger"
                            Else
                                ListeFS.Rows(iLigne).Cells(6).Value = "TLA / A Recharger"
                            End If
                        Case 1S
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 1 Then
                                ListeFS.Rows(iLigne).Cells(6).Value = "TLA / Chargée"
                            Else
                                ListeFS.Rows(iLigne).Cells(6).Value = "TLA / Rechargée"
                            End If
                        Case Else
                            ListeFS.Rows(iLigne).Cells(6).Value = "TLA / To do"
                    End Select
                End If
            Else
                ' The checks run in order of priority: cancelled, then an ARL received (accepted
                ' or refused), then sent, then send requested, then signed. A record flagged both
                ' transmitted and signed therefore shows "Trans. en cours".
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    If rsfse.Fields("SDES_TRAITEMAN").Value Then
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Traitée manuellement"
                    ElseIf rsfse.Fields("SDES_ATRAITERMAN").Value Then
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / A traiter manuellement"
                    Else
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Annulée"
                    End If
                ElseIf rsfse.Fields("SDES_ARL").Value Then
                    If rsfse.Fields("SDES_ACCEPTEE").Value Then
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Transmise"
                    Else
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Refusée"
                    End If
                ElseIf rsfse.Fields("SDES_TRANSMISE").Value Then
                    ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Trans. en cours"
                ElseIf rsfse.Fields("SDES_TRANS_DEMANDEE").Value Then
                    ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Trans. demandée"
                ElseIf rsfse.Fields("SDES_FSE_SIGNEE").Value Then '18/05/2007
                    ' A signed desynchronised record is labelled "Pré-signée" instead of "Signée".
                    If rsfse.Fields("SDES_TYPE_FSE").Value = "D" Then
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Pré-signée"
                    Else
                        ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Signée"
                    End If
                Else
                    ListeFS.Rows(iLigne).Cells(6).Value = EtatFacture & " / Non signée"
                End If
            End If
            iLigne = iLigne + 1
            rsfse.MoveNext()
        End While

        ' Only this last statement runs under On Error Resume Next. An error in the loop above
        ' goes back to the caller. rsfse has been read to its end, so its RecordCount is the
        ' number of rows shown.
        On Error Resume Next
        Text = "Préparation des factures [" & rsfse.RecordCount & " facture(s)] - " & VB6.Format(Now, "dd mmmm yyyy")

    End Sub

    ''' <summary>
    ''' Fills comboPrat with "(Tous)" followed by every practitioner in name order, then pre-selects
    ''' one and starts Timer1.
    ''' </summary>
    Sub LoadPraticien()
        'Chargement de la liste des praticiens

        Dim i As Short

        comboPrat.Items.Clear()
        comboPrat.Items.Add("(Tous)")
        ' If no practitioner below matches, "(Tous)" stays selected.
        comboPrat.SelectedIndex = 0

        i = 0
        Dim request As String
        request = "SELECT nomps, prenomps, idps, noidentnat, noidentfac, cleidentfac  From praticien ORDER BY nomps, prenomps;"

        ' rsPraticien is a shared field. It is opened as a DAO snapshot, which is a read-only
        ' static copy of the query result.
        rsPraticien = bdd.OpenRecordset(request, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        While Not rsPraticien.EOF
            comboPrat.Items.Add(rsPraticien.Fields("nomps").Value _
                                & " " & rsPraticien.Fields("prenomps").Value _
                                & " (" & rsPraticien.Fields("noidentfac").Value & ")")

            ' i is raised before the checks, so it equals the combo index of the item just added,
            ' which is 1 for the first practitioner because "(Tous)" sits at index 0.
            i = i + 1
            ' A nonzero lDefaultPrat takes priority over identtableprat. If more than one record
            ' matches, the last match stays selected.
            If lDefaultPrat <> 0 Then 'Pour le dernier praticien traité
                If (rsPraticien.Fields("idps").Value = lDefaultPrat) Then
                    comboPrat.SelectedIndex = i
                End If
            Else 'Pour le praticien par défaut
                If rsPraticien.Fields("idps").Value = identtableprat Then
                    comboPrat.SelectedIndex = i
                End If
            End If

            rsPraticien.MoveNext()
        End While

        ' bSelectChange is cleared after the selection changes above, and then Timer1 is started.
        bSelectChange = 0
        Timer1.Enabled = True 'Démmarage du chargement du Timer1

    End Sub

End Class
