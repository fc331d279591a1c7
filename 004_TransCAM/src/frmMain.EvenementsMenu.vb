' These are the main form's menu and toolbar handlers. They drive the care-sheet entry screen held
' by Formsoin.FormSoin_Instance through shared state: the saisiefse line array, the pfds window
' bookkeeping, and the forclost and typpar flags. The two resume handlers find the first empty
' prestation line and copy the previous line's entry into it. They then run a fixed chain: commit
' the line being edited with SP_LostFocus, reload line parameters with set_parametres_ligne_presta
' and chgdetfds_interface, copy details, set reimbursement parameters and finish with
' recalcul_fse. The parameter-table handlers set a shared type code before opening their window.
' Other handlers open help, open a site read from the ini file, or reset the sheet for a new or
' reprinted care sheet.
Option Compare Text
Imports TransCAM.Fisigrille
Imports TransCAM_Library
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.Interface_entree_librairie
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.interface_entree_Transmission
Imports TransCAM_Library.gmanuelle
Imports TransCAM_Library.Libmoncabf
Imports TransCAM_Library.Verifentete
Imports TransCAM_Library.Libcapap
Imports Teleservices.Vitale_declaration
Imports teleservices.declarations_vitale
Imports TransCAM_Library.Libentree_prestations
Imports System.Data.SqlClient
'========================================================================================================================================
Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Déclaration des évènements liés aux objets de formMain"

#End Region

