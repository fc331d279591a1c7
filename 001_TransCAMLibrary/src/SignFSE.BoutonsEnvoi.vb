' Button handlers for a form that lists stored invoices in the ListeFS grid, one row per record of
' the DAO recordset rsfse, with column 7 holding a "Oui" mark that picks rows for sending or
' loading. Marking handlers only write that column, while the sign, delete, send, transmit and TLA
' handlers act on records and then refresh through LoadFS, ClearSelection and PositionnerBoutons.
' Sending runs in a fixed order: miseAJourTransEnCours, the PIN dialog, flagging the marked
' records as SDES_TRANS_EN_COURS, querying the flagged and signed rows, then EnvoyerFSE. Options
' are read from the ini file named by tcecini, and bSelectChange is shared state these handlers
' set.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.DirectoryServices
Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form
#Region "Code généré par le Concepteur Windows Form "
#End Region


    ''' <summary>
    ''' Shows the acknowledgement for the first selected row, using the numeric code in cell 0; at
    ''' least one row must be selected, and Val turns non-numeric text into 0.
    ''' </summary>
    Private Sub bARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bARL.Click
        visualiserARL(Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value))
    End Sub
    ''' <summary>
    ''' Walks rsfse from its first record while i counts grid rows, so record n is taken to be grid
    ''' row n; any error jumps to erreur, which still resets the selection and buttons.
    ''' </summary>
    Private Sub bAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bAuto.Click
        Dim i As Short
        On Error GoTo erreur
        ' EOF and BOF both true means the recordset is empty, so only the buttons are reset.
        If rsfse.EOF And rsfse.BOF Then
            Call PositionnerBoutons(False)
            Exit Sub
        End If
        rsfse.MoveFirst()
        i = 0
        While Not rsfse.EOF
            ' A record qualifies when it is signed, not transmitted, not requested for
            ' transmission and not cancelled; VB And evaluates every field, not stopping at the
            ' first false test.
            If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 And Not rsfse.Fields("SDES_TRANSMISE").Value And Not rsfse.Fields("SDES_TRANS_DEMANDEE").Value And Not rsfse.Fields("SDES_ANNULEE").Value Then
                If rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G" Then
                    'on est sur une facture signee
                    ListeFS.Rows(i).Cells(7).Value = "Oui"
                    ListeFS.Rows(i).Cells(7).Style.BackColor = System.Drawing.Color.FromName("LightGreen")
                End If
            End If
            rsfse.MoveNext()
            ' i advances for every record, not only qualifying ones, to keep record and grid row
            ' aligned.
            i = i + 1
        End While

        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)

        Exit Sub
erreur:
        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
    End Sub

    ''' <summary>
    ''' Deletes the invoice whose code is in cell 0 of the selected row; errors are logged with that
    ''' code and the form is reset.
    ''' </summary>
    Private Sub bDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bDelete.Click
        Dim num As Integer
        Dim transact As Boolean
        Dim msg As String
        On Error GoTo erreur
        num = Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value)
        ' transact starts False and is read after supprimerFSE returns, to choose which reload
        ' branch runs.
        transact = False
        If mGestionFse.supprimerFSE(num, transact) Then
            If transact Then
                LoadFS()
                Call PositionnerBoutons(True)
            Else
                bSelectChange = False
                LoadFS()
                ListeFS.ClearSelection()
                Call PositionnerBoutons(False)
            End If
        End If

        ' Runs after either branch, so on success the final button state is always the one set
        ' with False.
        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
        Exit Sub
