Option Compare Text
Option Strict Off
Option Explicit On

Imports Teleservices

Partial Friend Class frmdetailCCAM
    ''' <summary>
    ''' The CCAM line whose act the context menu (ContextMenuCCAM) was opened on.
    ''' </summary>
    Private indexMenuCCAM As Short

    ' The CCAM line fields: arrow and page keys move between the lines, "+" or a click opens the
    ' choice list of the field, leaving the field closes it, and a change is copied into the work
    ' line, as for the line fields handled in the other pieces.

    Private Sub act_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles act.TextChanged
        Dim Index As Short = act.GetIndex(eventSender)
        DETCCAM_MAJwork(Index, indexWork + Index, False, False)
    End Sub

    Private Sub act_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles act.Click
        Dim Index As Short = act.GetIndex(eventSender)
        ' The list is built from the line's act code and activity, and is attached to this field;
        ' the last argument is False here, as for qdccam, and True only for caccam.
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, act(Index), Index, False)
    End Sub

    Private Sub act_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles act.KeyDown
        ' The whole control array goes to DETCCAM_Deplacement with the row, so the arrow and page
        ' keys move within the same column.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = act.GetIndex(eventSender)
        DETCCAM_Deplacement(act, Index, KeyCode)
    End Sub

    Private Sub act_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles act.KeyPress
        Dim Index As Short = act.GetIndex(eventSender)
        ' Passing the field and its row lets a "+" open the list on that field, and lets other
        ' keys through, upper-cased.
        ouvrirListeSurPlus(eventArgs, act(Index), Index)
    End Sub

    Private Sub act_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles act.Leave
        ' Leaving any list-driven field closes the choice list, so a list never stays open for a
        ' field that no longer has the focus.
        DET_CacherListeChoix()
    End Sub

    Private Sub caccam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caccam.TextChanged
        Dim Index As Short = caccam.GetIndex(eventSender)
        ' Unlike act, qdccam and brccam, a change here calls DETCCAM_MAJwork with True as its
        ' third argument.
        DETCCAM_MAJwork(Index, indexWork + Index, True, False)
    End Sub

    Private Sub caccam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caccam.Click
        Dim Index As Short = caccam.GetIndex(eventSender)
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, caccam(Index), Index, True)
    End Sub

    Private Sub caccam_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caccam.Enter
        Dim Index As Short = caccam.GetIndex(eventSender)
        ' The whole text is selected on entry, so typing replaces the value instead of appending
        ' to it.
        caccam(Index).SelectionStart = 0
        caccam(Index).SelectionLength = Len(caccam(Index).Text)
    End Sub

    Private Sub caccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles caccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = caccam.GetIndex(eventSender)
        DETCCAM_Deplacement(caccam, Index, KeyCode)
    End Sub

    Private Sub caccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles caccam.KeyPress
        Dim Index As Short = caccam.GetIndex(eventSender)
        ouvrirListeSurPlus(eventArgs, caccam(Index), Index)
    End Sub

    Private Sub caccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles caccam.Leave
        DET_CacherListeChoix()
    End Sub

    Private Sub qdccam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles qdccam.TextChanged
        Dim Index As Short = qdccam.GetIndex(eventSender)
        DETCCAM_MAJwork(Index, indexWork + Index, False, False)
    End Sub

    Private Sub qdccam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles qdccam.Click
        Dim Index As Short = qdccam.GetIndex(eventSender)
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, qdccam(Index), Index, False)
    End Sub

    Private Sub qdccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles qdccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = qdccam.GetIndex(eventSender)
        DETCCAM_Deplacement(qdccam, Index, KeyCode)
    End Sub

    Private Sub qdccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles qdccam.KeyPress
        Dim Index As Short = qdccam.GetIndex(eventSender)
        ouvrirListeSurPlus(eventArgs, qdccam(Index), Index)
    End Sub

    Private Sub qdccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles qdccam.Leave
        DET_CacherListeChoix()
    End Sub

    Private Sub brccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles brccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = brccam.GetIndex(eventSender)
        DETCCAM_Deplacement(brccam, Index, KeyCode)
    End Sub

    Private Sub brccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles brccam.KeyPress
        conv_keyascii(eventArgs)
    End Sub

    Private Sub brccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles brccam.Leave
        Dim Index As Short = brccam.GetIndex(eventSender)
        ' The base is recalculated from the text of this field (recalculWork reads brccam).
        If brccam(Index).Text <> "" And Not IsNumeric(brccam(Index).Text) Then
            ' Text that IsNumeric rejects goes through MontantPoint2Virgule and CDbl, and is
            ' rewritten with two decimals ("0.00" uses the current culture's separator); empty
            ' text is left as it is.
            brccam(Index).Text = CDbl(interface_entree_generale_librairie.MontantPoint2Virgule(brccam(Index).Text)).ToString("0.00")
        End If
        ' The base is copied into the work line only on leaving, not on each keystroke as the
        ' other line fields are.
        DETCCAM_MAJwork(Index, indexWork + Index, False, False)
    End Sub

    ' The act code of the line.

    Private Sub ccam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ccam.TextChanged
        Dim Index As Short = ccam.GetIndex(eventSender)
        ' The list of the line's other fields depends on its act, so it is closed when the act
        ' changes.
        If Not encourschargementliste Then DET_CacherListeChoix()
        ' The tooltip repeats the whole code, so it can still be read when the box is narrower
        ' than the text.
        ToolTip1.SetToolTip(ccam(Index), ccam(Index).Text)
    End Sub

    Private Sub ccam_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ccam.Enter
        Dim Index As Short = ccam.GetIndex(eventSender)
        ccam(Index).SelectionStart = 0
        ccam(Index).SelectionLength = Len(ccam(Index).Text)
    End Sub

    Private Sub ccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = ccam.GetIndex(eventSender)
        DETCCAM_Deplacement(ccam, Index, KeyCode)
    End Sub

    Private Sub ccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ccam.KeyPress
        ' Act codes are upper case.
        eventArgs.KeyChar = UCase(eventArgs.KeyChar)
    End Sub

    Private Sub ccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ccam.Leave
        ' indexW is the work line behind the row. The add row is tested first, because it has no
        ' work line yet.
        Dim Index As Short = ccam.GetIndex(eventSender)
        Dim indexW As Integer = indexWork + Index
        ' A code typed on the add row becomes a new line, priced from the reference as an act
        ' added from the search list is.
        If Index = indexAjoutCCAM Then
            ' The add row shows LIB_AJOUT when it is empty, so leaving it untouched, or blank,
            ' adds nothing.
            Dim code As String = UCase(Trim(ccam(Index).Text))
            If code = "" Or code = UCase(LIB_AJOUT) Then Exit Sub
            ' The code is checked against the reference at the date of the first prestation,
            ' datprest(0).
            If Not interface_entree_CCAM.CCAM_ActeExiste(CDate(datprest(0).Text), code) Then
                MsgBox("L'acte '" & code & "' n'existe pas dans le référentiel CCAM.", MsgBoxStyle.Exclamation, "TransCAM")
                ' An unknown code puts the placeholder back, so the add row stays free for the
                ' next entry.
                ccam(Index).Text = LIB_AJOUT
                Exit Sub
            End If
            ' The add call gets the amount from CCAM_RecupMontant for the default activity and
            ' phase at the first prestation date, together with the CASAME box of the care sheet
            ' and Option2.
            set_parametres_calcul_base_taux_remb()
            If interface_entree_vitale.DETCCAM_AjouterPrestationManuel(Index, datprest(0).Text, Formsoin.FormSoin_Instance.CASAME.CheckState = System.Windows.Forms.CheckState.Checked, Option2.Checked, code, interface_entree_CCAM.CCAM_RecupMontant(code, Defaut_Activite, Defaut_Phase, CDate(datprest(0).Text), False), Defaut_Activite, Defaut_Phase, False) Then
                ' The scrollbar and the rows are redrawn from indexWork only when the add call
                ' returns True.
                DETCCAM_AfficherScrollbar()
                DETCCAM_AffichageDetail(indexWork)
            End If
            ' The add row never reaches the existing-line path below.
            Exit Sub
        End If
        ' Rows past the last work line are empty rows, and there is nothing to update for them.
        If indexW > wmaxLignCCAM Then Exit Sub
        ' Under Option Compare Text this comparison ignores case, so retyping "abcd" over a stored
        ' "ABCD" counts as no change and nothing is recalculated.
        If Trim(ccam(Index).Text) = Trim(TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wacteCCAM) Then Exit Sub
        ' A code that is not in the reference gets its message and the line keeps its act.
        If Trim(ccam(Index).Text) <> "" And Not interface_entree_CCAM.CCAM_ActeExiste(CDate(datprest(0).Text), Trim(ccam(Index).Text)) Then
            MsgBox("L'acte '" & Trim(ccam(Index).Text) & "' n'existe pas dans le référentiel CCAM.", MsgBoxStyle.Exclamation, "TransCAM")
            ' The stored act goes back into the field, so the display and the work line agree
            ' again.
            ccam(Index).Text = TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wacteCCAM
            Exit Sub
        End If
        ' The act is stored trimmed and upper-cased before DETCCAM_MAJwork recalculates the line
        ' with True as its third argument.
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wacteCCAM = UCase(Trim(ccam(Index).Text))
        DETCCAM_MAJwork(Index, indexW, True, False)
    End Sub

    Private Sub ccam_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ccam.MouseDown
        Dim Index As Short = ccam.GetIndex(eventSender)
        ' A right click on an act opens the act menu (delete it, show its detail).
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right And Trim(ccam(Index).Text) <> "" Then
            indexMenuCCAM = Index
            ContextMenuCCAM.Show(ccam(Index), eventArgs.Location)
        End If
    End Sub

    Private Sub CCAM_mnuActe_AffichageDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCAM_mnuActe_AffichageDetail.Click
        ' The detail is shown only when initialiserCCAM succeeds; the reference is then indexed
        ' before the dialog is built.
        If interface_entree_CCAM.initialiserCCAM() Then
            interface_entree_CCAM.indexerCCAM(False, False)
            Dim detailacte As New CCAMdetail
            detailacte.CCAM_TcsoinIni = structures_publiques_generales.tcecini
            ' The dialog opens on the row taken from the menu, with that row's activity and phase
            ' as defaults, and with modifications turned off.
            detailacte.CCAM_CodeActe = Trim(ccam(indexMenuCCAM).Text)
            detailacte.CCAM_bAvecModification = False
            detailacte.CCAM_DefautCodeActivite = act(indexMenuCCAM).Text
            detailacte.CCAM_DefautCodePhase = ph(indexMenuCCAM).Text
            detailacte.CCAM_DefautNoCaisseExecutant = Interface_entree_cps.getCaisseExecutant()
            detailacte.CCAM_DateReference = CDate(datprest(0).Text)
            ' ShowDialog is modal, so nothing on this form moves on until the detail window is
            ' closed.
            detailacte.ShowDialog()
            detailacte = Nothing
        End If
    End Sub

    Private Sub CCAM_mnuActe_SupprimerActe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCAM_mnuActe_SupprimerActe.Click
        ' The row stored when the menu was opened gives the work line; a row past the last line
        ' deletes nothing.
        Dim indexW As Integer = indexWork + indexMenuCCAM
        If indexW > wmaxLignCCAM Then Exit Sub
        If MsgBox("Supprimer l'acte " & Trim(ccam(indexMenuCCAM).Text) & " de la facture ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "TransCAM") <> MsgBoxResult.Yes Then Exit Sub
        ' The following work lines move up one place.
        For i As Integer = indexW To wmaxLignCCAM - 1
            TransCAM_Library.Strfse.facfse.wprestCCAM(i) = TransCAM_Library.Strfse.facfse.wprestCCAM(i + 1)
        Next i
        wmaxLignCCAM = wmaxLignCCAM - 1
        ' When the first shown line falls past the new end, the view steps back one line:
        ' indexWork = 5 with 5 lines becomes 4. This step never takes indexWork below 1.
        If indexWork > 1 And indexWork > wmaxLignCCAM Then indexWork = indexWork - 1
        DETCCAM_AfficherScrollbar()
        DETCCAM_AffichageDetail(indexWork)
        ' The remaining lines are recalculated from the first shown row, and only when at least
        ' one line is left.
        If wmaxLignCCAM > 0 Then DETCCAM_MAJwork(0, indexWork, True, False)
    End Sub

    ''' <summary>
    ''' Only the arrow and page navigation is handled for epccam here, as for just1, mod1 to mod4,
    ''' ph and SC below.
    ''' </summary>
    Private Sub epccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles epccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = epccam.GetIndex(eventSender)
        DETCCAM_Deplacement(epccam, Index, KeyCode)
    End Sub

    Private Sub just1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles just1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = just1.GetIndex(eventSender)
        DETCCAM_Deplacement(just1, Index, KeyCode)
    End Sub

    Private Sub mod1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mod1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = mod1.GetIndex(eventSender)
        DETCCAM_Deplacement(mod1, Index, KeyCode)
    End Sub

    Private Sub mod2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mod2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = mod2.GetIndex(eventSender)
        DETCCAM_Deplacement(mod2, Index, KeyCode)
    End Sub

    Private Sub mod3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mod3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = mod3.GetIndex(eventSender)
        DETCCAM_Deplacement(mod3, Index, KeyCode)
    End Sub

    Private Sub mod4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mod4.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = mod4.GetIndex(eventSender)
        DETCCAM_Deplacement(mod4, Index, KeyCode)
    End Sub

    Private Sub ph_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ph.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = ph.GetIndex(eventSender)
        DETCCAM_Deplacement(ph, Index, KeyCode)
    End Sub

    Private Sub SC_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SC.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Index As Short = SC.GetIndex(eventSender)
        DETCCAM_Deplacement(SC, Index, KeyCode)
    End Sub

    ''' <summary>
    ''' "+" (after upper-casing) opens the choice list of the field and is not typed.
    ''' </summary>
    Private Sub ouvrirListeSurPlus(ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs, ByVal c As System.Windows.Forms.TextBox, ByVal Index As Short)
        ' The key is upper-cased before it is compared with PLUS.
        Dim KeyAscii As Short = Asc(UCase(eventArgs.KeyChar))
        If KeyAscii = PLUS Then
            ' The list is opened on the field that got the key, for the act and activity of its
            ' row.
            DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, c, Index, False)
            KeyAscii = 0
        End If
        ' KeyChar is written back in every case, so any other key reaches the field upper-cased.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            ' A zeroed key is marked Handled, so the "+" itself is never typed.
            eventArgs.Handled = True
        End If
    End Sub

    ' The NGAP line fields.

    Private Sub baseremb_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles baseremb.TextChanged
        Dim Index As Short = baseremb.GetIndex(eventSender)
        ' While the detail is being loaded, the tooltip is not updated.
        If enchargementdetail Then Exit Sub
        ToolTip1.SetToolTip(baseremb(Index), baseremb(Index).Text)
    End Sub

    Private Sub comp_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comp.TextChanged
        Dim Index As Short = comp.GetIndex(eventSender)
        If enchargementdetail Then Exit Sub
        ' A complement chosen in the list (List2) closes it.
        List2.Visible = False
        ' NGAP rows are offset by one from detpremlig: with detpremlig = 0, row 2 writes
        ' wprest(3).
        TransCAM_Library.Strfse.facfse.wprest(detpremlig + Index + 1).wcomplementp = comp(Index).Text
    End Sub

    Private Sub nomenc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nomenc.Leave
        Dim Index As Short = nomenc.GetIndex(eventSender)
        ' The tooltip is set on leaving, so it shows the text as it was last typed.
        ToolTip1.SetToolTip(nomenc(Index), nomenc(Index).Text)
    End Sub

    Private Sub List3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List3.SelectedIndexChanged
        ' The qualifier chosen goes back to the row that opened the list.
        If List3.SelectedIndex > -1 Then
            If indjust > -1 Then
                ' Only the first character of the chosen item text is kept as the qualifier.
                qd(indjust).Text = Microsoft.VisualBasic.Left(List3.GetItemText(List3.SelectedItem), 1)
            End If
        End If
        ' The list is hidden after every selection change, even one that writes nothing.
        List3.Visible = False
    End Sub

    Private Sub ald_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ald.CheckStateChanged
        ' Changes made while the detail is being loaded are ignored, so loading the box does not
        ' write back to the care sheet.
        If enchargementdetail Then Exit Sub
        ' The box follows the ALD box of the care sheet (Check2), from which it is loaded; the
        ' bases and rates of the lines are then recalculated.
        If Formsoin.FormSoin_Instance.Check2.CheckState <> ald.CheckState Then
            ' The care sheet box is written only when it differs from this one.
            Formsoin.FormSoin_Instance.Check2.CheckState = ald.CheckState
        End If
        ' With no CCAM line, there is nothing to recalculate.
        If wmaxLignCCAM > 0 Then DETCCAM_MAJwork(0, indexWork, True, False)
    End Sub

    ' The act search.

    Private Sub Combmc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combmc.TextChanged, Combmc.SelectedIndexChanged
        ' As for selCCAM: the search starts once typing has paused.
        If Affichage_EC = True Then
            ' A display already running is asked to stop, and DoEvents lets it see Affichage_STOP
            ' before the search is rescheduled.
            Affichage_STOP = True
            System.Windows.Forms.Application.DoEvents()
        End If
        ' Turning the timer off and on again restarts its countdown, so each change postpones the
        ' search until typing pauses.
        TimerRechCCAM.Enabled = False
        TimerRechCCAM.Enabled = True
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Opens the reference search on the code typed on the add row; the act chosen (Sélectionner)
        ' goes on the add row and is added as a code typed there is.
        Dim lettres As String = ""
        ' The placeholder is removed from the add row text, so an untouched add row searches with
        ' empty letters; with no add row (indexAjoutCCAM < 0), the letters stay empty.
        If indexAjoutCCAM >= 0 Then lettres = Replace(Trim(ccam(indexAjoutCCAM).Text), LIB_AJOUT, "")
        ' The previous selection is cleared before each search.
        CCAMrecherche.oCCAM_ActeSelect = Nothing
        Dim acte = CCAMrecherche.CCAM_Recherche(structures_publiques_generales.tcecini, True, False, True, Defaut_Activite, Defaut_Phase, Interface_entree_cps.getCaisseExecutant(), CDate(datprest(0).Text), "", False, lettres)
        ' When no act is chosen, or there is no add row, nothing is added.
        If Trim(acte.code) = "" Or indexAjoutCCAM < 0 Then Exit Sub
        ccam(indexAjoutCCAM).Text = acte.code
        ' Calling ccam_Leave directly runs the add-row path: the reference check, the pricing and
        ' the redraw.
        ccam_Leave(ccam(indexAjoutCCAM), EventArgs.Empty)
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' Nothing is reset unless the user confirms.
        If MsgBox("Réinitialiser la saisie CCAM ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "TransCAM") <> MsgBoxResult.Yes Then Exit Sub
        ' The detail goes back to the lines it was opened with.
        wmaxLignCCAM = wmaxLignCCAM_origine
        ' The line count is put back before the reload, so DET_ChargementDetail rebuilds the rows
        ' for the original lines only.
        DET_ChargementDetail()
    End Sub

    ' The performer.

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Reads the CPS card and shows its performer.
        vbcartecps.charger_carte_ps(False, False, 0)
        ' The performer display is refreshed right after the card is read.
        DET_AffichageExecutant()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        ' While the detail is being loaded, a selection change does not redraw the performer.
        If enChargementDetCCAM Then Exit Sub
        DET_AffichageExecutant()
    End Sub

    Private Sub Frameexecutant_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Frameexecutant.Enter
        ' Moving into the performer frame closes any open choice list.
        DET_CacherListeChoix()
    End Sub

    ' The window.

    Private Sub frmdetailCCAM_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        ' The first act line takes the focus.
        If ccam(0).Visible Then ccam(0).Focus()
    End Sub

    Private Sub frmdetailCCAM_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' Validating closes the choice list first.
        DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Validated follows a Validating that was not cancelled, so the list is already closed when
    ''' the work lines are stored.
    ''' </summary>
    Private Sub frmdetailCCAM_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Validated
        ' The work lines go back into the invoice.
        DET_StockageTravail()
    End Sub
End Class