#Region "Evènements liés au menu"
#Region "Menu paramétrage"

    Public Sub purgaut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles purgaut.Click
        ' Purge automatique
        AutoPurge(14)
    End Sub

    Public Sub rcouvATI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rcouvATI.Click
        ' mise à jour des tables de références
        typemajbaseref = 18
        ' typemajbaseref is set just before this modal dialog opens. ShowDialog blocks until the
        ' user closes it, and only then is the form reference cleared.
        majref.ShowDialog()
        'rajouté le 15/03/2006
        majref = Nothing

    End Sub

    Public Sub rcouvATM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rcouvATM.Click
        ' Mise à jour et récupérals des tables de références des actes médicaux
        Dim dessin As MsgBoxResult
        ' Two separate confirmations guard this window, and a No at either one leaves the handler
        ' with nothing changed.
        dessin = MsgBox("ATTENTION !!!!" + vbLf + vbCr + "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" + vbLf + vbCr + "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" + vbLf + vbCr + "ATTENTION !!!" + vbLf + vbCr + "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
        If dessin = MsgBoxResult.No Then
            Exit Sub
        End If
        dessin = MsgBox("ATTENTION !!!!" + vbLf + vbCr + "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" + vbLf + vbCr + "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
        If dessin = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The shared typpar code is assigned before the window is created, so it already holds
        ' this value when frmpartab is shown.
        typpar = 18
        Dim fenetrePartab As New frmpartab
        ' Show is modeless, so the handler returns at once. Setting the local variable to Nothing
        ' drops only this reference, and the window itself stays open.
        fenetrePartab.Show()
        fenetrePartab = Nothing

    End Sub


    Public Sub reclen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles reclen.Click
        'reprise saisie prec
        If reclen.Enabled And recnow.Enabled Then
            ' Resumes entry on the next free line, copying the previous line's prestation and
            ' giving it the day after the previous line's date.
            Dim indpr As Short
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' The guard above needs both resume items enabled. Disabling this one for the whole
            ' run makes any further click ignored until the work is done.
            reclen.Enabled = False

            indpr = 0
            Do
                If saisiefse(indpr).prestasaisie = "" Then
                    If indpr <> 0 Then
                        saisiefse(indpr).prestasaisie = saisiefse(indpr - 1).prestasaisie
                        ' The date moves forward only when the previous line's date is valid, and
                        ' otherwise the new line keeps its own date. DateAdd works on real dates,
                        ' so a previous date on the last day of a month rolls into the next month.
                        If IsDate(saisiefse(indpr - 1).datesaisie) Then
                            saisiefse(indpr).datesaisie = DateAdd(DateInterval.Day, 1, CDate(saisiefse(indpr - 1).datesaisie)).ToString("dd/MM/yyyy")
                        End If
                        If indpr >= pfds.premlig And indpr <= (pfds.premlig + pfds.nbligs1 - 1) Then
                            ' The line under edit (oligec) is committed before focus moves, so its
                            ' pending data is saved with its own parameters before oligec is
                            ' repointed to the new line.
                            SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
                            set_parametres_ligne_presta()
                            chgdetfds_interface((pfds.oligec))
                            ' This handler also copies the agreement data from the previous line,
                            ' which the "now" variant does not do.
                            interface_entree_tarifs.recopieentente_lib((indpr), (indpr - 1))
                            forclost = False
                            SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(indpr - pfds.premlig), saisiefse(indpr).prestasaisie, indpr, True)
                            pfds.oligec = indpr
                            Formsoin.FormSoin_Instance.datact(indpr - pfds.premlig).Text = saisiefse(indpr).datesaisie
                            set_parametres_ligne_presta()
                            chgdetfds_interface((indpr))
                            recopierDetailsPrestation(indpr)
                            set_parametres_calcul_base_taux_remb()
                            recalcul_fse()
                            ' voirenregpartiel refreshes the display after the totals are
                            ' recomputed.
                            Formsoin.FormSoin_Instance.voirenregpartiel()
                        Else
                            set_parametres_ligne_presta()
                            chgdetfds_interface((indpr))
                            recopierDetailsPrestation(indpr)
                            set_parametres_calcul_base_taux_remb()
                            recalcul_fse()
                            Formsoin.FormSoin_Instance.voirenregpartiel()
                        End If
                        ' At most one line is filled per click.
                        Exit Do
                    End If
                End If
                indpr += 1
                ' Indices 0 to 201 are examined, and if none is empty the handler ends without
                ' change.
                If indpr > 201 Then Exit Do
            Loop

            ' The cursor and the menu item are restored on every path that entered the guarded
            ' block.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            reclen.Enabled = True
        End If

    End Sub


    Public Sub recnow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles recnow.Click
        ' reprise saisie maintenant
        If reclen.Enabled And recnow.Enabled Then
            'reprise saisie maintenant
            Dim indpr As Short
            ' Same scan as reclen_Click, but the new line takes today's date whatever the previous
            ' line's date was.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            recnow.Enabled = False

            indpr = 0
            Do
                If saisiefse(indpr).prestasaisie = "" Then
                    If indpr <> 0 Then
                        saisiefse(indpr).prestasaisie = saisiefse(indpr - 1).prestasaisie
                        ' The date is formatted dd/MM/yyyy, the same pattern reclen_Click uses for
                        ' dates it derives.
                        saisiefse(indpr).datesaisie = Now.ToString("dd/MM/yyyy")
                        If indpr >= pfds.premlig And indpr <= (pfds.premlig + pfds.nbligs1 - 1) Then
                            SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
                            set_parametres_ligne_presta()
                            chgdetfds_interface((pfds.oligec))
                            forclost = False
                            SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(indpr - pfds.premlig), saisiefse(indpr).prestasaisie, indpr, True)
                            pfds.oligec = indpr
                            Formsoin.FormSoin_Instance.datact(indpr - pfds.premlig).Text = saisiefse(indpr).datesaisie
                            set_parametres_ligne_presta()
                            chgdetfds_interface((indpr))
                            recopierDetailsPrestation(indpr)
                            set_parametres_calcul_base_taux_remb()
                            recalcul_fse()
                            ' The on-screen path refreshes the sheet total with
                            ' miseAJourTotal_Fse. The off-screen path below only recomputes.
                            Formsoin.FormSoin_Instance.miseAJourTotal_Fse()
                        Else
                            set_parametres_ligne_presta()
                            chgdetfds_interface((indpr))
                            recopierDetailsPrestation(indpr)
                            set_parametres_calcul_base_taux_remb()
                            recalcul_fse()
                        End If
                        Exit Do
                    End If
                End If
                indpr += 1
                If indpr > 201 Then Exit Do
            Loop

            System.Windows.Forms.Cursor.Current = Cursors.Default
            recnow.Enabled = True
        End If

    End Sub

    Public Sub recop200_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles recop200.Click
        'dates != sur 200 lignes sans rechercher le tarif avec choix du tarif a chaque zone comportant une presta, 200 lignes au max
        ' uniquement sur la feuille entiere, niveau 2 et plus
        Dim indpr As Short
        Dim i As Short

        ' The line under edit is committed and its parameters reloaded before copying, so the copy
        ' starts from saved data.
        SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
        set_parametres_ligne_presta()
        chgdetfds_interface((pfds.oligec))


        ' Copying across lines is handed to recopierXFoisPrestation, which receives the visible
        ' window's first line and size together with the changertarif flag.
        recopierXFoisPrestation(99, pfds.premlig, pfds.nbligs1, changertarif)

        ' Each filled line's date is written into its date control. The loop stops at the first
        ' empty entry, so blank lines after it are left alone.
        For indpr = 0 To (pfds.nbligs1 - 1)
            If saisiefse(indpr).prestasaisie = "" Then Exit For
            Formsoin.FormSoin_Instance.datact(indpr - pfds.premlig).Text = saisiefse(indpr).datesaisie
        Next indpr

        ' Each filled line gets focus and then loses it, which runs the same per-line handling as
        ' manual entry. forclost is cleared before each step so that handling is not bypassed.
        For indpr = 0 To (pfds.nbligs1 - 1)
            If saisiefse(indpr).prestasaisie = "" Then Exit For
            forclost = False
            SP_Gotfocus(Formsoin.FormSoin_Instance.tableaucp(indpr), saisiefse(indpr).prestasaisie, indpr, False)
            ' A hundred DoEvents calls let queued UI messages from the focus change be processed
            ' before the next step.
            For i = 1 To 100
                System.Windows.Forms.Application.DoEvents()
            Next
            forclost = False
            SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(indpr), saisiefse(indpr).prestasaisie, indpr)
            For i = 1 To 100
                System.Windows.Forms.Application.DoEvents()
            Next
        Next indpr
        ' Totals are recomputed once, after every line has been processed.
        set_parametres_calcul_base_taux_remb()
        recalcul_fse()

    End Sub

    Public Sub reeditfse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles reeditfse.Click '  REEDITION D'UNE FSE PDF

        If Not saisiefse(0).prestasaisie = "" Or Not saisiefse(1).prestasaisie = "" Then
            If MsgBox("Attention la feuille précédente va être annulée !", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        ' The reprint flag is raised before the sheet is reinitialised, so everything run during
        ' reset and reload already sees it set.
        reimpression_en_cours = True
        interface_entree_librairie.initialisationNouvelleFeuilleDeSoins()


        Formsoin.FormSoin_Instance.loadrecto()

        Formsoin.FormSoin_Instance.Montantregle.Text = ""
        Formsoin.FormSoin_Instance.mtpaye.Text = ""


        ' The amount field c(5) is reset to zero after the recto is reloaded.
        Formsoin.FormSoin_Instance.c(5).Text = "0.00"
        Dim inc As Short
        ' Pending UI messages are processed before the entry state is reset and the reprint window
        ' opens.
        For inc = 1 To 100
            System.Windows.Forms.Application.DoEvents()
        Next
        oklirevitale = False

        System.Windows.Forms.Cursor.Current = Cursors.Default

        modifcomboprescripteur = False

        ' freedit is shown modeless, so this handler returns while the reprint window stays open.
        freedit.Show()
    End Sub

    Public Sub rendu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rendu.Click
        ' affichage du rendu en euros
        ' on affiche le rendu monaitaire en euros
        FrmFrEu.ShowDialog()
        ' The reference is dropped after the modal dialog closes.
        FrmFrEu = Nothing
    End Sub

    Public Sub saidetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles saidetail.Click
        ' Appel de la feuille de sortie d'affichage 
        enchargementdetail = True
        'autorise l'affichage du detail
        If SP_TposErr Is Nothing Then
            ' The error-position array is created when absent so that SP_TposErr(0) can be read in
            ' the test below.
            ReDim SP_TposErr(0)
        End If

        ' The detail screen opens only if the current line has a valid date and one of these
        ' holds: the entry is empty, it has no error, or its single error ends at the last
        ' character. For a 12-character entry, one error with posFin 12 passes, while posFin 5
        ' shows the message.
        If IsDate(saisiefse(pfds.oligec).datesaisie) And (Len(saisiefse(pfds.oligec).prestasaisie) = 0 Or SP_NposErr = 0 Or (SP_NposErr = 1 And SP_TposErr(0).posFin = Len(saisiefse(pfds.oligec).prestasaisie))) Then ' libere la saisie sur le champ du haut
            ' forclost is set before SP_LostFocus so the displayed data is saved.
            forclost = True
            ' on force le passage par SP_lostfocus pour sauver les données affichées
            SP_LostFocus(Formsoin.FormSoin_Instance.tableaucp(pfds.oligec - pfds.premlig), saisiefse(pfds.oligec).prestasaisie, pfds.oligec)
            set_parametres_ligne_presta()
            chgdetfds_interface((pfds.oligec))
            ' forcagelecture stays True only while the detail dialog is open and is reset to False
            ' once it closes.
            TransCAM_Library.Declarat.forcagelecture = True
            set_parametres_calcul_base_taux_remb()
            recalcul_fse()
            Formsoin.FormSoin_Instance.miseAJourTotal_Fse()
            ' The cursor timer is stopped during the modal dialog and restarted afterwards only if
            ' the ini option curseurclignotant equals 1. A missing key reads as 0 and leaves it
            ' off.
            Formsoin.FormSoin_Instance.Timercurseur.Enabled = False
            frmdetailCCAM.ShowDialog()
            frmdetailCCAM = Nothing
            Dim x As Integer = GetPrivateProfileInt("options", "curseurclignotant", 0, tcecini)
            If x = 1 Then Formsoin.FormSoin_Instance.Timercurseur.Enabled = True
            TransCAM_Library.Declarat.forcagelecture = False
        Else
            MsgBox("L'écran de détail ne peut être appelé que sur une saisie correcte" + vbCr + vbLf + "ou sur une saisie dont seule la fin est incorrecte...", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "TransCAM")
        End If


    End Sub


#End Region

#Region "Menu d'aide"
    Public Sub mnuHelpContents_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpContents.Click
        ' With On Error Resume Next, launch failures do not raise. Err.Number is checked after
        ' each launch and its description is shown instead.
        On Error Resume Next
        Dim retour As Integer
        ' The help file in the application directory is tried first and opened through hh.exe. The
        ' fixed install path is tried next through HtmlHelp, and if neither file exists nothing
        ' happens.
        If Dir(My.Application.Info.DirectoryPath & "\aide_transcam.chm") <> "" Then
            retour = Shell("hh.exe """ & My.Application.Info.DirectoryPath & "\aide_transcam.chm""", AppWinStyle.NormalFocus)
            If Err.Number Then
                MsgBox(Err.Description)
            End If
        Else
            'les aides sont situées sous le répertoire d'installation (trans)
            If Dir("c:\transCAM\aide_transcam.chm") <> "" Then
                retour = DeclareCS32.HtmlHelp(Me.Handle.ToInt32, "c:\transCAM\aide_transcam.chm", 0, 0)
                If Err.Number Then
                    MsgBox(Err.Description)
                End If
            End If
        End If

    End Sub

    Public Sub mnuHelpSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpSearch.Click

    End Sub

#End Region

#Region "Menu fenêtre"
    Private Sub mnuWindowArrangeIcons_Click()
        LayoutMdi(System.Windows.Forms.MdiLayout.ArrangeIcons)
    End Sub


    Private Sub mnuWindowCascade_Click()
        LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub

    '--------------
    Private Sub mnuWindowNewWindow_Click()
        MsgBox("New Window Code goes here!")
    End Sub


    Private Sub mnuWindowTileHorizontal_Click()
        LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
    End Sub


    Private Sub mnuWindowTileVertical_Click()
        LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
    End Sub

#End Region

#Region "Menu d'affichage"
    Public Sub mnuViewRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuViewRefresh.Click
        MsgBox("Refresh Code goes here!")
    End Sub

#End Region

#Region "Menu d'édition"
    Private Sub mnuEditCopy_Click()

    End Sub

    Private Sub mnuEditCut_Click()
        MsgBox("Cut Code goes here!")
    End Sub

    Private Sub mnuEditPaste_Click()

    End Sub


    Public Sub mnuEditPasteSpecial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditPasteSpecial.Click
        MsgBox("Paste Special Code goes here!")
    End Sub

    Public Sub mnuEditUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditUndo.Click
        MsgBox("Undo Code goes here!")
    End Sub

#End Region

#Region "Menu de fichier"
    Public Sub mnuFileOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileOpen.Click
        Dim theFile As String
        With Me.dlgCommonDialogOpen
            .Filter = "All Files (*.*)|*.*"
            .ShowDialog()
            ' An empty FileName means the dialog was dismissed, so the handler leaves.
            If Len(.FileName) = 0 Then Exit Sub
            theFile = .FileName

        End With
    End Sub

    Public Sub mnuFileClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClose.Click
        MsgBox("Close Code goes here!")
    End Sub

    Public Sub mnuFileSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileSave.Click
        MsgBox("Save Code goes here!")
    End Sub

    Public Sub mnuFileSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileSaveAs.Click
        Me.dlgCommonDialogSave.ShowDialog()
        ' The chosen save name is copied into the open dialog, so the next open starts from that
        ' name.
        Me.dlgCommonDialogOpen.FileName = Me.dlgCommonDialogSave.FileName
    End Sub

    Public Sub mnuFileSaveAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileSaveAll.Click
        MsgBox("Save All Code goes here!")
    End Sub

    Public Sub mnuFileProperties_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileProperties.Click
        MsgBox("Properties Code goes here!")
    End Sub

    Public Sub mnuFilePageSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePageSetup.Click

        Me.dlgCommonDialogPrint.ShowDialog()
        Me.dlgCommonDialogPrint = Nothing

    End Sub

    Public Sub mnuFilePrintPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePrintPreview.Click
        MsgBox("Print Preview Code goes here!")
    End Sub

    Public Sub mnuFilePrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFileprint.Click
        MsgBox("Print Code goes here!")
    End Sub

    Public Sub mnuFileSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileSend.Click
        MsgBox("Send Code goes here!")
    End Sub

    Public Sub mnuFileMRU_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileMRU.Click
        ' GetIndex returns the position of the clicked item within the MRU menu array.
        Dim Index As Short = mnuFileMRU.GetIndex(eventSender)
        MsgBox("MRU Code goes here!")
    End Sub

    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        ' The library is closed before the form so its resources are released while the form still
        ' exists.
        fermerLibrairie()
        Me.Close()
    End Sub

    Public Sub mnuFileNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileNew.Click

        Dim inc As Integer
        Dim reponse As MsgBoxStyle
        Dim Message, Titre As String

        Dim prenomactuel As String

        ' The current surname is captured before the sheet is cleared, because it decides below
        ' whether the patient is re-read.
        prenomactuel = Formsoin.FormSoin_Instance.t(2).Text
        ' When loadnewdoc returns False the sheet was not cleared, and the handler stops before
        ' any prompt.
        If Not Formsoin.FormSoin_Instance.loadnewdoc() Then Exit Sub ' vidage de la fenetre
        ' Pending UI messages are processed 2000 times so the cleared window settles before fields
        ' are refilled.
        For inc = 1 To 2000
            System.Windows.Forms.Application.DoEvents()
        Next
        ' An empty surname means nothing had been entered, so no patient is reloaded and no
        ' accident question is asked.
        If prenomactuel = "" Then Exit Sub
        'si on venait juste de saisir, on relit le dernier patient saisi
        If Not dyna_patient.EOF() And Not dyna_patient.BOF() Then
            Formsoin.FormSoin_Instance.t(2).Text = CType(dyna_patient.Fields("nom").Value, String).ToUpper()
            Formsoin.FormSoin_Instance.t(3).Text = CType(dyna_patient.Fields("prenom").Value, String).ToUpper()
        End If

        Titre = "Attention!"
        Message = "Nouvelle feuille de soins" & vbCrLf & vbCrLf
        Message = Message & "S'agit-il d'un accident de droit commun causé par un tiers ?"
        reponse = vbQuestion + MsgBoxStyle.YesNo

        ' The answer sets the accident flag accfse and its two on-screen controls together: Yes
        ' gives "O", a checked box and option 0, while No gives "N", an unchecked box and option
        ' 1.
        Select Case MsgBox(Message, reponse, Titre)

            Case MsgBoxResult.Cancel
                Exit Sub

            Case MsgBoxResult.Yes
                'declaration de type accident
                facfse.ident.accfse = "O"
                Formsoin.FormSoin_Instance.Check1(0).CheckState = System.Windows.Forms.CheckState.Checked
                Formsoin.FormSoin_Instance.optfds.SelectedIndex = 0

            Case MsgBoxResult.No
                facfse.ident.accfse = "N"
                Formsoin.FormSoin_Instance.Check1(0).CheckState = System.Windows.Forms.CheckState.Unchecked
                Formsoin.FormSoin_Instance.optfds.SelectedIndex = 1

        End Select
    End Sub
#End Region
#End Region

#Region "Evènements liés à la barre de boutons"
    Public Sub tbdivmt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbdivmt.Click ' Saisie des tables de réfence des divers médicaments
        Dim dessin As MsgBoxResult
        dessin = MsgBox("ATTENTION !!!!" + vbLf + vbCr + "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" + vbLf + vbCr + "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel." + vbLf + vbCr + "ATTENTION !!!" + vbLf + vbCr + "Contactez le service technique TransCAM avant utilisation de ces fonctions.", MsgBoxStyle.YesNo)
        If dessin = MsgBoxResult.No Then
            Exit Sub
        End If
        dessin = MsgBox("ATTENTION !!!!" + vbLf + vbCr + "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" + vbLf + vbCr + "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
        If dessin = MsgBoxResult.No Then
            Exit Sub
        End If
        ' Same double confirmation as the reference-table menu, but the shared typpar code is set
        ' to 29 before the window opens.
        typpar = 29

        Dim fenetrePartab As New frmpartab
        fenetrePartab.Show()
        fenetrePartab = Nothing
    End Sub

#End Region

#Region "retours de facture tla"

    Public Sub retourTLA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The practitioner's display name is built from fields 5 and 6 of bloc1cps, joined by a
        ' space.
        If Not retour_de_visite(identtableprat, bloc1cps.Fields(5) & " " & bloc1cps.Fields(6), regimePatient, caissePatient, centrePatient) Then
            Exit Sub
        End If
    End Sub

#End Region

#Region "Fonctions de support autres"

    'copie coupe colle des cellules
    Private Sub copcoupcol(ByRef Index As Short)
        'ne fonctionne pas
    End Sub
#End Region

#Region "Evènements liés à TLA"

    Public Sub teleAM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles teleAM.Click
        ' pour la télé déclaration à TLA
        ' entrée dans teleAm
        Dim lignesite As String
        Dim retour As Integer
        ' The API writes into a caller-owned buffer, so 255 spaces are reserved. The return value
        ' is the number of characters copied, and the site is read from key siteTS in section
        ' general of tcecini.
        lignesite = Space(255)
        retour = GetPrivateProfileString("general", "siteTS", "", lignesite, 255, tcecini)
        ' The site opens only when more than 10 characters were read. Left trims the buffer to
        ' that length, and ShellExecute with "Open" hands the address to its default handler.
        If retour > 10 Then retour = DeclareCS32.ShellExecute(Me.Handle.ToInt32, "Open", Microsoft.VisualBasic.Left(lignesite, retour), vbNullString, vbNullString, 1)
    End Sub
#End Region
End Class