erreur:
        ' If the error happens before num is assigned, the logged code is 0; Trim drops the
        ' leading space Str gives to positive numbers.
        msg = "Erreur durant la suppression d'une facture : " & Trim(Str(num))
        interface_entree_generale_librairie.Log(msg)
        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
    End Sub

    ''' <summary>
    ''' Sends the marked invoices only when the CPS check passes, then reloads the grid from the
    ''' records.
    ''' </summary>
    Private Sub bEnvoi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bEnvoi.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The button and Timer1 are switched back on after the CPSCS_EstOK check, whatever its result.
        bEnvoi.Enabled = False
        Timer1.Enabled = False
        Dim r As Short
        Dim arg_lcListe_6 As String = "options"
        Dim lcListe_7 As String = "debuglog"
        ' The [options] debuglog key, defaulting to 0, enables the progress log only when it
        ' equals exactly 1.
        If GetPrivateProfileint(arg_lcListe_6, lcListe_7, 0, tcecini) = 1 Then
            lcListe_7 = "Vérification de la CPS en cours"
            interface_entree_generale_librairie.Log(lcListe_7)
        End If

        If TLAmod.CPSCS_EstOK() Then
            Dim arg_lcListe_26 As String = "options"
            Dim lcListe_27 As String = "debuglog"
            If GetPrivateProfileint(arg_lcListe_26, lcListe_27, 0, tcecini) = 1 Then
                lcListe_27 = "Appel Envoyerfseselection"
                interface_entree_generale_librairie.Log(lcListe_27)
            End If


            r = EnvoyerFseSelection()

            bSelectChange = False
            Call LoadFS()
            ListeFS.ClearSelection()
            Call PositionnerBoutons(False)
        End If
        Timer1.Enabled = True
        bEnvoi.Enabled = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub bImpARL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bImpARL.Click
        ' An empty recordset skips straight to the label, so nothing is printed.
        If rsfse.EOF And rsfse.BOF Then GoTo pas_de_facture
        ' Builds the search criterion from cell 0, e.g. "42" gives "SDES_CODE = 42", and prints
        ' the record found.
        rsfse.FindFirst("SDES_CODE = " & Format$(Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value), "0"))
        ImprimerARL(rsfse.Fields("SDES_CODE").Value)
