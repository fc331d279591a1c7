' Handles the main form's menu commands for settings, reference tables, document models, patient
' management, printing and the clipboard. Most handlers read flags from the INI file named by
' tcecini or set shared globals before they open another form. Every reference-table command asks
' for two confirmations, and a No at either one ends the handler. Several of them then set typpar
' to a different value and open frmpartab without waiting for it. Option Compare Text makes every
' string comparison here case-insensitive, including the control name test and the empty-row test.
Option Compare Text
Imports TransCAM.Declare32Struct
Imports TransCAM.structures_publiques_generales
Imports TransCAM.Formsoin
Imports TransCAM_Library
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.structures_publiques_adam_common
Imports TransCAM_Library.structures_publiques_xml
Imports Teleservices.Vitale_declaration

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restores transcam.ini from its highest-numbered backup. The configured path is read from the
    ''' "general"/"transcamini" entry of tcecini, and the backups are found by probing the numbered
    ''' names 001, 002 and so on.
    ''' </summary>
    Public Sub mnutcini_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnutcini.Click
        Dim z As Short
        Dim base1 As String
        Dim base2 As String
        Dim Longueur As Integer
        ' The buffer is filled with 255 spaces because GetPrivateProfileString writes into it and
        ' returns the number of characters copied; Left then cuts the string to exactly that
        ' length.
        Dim Appel As String = New String(Chr(32), 255)
        Longueur = GetPrivateProfileString("general", "transcamini", "", Appel, 255,
                                           tcecini)
        z = 1
        base2 = Microsoft.VisualBasic.Left(Appel, Longueur)
        ' base1 is the configured path without its last three characters, so the backup name
        ' replaces the extension with the number. Example: "C:\TC\transcam.ini" gives base1
        ' "C:\TC\transcam.". A stored value shorter than three characters ends the handler with
        ' the no-backup message.
        If Len(base2) < 3 Then
            MsgBox("Aucun fichier de sauvegarde du transcam.ini n'a été trouvé.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If
        base1 = Microsoft.VisualBasic.Left(base2, Len(base2) - 3)
        ' Probes consecutive backup numbers starting at 001. Each hit moves z forward, and the
        ' first miss moves it back to the last hit. Example: with 001 and 002 present, z goes 1,
        ' 2, 3; 003 is missing, so z becomes 2 and the copy comes from the 002 file. Numbers after
        ' a gap are never reached.
        Do
            Appel = (
                Dir(base1 & z.ToString("000")))
            If Len(Appel) > 0 Then
                z = z + 1
            Else
                z = z - 1
            End If
        Loop While Len(Appel) > 0 And z < 1000
        ' A z of 0 means the very first name, 001, did not exist.
        If z = 0 Then
            MsgBox("Aucun fichier de sauvegarde du transcam.ini n'a été trouvé.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If
        ' DefaultButton2 puts the default on No, so pressing Enter does not overwrite the file.
        If MsgBox(
               "Voulez-vous vraiment remplacer le fichier : " & vbCrLf & vbCrLf & base2 & vbCrLf & vbCrLf & "par le fichier :" & vbCrLf & vbCrLf & base1 & z.ToString("000"), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
            FileCopy(base1 & z.ToString("000"), base2)
            ' The copied file replaces the configured one on disk, but the running session does
            ' not reload it, so the user is told to quit.
            MsgBox("Vous devez quitter TransCAM pour prendre en compte les modifications...",
                   MsgBoxStyle.Exclamation, "TransCAM")
        End If
    End Sub

    '************************************************
    ' gestion de la connexion et corbeille départ 1
    '************************************************
    Public Sub mnuTransfert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        mnuTransfert.Click
        Dim RetVal As Integer
        ' The value is read from the ParamEnv section and is 0 when the key is missing. Only a
        ' nonzero value lets this workstation start the transmission; any other station just gets
        ' the warning.
        RetVal = GetPrivateProfileInt("ParamEnv", "posteenvoi", 0, tcecini)
        If RetVal <> 0 Then
            If MsgBox(
                   "Voulez-vous commencer maintenant la télétransmission des feuilles de soins et la récupération des accusés de réception ?" _
                   , MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                   "TransCAM") = MsgBoxResult.Yes Then

                ' The connection call runs first and is given the form's connection timer. The
                ' transmission call runs only after it returns.
                Interface_entree_cps.RASconnexion(Timerconnexion)

                interface_entree_Transmission.Transmission(True)
            End If
        Else
            MsgBox(
                "Ce poste n'est pas configuré pour le transfert vers les caisses. La mise à jour de votre corbeille départ est assurée par un autre poste du réseau." _
                , MsgBoxStyle.Exclamation, "TransCAM")
        End If
    End Sub

    Public Sub mnuViewOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles mnuViewOptions.Click

        ' The options dialog opens only when situec is nonzero. After the modal dialog closes, the
        ' care sheet is re-initialised and refreshed so it is redrawn with the current settings.
        If situec <> 0 Then
            frmOptions.ShowDialog()
            ' Dropping the reference after the modal dialog keeps a later click from reusing the
            ' closed form.
            frmOptions = Nothing
            FormSoin_Instance.initialisation_feuille_de_soins()
            FormSoin_Instance.Refresh()
        End If
    End Sub

    Public Sub mnuViewStatusBar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles mnuViewStatusBar.Click
        ' Toggles the status bar and the menu check mark together, so the check always matches the
        ' bar's visibility.
        If mnuViewStatusBar.Checked Then
            SbStatusbar.Visible = False
            mnuViewStatusBar.Checked = False
        Else
            SbStatusbar.Visible = True
            mnuViewStatusBar.Checked = True
        End If

    End Sub


    Public Sub modreg0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        modreg0.Click
        'selectionne comptant
        If GetPrivateProfileInt("general", "lienag2035", 0, tcecini) = 1 Then
            FormSoin_Instance.Comboreglement.SelectedIndex = 0
        Else
            FormSoin_Instance.Comboreglement.SelectedIndex = 0
        End If

        If FormSoin_Instance.Comboreglement.Enabled Then
            FormSoin_Instance.Comboreglement.Focus()
        End If
    End Sub

    Public Sub modreg6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        modreg6.Click
        ' Selects entry 1 of the payment combo in both branches, then gives it focus if it is
        ' enabled.
        If GetPrivateProfileInt("general", "lienag2035", 0, tcecini) = 1 Then
            FormSoin_Instance.Comboreglement.SelectedIndex = 1
        Else
            FormSoin_Instance.Comboreglement.SelectedIndex = 1
        End If

        If FormSoin_Instance.Comboreglement.Enabled Then
            FormSoin_Instance.Comboreglement.Focus()
        End If
    End Sub

    Public Sub modreg7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        modreg7.Click
        ' Selects entry 3 of the payment combo; none of these three menus uses index 2.
        If GetPrivateProfileInt("general", "lienag2035", 0, tcecini) = 1 Then
            FormSoin_Instance.Comboreglement.SelectedIndex = 3
        Else
            FormSoin_Instance.Comboreglement.SelectedIndex = 3
        End If

        If FormSoin_Instance.Comboreglement.Enabled Then
            FormSoin_Instance.Comboreglement.Focus()
        End If
    End Sub

    Public Sub modregl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modregl.Click
        ' typpar must be set before frmpartab is created. The form is shown modelessly, and the
        ' local reference is dropped at once while the form stays open on its own.
        typpar = 2
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub


    Public Sub nenuclpb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenuclpb.Click
        ' The menu is a control array: index 0 copies, 1 cuts and 2 pastes, and any other index
        ' does nothing.
        Dim Index As Short = Me.nenuclpb.GetIndex(eventSender)
        Dim controle As Object ' Declaration du controle selon un indexe
        Dim actif As Object

        ' The target is the active control of the active control, one level below the active
        ' form's focused control. Both branches of the following test pick that same nested
        ' control.
        actif = Form.ActiveForm.ActiveControl

        If actif.name = "Formsoin" Then
            ' controle is typed Object, so text and selectedtext are resolved at run time on
            ' whatever control has focus.
            controle = actif.activecontrol
        Else
            controle = actif.activecontrol
        End If

        Select Case Index
            Case 0 ' COPIER : copie du contenu de la zone active dans le clipboard
                Try
                    ' Copy accepts a TextBox, ComboBox or Label. The clipboard is cleared before
                    ' the text is placed on it, and any exception is discarded by the empty Catch.
                    If TypeOf controle Is TextBox Or TypeOf controle Is ComboBox Or TypeOf controle Is Label Then
                        My.Computer.Clipboard.Clear()
                        Clipboard.SetDataObject(controle.text)
                    End If
                Catch ex As Exception
                End Try
            Case 1 ' COUPER : copie du contenu de la zone active dans le clipboard, suppression du contenu
                '            de zone active
                Try
                    ' Cut is limited to a TextBox: its text goes to the clipboard and the box is
                    ' then emptied.
                    If TypeOf controle Is TextBox Then
                        My.Computer.Clipboard.Clear()
                        Clipboard.SetDataObject(controle.text)
                        controle.text = ""
                    End If
                Catch ex As Exception
                End Try
            Case 2 ' COLLER : insertion du contenu du clipboard dans la position en cours 
                '        dans la zone active (remplacement eventuel de la selection en cours)
                Try
                    If TypeOf controle Is TextBox Or TypeOf controle Is ComboBox Or TypeOf controle Is Label Then
                        ' Setting SelectedText inserts the clipboard text at the caret, replacing
                        ' the current selection if there is one.
                        controle.selectedtext = Clipboard.GetText
                    End If
                Catch ex As Exception
                End Try
            Case Else
        End Select
    End Sub

    Public Sub noufnoup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        noufnoup.Click
        Dim bencecouvdernier As Short

        ' Saves benec and sets it to 0 before loading a new document. If loadnewdoc returns False,
        ' the previous value is put back, so a failed load keeps the current patient.
        bencecouvdernier = benec
        benec = 0

        If Not FormSoin_Instance.loadnewdoc() Then
            benec = bencecouvdernier
        Else
            ' Only after a successful load is the new-patient view shown and encoursxml cleared.
            FormSoin_Instance.affnoupatient()
            encoursxml = False
        End If
    End Sub

    Public Sub organis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles organis.Click
        Dim resp As MsgBoxResult
        ' The first of two confirmations; a No here or at the second prompt ends the handler
        ' before typpar is changed.
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' typpar 1 is set before frmpartab is created; each table menu passes its own value the
        ' same way.
        typpar = 1
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub organisf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles organisf.Click
        ' typemajbaseref is set to 0 before majref opens as a modal dialog, and the form reference
        ' is dropped once it closes.
        typemajbaseref = 0
        majref.ShowDialog()
        majref = Nothing
    End Sub

    Public Sub paramtrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles paramtrans.Click
        ' The dialog is modal, and the reference is cleared after it closes.
        ParamEnv.ShowDialog()
        ParamEnv = Nothing
    End Sub

    Public Sub parcnatsoinexcl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
Handles parcnatsoinexcl.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Same double confirmation as the other table menus; this one opens frmpartab with typpar
        ' 22.
        typpar = 22
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub parcouads_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcouads.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Opens frmpartab with typpar 21 after both confirmations.
        typpar = 21
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub parcoudimtau_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcoudimtau.Click

        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Opens frmpartab with typpar 28 after both confirmations.
        typpar = 28
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub parcouurg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcouurg.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Opens frmpartab with typpar 27 after both confirmations.
        typpar = 27
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub parcprestaexcl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcprestaexcl.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Opens frmpartab with typpar 24 after both confirmations.
        typpar = 24
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub


    Public Sub parcsituexcl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcsituexcl.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Unlike the typpar menus, this opens its own form as a modal dialog, and no typpar value
        ' is set.
        Dim PartabForm As frmparexclusitu
        PartabForm = New frmparexclusitu
        PartabForm.ShowDialog()
        PartabForm = Nothing
    End Sub

    Public Sub parcspeexcl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parcspeexcl.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Also opens a dedicated form modally after the two confirmations, without setting typpar.
        Dim PartabForm As frmparspecia
        PartabForm = New frmparspecia
        PartabForm.ShowDialog()
        PartabForm = Nothing
    End Sub

    Public Sub parmodbe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles parmodbe.Click
        ' set_parametres_rtf runs before every edit_rtf call in this file. edit_rtf is given True
        ' and a pair of file names, here modlbe.rtf and be.rtf.
        interface_pour_library_transCAM_sortie.set_parametres_rtf()
        gmanuelle.edit_rtf(True, "modlbe.rtf", "be.rtf")
    End Sub

    Public Sub parmodentam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parmodentam.Click
        '*** Test existence des pdf
        If Dir(My.Application.Info.DirectoryPath & "\S3108_01.fce") <> "" And
           Dir(My.Application.Info.DirectoryPath & "\S3108_01.pdf") <> "" Then
            Dim a_args As String
            a_args = My.Application.Info.DirectoryPath & "\S3108_01.fce"
            interface_entree_generale_librairie.executefichier("", a_args, Me.Handle.ToInt32)
        End If
    End Sub

    Public Sub parmodentAT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles parmodentAT.Click
        '*** Test existence des pdf
        If Dir(My.Application.Info.DirectoryPath & "\S6905_01.fce") <> "" And
           Dir(My.Application.Info.DirectoryPath & "\S6905_01.pdf") <> "" Then
            Dim a_args As String
            a_args = My.Application.Info.DirectoryPath & "\S6905_01.fce"
            interface_entree_generale_librairie.executefichier("", a_args, Me.Handle.ToInt32)
        End If
    End Sub

    Public Sub parmodep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles parmodep.Click
        ' Same sequence as the previous model editor, with the modlep.rtf and ep.rtf pair.
        interface_pour_library_transCAM_sortie.set_parametres_rtf()
        gmanuelle.edit_rtf(True, "modlep.rtf", "ep.rtf")
    End Sub

    Public Sub parmodrecu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles parmodrecu.Click
        ' Same sequence again, with the modlrecu.rtf and recu.rtf pair.
        interface_pour_library_transCAM_sortie.set_parametres_rtf()
        gmanuelle.edit_rtf(True, "modlrecu.rtf", "recu.rtf")
    End Sub

    Public Sub partabspe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles partabspe.Click
        Dim resp As MsgBoxResult
        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        resp = MsgBox(
            "ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?",
            MsgBoxStyle.YesNo)

        If resp = MsgBoxResult.No Then Exit Sub

        ' Opens frmpartab with typpar 0 after both confirmations.
        typpar = 0
        Dim PartabForm As frmpartab
        PartabForm = New frmpartab
        PartabForm.Show()
        PartabForm = Nothing
    End Sub

    Public Sub patges_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles patges.Click
        ' typrpat is set to 0 before the patient form opens. From this point, On Error Resume Next
        ' skips any failing statement in the handler.
        gmanuelle.typrpat = 0
        On Error Resume Next
        patFrm = My.Forms.frmpatient
        patFrm.isLoadingPatientInfos = True
        ' ShowDialog raises an error on a form that is already visible, so the form is hidden
        ' first.
        patFrm.Hide()
        patFrm.ShowDialog()
        patFrm = Nothing
    End Sub


    Public Sub premacte_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles premacte.Click
        ' Restarts the display at the first entered row. It fills up to nbligs1 screen rows and
        ' stops at the first row whose prestasaisie is empty.
        pfds.premlig = 0
        Dim k As Object
        Dim j As Object
        For j = 0 To pfds.nbligs1 - 1
            If saisiefse(pfds.premlig + j).prestasaisie = "" Then
                Exit For
            End If
            FormSoin_Instance.datact(j).Text = saisiefse(pfds.premlig + j).datesaisie
            ' The row label is the 1-based row number as two digits; for example, j = 0 with
            ' premlig = 0 gives "01".
            FormSoin_Instance.BTA(j).Text = CInt(pfds.premlig + j + 1).ToString("00")
            ' forclost is cleared before each simulated focus gain and loss. Each call is followed
            ' by 20 DoEvents calls, so messages queued by that call are handled before the next
            ' step.
            forclost = False
            SP_Gotfocus(FormSoin_Instance.tableaucp(j), saisiefse(pfds.premlig + j).prestasaisie,
                        pfds.premlig + j, False)
            For k = 1 To 20
                Application.DoEvents()
            Next k
            forclost = False
            SP_LostFocus(FormSoin_Instance.tableaucp(j), saisiefse(pfds.premlig + j).prestasaisie,
                            pfds.premlig + j)
            For k = 1 To 20
                Application.DoEvents()
            Next k

        Next j
        ' After the loop, a click is simulated on the first row's cell.
        FormSoin_Instance.cp_Click(FormSoin_Instance.tableaucp(0), New System.EventArgs())
    End Sub

    ' Impression feuille de caisse
    Public Sub printact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles printact.Click
        ' Only shows a message; nothing is printed.
        MsgBox("Supprimé")
    End Sub


    ' Impression de l'assurance
    Public Sub printassu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles printassu.Click
        ' Only shows a message; nothing is printed.
        MsgBox("Supprimé")
    End Sub


    Public Sub printnou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles printnou.Click
        ' benec is converted to Boolean, so any nonzero value counts as a current patient. The
        ' reprint parameters are set before the print call.
        If benec Then
            set_parametres_reimpression_fse()
            interface_entree_Transmission.impressionNouvelleFeuilleLib()
        Else
            MsgBox(
                "Pas de patient en cours pour l'édition de la feuille de soins : Choisissez un patient ou bien lisez une carte VITALE" _
                , MsgBoxStyle.OkOnly)
        End If
    End Sub


End Class
