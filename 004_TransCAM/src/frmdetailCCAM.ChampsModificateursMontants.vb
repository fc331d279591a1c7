' Event handlers for the per-line fields of the detail form write what the user types into the
' invoice data held in Strfse.facfse. Control arrays share one index per displayed line. For CCAM
' fields that index maps to work row indexWork + Index. For NGAP fields it maps to
' wprest(detpremlig + Index + 1), a one-based row that sits one past the zero-based control index.
' The modifier, ph and RE fields open or hide a shared choice list and refresh the CCAM work row
' through DETCCAM_MAJwork. Handlers that test gmanuelle.enchargementdetail return early while it
' is True, so filling the controls during loading writes nothing back.
Option Compare Text
Option Strict Off
Option Explicit On

Imports stdole
Imports TransCAM_Library
Imports TransCAM_Library_Shared
Imports Teleservices
Imports TeletranfertLibrary
Imports LibrairieEC2
Imports Fonctions

Partial Friend Class frmdetailCCAM
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Key handler for the first modifier field. It passes the key through conv_keyascii first, which
  ''' the mod2 to mod4 handlers do not do. The + key opens the choice list for this line's CCAM code
  ''' and activity, and the key is then swallowed instead of typed.
  ''' </summary>
  Private Sub mod1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mod1.KeyPress
    conv_keyascii(eventArgs)
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = mod1.GetIndex(eventSender)
    ' Uppercasing leaves "+" unchanged, so the PLUS test only needs one comparison, and letters
    ' are stored in capitals.
    KeyAscii = Asc(UCase(Chr(KeyAscii)))
    If KeyAscii = PLUS Then 'touche +
      DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod1(Index), Index, False)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub mod1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod1.Leave
    Dim Index As Short = mod1.GetIndex(eventSender)
    ' Leaving any list-driven field hides the shared choice list, so at most one field's list is
    ' shown at a time.
    DET_CacherListeChoix()
  End Sub
  Private Sub mod2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod2.TextChanged
    Dim Index As Short = mod2.GetIndex(eventSender)

    ' Each change to a modifier refreshes CCAM work row indexWork + Index at once, passing True as
    ' the third argument. The Leave handlers of the amount fields pass False in that position.
    DETCCAM_MAJwork(Index, indexWork + Index, True, False)
  End Sub

  Private Sub mod2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod2.Click
    Dim Index As Short = mod2.GetIndex(eventSender)
    ' Clicking opens the same choice list as the + key, anchored on this modifier field.
    DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod2(Index), Index, False)
  End Sub

  Private Sub mod2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mod2.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = mod2.GetIndex(eventSender)
    KeyAscii = Asc(UCase(Chr(KeyAscii)))
    If KeyAscii = PLUS Then 'touche +
      DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod2(Index), Index, False)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub mod2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod2.Leave
    Dim Index As Short = mod2.GetIndex(eventSender)
    DET_CacherListeChoix()
  End Sub
  ''' <summary>
  ''' Same wiring as mod2, applied to the third modifier field.
  ''' </summary>
  Private Sub mod3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod3.TextChanged
    Dim Index As Short = mod3.GetIndex(eventSender)

    DETCCAM_MAJwork(Index, indexWork + Index, True, False)
  End Sub

  Private Sub mod3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod3.Click
    Dim Index As Short = mod3.GetIndex(eventSender)
    DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod3(Index), Index, False)
  End Sub

  Private Sub mod3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mod3.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = mod3.GetIndex(eventSender)
    KeyAscii = Asc(UCase(Chr(KeyAscii)))
    If KeyAscii = PLUS Then 'touche +
      DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod3(Index), Index, False)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub mod3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod3.Leave
    Dim Index As Short = mod3.GetIndex(eventSender)
    DET_CacherListeChoix()
  End Sub
  ''' <summary>
  ''' Same wiring as mod2, applied to the fourth modifier field.
  ''' </summary>
  Private Sub mod4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod4.TextChanged
    Dim Index As Short = mod4.GetIndex(eventSender)

    DETCCAM_MAJwork(Index, indexWork + Index, True, False)
  End Sub

  Private Sub mod4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod4.Click
    Dim Index As Short = mod4.GetIndex(eventSender)
    DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod4(Index), Index, False)
  End Sub

  Private Sub mod4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mod4.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = mod4.GetIndex(eventSender)
    KeyAscii = Asc(UCase(Chr(KeyAscii)))
    If KeyAscii = PLUS Then 'touche +
      DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, mod4(Index), Index, False)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub mod4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mod4.Leave
    Dim Index As Short = mod4.GetIndex(eventSender)
    DET_CacherListeChoix()
  End Sub
  ''' <summary>
  ''' Copies a typed NGAP amount into wmontantpaye of the line's one-based work row, accepting a
  ''' point as the decimal mark.
  ''' </summary>
  Private Sub montant_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles montant.TextChanged
    Dim montnum As String
    Dim Index As Short = montant.GetIndex(eventSender)
    If gmanuelle.enchargementdetail = True Then
      Exit Sub
    End If
    Dim i As Integer
    montnum = montant(Index).Text
    ' Each point found is swapped for a comma, but only when the text with all points replaced is
    ' numeric. For example, "12.50" becomes "12,50", while "12.5x" stays as typed and is rejected
    ' below.
    For i = 1 To Len(montant(Index).Text)
      If Mid(montant(Index).Text, i, 1) = "." Then
        If IsNumeric(Replace(montant(Index).Text, ".", ",")) = True Then
          montnum = Strings.Left(montant(Index).Text, i - 1) & "," & Strings.Right(montant(Index).Text, Len(montant(Index).Text) - i)
        Else
          'pas numerique dans les 2 cas
        End If
      End If
    Next i
    If IsNumeric(montnum) = False Then Exit Sub
    ' Exiting when the stored amount already equals the text stops the write-back when the program
    ' itself puts the stored amount into the box, as the G case of qd_TextChanged does.
    If Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye = montnum Then Exit Sub

    ' IK lines cannot be edited here: the box is reset to the stored amount, so anything typed is
    ' discarded.
    If presta(Index).Text = "IK" Then
      montant(Index).Text = CStr(Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye)
    Else
      If IsNumeric(montnum) = True Then
        Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye = CDbl(montnum)
        ' A valid amount is stored as a Double and the text is set back to the normal colour.
        montant(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
      Else
        montant(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Typing in an editable unit-price field sets forced-data flag 3 of the CCAM work row. This
  ''' marks the price as entered by hand. Read-only fields leave the flag alone.
  ''' </summary>
  Private Sub puccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles puccam.KeyPress
    conv_keyascii(eventArgs)
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = puccam.GetIndex(eventSender)

    If puccam(Index).ReadOnly = False Then
      Strfse.facfse.wprestCCAM(indexWork + Index).wdonneeforcee(3) = True
    End If

    ' The key, possibly changed by conv_keyascii, is written back. A zero code swallows the
    ' keystroke.
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' On leaving, the unit price is normalised to two decimals. For example, "12.5" becomes 12,5 and
  ''' then "12,50" in a comma-decimal culture. Text that is still not numeric goes through
  ''' zerosivide before CDbl.
  ''' </summary>
  Private Sub puccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles puccam.Leave
    Dim Index As Short = puccam.GetIndex(eventSender)

    If IsNumeric(interface_entree_generale_librairie.MontantPoint2Virgule(puccam(Index).Text)) = True Then
      puccam(Index).Text = CDbl(interface_entree_generale_librairie.MontantPoint2Virgule(puccam(Index).Text)).ToString("0.00")
    Else
      puccam(Index).Text = CDbl(interface_entree_generale_librairie.zerosivide(puccam(Index).Text)).ToString("0.00")
    End If
    ' The work row is refreshed only after the text is normalised, so it receives the formatted
    ' value.
    DETCCAM_MAJwork(Index, indexWork + Index, False, False)

  End Sub

  ''' <summary>
  ''' Same as puccam_KeyPress, but sets forced-data flag 1, the flag for the amount field.
  ''' </summary>
  Private Sub mtccam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mtccam.KeyPress
    conv_keyascii(eventArgs)
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = mtccam.GetIndex(eventSender)

    If mtccam(Index).ReadOnly = False Then
      Strfse.facfse.wprestCCAM(indexWork + Index).wdonneeforcee(1) = True
    End If

    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub mtccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mtccam.Leave
    Dim Index As Short = mtccam.GetIndex(eventSender)

    ' Text that is already numeric is kept as typed. Other text is converted point to comma and
    ' formatted with two decimals; text that is still not numeric, such as an emptied field, is
    ' left as it is.
    If IsNumeric(mtccam(Index).Text) = True Then
    ElseIf IsNumeric(interface_entree_generale_librairie.MontantPoint2Virgule(mtccam(Index).Text)) = True Then
      mtccam(Index).Text = CDbl(interface_entree_generale_librairie.MontantPoint2Virgule(mtccam(Index).Text)).ToString("0.00")
    End If
    DETCCAM_MAJwork(Index, indexWork + Index, False, False)

  End Sub

  ''' <summary>
  ''' Stores the nomenc entry in wdetaildent of the line's work row. Which check applies depends on
  ''' the value in field 13 of the current situation record.
  ''' </summary>
  Private Sub nomenc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nomenc.TextChanged
    Dim Index As Short = nomenc.GetIndex(eventSender)
    Dim nomenclatent As String

    If gmanuelle.enchargementdetail = True Then
      Exit Sub
    End If
    ' For this group of field-13 values the entry is stored only when it is numeric. Non-numeric
    ' text is kept on screen in the error colour and is not saved.
    If (Val(situcps(situec).Fields(13)) = 19) Or (Val(situcps(situec).Fields(13)) = 36) Or (Val(situcps(situec).Fields(13)) = 18) Or (Val(situcps(situec).Fields(13)) = 45) Or (Val(situcps(situec).Fields(13)) = 1) And (Strfse.facfse.prest(saisiefse(indc).prestfac(detpremlig + Index)).presta_Renamed = "SCM") Then
      nomenclatent = nomenc(Index).Text

      If IsNumeric(nomenclatent) = True Then
        Strfse.facfse.wprest(detpremlig + Index + 1).wdetaildent = nomenclatent
        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
      Else
        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
      End If
    End If

    ' For value 37 the text is always stored, and controlePrestaDetailCCAM only decides the
    ' colour. Invalid text is therefore saved but shown as an error.
    If Val(situcps(situec).Fields(13)) = 37 Then
      nomenclatent = nomenc(Index).Text
      Strfse.facfse.wprest(detpremlig + Index + 1).wdetaildent = nomenclatent
      If controlePrestaDetailCCAM(nomenclatent) = True Then
        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
      Else
        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
      End If
    End If

    ' Value 27 follows exactly the same store-then-colour rule as 37.
    If Val(situcps(situec).Fields(13)) = 27 Then
      nomenclatent = nomenc(Index).Text
      Strfse.facfse.wprest(detpremlig + Index + 1).wdetaildent = nomenclatent
      If controlePrestaDetailCCAM(nomenclatent) = True Then

        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
      Else
        nomenc(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Switches the CCAM search mode. CheckedChanged fires for the button being unchecked as well,
  ''' and the Checked test keeps only the newly selected one.
  ''' </summary>
  Private Sub Optionrccam_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Optionrccam.CheckedChanged
    If eventSender.Checked Then

      Dim Index As Short = Optionrccam.GetIndex(eventSender)
      ' Both menu captions are reset before the Select, so only mode 4 ends up with the per-act
      ' caption.
      RECH_mnuActe_ModifierMontant.Text = "Modifier votre montant personnel"
      ContextMenuActe_Modifiermontant.Text = "Modifier votre montant personnel"
      Select Case Index
        ' Modes 1 and 2 require at least min_lettres_rech_acte typed letters and hide the amount
        ' and reference-price menu entries. Modes 3 and 4 show those entries and have no minimum.
        Case 1
          ToolTip1.SetToolTip(Combmc,
                              "Saisissez une lettre et sélectionnez un mot clé dans la liste")
          ToolTip1.SetToolTip(selCCAM,
                              "Saisissez les premières lettres du code CCAM à afficher (" &
                              CStr(min_lettres_rech_acte) & " lettres minimum)")
          RECH_mnuActe_ModifierMontant.Visible = False
          RECH_mnuActe_PrixReferentiel.Visible = False
          ContextMenuActe_Modifiermontant.Visible = False
          ContextMenuActe_Prixreferentiel.Visible = False
        Case 2
          ToolTip1.SetToolTip(Combmc,
                              "Saisissez une lettre et sélectionnez un mot clé dans la liste")
          ToolTip1.SetToolTip(selCCAM,
                              "Saisissez les premières lettres du code CCAM à afficher (" &
                              CStr(min_lettres_rech_acte) & " lettres minimum)")
          RECH_mnuActe_ModifierMontant.Visible = False
          RECH_mnuActe_PrixReferentiel.Visible = False
          ContextMenuActe_Modifiermontant.Visible = False
          ContextMenuActe_Prixreferentiel.Visible = False
        Case 3
          ToolTip1.SetToolTip(Combmc,
                              "Sélectionnez un mot clé dans la liste ou tapez ses premières lettres")
          ToolTip1.SetToolTip(selCCAM,
                              "Saisissez les premières lettres du code CCAM à afficher")
          RECH_mnuActe_ModifierMontant.Visible = True
          RECH_mnuActe_PrixReferentiel.Visible = True
          ContextMenuActe_Modifiermontant.Visible = True
          ContextMenuActe_Prixreferentiel.Visible = True
        Case 4
          ToolTip1.SetToolTip(Combmc,
                              "Sélectionnez un mot clé dans la liste ou tapez ses premières lettres")
          ToolTip1.SetToolTip(selCCAM,
                              "Saisissez les premières lettres du code CCAM à afficher")
          RECH_mnuActe_ModifierMontant.Text = "Modifier le montant de cet acte"
          RECH_mnuActe_ModifierMontant.Visible = True
          RECH_mnuActe_PrixReferentiel.Visible = True
          ContextMenuActe_Modifiermontant.Text = "Modifier le montant de cet acte"
          ContextMenuActe_Modifiermontant.Visible = True
          ContextMenuActe_Prixreferentiel.Visible = True
      End Select
      ' If a result display is still running, Affichage_STOP asks it to stop, and DoEvents gives
      ' it a chance to see the flag before the list is rebuilt.
      If Affichage_EC = True Then
        Affichage_STOP = True
        Application.DoEvents()
      End If

      ' The search timer is off while the selection is rebuilt for the new mode. Re-enabling it
      ' afterwards restarts its countdown.
      TimerRechCCAM.Enabled = False
      RECH_ActualiserSelection(Index)
      TimerRechCCAM.Enabled = True
    End If

  End Sub

  ''' <summary>
  ''' ph and RE repeat the modifier-field pattern: a change refreshes the work row, and a click or
  ''' the + key opens the choice list.
  ''' </summary>
  Private Sub ph_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ph.TextChanged
    Dim Index As Short = ph.GetIndex(eventSender)

    DETCCAM_MAJwork(Index, indexWork + Index, True, False)
  End Sub

  Private Sub ph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ph.Click
    Dim Index As Short = ph.GetIndex(eventSender)
    DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, ph(Index), Index, False)
  End Sub

  Private Sub ph_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ph.KeyPress
    conv_keyascii(eventArgs)
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = ph.GetIndex(eventSender)
    KeyAscii = Asc(UCase(Chr(KeyAscii)))
    If KeyAscii = PLUS Then 'touche +
      DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, ph(Index), Index, False)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub ph_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ph.Leave
    Dim Index As Short = ph.GetIndex(eventSender)
    DET_CacherListeChoix()
  End Sub

  ''' <summary>
  ''' Handles the NGAP qualifier letter. It rejects D for some specialities, stores the letter in
  ''' wqualifdep, and recomputes the line for the free-of-charge case G.
  ''' </summary>
  Private Sub qd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles qd.TextChanged
    Dim Index As Short = qd.GetIndex(eventSender)

    ' messagedadm is cleared on every change, even while loading.
    messagedadm = False

    If gmanuelle.enchargementdetail = False Then

      ' For field-13 values 24 and 26 to 29, D is refused with a message and the field is emptied
      ' before it is stored.
      If (situcps(situec).Fields(13) = 24 Or situcps(situec).Fields(13) = 26 Or situcps(situec).Fields(13) = 27 Or situcps(situec).Fields(13) = 28 Or situcps(situec).Fields(13) = 29) Then
        If UCase(qd(Index).Text) = "D" Then
          MsgBox("Pas d'entente directe pour votre spécialité", MsgBoxStyle.Information, "TransCAM")
          qd(Index).Text = ""
        End If
      End If

      qd(Index).Text = UCase(qd(Index).Text)

      Strfse.facfse.wprest(detpremlig + Index + 1).wqualifdep = qd(Index).Text

      ' G sets the paid amount to 0 and recalculates base and rate.
      ' set_parametres_calcul_base_taux_remb must run before CalculBaseTauxRembW_140_NGAP. The
      ' calculation receives both the one-based work row and the zero-based detail index.
      If qd(Index).Text = "G" Then

        Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye = 0
        set_parametres_calcul_base_taux_remb()
        ssvfse.CalculBaseTauxRembW_140_NGAP(detpremlig + Index + 1, indc, detpremlig + Index)
        ' Writing the amount box fires montant_TextChanged, which finds the value equal to the
        ' stored amount and returns.
        montant(Index).Text = Strfse.facfse.wprest(detpremlig + Index + 1).wmontantpaye.ToString("0.00")

        ' Base and rate are read from the prest entry that the work row points to through
        ' wnoprestfac, not from prest(Index).
        baseremb(Index).Text = Strfse.facfse.prest(Strfse.facfse.wprest(detpremlig + Index + 1).wnoprestfac).baseremb.ToString("0.00")
        tauxremb(Index).Text = Strfse.facfse.prest(Strfse.facfse.wprest(detpremlig + Index + 1).wnoprestfac).tauxremb.ToString("0.00")
      End If

      ' 'F' checks Option1 for code 21 or an auxiliary's card (NGAP).
      If ((situcps(situec).Fields(13) = 21) Or (getTypeCpsActuelle = typeCps.Auxiliaire)) Then
        If UCase(qd(Index).Text) = "F" Then
          Option1.Checked = True
        End If
      End If
    End If
    ' Any change, including one made by picking from List3, hides the qualifier list.
    List3.Visible = False
  End Sub

  ''' <summary>
  ''' The + key shows List3 below this qualifier field. It does not refill the list, so the items
  ''' come from the last call to remplirlisteqd.
  ''' </summary>
  Private Sub qd_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles qd.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = qd.GetIndex(eventSender)

    If KeyAscii = PLUS Then 'touche +
      ' Positions go through twips and back because of the ImprimanteUtil conversions. Adding
      ' FrameNGAP's offset places the list in form coordinates under the field, which sits inside
      ' that frame.
      List3.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(qd(Index).Top) + ImprimanteUtil._PixelsToTwipsY(qd(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
      List3.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(qd(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
      List3.Visible = True
      List3.BringToFront()
      ' indjust records which line opened the list, so the chosen letter can be written to the
      ' right qd field.
      Teleservices.Vitale_declaration.indjust = Index
      KeyAscii = 0
    End If

    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Fills List3 with the qualifier letters for the current card type and sizes it to fit.
  ''' </summary>
  Sub remplirlisteqd()

    With List3
      .Items.Clear()
      .Items.Add("D - Entente directe")
      .Items.Add("E - Exigence particulière")
      .Items.Add("F - Déplacement non prescrit")
      .Items.Add("G - Acte gratuit")
      .Items.Add("N - Non remboursable")

      ' Only a prescriber's card (CCAM) gets the four overrun qualifiers A, M, B and C.
      If getTypeCpsActuelle() = typeCps.Prescripteur Then
        .Items.Add("A - Dépassement autorisé")
        .Items.Add("M - Dépassement maîtrisé")
        .Items.Add("B - Dépassement autorisé et entente directe")
        .Items.Add("C - Dépassement maîtrisé et exigence particulière")
        .Width = ImprimanteUtil._TwipsToPixelsX(3600)
      End If

      .Items.Add("L - Prestation soumise à un accord de prise en charge SMG")
      .Width = ImprimanteUtil._TwipsToPixelsX(4300)

      ' Height allows 200 twips per item plus 20. For example, 6 items give 1220 twips and 10
      ' items give 2020 twips.
      .Height = ImprimanteUtil._TwipsToPixelsY(.Items.Count * 200 + 20)
    End With

  End Sub

  ''' <summary>
  ''' A mouse press refills the list before showing it, so it matches the current card type. It is
  ''' then placed exactly as in qd_KeyPress.
  ''' </summary>
  Private Sub qd_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles qd.MouseDown
    Dim Index As Short = qd.GetIndex(eventSender)

    remplirlisteqd()

    List3.Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(qd(Index).Top) + ImprimanteUtil._PixelsToTwipsY(qd(Index).Height) + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Top))
    List3.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(qd(Index).Left) + ImprimanteUtil._PixelsToTwipsX(FrameNGAP.Left))
    List3.Visible = True
    List3.BringToFront()
    Teleservices.Vitale_declaration.indjust = Index
  End Sub

  Private Sub RE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RE.TextChanged
    Dim Index As Short = RE.GetIndex(eventSender)

    ' RE follows the same change and click pattern as the modifier fields.
    DETCCAM_MAJwork(Index, indexWork + Index, True, False)
  End Sub

  Private Sub RE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RE.Click
    Dim Index As Short = RE.GetIndex(eventSender)
    DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, RE(Index), Index, False)
  End Sub

  ''' <summary>
  ''' Arrow and navigation keys in RE are passed to DETCCAM_Deplacement with the control array and
  ''' line index, which handles moving between fields.
  ''' </summary>
  Private Sub RE_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RE.KeyDown
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000
    Dim Index As Short = RE.GetIndex(eventSender)
    'KeyCode -> code de la touche Shift->maj ou rien

    DETCCAM_Deplacement(RE, Index, KeyCode)
  End Sub

End Class
