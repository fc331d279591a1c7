' Handles the invoice-selection side of the SignFSE form: the filter fields and checkboxes,
' loading signed invoices into the TLA simulator, transmission to the caisses, and a weekly news
' panel. Every filter change sets the shared bSelectChange flag (some handlers with -1, which
' equals True), and several also start Timer1; bTrans clears the flag just before LoadFS reloads
' the list. Mouse-downs on checkboxes 2 to 9 are re-packed and forwarded to Ckfs1_MouseDown, so a
' right-click on any of them opens the same preferences dialog. Transmission and news both read
' their settings from the tcecini profile file, and the news check only runs after a send.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class SignFSE
    Inherits System.Windows.Forms.Form
	'pasactualites = true s'il n'y a pas d'actualites a afficher.

	'ajoutés après le passage 2020 (carte CPS V2)

    Private Sub bTLA6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA6.Click
        Dim nbgroupec As Integer
        Dim succesmodule As Integer
        Dim rsassdre As DAO.Recordset
        Dim rsPdT As DAO.Recordset
        Dim rsparam As DAO.Recordset

        Dim fenetreSV As GroupeSV

        ' The GroupeSV form serves only as a holder for the SSV block: each Buffer assignment
        ' below follows a SupprimerChamps call, and Taillebuffer is passed with Buffer to the TLA
        ' call.
        fenetreSV = New GroupeSV

        IdentTLAconnecte = Nothing
        ' rsassdre starts as Nothing, so the close at the end of a row only runs when one of the
        ' branches actually opened it.
        rsassdre = Nothing


        ' An empty FSE table (EOF and BOF both true) leaves nothing to load, so the simulator
        ' prompt is not even shown.
        If rsfse.EOF And rsfse.BOF Then
            Exit Sub
        End If

        ' The simulator has to be in its load mode before any call below; Cancel leaves without
        ' touching the recordsets.
        If MsgBox("Passez le simulateur de TLA en mode 'Chargement FSE TLA' et appuyez sur OK pour continuer...", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Chargement FSE TLA (Simulateur)") <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        ' on se place sur le 1er enregistrement de la table des fse
        rsfse.MoveFirst()

        ' With no practitioner chosen nothing is loaded, but the closing prompt asking to switch
        ' the simulator back to connected mode is still shown.
        If comboPrat.SelectedIndex <= 0 Then
            ' C'est le 1er enregistrement de la combobox des praticiens qui est séléctionné =>
            ' pas de praticien choisi (et c'est le 1er element du tableau formé), on sort

        Else ' un praticien a été choisi....
            ' on se place sur le bon enregistrement de la table des praticiens en prenant en compte l'élement 0 de la combobox comme non significatif
            rsPraticien.MoveFirst()
            ' Combo entry 0 means no practitioner, so entry k maps to record k-1: index 3 moves
            ' two records past the first, landing on the third practitioner.
            rsPraticien.Move(comboPrat.SelectedIndex - 1)

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Grid rows are walked in step with rsfse, which advances once per row at the bottom
            ' of the loop whether or not the row is loaded, so row n is read against the nth
            ' record of rsfse.
            For nbgroupec = 0 To Me.ListeFS.Rows.Count - 1

                ' Only rows whose column 7 reads Oui are loaded; Option Compare Text makes this
                ' comparison case-insensitive.
                If ListeFS.Rows(nbgroupec).Cells(7).Value = "Oui" Then
					' si c'est une fse signée
                    If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then

                        ' recherche de la fse associée
                        rsassdre = accesbd32.base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & CLng(rsfse.Fields("SDES_CODE").Value) & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)

                        ' A signed invoice with an associated DRE needs three rows: its own signed
                        ' block (rsassdre), the associated stockage_des row (rsPdT) and the
                        ' associated signed block (rsparam). For SDES_CODE 120 with associated
                        ' number 121, stock 120 and stock 121 are read, plus stockage_des row 121.
                        rsPdT = accesbd32.base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & CLng(rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value), DAO.RecordsetTypeEnum.dbOpenDynaset)

                        rsparam = accesbd32.base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & CLng(rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value) & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)

                        ' All three must exist; if any is missing the pair is skipped, but rsPdT
                        ' and rsparam are still closed below.
                        If Not rsassdre.EOF And Not rsparam.EOF And Not rsPdT.EOF Then

                            ' on commence la creation du bloc ssv en se positionnant sur la bonne contrainte (la no 0 : zone 0 => numéro de la fonction)
                            ' (on doit toujours avoir un 1ier appel a cette fonction )

                            ' Chargement du Buffer si besoin
                            succesmodule = FISISV_TLA_CommencerZoneEntree()

                            fenetreSV.SupprimerChamps()

                            fenetreSV.Buffer = rsassdre.Fields("SFSE_SSVBLOC").Value
                            ' Both blocks go into one input zone opened by CommencerZoneEntree,
                            ' this invoice's block first and the associated one second, before a
                            ' single ChargerFacturesPdT call.
                            succesmodule = FISISV_TLA_CompleterZoneEntree(fenetreSV.Buffer, fenetreSV.Taillebuffer)

                            fenetreSV.SupprimerChamps()

                            fenetreSV.Buffer = rsparam.Fields("SFSE_SSVBLOC").Value
                            succesmodule = FISISV_TLA_CompleterZoneEntree(fenetreSV.Buffer, fenetreSV.Taillebuffer)

                            ' In this branch the emitter number always comes from the invoice row;
                            ' the single-invoice branch below can substitute the replacement
                            ' identity.
                            succesmodule = FISISV_TLA_ChargerFacturesPdT(G_resVitale, rsfse.Fields("SDES_NO_EMETTEUR").Value)

                            ' Only this last return code reaches TrapSSVError; the codes from the
                            ' zone calls are overwritten before it.
                            TrapSSVError(succesmodule, -1, "")

                            ' Pause after each loaded invoice, using the shared long delay.
                            Wait(tempsattentelongapreslecteur)


                        End If
                        ' rsPdT and rsparam are only opened in this branch, so they are closed
                        ' here rather than after the If.
                        rsPdT.Close()
                        rsPdT = Nothing
                        rsparam.Close()
                        rsparam = Nothing

                    ElseIf (rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0) Or (rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 And NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) = 0) Then
                        ' cas d'une fse ou d'une dre seule
                        ' recherche de la fse associée
                        rsassdre = accesbd32.base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & CLng(rsfse.Fields("SDES_CODE").Value) & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)
                        ' Reached for a type-1 invoice with no associated DRE or a type-2 invoice
                        ' with no associated FSE; a signed row of another shape, such as a type-2
                        ' invoice with an associated FSE and no DRE, is not loaded at all.
                        If Not rsassdre.EOF Then

                            ' on commence la creation du bloc ssv en se positionnant sur la bonne contrainte (la no 0 : zone 0 => numéro de la fonction)
                            ' (on doit toujours avoir un 1ier appel a cette fonction )

                            ' Chargement du Buffer si besoin
                            fenetreSV.SupprimerChamps()

                            ' Here the zone is opened after the buffer is filled, and only this
                            ' one block goes into it.
                            fenetreSV.Buffer = rsassdre.Fields("SFSE_SSVBLOC").Value
                            succesmodule = FISISV_TLA_CommencerZoneEntree()
                            succesmodule = FISISV_TLA_CompleterZoneEntree(fenetreSV.Buffer, fenetreSV.Taillebuffer)

                            ' In replacement mode the replacement's identifier followed by its key
                            ' is sent instead of the invoice's emitter number.
                            If moderemplacement <> 0 Then
                                succesmodule = FISISV_TLA_ChargerFacturesPdT(G_resVitale, identremplacant & cleidentremplacant)
                            Else
                                succesmodule = FISISV_TLA_ChargerFacturesPdT(G_resVitale, rsfse.Fields("SDES_NO_EMETTEUR").Value)
                            End If

                            TrapSSVError(succesmodule, -1, "")

                            Wait(tempsattentelongapreslecteur)
                        End If
                    End If
                    ' Closed and cleared on every signed row, so the next row's test starts from
                    ' Nothing.
                    If Not rsassdre Is Nothing Then
                        rsassdre.Close()
                        rsassdre = Nothing
                    End If
                End If
                rsfse.MoveNext()
            Next

            Me.Cursor = System.Windows.Forms.Cursors.Default

            bSelectChange = True
        End If

        ' The answer to this prompt is not read; OK and Cancel both end the handler.
        MsgBox("Repassez le simulateur de TLA en mode 'Connecté 1.40' et appuyez sur OK pour continuer...", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Chargement FSE TLA (Simulateur)")
    End Sub

    Private Sub bTLA7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA7.Click
        ' The connected-TLA identifier is cleared before TLAmod shows its information.
        IdentTLAconnecte = Nothing
        TLAmod.TLA_AfficherInfo()
    End Sub

    Private Sub bTLA8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTLA8.Click
        ' Reuses the delete button's handler, passing bDelete as sender.
        bDelete_Click(bDelete, New System.EventArgs())
    End Sub

    Private Sub btok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btok.Click
        ' Both save flags are cleared before the form closes.
        tla_sauve = False
        pdt_sauve = False
        Me.Close()
    End Sub
	
	Private Sub bTrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bTrans.Click
		' Timer1 and the button stay off for the whole send, so neither the timer nor a second
		' click runs during it; both are turned back on after the list reload.
		Timer1.Enabled = False
		bTrans.Enabled = False
        ' The connection and transmission only run when EnvoyerFSESelection returns True, but the
        ' list is reloaded either way.
        If EnvoyerFSESelection() Then
            ' on lance la transmission (POUR ENVOYER LES DONNEES AU RESEAU VANS PASSER VIA TCTRANS)
            ' seulement si poste autorisé a transmettre
            ' ce cas peut arriver en réseau pour avoir un poste de consultation.
            Dim lanctrans As Short
            ' posteenvoi defaults to 0 when the key is missing, which makes the station
            ' consultation-only.
            lanctrans = GetPrivateProfileint("ParamEnv", "posteenvoi", 0, donfds.tcecini)

            If lanctrans = 0 Then
                MsgBox("Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille arrivée est assurée par un autre poste du réseau.", MsgBoxStyle.Exclamation, "TransCAM")
            Else
                ' With logfenetre 0 (the default) a waiting form is shown; DoEvents lets it paint
                ' before the blocking connection.
                If GetPrivateProfileint("options", "logfenetre", 0, donfds.tcecini) = 0 Then
                    Formattente.Show()
                    Formattente.Labattente.Text = "TransCAM .... connexion en cours ...."
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                RASconnexion(Me)

                ' The form is hidden during Transmission when the log window is on or news
                ' checking is enabled (aucune not 1); only with both off does it stay visible
                ' while the waiting label is updated.
                If GetPrivateProfileint("options", "logfenetre", 0, donfds.tcecini) = 1 Or GetPrivateProfileint("actualites", "aucune", 0, donfds.tcecini) <> 1 Then
                    Call Me.Hide()
                    ' lanctrans is set to -1 before each Transmission call, replacing the profile
                    ' value read above.
                    lanctrans = -1
                    Transmission(lanctrans, Me)
                    Call Me.Show()
                Else
                    If GetPrivateProfileint("options", "logfenetre", 0, donfds.tcecini) = 0 Then
                        Formattente.Labattente.Text = "TransCAM .... Transmission en cours ...."
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    lanctrans = -1
                    Transmission(lanctrans, Me)
                End If
            End If
        End If


        ' Cleared before LoadFS rebuilds the list, so the reload itself counts as the current
        ' selection.
        bSelectChange = False
        LoadFS()
        Me.ListeFS.ClearSelection()
        Call PositionnerBoutons(False)
        Timer1.Enabled = True
        bTrans.Enabled = True
        ' News are checked only while the profile does not set aucune to 1, which Command1 can
        ' write.
        If GetPrivateProfileint("actualites", "aucune", 0, donfds.tcecini) = 1 Then Exit Sub ' si pas de verif site
        ' dejavu holds the year and week of the last display; both sides are normalised so
        ' one-digit weeks compare correctly. Raw, a stored 202452 against a current 20251 would
        ' skip forever; normalised, 20251 becomes 202501, which is larger, so the news are shown.
        If SemaineNormalisee(GetPrivateProfileint("actualites", "dejavu", 0, donfds.tcecini)) >= SemaineNormalisee(Val(VB6.Format(Now, "yyyyww"))) Then Exit Sub 'pas plus d'une fois par semaine


        ' Chargement des news
        pasactualites = False
        ' pasactualites is reset first and set back to True only in the catch.
        Try
            WebBrowser1.Navigate(New Uri("http://www.actualites.example/" & VB6.Format(Now, "yyyyww") & ".htm"))
        Catch ex As Exception
            ' The frame is hidden only when the exception message is empty; any other exception is
            ' caught and ignored, leaving the frame as it was.
            If ex.Message = "" Then
                Frameactualites.Visible = False
                pasactualites = True
            End If
        End Try
        ' Restores the default cursor that the waiting-form path set; Timer1 and bTrans were
        ' already re-enabled above.
        Timer1.Enabled = True
        bTrans.Enabled = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cDateFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateFSE.TextChanged

        ' -1 equals True in VB, so this is the same flag value the other handlers set.
        bSelectChange = -1
        ' Assigning Text inside TextChanged raises the event again only when the text actually
        ' changes, so this settles once trtdatechange returns its input unchanged.
        cDateFSE.Text = trtdatechange(cDateFSE)
        ' A valid date keeps the system window-text colour (&H80000008); anything else turns red.
        If VB.IsDate(cDateFSE.Text) Then
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            cDateFSE.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
        End If
    End Sub

    Private Sub cDateFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cDateFSE.KeyPress
        ' trtpmdate receives the key event and its result replaces the box text, set late-bound on
        ' the sender since Option Strict is Off.
        eventSender.text = trtpmdate(eventSender, eventArgs)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


    End Sub

    Private Sub ckFS_Click(ByRef Index As Short, ByRef Value As Short)
        ' Has no Handles clause; when called it only shows a fixed error message.
        MsgBox("Erreur CKFS_CLIQK")
    End Sub

    Private Sub ckFS_MouseDown(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
    End Sub

    Private Sub Ckfs1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs1.CheckStateChanged
        ' Checkbox 1 overrides the other eight: while it is checked, 2 to 9 are disabled, and
        ' unchecking it re-enables them all.
        If Ckfs1.Checked Then
            CkFS2.Enabled = False
            CkFS3.Enabled = False
            CkFS4.Enabled = False
            ckFS5.Enabled = False
            Ckfs6.Enabled = False
            CkFS7.Enabled = False
            CkFS8.Enabled = False
            CkFS9.Enabled = False
        Else
            CkFS2.Enabled = True
            CkFS3.Enabled = True
            CkFS4.Enabled = True
            ckFS5.Enabled = True
            Ckfs6.Enabled = True
            CkFS7.Enabled = True
            CkFS8.Enabled = True
            CkFS9.Enabled = True
        End If
        bSelectChange = -1
    End Sub

    Private Sub Ckfs1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs1.MouseDown
        ' MouseButtons values are bit flags (Left &H100000, Right &H200000), so the division gives
        ' 1 for left and 2 for right.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Dim fenprefs As paramSelections

        fenprefs = New paramSelections

        ' Only a right-click opens the preferences; any tab whose caption contains TLA, in any
        ' case, gets FACT_TLA, every other tab FACT_PDT.
        If Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
            If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) Then
                fenprefs.Mode = paramSelections.e_Mode.FACT_TLA
            Else
                fenprefs.Mode = paramSelections.e_Mode.FACT_PDT
            End If
            fenprefs.ShowDialog()

            fenprefs.Dispose()
            fenprefs = Nothing

            ' Both first-init flags are cleared so Initselect rebuilds the selection for both tabs
            ' with the new preferences.
            pdt_premiereinitok = False
            tla_premiereinitok = False


            Initselect()
        End If
        ' After a right-click fenprefs is already Nothing; for other buttons the dialog created
        ' above is disposed here.
        If Not fenprefs Is Nothing Then fenprefs.Dispose()

    End Sub

    Private Sub CkFS2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS2.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        ' Rebuilds a MouseEventArgs from the button number and twip coordinates (Button *
        ' &H100000, twips back to pixels) and forwards it, so a right-click here acts exactly as
        ' on Ckfs1.
        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS3.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS3.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS4.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub CkFS4_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS4.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub ckFS5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS5.CheckStateChanged
        bSelectChange = True

        ' Besides flagging the change, this checkbox also starts Timer1, as the cNoSS and cPatient
        ' text handlers do.
        Timer1.Enabled = True

    End Sub

    Private Sub ckFS5_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckFS5.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub Ckfs6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs6.CheckStateChanged
        bSelectChange = True
    End Sub

    Private Sub Ckfs6_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Ckfs6.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
        Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub

    Private Sub CkFS7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS7.CheckStateChanged
		bSelectChange = True
	End Sub
	
	Private Sub CkFS7_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS7.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
		Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub
	
	Private Sub CkFS8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS8.CheckStateChanged
		bSelectChange = True
	End Sub
	
	Private Sub CkFS8_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS8.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
		Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub
	
	Private Sub CkFS9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS9.CheckStateChanged
		bSelectChange = True
	End Sub
	
	Private Sub CkFS9_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CkFS9.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = eventArgs.X * VB6.TwipsPerPixelX
		Dim Y As Single = eventArgs.Y * VB6.TwipsPerPixelY

        Ckfs1_MouseDown(Ckfs1, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX(X), VB6.TwipsToPixelsY(Y), 0))
    End Sub
	
	Private Sub cNoFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoFSE.TextChanged
		bSelectChange = True
	End Sub
	
	Private Sub cNoFSE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoFSE.KeyPress
        ' Keystrokes go through conv_keyascii, the same routine used by the cNoLot and cNoSS
        ' boxes.
        Call conv_keyascii(eventArgs)
	End Sub
	
	Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
		bSelectChange = True
	End Sub
	
	Private Sub cNoLot_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoLot.KeyPress
        Call conv_keyascii(eventArgs)
	End Sub
	
	Private Sub cNoSS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoSS.TextChanged
		Timer1.Enabled = True
		
		
		
		bSelectChange = True
	End Sub
	
	Private Sub cNoSS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cNoSS.KeyPress
        Call conv_keyascii(eventArgs)
	End Sub
	
	Private Sub comboPrat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboPrat.SelectedIndexChanged
		bSelectChange = True
		' Only when the selected tab's caption contains TLA are the grid selection and button
		' state also reset.
		If InStr(1, Tabstrip1.SelectedTab.Text, "TLA") Then
			' si onglet tla, la RAZ des actes paramétrés n'est pas suffisante
			Me.ListeFS.ClearSelection()
			Call PositionnerBoutons(False)
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim X As Integer
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Check1 stores the current year and week as dejavu, so the check in bTrans_Click
            ' skips the news until the week changes.
            X = WritePrivateProfileString("actualites", "dejavu", VB6.Format(Now, "yyyyww"), donfds.tcecini)
        End If
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Check2 writes aucune=1, which stops the news check entirely and, in bTrans_Click,
            ' keeps the form visible during transmission when the log window is off.
            X = WritePrivateProfileString("actualites", "aucune", "1", donfds.tcecini)
        End If
        Frameactualites.Visible = False
    End Sub
	
	
	Private Sub cPatient_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPatient.TextChanged
		
		
		Timer1.Enabled = True
		
		
		bSelectChange = True
	End Sub
	
	' Ramène un tampon annee+semaine sur six chiffres (semaine sur deux chiffres).
	Private Function SemaineNormalisee(ByVal tampon As Integer) As Integer
		' A five-digit value carries a one-digit week: 20245 becomes 2024 * 100 + 5 = 202405,
		' while six-digit values such as 202412 pass through unchanged.
		If tampon < 100000 Then Return (tampon \ 10) * 100 + (tampon Mod 10)
		Return tampon
	End Function

	Private Sub SignFSE_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
		' Double-clicking the form loads the current week's page directly, without the weekly
		' check or the Try used in bTrans_Click.
		WebBrowser1.Navigate(New Uri("http://www.actualites.example/" & VB6.Format(Now, "yyyyww") & ".htm"))
	End Sub
End Class
