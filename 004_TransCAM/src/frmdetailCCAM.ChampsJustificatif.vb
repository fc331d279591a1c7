' Event handlers for a detail form that edits the prestation lines of the current invoice: NGAP
' rows in FrameNGAP and CCAM rows, each shown through control arrays indexed by row. Edits are
' written into the shared facfse work arrays, where an NGAP row maps to detpremlig + Index + 1 and
' a CCAM row maps to indexWork + Index, and the library then recalculates the reimbursement base
' and rate. Popup lists (List1–List4 and listeOptions) are placed under the active field, and
' indjust or ControleCourantPourListe records which row or control receives the chosen value.
' Loading flags stop processing while the form is being filled, and the window geometry is saved
' to the INI file on close.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Teleservices.Vitale_declaration
Imports Teleservices.Vitale_PourPartage
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.VirtualVitale
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Geometry is saved only in Normal state, so a minimized or maximized size never overwrites
    ''' the stored one. Pixels are converted to twips before writing, and the return value of each
    ''' write is overwritten and not checked.
    ''' </summary>
    Private Sub frmdetailCCAM_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            Dim retour As Integer
            ' Str puts a leading space before a non-negative number, so Trim is needed to store
            ' "1234" rather than " 1234".
            retour = WritePrivateProfileString("detailfseCCAM", "width", Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Width))), TCECINI)
            retour = WritePrivateProfileString("detailfseCCAM", "height", Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Height))), TCECINI)
            retour = WritePrivateProfileString("detailfseCCAM", "top", Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Top))), TCECINI)
            retour = WritePrivateProfileString("detailfseCCAM", "left", Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Left))), TCECINI)
        End If
    End Sub

    ''' <summary>
    ''' Clicking the CCAM frame background closes any open choice list.
    ''' </summary>
    Private Sub FrameCCAM_Click()
        DET_CacherListeChoix()
    End Sub

    Private Sub FrameInfos_Click()
        DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Clicking the NGAP frame background closes all four NGAP popup lists as well as the choice
    ''' list, so any click outside a list dismisses it.
    ''' </summary>
    Private Sub FrameNGAP_Click()
        List1.Visible = False
        List2.Visible = False
        List3.Visible = False
        List4.Visible = False
        DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Stores an NGAP justification code for the row, recalculates that row, then refreshes its
    ''' amount, base and rate. Example: with detpremlig = 5, editing row Index 2 updates work line
    ''' wprest(8).
    ''' </summary>
    Private Sub just_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles just.TextChanged
        Dim Index As Short = just.GetIndex(eventSender)

        ' Skipped while the detail is loading, so values filled in by code do not trigger a
        ' recalculation.
        If Not TransCAM_Library.gmanuelle.enchargementdetail Then

            ' Numeric text is stored as is, "R" is stored as 999, and anything else (including
            ' empty text) is stored as 0 and the field is reset to "0". That reset fires
            ' TextChanged again, and the second pass takes the numeric branch.
            If IsNumeric(just(Index).Text) Then
                facfse.wprest(detpremlig + Index + 1).wcodjustif = CShort(just(Index).Text)
            Else
                If just(Index).Text = "R" Then
                    facfse.wprest(detpremlig + Index + 1).wcodjustif = 999
                Else
                    facfse.wprest(detpremlig + Index + 1).wcodjustif = 0
                    just(Index).Text = "0"
                End If
            End If
            ' Calculation parameters must be set before the library call that reads them.
            set_parametres_calcul_base_taux_remb()
            ' Passes the work line being changed, the current invoice index indc and the preceding
            ' line detpremlig + Index.
            TransCAM_Library.ssvfse.CalculBaseTauxRembW_140_NGAP(detpremlig + Index + 1, indc, detpremlig + Index)
            montant(Index).Text = facfse.wprest(detpremlig + Index + 1).wmontantpaye.ToString("0.00")

            ' The stored code is written back as text, so "R" is shown as "999". If that text
            ' differs from the field, TextChanged fires again and the numeric branch stores 999.
            just(Index).Text = facfse.wprest(detpremlig + Index + 1).wcodjustif
            ' Base and rate are not kept on the work line: they are read from the invoice
            ' prestation that the work line points to through wnoprestfac.
            baseremb(Index).Text = facfse.prest(facfse.wprest(detpremlig + Index + 1).wnoprestfac).baseremb.ToString("0.00")
            tauxremb(Index).Text = facfse.prest(facfse.wprest(detpremlig + Index + 1).wnoprestfac).tauxremb.ToString("0.00")
        End If
        ' Hidden even during loading, so no List1 stays open over a field whose content changes.
        List1.Visible = False
    End Sub

    ''' <summary>
    ''' The PLUS key opens List1 under the justification field instead of being typed. Setting
    ''' KeyAscii to 0 marks the key as handled so it never reaches the text.
    ''' </summary>
    Private Sub just_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles just.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = just.GetIndex(eventSender)
        If KeyAscii = PLUS Then
            ' The fields sit inside FrameNGAP while List1 uses form coordinates, so the frame
            ' offset is added. Example: field Top 40 and Height 20 in a frame at Top 100 place the
            ' list at 160 pixels, just below the field.
            List1.Top = Teleservices.ImprimanteUtil._TwipsToPixelsY(Teleservices.ImprimanteUtil._PixelsToTwipsY(just(Index).Top) + Teleservices.ImprimanteUtil._PixelsToTwipsY(just(Index).Height) + Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.FrameNGAP.Top))
            List1.Left = Teleservices.ImprimanteUtil._TwipsToPixelsX(Teleservices.ImprimanteUtil._PixelsToTwipsX(just(Index).Left) + Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.FrameNGAP.Left))
            List1.Visible = True
            List1.BringToFront()
            ' Remembers the row so that List1_SelectedIndexChanged writes the choice into the
            ' right field.
            indjust = Index
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


    ''' <summary>
    ''' Opens List1 under the field on a press of any mouse button, with the same placement as the
    ''' PLUS key.
    ''' </summary>
    Private Sub just_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles just.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Teleservices.ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Teleservices.ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = just.GetIndex(eventSender)

        List1.Top = Teleservices.ImprimanteUtil._TwipsToPixelsY(Teleservices.ImprimanteUtil._PixelsToTwipsY(just(Index).Top) + Teleservices.ImprimanteUtil._PixelsToTwipsY(just(Index).Height) + Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.FrameNGAP.Top))
        List1.Left = Teleservices.ImprimanteUtil._TwipsToPixelsX(Teleservices.ImprimanteUtil._PixelsToTwipsX(just(Index).Left) + Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.FrameNGAP.Left))
        List1.Visible = True
        List1.BringToFront()
        indjust = Index
    End Sub

    ''' <summary>
    ''' Detects a change to a CCAM row's exoneration value by comparing it with donneeAM, captured
    ''' in just1_Enter. Outside loading, a change marks wdonneeforcee(0) and may offer to force the
    ''' reimbursement rate. The work line is then updated and recalculated.
    ''' </summary>
    Private Sub just1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles just1.TextChanged
        Dim Index As Short = just1.GetIndex(eventSender)
        Dim reponse As Integer

        If Not enChargementDetCCAM Then
            If donneeAM <> just1(Index).Text Then
                ' Transitions: 0 to 3 does nothing; 0 to 9 flags the line and offers 80%; 0 to any
                ' other value flags it and offers 100%; 3 to anything but 0 flags it; any other
                ' old value flags it, and if the new value is 0 while the rate shows "100.00" it
                ' offers 70%.
                Select Case donneeAM
                    Case "0"
                        Select Case just1(Index).Text
                            Case "3"
                            Case "9"
                                facfse.wprestCCAM(indexWork + Index).wdonneeforcee(0) = True
                                reponse = MsgBox("Forçage exonération ticket modérateur : voulez-vous forcer le taux de remboursement à 80%?", MsgBoxStyle.YesNo)
                                ' The rate changes only on Yes, and both the displayed text and
                                ' wtauxremb are set so that they stay in step.
                                If reponse = MsgBoxResult.Yes Then
                                    tauxrccam(Index).Text = "80.00"
                                    facfse.wprestCCAM(indexWork + Index).wtauxremb = 80
                                End If
                            Case Else
                                facfse.wprestCCAM(indexWork + Index).wdonneeforcee(0) = True
                                reponse = MsgBox("Forçage exonération ticket modérateur : voulez-vous forcer le taux de remboursement à 100%?", MsgBoxStyle.YesNo)
                                If reponse = MsgBoxResult.Yes Then
                                    tauxrccam(Index).Text = "100.00"
                                    facfse.wprestCCAM(indexWork + Index).wtauxremb = 100
                                End If
                        End Select
                    Case "3"
                        Select Case just1(Index).Text
                            Case "0"
                            Case Else
                                facfse.wprestCCAM(indexWork + Index).wdonneeforcee(0) = True
                        End Select
                    Case Else
                        facfse.wprestCCAM(indexWork + Index).wdonneeforcee(0) = True
                        If just1(Index).Text = "0" And tauxrccam(Index).Text = "100.00" Then
                            reponse = MsgBox("Forçage exonération ticket modérateur : voulez-vous forcer le taux de remboursement à 70%?", MsgBoxStyle.YesNo)
                            If reponse = MsgBoxResult.Yes Then
                                tauxrccam(Index).Text = "70.00"
                                facfse.wprestCCAM(indexWork + Index).wtauxremb = 70
                            End If
                        End If
                End Select
            End If
        End If

        ' Runs even during loading and even when the value is unchanged, so the work line always
        ' reflects the field.
        Call DETCCAM_MAJwork(Index, indexWork + Index, True, False)
        ' Recalculation is limited to work lines up to wmaxLignCCAM and uses the date in
        ' datprest(0).
        If indexWork + Index <= wmaxLignCCAM Then
            set_parametres_calcul_base_taux_remb()
            TransCAM_Library.ssvfse.CalculBaseTauxRembW_140_CCAM(indexWork + Index, datprest(0).Text)
        End If
    End Sub

    ''' <summary>
    ''' Opens the choice list for this row's CCAM code and activity, with just1(Index) as the
    ''' control that receives the selection.
    ''' </summary>
    Private Sub just1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles just1.Click
        Dim Index As Short = just1.GetIndex(eventSender)
        Call DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, just1(Index), Index, False)
    End Sub

    ''' <summary>
    ''' Captures the value on entry so just1_TextChanged can tell which transition the user made.
    ''' </summary>
    Private Sub just1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles just1.Enter
        Dim Index As Short = just1.GetIndex(eventSender)
        donneeAM = just1(Index).Text
    End Sub

    ''' <summary>
    ''' The key is upper-cased before the PLUS test and before being passed on, so lowercase letters
    ''' are entered as uppercase.
    ''' </summary>
    Private Sub just1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles just1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = just1.GetIndex(eventSender)
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        If KeyAscii = PLUS Then
            Call DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, just1(Index), Index, False)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Leaving the field closes any choice list it opened.
    ''' </summary>
    Private Sub just1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles just1.Leave
        Dim Index As Short = just1.GetIndex(eventSender)
        Call DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Selects the single first character so that typing replaces the modifier instead of appending
    ''' to it. Any error from the selection is ignored.
    ''' </summary>
    Private Sub mod1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod1.Enter
        Dim Index As Short = mod1.GetIndex(eventSender)
        On Error Resume Next
        mod1(Index).SelectionStart = 0
        mod1(Index).SelectionLength = 1
    End Sub

    Private Sub mod2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod2.Enter
        Dim Index As Short = mod2.GetIndex(eventSender)
        On Error Resume Next
        mod2(Index).SelectionStart = 0
        mod2(Index).SelectionLength = 1
    End Sub

    Private Sub mod3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod3.Enter
        Dim Index As Short = mod3.GetIndex(eventSender)
        On Error Resume Next
        mod3(Index).SelectionStart = 0
        mod3(Index).SelectionLength = 1
    End Sub

    Private Sub mod4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod4.Enter
        Dim Index As Short = mod4.GetIndex(eventSender)
        On Error Resume Next
        mod4(Index).SelectionStart = 0
        mod4(Index).SelectionLength = 1
    End Sub

    ''' <summary>
    ''' Keystroke conversion for the amount field is delegated to the library's conv_keyascii.
    ''' </summary>
    Private Sub montant_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles montant.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub
    ''' <summary>
    ''' Arrow and navigation keys in the CCAM amount column are passed with the column array to
    ''' DETCCAM_Deplacement.
    ''' </summary>
    Private Sub mtccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mtccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = mtccam.GetIndex(eventSender)
        DETCCAM_Deplacement(mtccam, Index, KeyCode)
    End Sub

    ''' <summary>
    ''' Same library key conversion as the amount field.
    ''' </summary>
    Private Sub NoFINESS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NoFINESS.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub


    ''' <summary>
    ''' A right-click opens Formdent in NGAP mode for this row when field 13 of the current situcps
    ''' record matches the listed codes.
    ''' </summary>
    Private Sub nomenc_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles nomenc.MouseDown
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Teleservices.ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Teleservices.ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = nomenc.GetIndex(eventSender)

        'Lancer la recherche dent si clic droit et specialité = dentiste
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ' And binds tighter than Or in VB, so the "SCM" prestation check applies only to code
            ' "01". The other four codes open the form whatever the prestation is. The prestation
            ' is taken from prestfac(detpremlig + Index).
            If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" _
            Or situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "45" _
            Or situcps(situec).Fields(13) = "01" And facfse.prest(saisiefse(indc).prestfac(detpremlig + Index)).presta_Renamed = "SCM" Then
                indjust = Index
                Formdent.provenance = Formdent.tprov.ngap
                Formdent.ShowDialog()
            End If
        End If
    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked, so only the newly checked
        ' option writes wlieuexec (1 here, 0 for Option2).
        If eventSender.Checked Then
            saisiefse(indc).wlieuexec = 1
        End If
    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then
            saisiefse(indc).wlieuexec = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens the complementary-information dialog for this CCAM work line, then restyles the row's
    ''' button from wdonneeforcee(4): red and bold when set, black and regular otherwise.
    ''' </summary>
    Private Sub plusccam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Short = PlusCCAM.GetIndex(eventSender)

        Dim FormInfoscomppresta As New frmInfosCompPresta
        FormInfoscomppresta.typepresta = TransCAM_Library.structures_publiques_librairie.eTypePresta.modeccam
        FormInfoscomppresta.ligneWork = indexWork + Index
        FormInfoscomppresta.ShowDialog()
        ' Disposing right after ShowDialog is needed because a modal form is hidden, not disposed,
        ' when it closes.
        FormInfoscomppresta.Dispose()
        FormInfoscomppresta = Nothing

        If Strfse.facfse.wprestCCAM(indexWork + Index).wdonneeforcee(4) Then
            PlusCCAM(Index).ForeColor = System.Drawing.Color.Red
            PlusCCAM(Index).Font = Compatibility.VB6.FontChangeBold(PlusCCAM(Index).Font, True)
        Else
            PlusCCAM(Index).ForeColor = System.Drawing.Color.Black
            PlusCCAM(Index).Font = Compatibility.VB6.FontChangeBold(PlusCCAM(Index).Font, False)
        End If
    End Sub

    Private Sub plusccamb_Click(ByRef Index As Short)
        Exit Sub
    End Sub

    Private Sub plusccamold_Click(ByRef Index As Short)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Opens the complementary-information dialog for this NGAP line, owned by this form.
    ''' Afterwards it restyles the button from the prestation's forcings, refreshes the qualifier
    ''' field and redraws the NGAP detail.
    ''' </summary>
    Private Sub plusngap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Short = PlusNGAP.GetIndex(eventSender)

        Dim FormInfoscomppresta As New frmInfosCompPresta
        FormInfoscomppresta.typepresta = TransCAM_Library.structures_publiques_librairie.eTypePresta.ModeNGAP
        FormInfoscomppresta.ligneWork = indexWork + Index
        FormInfoscomppresta.ShowDialog(Me)
        FormInfoscomppresta.Dispose()

        ' Any forcing turns the button red. It is reset to regular first so an earlier bold style
        ' does not persist, then set to bold only if one of the 1-based forcing entries equals
        ' "5".
        If facfse.prest(facfse.wprest(indexWork + Index).wnoprestfac).nbforcageacteNGAP > 0 Then
            PlusNGAP.Item(Index).ForeColor = System.Drawing.Color.Red
            PlusNGAP.Item(Index).Font = New System.Drawing.Font(PlusNGAP(Index).Font, System.Drawing.FontStyle.Regular)
            Dim w As Short
            With facfse.prest(facfse.wprest(indexWork + Index).wnoprestfac)
                For w = 1 To .nbforcageacteNGAP
                    If .forcageacteNGAP(w) = "5" Then
                        PlusNGAP.Item(Index).Font = New System.Drawing.Font(PlusNGAP.Item(Index).Font, System.Drawing.FontStyle.Bold)
                    End If
                Next
            End With
        Else
            PlusNGAP.Item(Index).ForeColor = System.Drawing.Color.Black
            PlusNGAP.Item(Index).Font = New System.Drawing.Font(PlusNGAP(Index).Font, System.Drawing.FontStyle.Regular)
        End If

        ' The dialog may have changed wqualifdep, so the qualifier field is reloaded from the work
        ' line before the detail is redrawn.
        qd(Index).Text = facfse.wprest(indexWork + Index).wqualifdep

        NGAP_AffichageDetail()
    End Sub


    Private Sub plusngapold_Click(ByRef Index As Short)
        Exit Sub

    End Sub

    Private Sub preventioncommune_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles preventioncommune.CheckStateChanged
        ' cprevc is shown only when the box is fully Checked; Unchecked and Indeterminate both
        ' hide it.
        If preventioncommune.CheckState = System.Windows.Forms.CheckState.Checked Then
            cprevc.Visible = True
        Else
            cprevc.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same single-character selection on entry as the modifier fields.
    ''' </summary>
    Private Sub RE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RE.Enter
        Dim Index As Short = RE.GetIndex(eventSender)
        On Error Resume Next
        RE(Index).SelectionStart = 0
        RE(Index).SelectionLength = 1
    End Sub


    ''' <summary>
    ''' Resets the act in the selected search row to its reference price. The code comes from column
    ''' 3 and the version from column 8, with default activity and phase.
    ''' </summary>
    Public Sub RECH_mnuActe_PrixReferentiel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_PrixReferentiel.Click
        With Listrech
            Dim str_code As String = .Rows(.SelectedCells.Item(0).RowIndex).Cells(3).Value
            Dim dec_version As Decimal = .Rows(.SelectedCells.Item(0).RowIndex).Cells(8).Value

            ' The list is reloaded on this act only when the library reports success, so the grid
            ' shows the restored tariff.
            If TransCAM_Library.interface_entree_CCAM.remettreActeAuTarifDeReference(str_code, _
                                                                    dec_version, Defaut_Activite, Defaut_Phase) Then

                Call RECH_ChargerListeRecherche(str_code, dec_version, Defaut_Activite, Defaut_Phase)

            End If

            ' Reselects column 10 at the same row index, which keeps keyboard focus in the grid
            ' after a reload.
            .Rows(.SelectedCells.Item(0).RowIndex).Cells(10).Selected = True
        End With


    End Sub


    ''FRAME SUPRESSION
    Public Sub RECH_mnuActe_Supprimerfreq_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_Supprimerfreq.Click
        With Listrech
            ' The code and version are read from the row of the first selected cell, so the menu
            ' needs at least one selected cell.
            Dim str_code As String = .Rows(.SelectedCells.Item(0).RowIndex).Cells(3).Value
            Dim dec_version As Decimal = .Rows(.SelectedCells.Item(0).RowIndex).Cells(8).Value

            ' Also passes two flags: whether column 1 of the row holds "+", and whether the grid's
            ' Text is "+".
            If TransCAM_Library.interface_entree_CCAM.supprimerActeDesActesFrequents(str_code, dec_version, _
                Defaut_Activite, Defaut_Phase, _
                (.Rows(.SelectedCells.Item(0).RowIndex).Cells(1).Value = "+"), _
                (.Text = "+")) Then

                ' On success the search list is reloaded with empty criteria. Column 10 is then
                ' selected at the same row index, which now refers to the reloaded list.
                Call RECH_ChargerListeRecherche("", 0D, "", "")
                .Rows(.SelectedCells.Item(0).RowIndex).Cells(10).Selected = True
            End If

        End With

    End Sub

    Private Sub rmoold_Click(ByRef Index As Short, ByRef value As Short)
        Exit Sub
    End Sub


    Private Sub rom_Click(ByRef Index As Short)
        Exit Sub

    End Sub

    Private Sub tauxrccam_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tauxrccam.DoubleClick
        Dim Index As Short = tauxrccam.GetIndex(eventSender)

    End Sub

    ''' <summary>
    ''' Opens Formdent for the first NGAP row when comp(0) is visible and the same specialty test as
    ''' nomenc_MouseDown passes. provenance is not set here, so the dialog keeps whatever value it
    ''' last had.
    ''' </summary>
    Private Sub _Label1_1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If comp(0).Visible = False Then Exit Sub
        If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" _
        Or situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "45" _
        Or situcps(situec).Fields(13) = "01" And facfse.prest(saisiefse(indc).prestfac(detpremlig + 1)).presta_Renamed = "SCM" Then
            indjust = 0
            Formdent.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Fills and opens the qualifier list List3 under qd(0) and closes List2, so only one list is
    ''' open. indjust = 0 targets the first row, and focus moves to the list for keyboard choice.
    ''' </summary>
    Private Sub _Label1_11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If comp(0).Visible = False Then Exit Sub
        remplirlisteqd()
        List3.Top = Teleservices.ImprimanteUtil._TwipsToPixelsY(Teleservices.ImprimanteUtil._PixelsToTwipsY(qd(0).Top) + (Teleservices.ImprimanteUtil._PixelsToTwipsY(qd(0).Height)) + Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.FrameNGAP.Top))
        List3.Left = Teleservices.ImprimanteUtil._TwipsToPixelsX(Teleservices.ImprimanteUtil._PixelsToTwipsX(qd(0).Left) + Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.FrameNGAP.Left))
        List3.Visible = True
        List2.Visible = False
        List3.BringToFront()
        indjust = 0
        List3.Select()
    End Sub

    ''' <summary>
    ''' Opens List2 under comp(0) for the first row and closes List3, mirroring the qualifier label.
    ''' </summary>
    Private Sub _Label1_8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If comp(0).Visible = False Then Exit Sub
        List2.Top = Teleservices.ImprimanteUtil._TwipsToPixelsY(Teleservices.ImprimanteUtil._PixelsToTwipsY(comp(0).Top) + Teleservices.ImprimanteUtil._PixelsToTwipsY(comp(0).Height) + Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.FrameNGAP.Top))
        List2.Left = Teleservices.ImprimanteUtil._TwipsToPixelsX(Teleservices.ImprimanteUtil._PixelsToTwipsX(comp(0).Left) + Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.FrameNGAP.Left))
        List2.Visible = True
        List3.Visible = False
        List2.BringToFront()
        indjust = 0
        List2.Select()
    End Sub

    ''' <summary>
    ''' Copies the first character of the chosen item into the remembered justification field, which
    ''' starts just_TextChanged and its recalculation. indjust = -1 means no target field. The list
    ''' closes even when nothing is selected.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
        If List1.SelectedIndex > -1 Then
            If indjust > -1 Then
                just(indjust).Text = Mid(List1.GetItemText(List1.SelectedItem), 1, 1)
            End If
        End If
        List1.Visible = False
    End Sub

    Private Sub List2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List2.SelectedIndexChanged
        If List2.SelectedIndex > -1 Then
            If indjust > -1 Then
                ' Left(..., 1) takes the same single leading character as Mid(..., 1, 1) in the
                ' other lists.
                comp(indjust).Text = Microsoft.VisualBasic.Left(List2.GetItemText(List2.SelectedItem), 1)
            End If
        End If
        List2.Visible = False
    End Sub

    Private Sub List4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List4.SelectedIndexChanged
        If List4.SelectedIndex > -1 Then
            If indjust > -1 Then
                ' Same pattern, writing the leading character of the List4 item into ep of the
                ' remembered row.
                ep(indjust).Text = Mid(List4.GetItemText(List4.SelectedItem), 1, 1)
            End If
        End If
        List4.Visible = False
    End Sub

    ''' <summary>
    ''' Ignored while the list is being filled, so items checked by code never write into a control.
    ''' </summary>
    Private Sub listeOptions_ItemCheck(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs)
        If encourschargementliste Then Exit Sub

        Dim objListItem As System.Windows.Forms.ListViewItem = listeOptions.Items(eventArgs.Index)
        On Error Resume Next
        ' The chosen value is the item's Tag, not its text. Focus returns to the target control,
        ' and errors (such as no target control) are skipped.
        ControleCourantPourListe.Text = CStr(objListItem.Tag)
        ControleCourantPourListe.Focus()

        DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Same handling as ItemCheck for a click on an item.
    ''' </summary>
    Private Sub listeOptions_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        On Error Resume Next
        ControleCourantPourListe.Text = CStr(Item.Tag)
        ControleCourantPourListe.Focus()

        DET_CacherListeChoix()
    End Sub

    ''' <summary>
    ''' Every change to a modifier field is copied straight into the CCAM work line at indexWork +
    ''' Index.
    ''' </summary>
    Private Sub mod1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod1.TextChanged
        Dim Index As Short = mod1.GetIndex(eventSender)
        Call DETCCAM_MAJwork(Index, indexWork + Index, True, False)
    End Sub

    ''' <summary>
    ''' Opens the choice list for the row's CCAM code and activity, with mod1(Index) as the control
    ''' that receives the selection.
    ''' </summary>
    Private Sub mod1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod1.Click
        Dim Index As Short = mod1.GetIndex(eventSender)
        Call DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod1(Index), Index, False)
    End Sub

End Class