pas_de_facture:
    End Sub

    ''' <summary>
    ''' Unmarks every row by blanking column 7 and greying its cell; records are not touched.
    ''' </summary>
    Private Sub bRien_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bRien.Click
        Dim i As Short
        For i = 0 To ListeFS.Rows.Count - 1
            ListeFS.Rows(i).Cells(7).Value = ""
            ListeFS.Rows(i).Cells(7).Style.BackColor = System.Drawing.Color.LightGray
        Next i

        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
    End Sub
    Private Sub bSigner_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bSigner.Click
        Me.Cursor = Cursors.WaitCursor
        ' Signs only the selected invoice; on success bSelectChange gets -1, which is the VB value
        ' of True.
        If mGestionFse.SignerFSEUnique(Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value), True) = True Then
            bSelectChange = -1
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub bTLA1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA1.Click
        Dim ListeFSE_Tla As List(Of Integer)
        Dim j As Short
        ' getListeFseTLA_Auto returns grid row indices, and each one is marked "Oui" in green, so
        ' every index must be a valid row of ListeFS.
        ListeFSE_Tla = getListeFseTLA_Auto()
        If ListeFSE_Tla.Count > 0 Then
            For j = 0 To ListeFSE_Tla.Count - 1
                ListeFS.Rows(ListeFSE_Tla.Item(j)).Cells(7).Value = "Oui"
                ListeFS.Rows(ListeFSE_Tla.Item(j)).Cells(7).Style.BackColor = System.Drawing.Color.LightGreen
            Next
            ListeFS.ClearSelection()

        End If
        Call PositionnerBoutons(False)
    End Sub

    Private Sub bTLA2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA2.Click
        ' Same effect as the unmark button: clears every mark in column 7.
        Call bRien_Click(bRien, New System.EventArgs())
    End Sub

    Private Sub bTLA3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA3.Click
        ' Disables the TLA buttons first; their later state is left to PositionnerBoutons.
        bTLA1.Enabled = False
        bTLA2.Enabled = False
        bTLA3.Enabled = False
        bTLA5.Enabled = False
        bTLA7.Enabled = False
        ' Index 0 of comboPrat counts as no practitioner chosen; the index minus one is passed on,
        ' so combo entry 1 maps to practitioner 0.
        If comboPrat.SelectedIndex > 0 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Only when retour_de_visite reports success is the grid reloaded from the records.
            If TLAmod.retour_de_visite(comboPrat.SelectedIndex - 1, Microsoft.VisualBasic.Compatibility.VB6.GetItemString(comboPrat, comboPrat.SelectedIndex), regimePatient, caissePatient, centrePatient) Then
                bSelectChange = False
                Call LoadFS()
                ListeFS.ClearSelection()
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        Call PositionnerBoutons(False)
    End Sub

    Private Sub bTLA4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA4.Click
        ' Disables the two loading buttons and lets DoEvents repaint them; this handler never
        ' enables them again.
        bTLA4.Enabled = False
        bTLA6.Enabled = False
        Application.DoEvents()
        ' Rewinds rsfse so chargerLesFacturesTLA reads it from the first record.
        rsfse.MoveFirst()
        If comboPrat.SelectedIndex > 0 Then
            Dim LignesCochees As List(Of Boolean)
            LignesCochees = New List(Of Boolean)
            ' The loop starts at row 0, so entry k of LignesCochees describes grid row k.
            For i As Integer = 0 To ListeFS.Rows.Count - 1
                If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
                    LignesCochees.Add(True)
                Else
                    LignesCochees.Add(False)
                End If

            Next
            ' Passes the practitioner ident found from the combo index minus one, plus one Boolean
            ' per grid row, true where column 7 holds "Oui".
            TLAmod.chargerLesFacturesTLA(rsfse, getIdentPraticien(comboPrat.SelectedIndex - 1), LignesCochees)
            bSelectChange = True
        End If 'Sélection vide
    End Sub

    Private Sub bTLA5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA5.Click
        bTLA1.Enabled = False
        bTLA2.Enabled = False
        bTLA3.Enabled = False
        bTLA5.Enabled = False
        bTLA7.Enabled = False
        If comboPrat.SelectedIndex > 0 Then
            ' Reloads the grid and resets the cursor only when decharger_beneficiaires succeeds;
            ' the buttons are reset either way.
            If TLAmod.decharger_beneficiaires(comboPrat.SelectedIndex - 1) Then
                bSelectChange = False
                Call LoadFS()
                ListeFS.ClearSelection()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
        Call PositionnerBoutons(False)

    End Sub

    Private Sub bTLA6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA6.Click
        Dim i As Integer
        ' Works only on a non-empty recordset; choosing Cancel in the first prompt leaves the
        ' records unchanged.
        If Not (rsfse.EOF And rsfse.BOF) Then

            If MsgBox("Passez le simulateur de TLA en mode 'Chargement FSE TLA'" & _
                      " et appuyez sur OK pour continuer...", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, _
                      "Chargement FSE TLA (Simulateur)") = MsgBoxResult.Ok Then
                rsfse.MoveFirst()
                If comboPrat.SelectedIndex > 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim LignesCochees As List(Of Boolean)
                    LignesCochees = New List(Of Boolean)
                    ' Builds the per-row mark list exactly as the load button does, entry k
                    ' matching grid row k.
                    For i = 0 To ListeFS.Rows.Count - 1
                        If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
                            LignesCochees.Add(True)
                        Else
                            LignesCochees.Add(False)
                        End If

                    Next
                    TLAmod.chargerDansSimulateurTLA(rsfse, LignesCochees)
                    Me.Cursor = Cursors.Default
                    bSelectChange = True
                End If 'Sélection vide

                'retrait du simulateur
                MsgBox("Repassez le simulateur de TLA en mode 'Connecté 1.40'" & _
                      " et appuyez sur OK pour continuer...", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, _
                      "Chargement FSE TLA (Simulateur)")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the info dialog only when TLA_AfficherInfo returns a non-empty string.
    ''' </summary>
    Private Sub bTLA7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA7.Click
        Dim TLAinfo As String
        TLAinfo = TLAmod.TLA_AfficherInfo()
        If TLAinfo.Length > 0 Then
            Dim f = New frmInfo()
            f.Text = "Informations sur le TLA connecté"
            f.Texte.Text = TLAinfo
            f.ShowDialog()
        End If

    End Sub
    Private Sub bTLA8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA8.Click
        ' Runs the delete handler, so both buttons share one deletion path.
        bDelete_Click(bDelete, New System.EventArgs())
    End Sub

    Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
        ' Both flags are reset before the form closes.
        tla_sauve = False
        pdt_sauve = False
        Me.Close()
    End Sub
    Sub test_nettoyage()
    End Sub
    ''' <summary>
    ''' Flags as SDES_TRANS_EN_COURS each record whose grid row is marked "Oui", provided it is
    ''' signed and its type is E, I, S or G; it makes no check on the transmitted or cancelled
    ''' fields.
    ''' </summary>
    Sub preparation_factures_selectionnees()
        Dim i As Short
        rsfse.MoveFirst()
        Dim arg_lcListe_4 As String = "options"
        Dim lcListe_5 As String = "debuglog"
        If GetPrivateProfileint(arg_lcListe_4, lcListe_5, 0, tcecini) = 1 Then
            lcListe_5 = "Envoyerfseselection : préparation des fse sélectionnées"
            Log(lcListe_5)
        End If
        For i = 0 To ListeFS.Rows.Count - 1
            If ListeFS.Rows(i).Cells(7).Value = "Oui" Then
                ' Locates the record by the row's code, e.g. cell "15" gives the criterion
                ' "SDES_CODE=15".
                rsfse.FindFirst("SDES_CODE=" & CStr(Val(ListeFS.Rows(i).Cells(0).Value)))
                If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 _
                    And (rsfse.Fields("SDES_TYPE_FSE").Value = "E" _
                    Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" _
                    Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" _
                    Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") Then
                    rsfse.Edit()
                    rsfse.Fields("SDES_TRANS_EN_COURS").Value = True
                    rsfse.Update(1)
                End If
                ' Rewinds the recordset after each marked row, so every search starts from the
                ' first record.
                rsfse.MoveFirst()
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns True only when EnvoyerFSE succeeds; a PIN dialog that leaves Chr(0), or any
    ''' exception before the query opens, returns False.
    ''' </summary>
    Function EnvoyerFseSelection() As Boolean
        Dim rs As DAO.Recordset
        Dim lcerreur As String
        ' The current timeout is saved here so every exit path can restore it.
        Dim ancienTimeout As Integer = bdd.QueryTimeout
        EnvoyerFseSelection = False

        lcerreur = ""

        Try
            ' lcerreur records the last step reached, so the error log names where the failure
            ' happened.
            lcerreur = "Début Envoyerfseselection"
            ' Sets a 600-second query timeout on the database for the batch queries that follow;
            ' the previous timeout is put back on every way out.
            bdd.QueryTimeout = 600
            lcerreur = "Envoyerfseselection : AVANT UPDATE TRANS EN COURS, apres set querytimeout"
            mGestionFse.miseAJourTransEnCours()
            lcerreur = "AVANT CODE PIN 2"
            Dim fc As New fcodepinFSE
            fc.ShowDialog()
            ' Exits after miseAJourTransEnCours has already run but before any record is flagged
            ' by preparation_factures_selectionnees.
            If codepinFSE = Chr(0) Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                bdd.QueryTimeout = ancienTimeout
                Exit Function
            End If
            lcerreur = "APRES CODE PIN AVANT FORMATTENTE"
            interface_librairie.montrerMessageAttente(True)
            interface_librairie.afficherMessageAttente("Préparation des factures")
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            lcerreur = "Envoyerfseselection : fin demande du code pin"

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Must run before the query, which keeps only records flagged SDES_TRANS_EN_COURS.
            preparation_factures_selectionnees()
            lcerreur = "Envoyerfseselection : fin selection envoi lot selection stockage"
            Dim str_rsstock As String
            ' Keeps unlotted (SDES_NO_LOT = 0) flagged rows; the filter on SFSE_SIGNEE passes only
            ' rows with a matching signed stockage_FSE row, ordered by SDES_REGROUP_LOT,
            ' SDES_ANCIEN_NO_LOT, then code.
            str_rsstock = "SELECT DISTINCTROW * FROM stockage_DES LEFT JOIN stockage_FSE ON stockage_DES.SDES_CODE = stockage_FSE.SFSE_CODE_STOCK Where (((stockage_DES.SDES_NO_LOT) = 0) And ((stockage_DES.SDES_TRANS_EN_COURS) = Yes) And ((stockage_FSE.SFSE_SIGNEE) = Yes)) ORDER BY stockage_DES.SDES_REGROUP_LOT, SDES_ANCIEN_NO_LOT, stockage_DES.SDES_CODE;"
            rs = bdd.OpenRecordset(str_rsstock, DAO.RecordsetTypeEnum.dbOpenDynaset)
            test_nettoyage()
            lcerreur = "Envoyerfseselection : fin selection stockage"
            lcerreur = "Envoyerfseselection : demande du code pin"

        Catch ex As Exception
            Dim sException As String
            ' Includes the inner exception's message when there is one, before the stack trace.
            If ex.InnerException Is Nothing Then
                sException = ex.Message & " " & ex.StackTrace
            Else
                sException = ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
            End If
            interface_librairie.montrerMessageAttente(False)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Log("Erreur EnvoyerfseSelection : " & lcerreur & "   " & sException)
            bdd.QueryTimeout = ancienTimeout
            Exit Function
        End Try


        ' EnvoyerFSE runs outside the Try, so its exceptions are not caught or logged here.
        Dim envoicorrect As Boolean = EnvoyerFSE(rs)
        bdd.QueryTimeout = ancienTimeout
        interface_librairie.montrerMessageAttente(False)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        EnvoyerFseSelection = envoicorrect
    End Function

    Private Sub bTrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTrans.Click
        ' Timer and button stay off until the end, whatever the send result.
        Timer1.Enabled = False
        bTrans.Enabled = False


        ' Connection and transmission happen only when the send step returns True; the grid is
        ' reloaded in every case.
        If EnvoyerFseSelection() Then
            Dim arg_lcListe_38 As String = "ParamEnv"
            Dim lcListe_39 As String = "posteenvoi"
            ' A [ParamEnv] posteenvoi of 0 means this station does not transmit, and the user is
            ' told so.
            If GetPrivateProfileint(arg_lcListe_38, lcListe_39, 0, tcecini) <> 0 Then

                lcListe_39 = "options"
                Dim arg_lcListe_46 As String = "logfenetre"
                ' The waiting message is shown only when [options] logfenetre is 0.
                If GetPrivateProfileint(lcListe_39, arg_lcListe_46, 0, tcecini) = 0 Then
                    interface_librairie.montrerMessageAttente(True)
                    interface_librairie.afficherMessageAttente("connexion en cours")
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                Transmit.RASconnexion(Timerconnexion)
                lcListe_39 = "options"
                arg_lcListe_46 = "logfenetre"
                ' The form is hidden during Transmission when logfenetre is 1 or news is not
                ' disabled, and shown again afterwards.
                If GetPrivateProfileint(lcListe_39, arg_lcListe_46, 0, tcecini) = 1 Or Not (GetPrivateProfileint("actualites", "aucune", 0, tcecini) = 1) Then

                    Dim r As Short
                    Me.Hide()

                    r = -1
                    Transmit.Transmission(r)
                    Me.Show()
                Else

                    arg_lcListe_46 = "options"
                    Dim arg_lcListe_50 As String = "logfenetre"
                    If GetPrivateProfileint(arg_lcListe_46, arg_lcListe_50, 0, tcecini) = 0 Then
                        interface_librairie.afficherMessageAttente("Transmission en cours")
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    Dim r As Short
                    r = -1
                    Transmit.Transmission(r)
                End If
            Else

                MsgBox("Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille arrivée est assurée par un autre poste du réseau.", MsgBoxStyle.Exclamation, "TransCAM")
            End If
        End If

        ' Reloads the grid whether or not anything was sent.
        bSelectChange = False
        Call LoadFS()
        ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
        If Not (GetPrivateProfileint("actualites", "aucune", 0, tcecini) = 1) Then

            ' The news page opens only when [actualites] dejavu is below the current year-week
            ' value, formatted with "yyyyww"; both are compared with the week on two digits.
            If Not (SemaineNormalisee(GetPrivateProfileint("actualites", "dejavu", 0, tcecini)) >= SemaineNormalisee(VB.Val(Microsoft.VisualBasic.Compatibility.VB6.Format(Now, "yyyyww")))) Then
                ' pasactualites is cleared before navigation and set again only if navigation
                ' throws with an empty message.
                pasactualites = False

                Try
                    WebBrowser1.Navigate(New System.Uri("http://www.actualites.example/" & Microsoft.VisualBasic.Compatibility.VB6.Format(Now, "yyyyww") & ".htm"))
                Catch ex As Exception
                    If ex.Message = "" Then
                        Frameactualites.Visible = False
                        pasactualites = True
                    End If
                End Try
            End If
        End If
        ' Timer and button come back on whatever happened above.
        Timer1.Enabled = True

        bTrans.Enabled = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub cDateFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateFSE.TextChanged
        ' Any edit sets bSelectChange, and the text is replaced by what trtdatechange returns.
        bSelectChange = True
        cDateFSE.Text = trtdatechange(cDateFSE)
        ' A valid date shows in the OLE system colour &H80000008; otherwise &HFF&, which FromOle
        ' reads in BGR order as pure red.
        If IsDate(cDateFSE.Text) Then
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
        End If
    End Sub
End Class
