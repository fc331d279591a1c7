' Shows the acknowledgements of receipt held in the ARL table, joined with the batches sent
' (ENVOI_LOT) and the reception records (RECEPTION_ARL), in the listeLot grid, one row per query
' result. Editing any filter control only sets bSelectChange to -1; Timer1_Tick notices the flag,
' rebuilds the grid through LoadLot and then refreshes the buttons through PositionnerBoutons, so
' typing is not slowed by a query per keystroke. The receive and purge buttons call Transmission
' or AutoPurge and then reload at once. Double-clicking a row, or the detail button, opens SignFSE
' on that row's lot number. Window geometry and column widths are read from and written back to
' the tcecini profile file. Option Compare Text makes every string comparison here
' case-insensitive, including the "D"/"T" tests and the "[NR]" check.
Option Compare Text
Imports System.ComponentModel
Imports TransCAM_Library
Imports DAO
Imports Teleservices
Imports TransCAM_Library.accesbd32
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.interface_entree_Transmission
Imports TransCAM_Library.structures_publiques_librairie
Friend Class InBox
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Dirty flag used as a Boolean: -1 (True) means the filters changed and the grid must be
    ''' reloaded on the next timer tick; LoadLot and Timer1_Tick set it back to 0.
    ''' </summary>
    Dim bSelectChange As Short
    ''' <summary>
    ''' Recordset behind the current grid contents; it is kept open between loads and closed just
    ''' before LoadLot opens the next one.
    ''' </summary>
    Dim rsListeLot As Recordset

    Private Sub bDetail_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles bDetail.Click
        ' Reuses the double-click handler on the first selected row, passing column 0, so both
        ' paths open the same detail form; with nothing selected the button does nothing.
        If listeLot.SelectedRows.Count > 0 Then
            listeLot_CellDoubleClick(listeLot, New DataGridViewCellEventArgs(0, listeLot.SelectedRows(0).Index))
        End If
    End Sub

    Private Sub bParamètres_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles bParamètres.Click
        ParamEnv.ShowDialog()
    End Sub

    Private Sub bPurge_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles bPurge.Click
        ' After purging, the flag is raised and the list reloaded immediately rather than waiting
        ' for the timer.
        AutoPurge(3)
        bSelectChange = -1
        LoadLot()
        Dim Dummy As Short
        PositionnerBoutons(Dummy)
    End Sub

    Private Sub bRecevoir_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles bRecevoir.Click
        Dim result As Integer
        Dim bFenêtre As Integer

        ' Only a station with a nonzero posteenvoi entry sends and receives; other stations see
        ' the message below and their list is filled by another station.
        Dim posteenvoi As Integer = GetPrivateProfileInt("ParamEnv", "posteenvoi", 0, tcecini)

        If posteenvoi <> 0 Then

            ' DefaultButton2 makes No the default answer, so pressing Enter does not start a
            ' transmission.
            result = CShort(MsgBox("Voulez-vous commencer maintenant la télétransmission des feuilles de soins et la récupération des accusés de réception ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "TransCAM"))

            If result = MsgBoxResult.Yes Then

                bFenêtre = GetPrivateProfileInt("options", "logfenetre", 0, tcecini)

                ' With logfenetre = 1 the inbox is hidden while Transmission runs and shown again
                ' afterwards; any other value keeps it visible.
                If bFenêtre = 1 Then
                    Me.Hide()
                    Transmission(True)
                    Me.Show()
                Else
                    Transmission(True)
                End If

                ' The reload happens right away, so acknowledgements received by the transmission
                ' appear without waiting for a timer tick.
                bSelectChange = -1
                LoadLot()

                Dim Dummy As Short
                PositionnerBoutons(Dummy)

            End If

        Else
            MsgBox("Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille arrivée est assurée par un autre poste du réseau.", MsgBoxStyle.Exclamation, "TransCAM")
        End If

    End Sub

    Private Sub btok_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btok.Click

        Close()

    End Sub

    Private Sub ckLot_Click(ByRef Index As Short, ByRef Value As Short)

        ' Same dirty-flag pattern as the handlers below: each filter change just marks the list
        ' for reload on the next tick.
        bSelectChange = -1

    End Sub

    Private Sub cklot1_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cklot1.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub cklot2_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cklot2.CheckStateChanged
        bSelectChange = -1
    End Sub

    Private Sub cNoLot_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cNoLot.TextChanged
        bSelectChange = -1
    End Sub

    Private Sub cPrat_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cPrat.TextChanged

        bSelectChange = -1

    End Sub

    Private Sub InBox_GotFocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.GotFocus

        ' These shared flags are set to 0 while the inbox has focus and back to -1 when it loses
        ' focus (see InBox_LostFocus).
        Vitale_declaration.oklirevitale = 0
        Vitale_declaration.oklirecps = 0

    End Sub

    Private Sub InBox_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim Dummy As Short

        ' The form and grid borrow their colours from the running Formsoin instance, so that form
        ' must already exist when the inbox loads.
        BackColor = Formsoin.FormSoin_Instance.Labpres(0).BackColor
        ' Sizes are stored in twips and converted to pixels; without a stored size the designer's
        ' stands.
        Width = ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("inbox", "widthn", ImprimanteUtil._PixelsToTwipsX(Width), tcecini))
        Height = ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("inbox", "heightn", ImprimanteUtil._PixelsToTwipsY(Height), tcecini))
        ' Top and Left default to 0 when no position is stored, placing the window at the screen
        ' origin.
        Top = ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("inbox", "topn", 0, tcecini))
        Left = ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("inbox", "leftn", 0, tcecini))
        listeLot.BackColor = Formsoin.FormSoin_Instance.t1(0).BackColor
        ' Timer interval in milliseconds, 1000 by default; it sets the delay between a filter edit
        ' and the reload.
        Timer1.Interval = GetPrivateProfileInt("inbox", "timer", 1000, tcecini)

        InitSelection()
        ' InitGrid must run before LoadLot, which writes cells by column index 0 to 6 and relies
        ' on those seven columns existing.
        InitGrid()
        bSelectChange = -1
        LoadLot()

        PositionnerBoutons(Dummy)


    End Sub

    Private Sub InBox_LostFocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.LostFocus

        Vitale_declaration.oklirevitale = -1
        Vitale_declaration.oklirecps = -1

    End Sub

    Private Sub InBox_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub InBox_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed

        Dim Result As Integer
        Dim Param As String

        ' Geometry is saved only in the Normal state, so a minimized or maximized window does not
        ' overwrite the stored size and position; widths and heights go out in twips, the unit
        ' InBox_Load reads back.
        If Me.WindowState = FormWindowState.Normal Then
            Param = Trim(Str(ImprimanteUtil._PixelsToTwipsX(Me.Width)))
            Result = declare32.WritePrivateProfileString("inbox", "widthn", Param, tcecini)
            Param = Trim(Str(ImprimanteUtil._PixelsToTwipsY(Me.Height)))
            Result = declare32.WritePrivateProfileString("inbox", "heightn", Param, tcecini)
            Param = Trim(Str(ImprimanteUtil._PixelsToTwipsY(Me.Top)))
            Result = declare32.WritePrivateProfileString("inbox", "topn", Param, tcecini)
            Param = Trim(Str(ImprimanteUtil._PixelsToTwipsX(Me.Left)))
            Result = declare32.WritePrivateProfileString("inbox", "leftn", Param, tcecini)
        End If

        ' Column widths are saved whatever the window state, under col1widthn to col7widthn, the
        ' same keys InitGrid reads.
        Param = Trim(Str((listeLot.Get_Colwidth(0))))
        Result = declare32.WritePrivateProfileString("inbox", "col1widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(1)))
        Result = declare32.WritePrivateProfileString("inbox", "col2widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(2)))
        Result = declare32.WritePrivateProfileString("inbox", "col3widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(3)))
        Result = declare32.WritePrivateProfileString("inbox", "col4widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(4)))
        Result = declare32.WritePrivateProfileString("inbox", "col5widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(5)))
        Result = declare32.WritePrivateProfileString("inbox", "col6widthn", Param, tcecini)
        Param = Trim(Str(listeLot.Get_Colwidth(6)))
        Result = declare32.WritePrivateProfileString("inbox", "col7widthn", Param, tcecini)

    End Sub

    Private Sub InitGrid()

        'UPGRADE_WARNING: Vérifiez la prise en charge de 'On error Resume Next'. Cliquez pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="24CB7D82-A49D-469E-8118-7F122997B20D"'
        On Error Resume Next
        listeLot.Columns.Clear()
        listeLot.Rows.Clear()

        Dim Index As Short = 0
        ' Columns are named Col0 to Col6; their order is the index order LoadLot uses to fill
        ' cells and the order the width keys are saved in.
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "N° Lot")
        Index = 1
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Praticien")
        Index = 2
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Type traitement")
        Index = 3
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Etat")
        Index = 4
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Date réception")
        Index = 5
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Fichier ARL")
        Index = 6
        listeLot.Columns.Add("Col" & Trim(Str(Index)), "Description du traitement")

        ' Each width comes from the profile file, with the value given here used when the key is
        ' absent.
        listeLot.Set_Colwidth(0, GetPrivateProfileInt("inbox", "col1widthn", 34, tcecini))
        listeLot.Set_Colwidth(1, GetPrivateProfileInt("inbox", "col2widthn", 69, tcecini))
        listeLot.Set_Colwidth(2, GetPrivateProfileInt("inbox", "col3widthn", 80, tcecini))
        listeLot.Set_Colwidth(3, GetPrivateProfileInt("inbox", "col4widthn", 89, tcecini))
        listeLot.Set_Colwidth(4, GetPrivateProfileInt("inbox", "col5widthn", 89, tcecini))
        listeLot.Set_Colwidth(5, GetPrivateProfileInt("inbox", "col6widthn", 212, tcecini))
        listeLot.Set_Colwidth(6, GetPrivateProfileInt("inbox", "col7widthn", 578, tcecini))

    End Sub

    Sub InitSelection()

    End Sub

    Sub LoadLot()

        Dim Requete As String
        Dim WhereClause As String
        Dim WhereClauseTmp As String
        Dim iLigne As Short
        Dim TypeLot As String
        Dim iLigneGrille As Integer
        Dim iCol As Short

        WhereClause = ""
        WhereClauseTmp = ""
        iLigneGrille = -1
        iCol = 0
        listeLot.Rows.Clear()

        Requete = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_REGROUP_FIC, " & _
                "ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, ENVOI_LOT.ENV_NOM_PRAT, " & _
                "ENVOI_LOT.ENV_TYPE_FLUX, ARL.ARL_TYPE_CODE_TRAIT, ARL.ARL_CODE_TRAIT, ARL.ARL_LIBELLE_TRAIT, " & _
                "RECEPTION_ARL.REC_CHEMIN_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT " & _
                "FROM (ARL LEFT JOIN ENVOI_LOT ON ARL.ARL_CODE = ENVOI_LOT.ENV_CODE_ARL) " & _
                "LEFT JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = RECEPTION_ARL.REC_CODE "

        ' The two check boxes are combined with OR into one group: both checked shows treated and
        ' untreated entries alike, one checked shows only that kind.
        If cklot1.CheckState = CheckState.Checked Then
            WhereClause = AddWhereClause(WhereClause, "OR", "(ARL_CODE_TRAIT is null)")
        End If
        If cklot2.CheckState = CheckState.Checked Then
            WhereClause = AddWhereClause(WhereClause, "OR", "(ARL_CODE_TRAIT is not null)")
        End If
        ' The OR group is then ANDed with the practitioner and lot-number filters, so they narrow
        ' the list further.
        WhereClause = AddWhereClause(WhereClause, DBNull.Value, DBNull.Value)

        If Len(WhereClause) > 0 Then
            WhereClauseTmp = AddWhereClause(WhereClauseTmp, "AND", WhereClause)
        End If

        If Len(cPrat.Text) > 0 Then
            ' The * wildcard makes this a prefix match on the practitioner name: typing DUP builds
            ' (ENV_NOM_PRAT like 'DUP*').
            WhereClauseTmp = AddWhereClause(WhereClauseTmp, "AND", "(ENV_NOM_PRAT like '" & PrepareForSQL(cPrat.Text) & "*')")
        End If

        If Len(cNoLot.Text) > 0 Then
            ' Val reads leading digits only, so text with no leading number gives 0: "A12" takes
            ' this branch and is matched against ENV_CODE = 0 or the DRE lot number 'A12', while
            ' "12A" gives 12 and takes the numeric branch below.
            If Val(PrepareForSQL(cNoLot.Text)) = 0 Then
                WhereClauseTmp = AddWhereClause(WhereClauseTmp, "AND", "(ENV_CODE = " & Val(PrepareForSQL(cNoLot.Text)) & " OR ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
            Else
                ' A numeric entry is tried as the sending code, as the ARL lot number and,
                ' upper-cased, as the DRE lot number, any of which selects the row.
                WhereClauseTmp = AddWhereClause(WhereClauseTmp, "AND", "(ENV_CODE = " & Val(PrepareForSQL(cNoLot.Text)) & " OR ENV_ARL_NO_LOT = " & Val(PrepareForSQL(cNoLot.Text)) & _
                                                " OR ENV_ARL_NO_LOT_DRE = '" & UCase(PrepareForSQL(cNoLot.Text)) & "')")
            End If
        End If

        WhereClauseTmp = AddWhereClause(WhereClauseTmp, DBNull.Value, DBNull.Value)

        If Len(WhereClauseTmp) > 0 Then Requete = Requete & " WHERE " & WhereClauseTmp
        ' Rows are sorted by sending code so the grid order is stable between reloads.
        Requete = Requete & " ORDER by ENV_CODE"

        If rsListeLot IsNot Nothing Then rsListeLot.Close()
        rsListeLot = base_envoi.OpenRecordset(Requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        iLigne = 1

        Do While (Not (rsListeLot.EOF))

            ' The lot type letter comes from the 24th character of ENV_REGROUP_FIC; only when that
            ' is neither D nor T is ENV_TYPE_FLUX consulted, and failing both the letter is empty.
            Select Case UCase(Mid(NullDonneVide(rsListeLot.Fields("ENV_REGROUP_FIC")), 24, 1))

                Case "D"
                    TypeLot = "D"
                Case "T"
                    TypeLot = "T"
                Case Else

                    If NullDonneVide(rsListeLot.Fields("ENV_TYPE_FLUX")) = "D" Then
                        TypeLot = "D"
                    ElseIf NullDonneVide(rsListeLot.Fields("ENV_TYPE_FLUX")) = "T" Then
                        TypeLot = "T"
                    Else
                        TypeLot = ""
                    End If

            End Select

            listeLot.Rows.Add()
            iLigneGrille = iLigneGrille + 1
            iCol = 0

            ' Column 0 shows code, type letter, a slash and the lot number, preferring
            ' ENV_ARL_NO_LOT and falling back to the DRE lot number: code 57, type D, no ARL
            ' number and DRE lot X1 give "57D/X1". The slash is what the double-click handler
            ' splits on.
            If Not IsDBNull(rsListeLot.Fields("ENV_CODE").Value) Then
                If IsDBNull(rsListeLot.Fields("ENV_ARL_NO_LOT").Value) Then
                    listeLot.Rows(iLigneGrille).Cells(iCol).Value = rsListeLot.Fields("ENV_CODE").Value & TypeLot & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT_DRE"))
                Else
                    listeLot.Rows(iLigneGrille).Cells(iCol).Value = rsListeLot.Fields("ENV_CODE").Value & TypeLot & "/" & NullDonneVide(rsListeLot.Fields("ENV_ARL_NO_LOT"))
                End If
            Else
                ' An ARL with no matching sending record shows "?" here; having no slash, such a
                ' row opens no detail form.
                listeLot.Rows(iLigneGrille).Cells(iCol).Value = "?"
            End If

            listeLot.Rows(iLigneGrille).Cells(iCol).Style.BackColor = Color.LightGray
            iCol = 1
            If Not IsDBNull(rsListeLot.Fields("ENV_NOM_PRAT").Value) Then
                listeLot.Rows(iLigneGrille).Cells(iCol).Value = rsListeLot.Fields("ENV_NOM_PRAT").Value
            Else
                listeLot.Rows(iLigneGrille).Cells(iCol).Value = "[Lot non trouvé]"
            End If

            iCol = 2
            ' A null type code or "999" reads as accepted; any code not listed leaves this cell
            ' empty.
            If IsDBNull(rsListeLot.Fields("ARL_TYPE_CODE_TRAIT").Value) Then
                listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Accepté"
            Else
                Select Case rsListeLot.Fields("ARL_TYPE_CODE_TRAIT").Value
                    Case "1"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Structure lot incorrecte"
                    Case "2"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Contenu lot incorrect"
                    Case "3"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Carte PS en opposition"
                    Case "4"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Agrément du progiciel de santé"
                    Case "999"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Accepté"
                End Select
            End If

            iCol = 3
            ' codes retours lot ayant provoqué un rejet  (evidemment pas un accepté qui ne vient pas avec un code retour)
            ' pour le moment,avec la version actuelle de la CAM, on ne garde sur chaque trame que le plus grave des codes 
            ' retours (CodeRetourLot, leg classé 99).
            ' sous WinCAM, on documente tons les codes retours lot de niveau 99 de la trame 

            If IsDBNull(rsListeLot.Fields("ARL_CODE_TRAIT").Value) Then
                listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Accepté"
            Else
                Select Case rsListeLot.Fields("ARL_CODE_TRAIT").Value
                    Case "1001"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "Structure lot incorrecte"
                    Case "1002"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "1002 (Structure FSE incorrecte)"
                    Case "2001"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "2001 (Certificat lot incorrect)"
                    Case "2002"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "2002 (Contenu lot incorrect)"
                    Case "2003"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "2003 (Enregistrement fin de lot non intègre)"
                    Case "2004"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "2004 (Fin de lot incorrecte)"
                    Case "2501"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "2501 (FSE ou DRE avec chiffrement erroné)"
                    Case "3001"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "3001 (Contenu de FSE incorrect)"
                    Case "3002"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "3002 (CPS en opposition)"
                    Case "4001"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4001 (Agrément logiciel non précisé)"
                    Case "4002"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4002 (Progiciel de santé non agréé)"
                    Case "4003"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4003 (Agrément logiciel périmé)"
                    Case "4004"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4004 (Date de validité du logiciel non atteinte)"
                    Case "4005"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4005 (TLA non homologué)"
                    Case "4006"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4006 (Date de validité du TLA dépassée)"
                    Case "4007"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "4007 (Date de validité du TLA non atteinte)"
                    Case "5001"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "5001 (Lot créé depuis plus de 90 jours)"
                    Case "5002"
                        listeLot.Rows(iLigneGrille).Cells(iCol).Value = "5002 (Lot postdaté de plus de 2 jours)"
                End Select
            End If

            iCol = 4
            ' Null reception fields are shown as empty text through NullDonneVide rather than left
            ' as DBNull.
            listeLot.Rows(iLigneGrille).Cells(iCol).Value = NullDonneVide(rsListeLot.Fields("REC_DATE_RECEPT"))
            iCol = 5
            listeLot.Rows(iLigneGrille).Cells(iCol).Value = NullDonneVide(rsListeLot.Fields("REC_CHEMIN_FICHIER"))
            iCol = 6
            listeLot.Rows(iLigneGrille).Cells(iCol).Value = LCase(NullDonneVide(rsListeLot.Fields("ARL_LIBELLE_TRAIT")))
            rsListeLot.MoveNext()
            iLigne = iLigne + 1

        Loop

        ' The recordset has been read to EOF by now, so RecordCount covers every row shown in the
        ' title.
        Text = "Corbeille arrivée [" & rsListeLot.RecordCount & " accusé(s) de réception]"

        ' Clearing the flag here means a reload triggered by a button does not cause another one
        ' on the next tick.
        bSelectChange = 0

    End Sub

    Sub PositionnerBoutons(ByRef bClickOnListe As Short)

        'UPGRADE_WARNING: Vérifiez la prise en charge de 'On error Resume Next'. Cliquez pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="24CB7D82-A49D-469E-8118-7F122997B20D"'
        On Error Resume Next
        bRecevoir.Enabled = True
        bPurge.Enabled = True
        bParamètres.Enabled = True

        ' With no selection the detail button keeps whatever state it had.
        If listeLot.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        bDetail.Enabled = False

        ' Rows whose first cell reads "[NR]" (case-insensitive under Option Compare Text) cannot
        ' be opened; any other selected row enables the detail button.
        If listeLot.Rows(listeLot.SelectedRows(0).Index).Cells(0).Value = "[NR]" Then
            bDetail.Enabled = False
        Else
            bDetail.Enabled = True
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Timer1.Tick

        Dim Dummy As Short

        ' A nonzero flag (-1) means a filter changed since the last load; the wait cursor covers
        ' the query time.
        If bSelectChange Then
            Cursor = Cursors.WaitCursor
            LoadLot()
            Cursor = Cursors.Default

            PositionnerBoutons(Dummy)

            bSelectChange = 0
        End If

    End Sub

    Function ConvertNoemie(ByRef p As String) As String

        Dim s As String
        Dim sNoemie As String
        Dim cpt As Short
        Dim Ok As Short

        s = ""
        cpt = 0

        sNoemie = Mid(p, cpt, 128)
        cpt = 128
        Do
            Do While Mid(p, cpt, 1) = "0"
                cpt = cpt + 1
                sNoemie = sNoemie & Mid(p, cpt, 127)
            Loop
        Loop Until Ok

        ConvertNoemie = s

    End Function

    Public Sub MajMessageRecup(ByRef p As String, ByRef codereception As Integer)

        Dim rs As Recordset

        ' Appends the text, after a space, to the REC_MESSAGE of the reception record with that
        ' code; if no such record exists nothing is written.
        rs = base_envoi.OpenRecordset("select REC_MESSAGE from RECEPTION_ARL where REC_CODE = " & codereception, RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        If Not rs.EOF Then
            rs.Edit()

            rs.Fields("rec_message").Value = rs.Fields("rec_message").Value & " " & p

            rs.Update()

        End If

        rs.Close()

    End Sub

    Private Sub listeLot_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles listeLot.CellClick

        ' Clicks on the column header report row -1 and are ignored; otherwise the whole row is
        ' selected so SelectedRows, used by PositionnerBoutons and bDetail, reflects the click.
        If e.RowIndex = -1 Then Exit Sub
        listeLot.Rows(e.RowIndex).Selected = True

        Dim Dummy As Short = -1
        PositionnerBoutons(Dummy)

    End Sub

    Private Sub listeLot_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles listeLot.CellDoubleClick

        If e.RowIndex = -1 Then
            Exit Sub
        End If

        'UPGRADE_WARNING: Vérifiez la prise en charge de 'On error Resume Next'. Cliquez pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="24CB7D82-A49D-469E-8118-7F122997B20D"'
        On Error Resume Next
        Dim i As Short
        Dim j As Short

        ' The lot number is the part of column 0 before the first slash, as built by LoadLot:
        ' "57D/X1" yields "57D".
        j = InStr(1, listeLot.Rows(e.RowIndex).Cells(0).Value, "/")

        Call set_parametres_mise_en_forme_fse()

        ' The patient scheme, fund and centre are copied from the main care form into shared
        ' variables before the detail form is created.
        regimePatient = Formsoin.FormSoin_Instance.regime.Text
        caissePatient = Formsoin.FormSoin_Instance.caisse.Text
        centrePatient = Formsoin.FormSoin_Instance.centre.Text

        Dim frmDetail As New SignFSE

        ' Without a slash (the "?" rows) the form created above is disposed without being shown.
        If j >= 1 Then

            Dim strnolot As String = Strings.Left(listeLot.Rows(e.RowIndex).Cells(0).Value, j - 1)

            i = e.RowIndex

            ' The detail form is put in lot-search mode with only the lot number as criterion; the
            ' other search fields are cleared.
            frmDetail.ModeRechercheLot = 1
            frmDetail.cNoLot.Text = strnolot
            frmDetail.cDateFSE.Text = ""
            frmDetail.cNoFSE.Text = ""
            frmDetail.cNoSS.Text = ""
            frmDetail.cPatient.Text = ""
            frmDetail.Ckfs1.Checked = True

            If frmDetail.comboPrat.Items.Count > 0 Then
                frmDetail.comboPrat.SelectedIndex = 0
            End If

            ' The load routine is called explicitly before ShowDialog; Ckfs1 is set both before
            ' and after that call so the dialog opens with it checked.
            frmDetail.SignFSE_Load(sender, e)
            ' Par défaut dans la corbeilleAR, on selectionne la tranche FSE.
            frmDetail.Ckfs1.Checked = True
            frmDetail.ShowDialog()
            frmDetail.Dispose()
            frmDetail = Nothing

        Else
            frmDetail.Dispose()
        End If
    End Sub

    Private Sub listeLot_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles listeLot.CellContentClick

    End Sub

End Class
