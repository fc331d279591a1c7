' Handles the act-entry grid of the care sheet (feuille de soins) form: clicking, focusing, typing
' in and leaving a line box, choosing an act from a popup list, switching between the recto and
' verso panels, and starting a new sheet. Entering a line goes through cp_GotFocus, which records
' the line in pfds.oligec. Leaving it goes through cp_LostFocus, which validates the act for that
' same line and then reloads detail, rates and totals. Several shared flags (enLostFocus,
' enSaisieActe, pfds.enkey, Vitale_declaration.forclost) skip or block this leave processing, so
' the order in which they are set and cleared matters.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library
Imports Fisigrille
Imports Teleservices

Partial Friend Class Formsoin
    Inherits System.Windows.Forms.Form

#Region "Déclaration des constantes et variables"

    Public WithEvents _saiprescripteur_0 As System.Windows.Forms.TextBox
    Public WithEvents _saiprescripteur_2 As System.Windows.Forms.TextBox

#End Region

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

        ' A zero benec means no beneficiary is selected, so there is nothing to bill and the
        ' current sheet is left as it is.
        If structures_publiques_cartevitale.benec = 0 Then
            VB.MsgBox("Il faut au moins choisir un patient" & vbLf & vbCr & "Ou bien lire une carte VITALE")
            Exit Sub
        End If
        Vitale_declaration.oklirevitale = 0
        ' When stockage_saisie_brouillon returns True, the new sheet is not started and the
        ' current entry stays in place.
        If stockage_saisie_brouillon() Then
            Exit Sub
        End If
        initialisationNouvelleFeuilleDeSoins()

        loadrecto()
        Montantregle.Text = ""
        mtpaye.Text = ""
        c(5).Text = "0.00"
        ' From here on, errors are ignored, so failing to give focus to the first line box does
        ' not stop the cursor and flag resets below.
        On Error Resume Next
        tableaucp(0).Focus()
        ' The value -1 (VB True) is restored only after the form has been reset; it was 0 while
        ' the reset ran.
        Vitale_declaration.oklirevitale = -1
        System.Windows.Forms.Cursor.Current = Cursors.Default
        modifcomboprescripteur = False
    End Sub


    Private Sub conventionreferent_Click(ByRef Value As Short)
        ' A zero Value clears the referring-doctor flag, and any other value sets it.
        If Value = 0 Then
            facfse.ident.patientmedecinreferent = False
        Else
            facfse.ident.patientmedecinreferent = True
        End If
    End Sub

    Public Sub cp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        List1.Visible = False

        ' The previously current box is processed as if it had lost focus before cpencours moves
        ' on, so its line is validated and totals are updated before the new line opens.
        If cpencours <> -1 Then cp_LostFocus(tableaucp(cpencours), eventArgs)
        cpencours = eventSender.tag

        structures_publiques_librairie.lostFocus = True
        cp_GotFocus(eventSender, eventArgs)
        ' The Clinadent partial-save display refresh runs only when the ini switch is exactly 1
        ' and the patient comes from Clinadent.
        If 1 = GetPrivateProfileInt("General", "clinadent", 0, tcecini) Then
            If GestionDesPatientsClinadent.patientClinadent Then voirenregpartiel()
        End If


    End Sub

    Public Sub cp_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' While the act list window is visible, entering a box changes nothing, so the line chosen
        ' by right-click stays current.
        If Not fListeActes Is Nothing Then
            If fListeActes.Visible Then
                Exit Sub
            End If
        End If

        If pfds.oligec < 0 Then Exit Sub

        enregreg.Enabled = False
        frmMain.fMainForm.enregregseul.Enabled = False

        ' Keeps the act and date of the line being left, before pfds.oligec is changed below.
        wprestasaisie = saisiefse(pfds.oligec).prestasaisie
        wdatesaisie = saisiefse(pfds.oligec).datesaisie

        If Not pfds.enkey Then
            pfds.ligec = pfds.premlig + eventSender.tag

            Label21.Text = pfds.ligec + 1

            'Ouvrir la ligne choisie pour la saisie
            saisiePrestation.SP_Gotfocus(tableaucp(eventSender.tag), saisiefse(pfds.ligec).prestasaisie, pfds.ligec, False)
            ' tpAmoCOXapplique makes the COX act tick tpamo only the first time. If the user
            ' unticks it afterwards, it is not ticked again.
            If saisiefse(pfds.ligec).prestasaisie = "COX" And Not tpAmoCOXapplique Then
                tpamo.Checked = True
                tpAmoCOXapplique = True
            End If

            'On garde une copie de cette ligne pour la remettre en place après saisie du coeff ODC par exple
            pfds.oligec = pfds.ligec


            ' A line with an empty date is given today's date as dd/MM/yyyy when it is entered.
            If datact.Item(eventSender.tag).Text = "" Then
                datact.Item(eventSender.tag).Text = VB.Now.ToString("dd/MM/yyyy")
            End If
        Else
            ' enkey suppresses one focus entry and is consumed here. cp_LostFocus also skips its
            ' work while enkey is set.
            pfds.enkey = False
        End If

    End Sub

    Sub cp_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Interface_pour_library_transCAM_sortie.set_parametres_mise_en_forme_fse()
        sai_keydown(sender, e)
        ' Marking the key handled stops the TextBox's default processing, so sai_keydown alone
        ' decides what the key does.
        e.Handled = True

    End Sub


    Public Sub afffds()
        Dim i As Short
        Dim j As Short

        t(4).Text = facfse.ident.atnbjours
        t(5).Text = facfse.ident.atdatefin
        _saiprescripteur_0.Text = facfse.ident.datpres
        _saiprescripteur_1.Text = facfse.ident.nomprescrip
        _saiprescripteur_2.Text = facfse.ident.idprescripteur
        ' Focuses every line box in turn and pumps messages after each one. The focus events
        ' raised this way open and then validate each line, which refreshes all the line details.
        ' When nbligs1 is 0, nothing is refreshed.
        For i = 0 To pfds.nbligs1 - 1
            tableaucp(i).Focus()
            ' On loop on the computer for not to let cpu to 100 %
            For j = 1 To 100
                System.Windows.Forms.Application.DoEvents()
            Next

        Next

    End Sub

    Public Sub btrectoclick()
        btrecto.Visible = False
        btverso.Visible = True
        fdsrecto = True
        sspanelBT.Visible = False

        SSPanelrecto.Visible = True

        ' The pfds colours are stored as OLE colour values and are converted to .NET colours here.
        SSPanelrecto.BackColor = ColorTranslator.FromOle(pfds.couleurpg)
        SSPanel110.BackColor = ColorTranslator.FromOle(pfds.couleurpp)
        SSPanel111.BackColor = ColorTranslator.FromOle(pfds.couleurpp)
        SSPanel112.BackColor = ColorTranslator.FromOle(pfds.couleurpp)
        SSPanel113.BackColor = ColorTranslator.FromOle(pfds.couleurpp)
        SSPanel114.BackColor = ColorTranslator.FromOle(pfds.couleurpp)
        SSPanel111.ForeColor = Me.BackColor
        SSPanel113.ForeColor = Me.BackColor

        SSPanel16.BackColor = SSPanel111.BackColor
        SSPanel18.BackColor = SSPanel111.BackColor
        SSPanel19.BackColor = SSPanel111.BackColor
        SSPanel15.BackColor = SSPanel111.BackColor

        SSPanel16.BackColor = SSPanel111.BackColor
        SSPanel18.BackColor = SSPanel111.BackColor

        sspanelBT.Visible = True
        SSPanelverso.Visible = False

        optfds.Top = 0
        loadrecto()
        ' The insured person's registration number and key are filled in only when a beneficiary
        ' is selected. Otherwise they are cleared so that no previous patient's data remains.
        If benec > 0 Then
            r(0).Text = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
            r(1).Text = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        Else
            r(0).Text = ""
            r(1).Text = ""
        End If
        ' The option panel and both buttons are brought back above the panel that has just been
        ' shown, otherwise it would cover them.
        optfds.BringToFront()
        btrecto.BringToFront()
        btverso.BringToFront()

        charger_sup_assure()
    End Sub

    Public Sub btversoclick()
        btverso.Visible = False
        btrecto.Visible = True
        fdsrecto = False
        sspanelBT.Visible = False

        ' The verso panel is pinned to the form's top-left corner before it is shown.
        SSPanelverso.Top = 0 : SSPanelverso.Left = 0

        SSPanelverso.Visible = True

        sspanelBT.Visible = True

        SSPanelrecto.Visible = False
        optfds.Top = 0
        optfds.BringToFront()

        btrecto.BringToFront()
        btverso.BringToFront()
    End Sub
    Function loadnewdoc() As Short
        'permet de lancer la saisie d'une nouvelle feuille de soins sans repasser par le menu généré dans BT, cette fonction ajoute aussi la mise à zero des champs resservis à l'init ou au lancement d'une nouvelle FDS, elle est utilisée pour remise à zero optimisé ou directe
        Interface_pour_library_transCAM_sortie.set_parametres_mise_en_forme_fse()
        Dim i

        '29/01/2007 Vérif qu'une ligne de prestation n'est pas saisie avant de lancer l'initialisation de la prochaine feuille
        If saisiefse(0).prestasaisie <> "" Or saisiefse(1).prestasaisie <> "" Then
            If (VB.MsgBox("Attention la feuille précédente va être annulée !", MsgBoxStyle.OkCancel)) = MsgBoxResult.Cancel Then
                Exit Function
            End If
        End If

        ' Switching to the verso first hides the recto panel while the fields are reset and
        ' reloaded.
        btversoclick()

        initialisationNouvelleFeuilleDeSoins()

        loadrecto()
        casParticuliersFrm.victimeAttentat = False
        casParticuliersFrm.OriginePrescription = ""
        Montantregle.Text = ""
        mtpaye.Text = ""
        c(5).Text = "0.00"
        datact(0).Focus()
        tableaucp(0).Focus()
        For i = 1 To 100
            System.Windows.Forms.Application.DoEvents()
        Next
        Vitale_declaration.oklirevitale = -1
        Cursor.Current = Cursors.Default

        modifcomboprescripteur = False
        Return -1
    End Function


    Public Sub cp_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' On an empty line, pavGenere is cleared before the first keystroke is handed to the act
        ' entry.
        If saisiefse(pfds.ligec).prestasaisie.Length = 0 Then
            saisiefse(pfds.ligec).pavGenere = False
        End If
        saisiePrestation.SP_KeyPress(sender, e, saisiefse(pfds.ligec).prestasaisie, pfds.ligec)
        e.Handled = True
        ' Any typed key sets oklirevitale to 0, the same value used while Command5_Click resets
        ' the sheet.
        Vitale_declaration.oklirevitale = 0
    End Sub
    Private Function validerAld_Ligne() As Boolean
        Dim bloquer As Boolean
        Dim myTitre = "Attention "
        Dim myMessageProtocole As String
        Dim Style As MsgBoxStyle

        myMessageProtocole = "Réponse à la question soins en rapport avec le protocole ALD Obligatoire" & ControlChars.CrLf & ControlChars.CrLf
        myMessageProtocole = myMessageProtocole & "Les soins sont-ils en rapport avec le protocole ALD ?" & ControlChars.CrLf
        ' Yes returns True. No, or any other answer, returns False.
        Style = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton3
        Select Case MsgBox(myMessageProtocole, Style, myTitre)
            Case MsgBoxResult.Yes
                bloquer = True
            Case MsgBoxResult.No
                bloquer = False
            Case Else
                bloquer = False
        End Select
        Return bloquer
    End Function

    '22/09/2016 ALD MAJ V2
    Private Sub cp_LostFocus(sender As Object, e As EventArgs)

        'ajout 09/09/2014 pour intégration VITALE2
        If enFermetureApplication Then Exit Sub
        'fin ajout 09/09/2014 pour intégration VITALE2

        '02/04/2013 Workaround concernant débordement de stack
        If enLostFocus Then Exit Sub
        ' enSaisieActe is set by cp_MouseDown while the act list is open, so the focus changes it
        ' causes do not validate the line halfway through a selection.
        If enSaisieActe Then Exit Sub
        '02/04/2013 fin modif

        If pfds.oligec < 0 Then Exit Sub

        ' enLostFocus is set only after all the early exits, so those exits never leave it stuck
        ' to True.
        enLostFocus = True

        If pfds.enkey = False Then

            Interface_pour_library_transCAM_sortie.SP_LostFocus(tableaucp(sender.tag), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)

            ' forclost skips the recalculation for a single pass and is cleared at the end of this
            ' method.
            If Not Vitale_declaration.forclost Then
                set_parametres_ligne_presta()
                chgdetfds_interface(pfds.oligec)

                If Interface_entree_cps.ps_concerne_parcours() Then
                    geretopparcours()
                End If

                'si deboire de MAJ des champs de saisie après saisie dans la prestation (ex : ALD...) la consolidation se fera dans cette fonction ci
                set_parametres_calcul_base_taux_remb()
                recalcul_fse()


                'Ici on vient gérer la récupération du champ ald de l'entête sur la premiere ligne de soins
                If pfds.oligec = 0 Then
                    saisiefse(pfds.oligec).ald = facfse.ident.aldfse
                Else
                    Dim ald_v As String
                    Dim aldExoActive As Boolean
                    aldExoActive = False
                    If VITALE.benef Is Nothing Then
                    Else
                        If VITALE.benef(benec).Fields Is Nothing Then
                        Else
                            ald_v = voirald_maj(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO)
                            If ald_v = "1" OrElse ald_v = "2" OrElse ald_v = "3" Then
                                aldExoActive = True
                            End If
                        End If
                    End If


                    If saisiefse(pfds.oligec).ald = "" And saisiefse(pfds.oligec).prestasaisie.Length > 0 And aldExoActive And Not enTrainDePoserQuestionALD Then
                        ' The flag blocks a second ALD question while the message box from the
                        ' first one is still open. The answer is stored as O or N.
                        enTrainDePoserQuestionALD = True
                        saisiefse(pfds.oligec).ald = IIf(validerAld_Ligne, "O", "N")
                        enTrainDePoserQuestionALD = False
                    End If
                End If
                '02/09/2020 chgt règle
                '03/11/2020 MAJ sans vitale légitime
                '04/08/2021 MAJ normalisation sans vitale légitime
                If GetPrivateProfileInt("general", "autorisersansvitale", IIf(situcps(situec).Fields(13) = "37", 1, 0), fisisoinini) = 0 Then
                    Dim isTeleMed = Interface_entree_librairie.possedeUnActeDeTelemedecine()
                    Dim isIvg = Interface_entree_librairie.possedeUnActeDeIVG()
                    If isTeleMed Or isIvg Or facfse.ident.fseAnonyme >= 0 Then
                        mdfse(2).Text = "Sans Vitale"
                    Else
                        mdfse(2).Text = "Dégradée"
                    End If
                End If
                voirenregpartiel()
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' The one-pass forclost skip and the re-entry guard are both cleared, so the next focus
        ' change validates normally.
        Vitale_declaration.forclost = False
        enLostFocus = False
    End Sub
    Private Sub cp_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim i
        Dim shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = Teleservices.ImprimanteUtil._PixelsToTwipsX(eventArgs.X)
        Dim y As Single = Teleservices.ImprimanteUtil._PixelsToTwipsY(eventArgs.Y)
        ' The box clicked takes the keyboard, also when it is still the sheet's active control from
        ' before a window that took the focus (Mono does not give it back to that control itself).
        eventSender.Focus()

        ' Here the tag is used directly as the line index, without the premlig offset. Clicks on a
        ' line with no valid date do nothing further.
        If Not IsDate(saisiefse(eventSender.tag).datesaisie) Then
            Exit Sub
        End If


        If situcps(situec).Fields Is Nothing Then Exit Sub

        Dim estNouveauListeActes As Boolean = False
        ' The act list form is created on the first right-click and then reused.
        If fListeActes Is Nothing Then
            fListeActes = New ListeActes
            estNouveauListeActes = True
        End If

        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ' enSaisieActe stays set from here until the chosen act has been validated, so
            ' cp_LostFocus ignores the focus changes caused by the popup.
            enSaisieActe = True

            If saisiefse(eventSender.tag).prestasaisie.Length = 0 Then
                saisiefse(eventSender.tag).pavGenere = False
            End If

            'positionnement de la liste des actes
            fListeActes.Left = Teleservices.ImprimanteUtil._TwipsToPixelsX(Teleservices.ImprimanteUtil._PixelsToTwipsX(frmMain.fMainForm.Left) + Teleservices.ImprimanteUtil._PixelsToTwipsX(tableaucp(eventSender.tag).Left) + 200)
            fListeActes.Top = Teleservices.ImprimanteUtil._TwipsToPixelsY(Teleservices.ImprimanteUtil._PixelsToTwipsY(frmMain.fMainForm.Top) + Teleservices.ImprimanteUtil._PixelsToTwipsY(tableaucp(eventSender.tag).Top) + 1000)

            ' enSaisieActe is briefly cleared while TopMost is set, so any focus loss raised at
            ' that moment is processed normally.
            enSaisieActe = False
            fListeActes.TopMost = True
            enSaisieActe = True
            FormSoin_Instance.fListeActes.BringToFront()

            If estNouveauListeActes Then
                fListeActes.Show()
            Else
                fListeActes.Visible = True
            End If

            ' Pumps messages every 10 ms until the list hides itself. This makes the right-click
            ' wait for the user's choice, much like a modal dialog.
            While fListeActes.Visible
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            End While
            Vitale_declaration.forclost = False

            ' The line is reopened with the act chosen in the list and then validated only if an
            ' act was actually chosen.
            saisiePrestation.SP_Gotfocus(tableaucp(eventSender.tag), saisiefse(eventSender.tag).prestasaisie, eventSender.tag, False)

            For i = 1 To 200
                System.Windows.Forms.Application.DoEvents()
            Next

            ' attention si LostFoucus est lancé plusieurs fois
            ' (Voir conditions dans LostFoucus), la fds risque d'imploser
            Vitale_declaration.forclost = False
            If saisiefse(eventSender.tag).prestasaisie <> "" Then
                Interface_pour_library_transCAM_sortie.SP_LostFocus(tableaucp(eventSender.tag), saisiefse(eventSender.tag).prestasaisie, eventSender.tag)
                For i = 1 To 200
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If

            enSaisieActe = False
            ' enchargementdetail is set while the line detail and rates are reloaded and cleared
            ' before the totals are recomputed. This repeats cp_LostFocus's recalculation, which
            ' was skipped during the selection.
            gmanuelle.enchargementdetail = True
            set_parametres_ligne_presta()
            chgdetfds_interface(pfds.oligec)
            If Interface_entree_cps.ps_concerne_parcours() Then
                gereaffichageparcours(0, False)
            End If
            set_parametres_calcul_base_taux_remb()
            gmanuelle.enchargementdetail = False

            recalcul_fse()


            voirenregpartiel()
        End If

        If eventArgs.Button = System.Windows.Forms.MouseButtons.Middle Then
            ' A middle click sends F8 to the focused control, and therefore to this box after the
            ' Focus call above.
            System.Windows.Forms.SendKeys.Send("{F8}")
        End If
        If (eventArgs.Button = System.Windows.Forms.MouseButtons.Left) Then
            Vitale_declaration.forclost = False

            ' A left click only reopens the clicked line for entry. Validation is left to the next
            ' focus loss.
            saisiePrestation.SP_Gotfocus(tableaucp(eventSender.tag), saisiefse(eventSender.tag).prestasaisie, eventSender.tag, False)
            For i = 1 To 200
                System.Windows.Forms.Application.DoEvents()
            Next
        End If
    End Sub

End Class
