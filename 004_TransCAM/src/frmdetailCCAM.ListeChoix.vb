' Runs the CCAM detail form's pop-up choice list, scrolls its entry rows, and copies one screen
' row into the shared CCAM work table. The textbox's name picks the kind of code list that
' getListeChoix returns. DET_ListeChoixAjouterLigne fills the list, which is then sized, placed
' above the textbox and has its current value checked. The screen rows show the work rows from
' indexWork on: the two scrollbar routines size their bars from wmaxLignCCAM and wmaxlign, and
' DETCCAM_Deplacement shifts that window one row on arrow and page keys. DETCCAM_MAJwork writes a
' row into wprestCCAM, may recalculate, then redraws through the same routines. Option Compare
' Text makes string comparisons here ignore case.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Teleservices.ImprimanteUtil
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.structures_publiques_fse
Imports TransCAM_Library.Strfse.facfse
Imports TransCAM_Library.Interface_entree_librairie
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.interface_entree_CCAM

Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' scrlbar scrolls the NGAP rows (presta) and scrollbarCCAM scrolls the CCAM rows (ccam); _SC_0
    ''' and _RE_0 are row-0 textboxes whose names the choice-list Select Case matches.
    ''' </summary>
    Public WithEvents scrlbar As System.Windows.Forms.VScrollBar
    Public WithEvents FrameNGAP As System.Windows.Forms.GroupBox
    Public WithEvents scrollbarCCAM As System.Windows.Forms.VScrollBar
    Public WithEvents _SC_0 As System.Windows.Forms.TextBox
    Public WithEvents _RE_0 As System.Windows.Forms.TextBox
    Public WithEvents FrameCCAM As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Pop-up list shared by every code field; each item's Text is a label and its Tag the code.
    ''' </summary>
    Public WithEvents listeOptions As System.Windows.Forms.ListView


    Sub DETCCAM_AfficherScrollbar()
        ' Stretches the bar from its own top to the bottom edge of the last visible CCAM row.
        scrollbarCCAM.Height = _TwipsToPixelsY(_PixelsToTwipsY(ccam(nbLignesSaisieCCAM - 1).Top) + _PixelsToTwipsY(ccam(nbLignesSaisieCCAM - 1).Height) - _PixelsToTwipsY(scrollbarCCAM.Top))


        ' The bar shows only when the work rows reach or pass the number of screen rows.
        If wmaxLignCCAM < nbLignesSaisieCCAM Then
            scrollbarCCAM.Visible = False
        Else
            scrollbarCCAM.Visible = True

        End If

        scrollbarCCAM.Minimum = 1
        If wmaxLignCCAM = 0 Then
            scrollbarCCAM.Maximum = 1

        Else

            Dim t As Integer

            ' A .NET scrollbar's highest reachable Value is Maximum - LargeChange + 1, so adding
            ' LargeChange - 1 makes t that top value. Example: 12 work rows and 8 screen rows give
            ' t = 6, so the first shown row can go up to 6.
            t = wmaxLignCCAM - nbLignesSaisieCCAM + 2

            If t > 0 Then scrollbarCCAM.Maximum = t + scrollbarCCAM.LargeChange - 1 _
                Else scrollbarCCAM.Maximum = wmaxLignCCAM + scrollbarCCAM.LargeChange - 1

            If scrollbarCCAM.Maximum = 0 Then scrollbarCCAM.Maximum = 0
        End If
    End Sub

    Sub NGAP_AfficherScrollbar()

        scrlbar.Height = _TwipsToPixelsY(_PixelsToTwipsY(presta(nbLignesSaisieNGAP - 1).Top) + _
                                         _PixelsToTwipsY(presta(nbLignesSaisieNGAP - 1).Height) - _PixelsToTwipsY(scrlbar.Top))

        'Affichage des lignes NGAP

        Dim hauteur As Integer
        hauteur = _PixelsToTwipsY(FrameNGAP.Height) - 200
        ' indaffdetail is a shared field, set here to one past the last NGAP work row.
        indaffdetail = wmaxlign + 1

        If indaffdetail - 1 <= nbLignesSaisieNGAP Then
            scrlbar.Visible = False
            ' With every row on screen the bar is hidden, but Maximum still follows the row count.
            scrlbar.Maximum = indaffdetail - 1 + scrlbar.LargeChange - 1
        Else
            scrlbar.Visible = True
            ' The top reachable Value becomes wmaxlign - nbprvis; for example, 15 rows with 10
            ' visible allow values up to 5.
            scrlbar.Maximum = indaffdetail - nbprvis - 1 + scrlbar.LargeChange - 1
        End If

    End Sub
    Sub DET_AfficherListeChoix(ByRef pActe As String, ByRef pActivite As String, ByRef c As System.Windows.Forms.TextBox, ByRef ind As Short, Optional ByRef alignerDroite As Boolean = False)
        'retourne la liste des codes possible et la met en forme
        'elle les libellés correspondants au code
        'puis les affiche dans le Listview

        Dim i As Short
        Dim types As typeChoixDetails
        Dim lalistechoix As List(Of choixDetail)
        Dim date_s As String = ""
        Dim retourneur As Boolean
        Dim largeurListe As Integer = 0


        ' The flag is reset to False only at the end of a full display, not on the early exits
        ' below.
        encourschargementliste = True
        If ind = indexAjoutCCAM Then Exit Sub
        ' CDate raises an error if the first prestation date is not a valid date; the date is
        ' passed on as yyyyMMdd along with the raw text.
        date_s = CDate(datprest(0).Text).ToString("yyyyMMdd")
        listeOptions.Width = _TwipsToPixelsX(3000)
        ' Records which textbox the list serves so that other code of the form can reach it.
        ControleCourantPourListe = c
        listeOptions.Items.Clear()
        retourneur = False

        ' The field is named by its array's name up to the second "_" (a loaded row's control is
        ' named after row 0's, "_act_0_3"); an unknown control shows a message and no list.
        Select Case UCase(Microsoft.VisualBasic.Left(c.Name, InStr(2, c.Name, "_")) & "0")
            ' Example: "_mod2_4" has its second "_" at position 6, so the key is "_mod2_" & "0",
            ' that is "_MOD2_0". Each case also sets the list's width in twips, converted to
            ' pixels.
            Case "_RE_0"
                types = typeChoixDetails.REMBOURSEMENT_EXCEPTIONNEL
                largeurListe = _TwipsToPixelsX(1500)
            Case "_SC_0"
                types = typeChoixDetails.SUPLEMENT_DE_CHARGE
                largeurListe = _TwipsToPixelsX(3500)
            Case "_ACT_0"
                types = typeChoixDetails.CODE_ACTIVITE
                largeurListe = _TwipsToPixelsX(2500)
            Case "_PH_0"
                types = typeChoixDetails.CODE_PHASE
                largeurListe = _TwipsToPixelsX(2500)
            Case "_MOD1_0"
                types = typeChoixDetails.MODIFICATEUR1
                largeurListe = _TwipsToPixelsX(6000)
            Case "_MOD2_0"
                types = typeChoixDetails.MODIFICATEUR2
                largeurListe = _TwipsToPixelsX(6000)
            Case "_MOD3_0"
                types = typeChoixDetails.MODIFICATEUR3
                largeurListe = _TwipsToPixelsX(6000)
            Case "_MOD4_0"
                types = typeChoixDetails.MODIFICATEUR4
                largeurListe = _TwipsToPixelsX(6000)
            Case "_JUST1_0"
                types = typeChoixDetails.JUSTIFICATIF_EXONERATION
                largeurListe = _TwipsToPixelsX(5600)
            Case "_QDCCAM_0"
                types = typeChoixDetails.QUALIFICATIF_DEPENSE
                largeurListe = _TwipsToPixelsX(4500)
            Case "_EPCCAM_0"
                types = typeChoixDetails.CODE_ENTENTE_PREALABLE
                largeurListe = _TwipsToPixelsX(3000)
            Case "_CRCCAM_0"
                types = typeChoixDetails.CODE_REGROUPEMENT
                largeurListe = _TwipsToPixelsX(3000)
            Case "_CACCAM_0"
                types = typeChoixDetails.ASSOCIATION_NON_PREVUE
                largeurListe = _TwipsToPixelsX(6000)
            Case Else
                MsgBox(c.Name & " non trouvé")
                Exit Sub
        End Select

        ' Reads the row's CCAM code, activity and four modifiers at ind, so the choices depend on
        ' what the row already holds; retourneur comes back True when no list should be shown.
        lalistechoix = getListeChoix(retourneur, types, datprest(0).Text, date_s, ccam(ind).Text, act(ind).Text, pActe, pActivite, mod1(ind).Text, mod2(ind).Text, mod3(ind).Text, mod4(ind).Text)

        If retourneur <> True Then
            For k As Integer = 0 To lalistechoix.Count - 1
                DET_ListeChoixAjouterLigne(lalistechoix.Item(k).libelle, lalistechoix.Item(k).code, lalistechoix.Item(k).choixPossible)
            Next
        Else
            Exit Sub
        End If

        listeOptions.Width = largeurListe
        ' positionnement en fonction du réglage demandé avec le code:
        ' true: liste alignée sur le bord droite de la zone de saisie
        ' false: liste alignée sur le bord gauche de la zone de saisie
        If alignerDroite = True Then
            ' c's coordinates are relative to FrameCCAM, so the frame's Left is added; the
            ' right-aligned form subtracts the list width so both right edges meet.
            listeOptions.Left = _TwipsToPixelsX(_PixelsToTwipsX(c.Left) + _PixelsToTwipsX(c.Width) + _PixelsToTwipsX(FrameCCAM.Left) - _PixelsToTwipsX(listeOptions.Width))
        Else
            listeOptions.Left = _TwipsToPixelsX(_PixelsToTwipsX(c.Left) + _PixelsToTwipsX(FrameCCAM.Left))
        End If
        ' An empty list is never made visible, although its width and left edge have already
        ' changed.
        If listeOptions.Items.Count = 0 Then Exit Sub

        'Gestion de l'affichage de la liste , si 10 < valeurs possibles, Scroll et s'il y a moins de 10 valeurs on affiche le nombre dans la liste
        If listeOptions.Items.Count > 10 Then
            ' Each row takes font height + 4 pixels, with at most 10 rows shown. Example: a
            ' 13-pixel font gives 17 * 10 + 5 = 175 pixels, or 56 pixels for 3 items.
            listeOptions.Height = (listeOptions.Items.Item(0).Font.Height + 4) * 10 + 5
        Else
            listeOptions.Height = (listeOptions.Items.Item(0).Font.Height + 4) * listeOptions.Items.Count + 5
        End If

        ' Places the list's bottom edge on the textbox's top edge, so it opens upward.
        listeOptions.Top = _TwipsToPixelsY(_PixelsToTwipsY(c.Top) - _PixelsToTwipsY(listeOptions.Height) + _PixelsToTwipsY(FrameCCAM.Top))


        listeOptions.Columns.Item(0).Width = listeOptions.Width - 20

        For i = 0 To listeOptions.Items.Count - 1

            ' Only the first item whose code equals the field's current text, ignoring case, is
            ' checked and scrolled into view.
            If (listeOptions.Items.Item(i).Tag = c.Text) Then
                listeOptions.Items.Item(i).Checked = True
                listeOptions.Items.Item(i).EnsureVisible()  'Apres avoir sélectionné la valeur de la liste.
                Exit For
            End If

        Next i

        listeOptions.Enabled = True
        listeOptions.Visible = True

        ' Brings the list above the frame's controls that it overlaps.
        listeOptions.BringToFront()

        encourschargementliste = False

    End Sub
    ''' <summary>
    ''' Hides and disables the list only; its items and ControleCourantPourListe stay as they were.
    ''' </summary>
    Sub DET_CacherListeChoix()
        listeOptions.Enabled = False
        listeOptions.Visible = False
    End Sub

    Sub DET_ListeChoixAjouterLigne(ByRef lib_Renamed As String, ByRef val_Renamed As String, ByRef choixpossible As Boolean)
        Dim litm As ListViewItem
        Dim c As System.Drawing.Color

        ' Choices flagged as not possible are still listed, but in red.
        If choixpossible = True Then
            c = Color.Black
        Else
            c = Color.Red
        End If

        litm = listeOptions.Items.Add("")
        litm.Text = lib_Renamed
        ' The Tag holds the code that DET_AfficherListeChoix compares with the textbox text.
        litm.Tag = val_Renamed
        litm.ForeColor = c
        ' The tooltip shows "..." plus the last 77 characters of the label, or "..." plus the
        ' whole label when it is shorter.
        litm.ToolTipText = "..." & Microsoft.VisualBasic.Right(lib_Renamed, 77)


    End Sub


    ''' <summary>
    ''' Copies screen row indexEcran into work row indexW, then recalculates unless pasDeCalcul is
    ''' set. RECALCULglobal widens the recalculation to every work row.
    ''' </summary>
    Function DETCCAM_MAJwork(ByRef indexEcran As Short, ByRef indexW As Integer, ByRef RECALCULglobal As Boolean, ByRef pasDeCalcul As Boolean) As Boolean

        ' D.R.0 procedure de chargement
        Static ControlSaisieEncours As Boolean

        If enChargementDetCCAM Then Exit Function
        ' The Static flag keeps its value between calls, so a call made while another is still
        ' running returns at once.
        If ControlSaisieEncours Then Exit Function
        If indexW > wmaxLignCCAM Then Exit Function
        ControlSaisieEncours = True

        ' A blank amount clears forced flag 1 of the work row.
        If Len(mtccam(indexEcran).Text) = 0 Then If TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdonneeforcee(1) = True Then TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdonneeforcee(1) = False

        ' Runs the form's row check on the screen row before its fields are copied.
        DETCCAM_ControleLigneSaisie(indexEcran, False)


        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wremboursementexceptionnelCCAM = RE(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wsupplementchargeCCAM = SC(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wactiviteCCAM = act(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wphasetraitementCCAM = ph(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdetaildent = dentccam(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmodCCAM.modAMO(1) = mod1(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmodCCAM.modAMO(2) = mod2(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmodCCAM.modAMO(3) = mod3(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmodCCAM.modAMO(4) = mod4(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wcodjustifccam = just1(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wqualifdep = qdccam(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wep = epccam(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdatep = epdateccam(indexEcran).Text
        ' The unit price is stored only when the text is numeric and forced flag 3 is set,
        ' converted by MontantPoint2Virgule when that result is numeric. Any other case clears
        ' flag 3 and leaves the stored price unchanged.
        If IsNumeric(puccam(indexEcran).Text) And TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdonneeforcee(3) = True Then If IsNumeric(MontantPoint2Virgule(puccam(indexEcran).Text)) Then TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wprixunitaire = MontantPoint2Virgule(puccam(indexEcran).Text) _
            Else TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wprixunitaire = puccam(indexEcran).Text _
        Else TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wdonneeforcee(3) = False
        ' A numeric amount is stored the same way; anything else, including blank, stores 0.
        If IsNumeric(mtccam(indexEcran).Text) Then If IsNumeric(MontantPoint2Virgule(mtccam(indexEcran).Text)) Then TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmontantpaye = MontantPoint2Virgule(mtccam(indexEcran).Text) _
        Else TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmontantpaye = mtccam(indexEcran).Text _
        Else TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wmontantpaye = 0
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wregroupementCCAM = crccam(indexEcran).Text
        TransCAM_Library.Strfse.facfse.wprestCCAM(indexW).wassociationCCAM = caccam(indexEcran).Text

        If Not pasDeCalcul Then
            set_parametres_calcul_base_taux_remb()

            Dim indexDeb, indexFin As Short
            ' Work rows are numbered from 1, so a global recalculation spans 1 to wmaxLignCCAM.
            If RECALCULglobal = True Then
                indexDeb = 1
                indexFin = wmaxLignCCAM
            Else
                indexDeb = indexW
                indexFin = indexW
            End If
            recalculWork(indexW, indexDeb, indexFin, brccam(indexEcran).Text, datprest(0).Text)
        End If
        DETCCAM_AfficherScrollbar()
        ' Redraws from the current first shown work row so the screen reflects the recalculated
        ' values.
        DETCCAM_AffichageDetail(indexWork)
        ControlSaisieEncours = False

    End Function


    Sub DETCCAM_Deplacement(ByRef c As Object, ByRef ind As Short, ByRef KeyCode As Short)
        ' cette sub gere notament le scrolling des champs de saisie
        On Error GoTo fin
        ' Key codes 34/33 are Page Down/Page Up; each moves the bar by one row within its
        ' reachable range.
        If KeyCode = 34 Then
            If scrollbarCCAM.Value < scrollbarCCAM.Maximum - scrollbarCCAM.LargeChange + 1 _
                Then scrollbarCCAM.Value = scrollbarCCAM.Value + 1

        End If

        If KeyCode = 33 Then
            If scrollbarCCAM.Value > scrollbarCCAM.Minimum _
                Then scrollbarCCAM.Value = scrollbarCCAM.Value - 1
        End If


        'bottom de descente
        If KeyCode = 40 Then
            ' The add row is the last one, so Down does nothing there.
            If ind = indexAjoutCCAM Then
                Exit Sub
            End If
            ' ind is ByRef, so the caller sees the moved index.
            ind = ind + 1
            If c(ind).Visible = True Then
                c(ind).SetFocus()
                c(ind).SelStart = 0
                c(ind).SelLength = 0
            Else
                ' The next row is hidden, so the window scrolls one work row unless the end of the
                ' work rows has been reached.
                If ind + indexWork - 1 > wmaxLignCCAM Then Exit Sub
                DETCCAM_AfficherScrollbar()
                DETCCAM_AffichageDetail(indexWork + 1)
                ' After the shift the target work row sits one screen row higher, so focus goes to
                ' ind - 1, or to ind - 2 if that one is hidden. Landing on the add row empties it.
                If c(ind - 1).Visible = True Then
                    c(ind - 1).SetFocus()
                    c(ind - 1).SelStart = 0
                    c(ind - 1).SelLength = 0
                    If ind - 1 = indexAjoutCCAM Then c(ind - 1).Text = ""
                Else
                    c(ind - 2).SetFocus()
                    c(ind - 2).SelStart = 0
                    c(ind - 2).SelLength = 0
                    If ind - 2 = indexAjoutCCAM Then c(ind - 2).Text = ""
                End If
            End If
        End If
        'bottom de montée
        If KeyCode = 38 Then
            ind = ind - 1
            ' Up from the top screen row leaves ind at -1 and scrolls the window back one row,
            ' unless it already starts at work row 1; focus does not move.
            If ind < 0 Then

                If indexWork = 1 Then Exit Sub
                DETCCAM_AfficherScrollbar()
                DETCCAM_AffichageDetail(indexWork - 1)
            Else
                If c(ind).Visible = True Then
                    c(ind).SetFocus()
                    c(ind).SelStart = 0
                    c(ind).SelLength = 0
                End If
            End If
        End If
        Exit Sub
fin:

    End Sub

End Class
