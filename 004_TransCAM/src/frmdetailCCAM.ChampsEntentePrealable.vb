' Event handlers for the rows of input fields on the act detail form, which has an NGAP frame and
' a CCAM grid. Each field is a control array: a handler gets its row with GetIndex, then writes
' either to record detpremlig + Index + 1 of Strfse.facfse.wprest or to work line indexWork +
' Index through DETCCAM_MAJwork. Typing the PLUS key code, or a mouse press or click, opens a
' choice list under the field and puts the row in the shared Vitale_declaration.indjust. Load
' keeps enchargementdetail True while it fills the form, so the recalculation and Resize handlers
' skip that phase. Option Compare Text makes the string equality tests here ignore case.
Option Compare Text

Imports Teleservices
Imports TransCAM_Library
Imports TransCAM_Library.interface_entree_cps
Imports TransCAM_Library.interface_entree_CCAM
Imports TransCAM_Library.interface_entree_generale_librairie

Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The PLUS key opens List2 under the current comp field. The key is then swallowed by turning
    ''' it into Chr(0) and marking the event Handled.
    ''' </summary>
    Private Sub comp_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles comp.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = comp.GetIndex(eventSender)
        If KeyAscii = PLUS Then
            ' The field's coordinates are relative to FrameNGAP, so the frame's offset is added to
            ' place the list on the form. For example, field Top 40, Height 20 and frame Top 100
            ' give a list Top of about 160 pixels, allowing for rounding through twips.
            List2.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(comp(Index).Top) + ImprimanteUtil._PixelsToTwipsY(comp(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
            List2.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(comp(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
            List2.Visible = True
            List2.BringToFront()
            ' Marks which row opened the list. Load resets this shared value to -1.
            Vitale_declaration.indjust = Index
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any mouse button opens List2 for the row, just as the PLUS key does in comp_KeyPress.
    ''' </summary>
    Private Sub comp_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles comp.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = comp.GetIndex(eventSender)
        List2.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(comp(Index).Top) + ImprimanteUtil._PixelsToTwipsY(comp(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
        List2.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(comp(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
        List2.Visible = True
        List2.BringToFront()
        Vitale_declaration.indjust = Index
    End Sub

    ''' <summary>
    ''' Every keystroke pushes the row to its work line. Flags False, False are passed here, while
    ''' the dentccam, epccam and epdateccam handlers pass False, True.
    ''' </summary>
    Private Sub crccam_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles crccam.TextChanged
        Dim Index As Short = crccam.GetIndex(eventSender)
        Dim wligne As Integer = indexWork + Index
        DETCCAM_MAJwork(Index, wligne, False, False)

    End Sub

    ''' <summary>
    ''' Click and the PLUS key both open the choice list for the row's act code and activity. They
    ''' differ only in the last argument, which is True here and False from KeyPress.
    ''' </summary>
    Private Sub crccam_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles crccam.Click
        Dim Index As Short = crccam.GetIndex(eventSender)
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, crccam(Index), Index, True)
    End Sub

    Private Sub crccam_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles crccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = crccam.GetIndex(eventSender)
        ' Arrow and navigation keys are handled by DETCCAM_Deplacement, which gets the whole array
        ' so it can move to a neighbouring row.
        DETCCAM_Deplacement(crccam, Index, KeyCode)

    End Sub

    Private Sub crccam_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles crccam.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = crccam.GetIndex(eventSender)
        ' The character is uppercased before the PLUS test, and that uppercased character is what
        ' reaches the text box.
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        If KeyAscii = PLUS Then
            DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, crccam(Index), Index, False)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub crccam_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles crccam.Leave
        Dim Index As Short = crccam.GetIndex(eventSender)
        ' Leaving the field hides the choice list, so it never stays open under another row.
        DET_CacherListeChoix()

    End Sub

    Private Sub denombrement_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles denombrement.TextChanged
        Dim Index As Short = denombrement.GetIndex(eventSender)

        'Constante d'encours de changement de detail fse
        'pour ne pas declencher le recalcul.
        'changement detail fse 22/06/2009

        If enchargementdetail Then Exit Sub
        ' An empty box is ignored, so clearing the text before typing a new count changes neither
        ' the record nor the amounts.
        If denombrement(Index).Text = "" Then Exit Sub
        If Microsoft.VisualBasic.IsNumeric(denombrement(Index).Text) = False Then
            ' Setting Text raises this handler again with "1", which does the full recalculation.
            ' The outer call then continues with the same "1".
            denombrement(Index).Text = "1"
        End If

        ' The paid amount is rescaled only while it still equals the computed price: unit price ×
        ' quantity × coefficient × old count / divisor, with both sides rounded by arrondi1_lib.
        ' For example, price 10, quantity 1, coefficient 2, divisor 1 and old count 1 give 20. If
        ' the paid amount is 20 and the new count is 3, it becomes 20 / 1 × 3 = 60. An amount that
        ' differs from the computed price is kept.
        If arrondi1_lib(Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye) = arrondi1_lib((Strfse.facfse.prest(detpremlig + Index + 1).prixunitaire * Strfse.facfse.prest(detpremlig + Index + 1).quantite * Strfse.facfse.prest(detpremlig + Index + 1).coefficient * Strfse.facfse.wprest(detpremlig + Index + 1).wdenombrement) / (Strfse.facfse.prest(detpremlig + Index + 1).diviseur)) Then
            ' Dividing by an old count of 0 is avoided. In that case the amount is rebuilt from
            ' the price with the new count.
            If Strfse.facfse.wprest(detpremlig + Index + 1).wdenombrement <> 0 Then
                Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye = Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye / Strfse.facfse.wprest(detpremlig + Index + 1).wdenombrement * CDbl(denombrement(Index).Text)
            Else
                Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye = (Strfse.facfse.prest(detpremlig + Index + 1).prixunitaire * Strfse.facfse.prest(detpremlig + Index + 1).quantite * Strfse.facfse.prest(detpremlig + Index + 1).coefficient * CDbl(denombrement(Index).Text)) / (Strfse.facfse.prest(detpremlig + Index + 1).diviseur)
            End If
        End If

        ' CShort raises an exception if the count is outside the Short range, and it rounds a
        ' decimal count. The amount above uses CDbl of the same text.
        Strfse.facfse.wprest(detpremlig + Index + 1).wdenombrement = CShort(denombrement(Index).Text)
        ' The calculation parameters must be set before CalculBaseTauxRembW_140_NGAP recomputes
        ' the base and rate for this line. The call also receives indc and the preceding index
        ' detpremlig + Index.
        set_parametres_calcul_base_taux_remb()
        ssvfse.CalculBaseTauxRembW_140_NGAP(detpremlig + Index + 1, indc, detpremlig + Index)

        montant(Index).Text = Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye.ToString("0.00")
        ' The base and rate are read from the prest entry pointed to by wnoprestfac, not from the
        ' row index itself.
        baseremb(Index).Text = Strfse.facfse.prest(Strfse.facfse.wprest(detpremlig + Index + 1).wnoprestfac).baseremb.ToString("0.00")
        tauxremb(Index).Text = Strfse.facfse.prest(Strfse.facfse.wprest(detpremlig + Index + 1).wnoprestfac).tauxremb.ToString("0.00")
    End Sub

    ''' <summary>
    ''' On Leave the tooltip shows the full tooth text, and only then is the row committed to its
    ''' work line.
    ''' </summary>
    Private Sub dentccam_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dentccam.Leave
        Dim Index As Short = dentccam.GetIndex(sender)
        ToolTip1.SetToolTip(dentccam(Index), dentccam(Index).Text)
        Dim WLIGNE As Integer = indexWork + Index
        DETCCAM_MAJwork(Index, WLIGNE, False, True)

    End Sub

    ''' <summary>
    ''' Each edit refreshes the tooltip but does not commit. The commit waits for dentccam_Leave.
    ''' </summary>
    Private Sub dentccam_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles dentccam.TextChanged
        Dim Index As Short = dentccam.GetIndex(eventSender)
        ToolTip1.SetToolTip(dentccam(Index), dentccam(Index).Text)
    End Sub

    Private Sub dentccam_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles dentccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = dentccam.GetIndex(eventSender)
        DETCCAM_Deplacement(dentccam, Index, KeyCode)
    End Sub

    Private Sub dentccam_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles dentccam.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = dentccam.GetIndex(eventSender)
        ' Tooth entries are forced to uppercase. The key is cancelled only when the incoming
        ' character was already Chr(0).
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub dentccam_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles dentccam.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = dentccam.GetIndex(eventSender)
        ' eventArgs.Button for the right button is &H200000; integer division by &H100000 gives 2.
        If Button = 2 Then
            ' In VB, And binds tighter than Or, so the "SCM" act test applies only to code "01".
            ' The other four codes in field 13 open the dialog for any act. Or and And do not
            ' short-circuit, so the prest lookup runs on every right click.
            If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" Or situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "45" Or situcps(situec).Fields(13) = "01" And Strfse.facfse.prest(Strfse.saisiefse(indc).prestfac(detpremlig + Index)).presta_Renamed = "SCM" Then
                ' The row and the CCAM provenance are set before the modal Formdent opens, so the
                ' dialog can read them.
                Vitale_declaration.indjust = Index
                Formdent.provenance = Formdent.tprov.ccam
                Formdent.ShowDialog()
            End If
        End If
    End Sub

    Private Sub ep_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ep.TextChanged
        Dim Index As Short = ep.GetIndex(eventSender)

        ' The prescription date is copied only when the date box is empty, a value has been
        ' entered, and the ini option dateepcommeprescription is 1 (it defaults to 0 when absent).
        ' The source field must also hold a valid date.
        If epdate(Index).Text = "" Then
            If ep(Index).Text <> "" Then
                Dim dateepcommeprescription As Integer
                dateepcommeprescription = DeclareCS32.GetPrivateProfileInt("options", "dateepcommeprescription", 0, tcecini)
                If dateepcommeprescription = 1 Then
                    If IsDate(Formsoin.FormSoin_Instance._saiprescripteur_0.Text) Then
                        If epdate(Index).Text = "" Then
                            epdate(Index).Text = Formsoin.FormSoin_Instance._saiprescripteur_0.Text
                        End If
                    End If
                End If
            End If
        End If
        ' The value is stored on every change, whether or not a date was copied. List4 is then
        ' hidden because a value has been chosen.
        Strfse.facfse.wprest(detpremlig + Index + 1).wep = ep(Index).Text
        List4.Visible = False
    End Sub

    Private Sub ep_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ep.KeyPress
        ' conv_keyascii runs first, so the PLUS test sees the converted key.
        conv_keyascii(eventArgs) 'changement detail fse 22/06/2009
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = ep.GetIndex(eventSender)
        If KeyAscii = PLUS Then
            ' List4 is placed under the ep field with the same frame offset that is used for
            ' List2.
            List4.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(ep(Index).Top) + ImprimanteUtil._PixelsToTwipsY(ep(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
            List4.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(ep(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
            List4.Visible = True
            List4.BringToFront()
            Vitale_declaration.indjust = Index
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ep_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ep.Leave
    End Sub

    ''' <summary>
    ''' Any mouse button opens List4 for the row, just as the PLUS key does.
    ''' </summary>
    Private Sub ep_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ep.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = ep.GetIndex(eventSender)
        List4.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(ep(Index).Top) + ImprimanteUtil._PixelsToTwipsY(ep(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
        List4.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(ep(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
        List4.Visible = True
        List4.BringToFront()
        Vitale_declaration.indjust = Index
    End Sub

    Private Sub epccam_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epccam.TextChanged
        Dim Index As Short = epccam.GetIndex(eventSender)
        Dim WLIGNE As Integer = indexWork + Index
        ' The row is committed first. The CCAM date is then cleared unless the field holds text
        ' shown in black, compared by OLE colour value (black is 0). Clearing the date raises
        ' epdateccam_TextChanged.
        DETCCAM_MAJwork(Index, WLIGNE, False, True)
        If Len(epccam(Index).Text) > 0 And System.Drawing.ColorTranslator.ToOle(epccam(Index).ForeColor) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black) Then
        Else
            epdateccam(Index).Text = ""
        End If
    End Sub

    Private Sub epccam_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epccam.Click
        Dim Index As Short = epccam.GetIndex(eventSender)
        ' A click opens the choice list without waiting for the PLUS key.
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, epccam(Index), Index, False)

    End Sub

    Private Sub epccam_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles epccam.KeyPress
        conv_keyascii(eventArgs)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = epccam.GetIndex(eventSender)
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        If KeyAscii = PLUS Then
            DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, epccam(Index), Index, False)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub epccam_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epccam.Leave
        Dim Index As Short = epccam.GetIndex(eventSender)
        DET_CacherListeChoix()
    End Sub

    Private Sub epdate_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epdate.TextChanged
        'Traitement date 24/06/2009
        Dim Index As Short = epdate.GetIndex(eventSender)
        ' trtdatechange reformats the text. Assigning a changed Text raises this handler again
        ' with the reformatted value.
        epdate(Index).Text = trtdatechange(epdate(Index))
        If Not IsDate(epdate(Index).Text) Then
            ' OLE colour &HFF is red, which flags an invalid date. A valid date is stored in
            ' wdatep and shown in the system window-text colour &H80000008. An invalid entry
            ' leaves the previously stored date unchanged.
            epdate(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        Else
            Strfse.facfse.wprest(detpremlig + Index + 1).wdatep = epdate(Index).Text
            epdate(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If

    End Sub

    Private Sub epdate_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles epdate.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = epdate.GetIndex(eventSender)
        'traitement date 24/06/2009
        If KeyCode = System.Windows.Forms.Keys.Subtract Then
            moinsnumerique = True
        Else
            moinsnumerique = False
        End If
    End Sub

    Private Sub epdate_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles epdate.KeyPress
        conv_keyascii(eventArgs)
        ' eventSender is an Object, so .text is late-bound. The whole text is replaced by what
        ' trtpmdate returns for this key.
        eventSender.text = trtpmdate(eventSender, eventArgs)
    End Sub

    Private Sub epdate_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles epdate.MouseDown
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = epdate.GetIndex(eventSender)
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ' The box is disabled while DoEvents processes pending messages, then re-enabled.
            epdate(Index).Enabled = False
            System.Windows.Forms.Application.DoEvents()
            epdate(Index).Enabled = True
            ' The mini calendar is placed in twips just below the field. Its position is offset by
            ' the form's own Top and Left, not by a frame.
            AfficherMiniCal(epdate(Index), 0, 0, (ImprimanteUtil._PixelsToTwipsY(epdate(Index).Top) + ImprimanteUtil._PixelsToTwipsY(epdate(Index).Height) + ImprimanteUtil._PixelsToTwipsY(Top)), (ImprimanteUtil._PixelsToTwipsX(Left) + ImprimanteUtil._PixelsToTwipsX(epdate(Index).Left)))
        End If
    End Sub

    Private Sub epdateccam_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epdateccam.TextChanged
        Dim Index As Short = epdateccam.GetIndex(eventSender)
        'Traitement date 24/06/2009
        epdateccam(Index).Text = trtdatechange(epdateccam(Index))
        If Not IsDate(epdateccam(Index).Text) Then
            epdateccam(Index).ForeColor = System.Drawing.Color.Red
        Else
            epdateccam(Index).ForeColor = System.Drawing.Color.Black
        End If

    End Sub

    Private Sub epdateccam_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epdateccam.Enter
        Dim Index As Short = epdateccam.GetIndex(eventSender)
        With epdateccam(Index)
            ' Selecting the whole text on entry lets a new date replace the old one as typing
            ' begins.
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub


    Private Sub epdateccam_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles epdateccam.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = epdateccam.GetIndex(eventSender)
        ' Navigation is handled before the minus flag is set. The flag is still updated before
        ' KeyPress runs.
        DETCCAM_Deplacement(epdateccam, Index, KeyCode)
        'traitement date 24/06/2009
        If KeyCode = System.Windows.Forms.Keys.Subtract Then
            moinsnumerique = True
        Else
            moinsnumerique = False
        End If
    End Sub
    Private Sub epdateccam_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles epdateccam.KeyPress
        conv_keyascii(eventArgs) 'changement detail fse 22/06/2009
        eventSender.text = trtpmdate(eventSender, eventArgs)
    End Sub

    Private Sub epdateccam_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles epdateccam.Leave
        Dim Index As Short = epdateccam.GetIndex(eventSender)
        ' A date without a code is cleared before the commit, so the work line is never given a
        ' date alone.
        If Trim(epccam(Index).Text) = "" Then
            epdateccam(Index).Text = ""
        End If
        Dim WLIGNE As Integer = indexWork + Index
        DETCCAM_MAJwork(Index, WLIGNE, False, True)
    End Sub

    Private Sub epdateccam_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles epdateccam.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = epdateccam.GetIndex(eventSender)

        ' A right click opens the mini calendar below the field, using the same disable/DoEvents
        ' sequence as epdate.
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            epdateccam(Index).Enabled = False
            System.Windows.Forms.Application.DoEvents()
            epdateccam(Index).Enabled = True
            AfficherMiniCal(epdateccam(Index), 0, 0, (ImprimanteUtil._PixelsToTwipsY(epdateccam(Index).Top) + ImprimanteUtil._PixelsToTwipsY(epdateccam(Index).Height) + ImprimanteUtil._PixelsToTwipsY(Me.Top)), (ImprimanteUtil._PixelsToTwipsX(Left) + ImprimanteUtil._PixelsToTwipsX(epdateccam(Index).Left)))
        End If
    End Sub

    ''' <summary>
    ''' Clicking the form background hides all four choice lists.
    ''' </summary>
    Private Sub frmdetailCCAM_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Click
        List1.Visible = False
        List2.Visible = False
        List3.Visible = False
        List4.Visible = False
    End Sub

    Private Sub frmdetailCCAM_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim typeCps As structures_publiques_cps.typeCps
        ' This stays True for the whole load. It stops the TextChanged and Resize handlers that
        ' fire while controls are sized and filled. It is cleared only at the last line of Load.
        enchargementdetail = True

        'Sauvegarde de la largeur
        Me.Width = ImprimanteUtil._TwipsToPixelsX(DeclareCS32.GetPrivateProfileInt("detailfseCCAM", "width", 9600, tcecini))
        ' Size and position are read from the ini file in twips, with defaults of 9600 × 6500 at
        ' 1000, 50, and converted to pixels.
        Me.Height = ImprimanteUtil._TwipsToPixelsY(DeclareCS32.GetPrivateProfileInt("detailfseCCAM", "height", 6500, tcecini))
        Me.Top = ImprimanteUtil._TwipsToPixelsY(DeclareCS32.GetPrivateProfileInt("detailfseCCAM", "top", 1000, tcecini))
        Me.Left = ImprimanteUtil._TwipsToPixelsX(DeclareCS32.GetPrivateProfileInt("detailfseCCAM", "left", 50, tcecini))

        typeCps = Interface_entree_cps.getTypeCpsActuelle()

        'IF le paramètre Gestion praticien exécutant ET Cps en cours est de type 1 (Professionnel Sante) ou 3 (CPS de service)
        If gestionExecutant And (typeCps = structures_publiques_cps.typeCps.HORLIGNE_1 Or typeCps = structures_publiques_cps.typeCps.CPS_SERVICE) Then
            bExecutant = True
        Else
            bExecutant = False
        End If

        'FONCTIONNALITES
        '----------------
        'Gestion du CCAM 
        bCCAM = gestionCCAM
        'Gestion du NGAP
        bNGAP = gestionNGAP

        If bCCAM = True Then
            ' Command6 is visible only when CCAM is managed.
            Command6.Visible = True
        Else
            Command6.Visible = False
        End If
        If bCCAM = True Then
        End If
        '-----------------------------------
        DET_ChargementInitial()
        'Initialisation du praticien par défaut qui sera utilisé pour le calcul des honoraires
        DET_ValeursParDefautPraticien()

        ' The line counters are set to 1 before the NGAP fields (11 rows) and the CCAM fields (5
        ' rows) are generated. This must happen before DET_ChargementDetail fills them.
        nbLignesSaisieNGAP = 1
        nbLignesSaisieCCAM = 1
        nbMaxLignesSaisieNGAP = 1
        nbMaxLignesSaisieCCAM = 1

        NGAP_GenererChampsSaisie(11)
        DETCCAM_GenererChampsSaisie(5)
        'initialisation du praticien courant
        If bCCAM = True Then
            ' The current CCAM practitioner is initialised from specia, and only when CCAM is
            ' managed.
            initialiserPraticienCourantCCAM(specia)
        End If

        ' -1 means that no row has opened a choice list yet.
        Vitale_declaration.indjust = -1
        'lecture de la section courante FSE 
        DET_ChargementDetail()

        _Label1_9.Visible = False    ' grille phare
        ' FIN CCAM

        rmo(0).Visible = False


        ' The context-menu items are wired here, after the fields and detail are loaded.
        AddHandler ContextMenuActe_Ajouterperso.Click, AddressOf RECH_mnuActe_AjouterPerso_Click
        AddHandler ContextMenuActe_Modifiermontant.Click, AddressOf RECH_mnuActe_ModifierMontant_Click
        AddHandler ContextMenuActe_Ajouterfacture.Click, AddressOf RECH_mnuActe_AjouterFacture_Click
        AddHandler ContextMenuActe_Prixreferentiel.Click, AddressOf RECH_mnuActe_PrixReferentiel_Click
        AddHandler ContextMenuActe_Affichagedetail.Click, AddressOf RECH_mnuActe_AffichageDetail_Click
        AddHandler ContextMenuActe_Supprimerperso.Click, AddressOf RECH_mnuActe_SupprimerPerso_Click
        AddHandler ContextMenuActe_Supprimerfreq.Click, AddressOf RECH_mnuActe_Supprimerfreq_Click
        'FIN RECHERCHE D'ACTE"CCAM
        AddHandler ContextMenuCCAM_SupprimerActe.Click, AddressOf CCAM_mnuActe_SupprimerActe_Click
        AddHandler ContextMenuCCAM_AffichageDetail.Click, AddressOf CCAM_mnuActe_AffichageDetail_Click
        'Provisoire, nécessaire seulement pour le mode sans ccam
        _LabelCCAM_15.Font = New Font("Microsoft Sans Serif", 8)

        ' From here on, text changes trigger recalculation and resizing lays the form out again.
        enchargementdetail = False

    End Sub

    '-- Resize

    Private Sub frmdetailCCAM_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        'Constante d'encours de changement de detail fse
        'pour ne pas declencher le recalcul.
        If enchargementdetail Then Exit Sub

        ' Resize also fires while Load sets Width and Height, and enchargementdetail skips it
        ' then. Open lists are hidden first because their positions were computed for the old
        ' layout.
        DET_CacherListeChoix()

        ' The frames are laid out first, because the fields are positioned inside them.
        DET_AfficherFrames()

        DET_AfficherChampsSaisie()

        ' The tab order is defined last, after all fields have their final places.
        DET_DefinirTabindex()


    End Sub

End Class
