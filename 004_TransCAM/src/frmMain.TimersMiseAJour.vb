' Handles the main window's timers, toolbar and menu commands. Timer ticks drive background work:
' a countdown, automatic transmission, a one-shot display of rejections, Vitale card reading, and
' an XML import whose results are written back into the care form, which may then be recalculated,
' printed and saved. Most ticks first check the shared application-closing flag and do nothing
' once it is set. Toolbar buttons are routed by the handler name stored in each item's Tag.
' Several commands copy the patient's regime, fund and centre from the care form into library
' globals before opening a transmission dialog. Update and contract states are shown as menu
' icons, with prompts when updates are pending.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Fisigrille
Imports LordeRia
Imports TransCAM_Library
Imports Teleservices
Imports Structures_publiques_services
Imports Declare32Struct
Imports Interface_pour_library_transCAM_sortie
Imports Declare32Fonct
Imports vb = Microsoft.VisualBasic

Partial Friend Class frmMain

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the shared care form with fixed sample values: one date in three date fields, the
    ''' invoice signing box, the second signature option, the second supporting-document choice and
    ''' a document origin.
    ''' </summary>
    Public Sub testssv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles testssv.Click
        'coding sv
        Formsoin.FormSoin_Instance.datefds.Text = "05/01/2015"
        Formsoin.FormSoin_Instance.datact(0).Text = "05/01/2015"
        Formsoin.FormSoin_Instance.signerfse.CheckState = CheckState.Checked
        Formsoin.FormSoin_Instance.signature140(1).Checked = True
        Formsoin.FormSoin_Instance.Combonpj.SelectedIndex = 1
        Formsoin.FormSoin_Instance.datepj.Text = "05/01/2015"
        Formsoin.FormSoin_Instance.origpj.Text = "123"
    End Sub

    Public Sub testtarifs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles testtarifs.Click
        ' The form is shown modally through its default instance; setting it to Nothing afterwards
        ' disposes that instance, so the next use builds a fresh form with reset fields.
        ftesttarifs.ShowDialog()
        ftesttarifs = Nothing
    End Sub

    Public Sub testTLB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles testTLB.Click
    End Sub


    Private Sub Timerconnexion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerconnexion.Tick
        ' Counts down one step per tick and switches the timer off at zero or below. For example,
        ' a start value of 3 gives 2, 1, then 0, and the third tick disables the timer. A start
        ' value already at or below zero disables it on the first tick.
        attenteconnexion = attenteconnexion - 1
        If attenteconnexion <= 0 Then
            Me.Timerconnexion.Enabled = False
        End If
    End Sub


    Private Sub TimerEnvoiAuto_Tick(sender As Object, e As EventArgs) Handles TimerEnvoiAuto.Tick
        If structures_variables_globales_interface.enFermetureApplication = True Then
            Exit Sub
        End If
        ' Switching the timer off during the call keeps another tick from starting a second
        ' automatic transmission while one is running; it is switched back on only after the call
        ' returns.
        Me.TimerEnvoiAuto.Enabled = False
        interface_entree_Transmission.TransmissionAuto()
        Me.TimerEnvoiAuto.Enabled = True
    End Sub


    Private Sub TimerSignalerRejets_Tick(sender As Object, e As EventArgs) Handles TimerSignalerRejets.Tick
        If structures_variables_globales_interface.enFermetureApplication = True Then
            Exit Sub
        End If
        ' This timer is one-shot: it is disabled before the rejections are shown and is not
        ' re-enabled here, so the display happens once per enabling.
        Me.TimerSignalerRejets.Enabled = False
        interface_entree_Transmission.RSPAfficherRejets()
    End Sub

    Private Sub timervitale_Tick(sender As Object, e As EventArgs) Handles timervitale.Tick
        Dim etatretour As Integer
        If structures_variables_globales_interface.enFermetureApplication = True Then
            Exit Sub
        End If
        ' Reads the card only when the shared reading flag is set and the XML import is not
        ' active, so the two never load a card on the same tick.
        If Vitale_declaration.oklirevitale And Not gestionxml Then
            etatretour = 0
            ' The timer goes through a local variable and is then assigned back, so any timer
            ' reference the reading call hands back through a by-reference parameter ends up in
            ' the field.
            Dim timerVitaleLoc As Timer = timervitale
            interface_entree_vitale.lectureCarteVitale(timerVitaleLoc, Formsoin.FormSoin_Instance.datefds.Text, Formsoin.FormSoin_Instance.actserie.Checked, Formsoin.FormSoin_Instance.signature140(2).Checked, False)
            timervitale = timerVitaleLoc
        End If
    End Sub


    Private Sub Timxml_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timxml.Tick
        If structures_variables_globales_interface.enFermetureApplication = True Then
            Exit Sub
        End If

        ' When the XML option reads 0 in the configuration file, the timer stops future ticks, but
        ' the rest of this tick still runs one export.
        If DeclareCS32.GetPrivateProfileInt("general", "gestionxml", 0, structures_publiques_generales.tcecini) = 0 Then
            Timxml.Enabled = False
        End If

        ' Packs the care form's current state into the export request: SMG flag, third-party
        ' payment for the mandatory and complementary parts, the Vitale timer, the desynchronised
        ' signing mode and the care-sheet date.
        Dim exportXMLStr As New parametresExportXMLStr
        exportXMLStr.enSMG = Formsoin.FormSoin_Instance.CheckSMG.Checked
        exportXMLStr.tpAmo = Formsoin.FormSoin_Instance.tpamo.Checked
        exportXMLStr.tpAmc = Formsoin.FormSoin_Instance.tpcomp.Checked
        exportXMLStr.timerVitale = timervitale
        exportXMLStr.mode_desynchro = Formsoin.FormSoin_Instance.signature140(2).Checked
        exportXMLStr.dateFds = Formsoin.FormSoin_Instance.datefds.Text
        Dim retourExport As retourExportXMLStr = exportXML(exportXMLStr)
        ' Card-derived values are copied back only when the export reports a card update. The
        ' accident state is touched only if the result says it changed, and then it sets both the
        ' first check box and the sheet option together.
        If retourExport.maj_retour_carte_vitale_xml = True Then
            Formsoin.FormSoin_Instance.actserie.Checked = retourExport.acte_en_serie
            Formsoin.FormSoin_Instance.tpamo.Checked = retourExport.retourChargementCarteVitaleXML.tpAmo
            Formsoin.FormSoin_Instance.tpcomp.Checked = retourExport.retourChargementCarteVitaleXML.tpAmc
            If retourExport.retourChargementCarteVitaleXML.maj_accident = True Then
                If retourExport.retourChargementCarteVitaleXML.en_accident = True Then
                    Formsoin.FormSoin_Instance.Check1(0).CheckState = CheckState.Checked
                    ' An accident selects option 0 of the sheet choice; no accident selects option
                    ' 1. The check box and the option must stay in step.
                    Formsoin.FormSoin_Instance.optfds.SelectedIndex = 0
                Else
                    Formsoin.FormSoin_Instance.Check1(0).CheckState = CheckState.Unchecked
                    Formsoin.FormSoin_Instance.optfds.SelectedIndex = 1
                End If
            End If

        End If

        ' Identity fields go to fixed slots: insured number and key in r(0) and r(1), name and
        ' first name in t(2) and t(3), and second name and first name in r(10) and r(11).
        If retourExport.chargementPatientOk = True Then
            Formsoin.FormSoin_Instance.r(0).Text = retourExport.secuAssu
            Formsoin.FormSoin_Instance.r(1).Text = retourExport.clesecuassu
            Formsoin.FormSoin_Instance.t(2).Text = retourExport.nom
            Formsoin.FormSoin_Instance.t(3).Text = retourExport.prenom
            Formsoin.FormSoin_Instance.r(10).Text = retourExport.nom2
            Formsoin.FormSoin_Instance.r(11).Text = retourExport.prenom2
        End If

        If retourExport.utiliseCarteVitale = True Then
            ' Index 3 of the supporting-document list marks that a Vitale card was used.
            Formsoin.FormSoin_Instance.Combonpj.SelectedIndex = 3
        End If
        If retourExport.forcerModeSansVitale = True Then
            Formsoin.FormSoin_Instance.mdfse(1).Checked = True
        End If
        ' On success, an optional print is done first with reprint parameters, then the
        ' calculation base is set before the invoice is recalculated. The partial-save view is
        ' refreshed, and the form is saved only when the auto-save option is 1. Recalculating
        ' before saving means the saved invoice holds the recalculated amounts.
        If retourExport.retour_ok = True Then
            If DeclareCS32.GetPrivateProfileInt("options", "xmlimprimauto", 0, structures_publiques_generales.tcecini) = 1 Then
                set_parametres_reimpression_fse()
                interface_entree_Transmission.impressionNouvelleFeuilleLib()
            End If
            set_parametres_calcul_base_taux_remb()
            recalcul_fse()
            Formsoin.FormSoin_Instance.voirenregpartiel()
            If DeclareCS32.GetPrivateProfileInt("options", "xmlenregauto", 0, structures_publiques_generales.tcecini) = 1 Then
                Formsoin.FormSoin_Instance.enregreg_Click(Nothing, New System.EventArgs())
            End If
        End If

    End Sub

    'UPGRADE_WARNING: Event trArr.Click may fire when form is initialized. Analyze this event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
    Public Sub trArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trArr.Click
        ' Modal display through the default instance, then released so the next click opens a new
        ' one.
        InBox.ShowDialog()
        InBox = Nothing
    End Sub
    'UPGRADE_WARNING: Event trDep.Click may fire when form is initialized. Analyze this event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
    Public Sub trDep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trDep.Click
        ' The formatting parameters and the three patient globals must be set before the outbox is
        ' shown, since the dialog is opened right after with nothing passed to it.
        set_parametres_mise_en_forme_fse()
        TransCAM_Library.structures_publiques_librairie.regimePatient = Formsoin.FormSoin_Instance.regime.Text
        TransCAM_Library.structures_publiques_librairie.caissePatient = Formsoin.FormSoin_Instance.caisse.Text
        TransCAM_Library.structures_publiques_librairie.centrePatient = Formsoin.FormSoin_Instance.centre.Text
        Dim instance As New OutBox
        instance.ShowDialog()
        instance = Nothing
    End Sub

    'UPGRADE_WARNING: Event trErrTrans.Click may fire when form is initialized. Analyze this event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
    Public Sub trErrTrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trErrTrans.Click
        ' A new instance is made on each click and shown modally.
        Dim instance As New ErreursTrans
        instance.ShowDialog()
        instance = Nothing
    End Sub
    'Fin

    'UPGRADE_WARNING: Event trSign.Click may fire when form is initialized. Analyze this event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
    Public Sub trSign_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles trSign.Click
        ' With this handler active, any error in the steps below is skipped and execution moves on
        ' to the next line, so the signing dialog can still open even if preparing the invoice
        ' fails.
        On Error Resume Next
        set_parametres_mise_en_forme_fse()

        TransCAM_Library.structures_publiques_librairie.regimePatient = Formsoin.FormSoin_Instance.regime.Text
        TransCAM_Library.structures_publiques_librairie.caissePatient = Formsoin.FormSoin_Instance.caisse.Text
        TransCAM_Library.structures_publiques_librairie.centrePatient = Formsoin.FormSoin_Instance.centre.Text
        Dim instanceSiderFSE As New SignFSE
        instanceSiderFSE.ShowDialog()
        instanceSiderFSE = Nothing
    End Sub
    'UPGRADE_WARNING: Event versiontc.Click may fire when form is initialized. Analyze this event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
    Public Sub versiontc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles versiontc.Click
        ' The default about-form instance is shown modally and then released.
        frmAbout.ShowDialog()
        frmAbout = Nothing
    End Sub

    Public Sub visujournal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles visujournal.Click
        Dim chemin As String
        ' A backslash is added to the program folder when it lacks one, so that file names can be
        ' appended directly.
        chemin = My.Application.Info.DirectoryPath
        If Microsoft.VisualBasic.Right(chemin, 1) <> "\" Then
            chemin = chemin & "\"
        End If
        On Error GoTo erreur
        ' The log viewer in the program folder is preferred, then a fixed folder on drive C. If
        ' neither is found, nothing happens and no message is shown.
        If Dir(chemin & "FISIpad.exe", FileAttribute.Normal) <> "" Then
            ' Both the program and the log path are quoted so paths with spaces work. Passing
            ' False with a -1 timeout makes Shell return without waiting for the viewer to close.
            Shell("""" & chemin & "FISIpad.exe"" """ & chemin & "TransCAM.log""", AppWinStyle.MaximizedFocus, False, -1)
        ElseIf Dir("c:\transCAM\fisipad.exe", FileAttribute.Normal) <> "" Then
            Shell("""c:\transcam\FISIpad.exe"" """ & chemin & "TransCAM.log""", AppWinStyle.MaximizedFocus, False, -1)
        End If
        Exit Sub
' Reached when Dir or Shell raises an error, for example when the path is invalid or the program
' cannot start.
erreur:
        MsgBox("Application " & chemin & " FISIpad.exe introuvable !", MsgBoxStyle.Exclamation, "TransCAM")
    End Sub

    ''' <summary>
    ''' Returns True only when a purge is pending, its minimum date has passed, and the question
    ''' dialog has left the key set to 2. The key is then reset to 0 so the purge is offered once.
    ''' If the date has not yet come, the result is never assigned and keeps its default of False.
    ''' </summary>
    Public Function purgeafaire() As Boolean
        Dim purgeok As Integer
        Dim datestr As String
        Dim datemini As Date
        'programme de purge
        If DeclareCS32.GetPrivateProfileInt("Purge", "purgeafaire", 0, structures_publiques_generales.tcecini) = 1 Then
            ' The buffer is padded to 255 characters for the API to fill. The API's return value
            ' is the number of characters copied, which is used below to cut off the padding.
            datestr = Space(255)
            purgeok = DeclareCS32.GetPrivateProfileString("Purge", "datemini", "01/01/2007", datestr, 255, structures_publiques_generales.tcecini)
            If IsDate(Microsoft.VisualBasic.Left(datestr, purgeok)) = True Then
                datemini = Microsoft.VisualBasic.Left(datestr, purgeok)
            Else
                ' A date that cannot be read is replaced by the current time, so the purge is
                ' normally not offered.
                datemini = Now
            End If
            If datemini < Now Then
                frmquestionpurge.ShowDialog()
                frmquestionpurge = Nothing
                ' The configuration value is read again after the dialog, because the dialog's
                ' answer comes back through the file rather than as a return value.
                If DeclareCS32.GetPrivateProfileInt("Purge", "purgeafaire", 0, structures_publiques_generales.tcecini) = 2 Then
                    purgeok = DeclareCS32.WritePrivateProfileString("Purge", "purgeafaire", "0", structures_publiques_generales.tcecini)
                    purgeafaire = True
                Else
                    purgeafaire = False
                End If
            End If
        Else
            purgeafaire = False
        End If
        Exit Function
    End Function

    Private Sub frmMain_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated

    End Sub

    Private Sub ToolStrip1_DoubleClick(sender As Object, e As EventArgs) Handles ToolStrip1.DoubleClick
        Dim Pos_dc As Point
        ' The mouse position is converted to toolbar coordinates so the item under the cursor can
        ' be found.
        Pos_dc = ToolStrip1.PointToClient(Control.MousePosition)
        Dim ItemQuiatoucher As ToolStripItem
        ItemQuiatoucher = ToolStrip1.GetItemAt(Pos_dc)
        ' The customisation dialog opens only for a double click on empty toolbar space.
        ' Afterwards the toolbar is rebuilt from the saved settings so changes appear at once.
        If ItemQuiatoucher Is Nothing Then
            ToolStripButton_Dialog.ShowDialog()
            ToolStripButton_Dialog = Nothing
            load_toolbar(ToolStrip1, "")
        End If
    End Sub

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim ItemSelectionne As String
        Dim TabAttribut() As String
        ItemSelectionne = e.ClickedItem.GetType.ToString
        ' Separators and items with an empty Tag carry no command and are ignored.
        If ItemSelectionne = "System.Windows.Forms.ToolStripSeparator" Then
            Exit Sub
        End If
        If e.ClickedItem.Tag = "" Then
            Exit Sub
        End If
        ' The Tag is a comma-separated list whose second field names the handler. For example,
        ' "x,trSign_Click" splits into two parts and runs trSign_Click. The toolbar and its click
        ' arguments are passed on as the sender and event data.
        TabAttribut = Split(e.ClickedItem.Tag, ",")
        Select Case TabAttribut(1)
            Case "entvitale_Click"
                entvitale_Click(sender, e)
            Case "entcps_Click"
                entcps_Click(sender, e)
            Case "saidetail_Click"
                saidetail_Click(sender, e)
            Case "Formsoin.enregreg_Click"
                Formsoin.FormSoin_Instance.enregreg_Click(sender, e)
            Case "noufnoup_Click"
                noufnoup_Click(sender, e)
            Case "choipat_Click"
                choipat_Click(sender, e)
            Case "trSign_Click"
                trSign_Click(sender, e)
            Case "trDep_Click"
                trDep_Click(sender, e)
            Case "mnuTransfert_Click"
                mnuTransfert_Click(sender, e)
            Case "trErrTrans_Click"
                trErrTrans_Click(sender, e)
            Case "mnuFileExit_Click"
                mnuFileExit_Click(sender, e)
            Case "trArr_Click"
                trArr_Click(sender, e)
            Case "mnuCB_Click"
                mnuCB_Click(sender, e)
            Case "gretoursreg_Click"
                gretoursreg_Click(sender, e)
            Case "Ixranix"
                ' These two entries switch to another program through the library instead of
                ' calling a handler in this form.
                Interface_entree_librairie.activerLogiciel(Interface_entree_librairie.logiciel.IxraNix)
            Case "Ag2035"
                Interface_entree_librairie.activerLogiciel(Interface_entree_librairie.logiciel.Ag2035)
            Case "retourTLA_Click"
                retourTLA_Click(sender, e)
            Case "MnuDepartScor_Click"
                MnuDepartScor_Click()
            Case Else
                ' An unknown handler name shows the raw Tag, so a misconfigured button shows its
                ' setting instead of failing silently.
                MsgBox(e.ClickedItem.Tag)

        End Select

    End Sub

    Private Sub ToolStrip1_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStrip1.MouseDown
        ' A right click opens the same customisation dialog as a double click on empty space, then
        ' reloads the toolbar.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ToolStripButton_Dialog.ShowDialog()
            ToolStripButton_Dialog = Nothing
            load_toolbar(ToolStrip1, "")
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' Reprints the last receipt saved as recu.rtf in the program folder, and stops with a
        ' message if the file is absent.
        If Dir(My.Application.Info.DirectoryPath & "\recu.rtf", FileAttribute.Normal) = "" Then
            MsgBox("Dernier reçu non trouvé !", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        End If
        Dim PrintDoc As New Printing.PrintDocument
        Dim Recu As New RichTextBox
        ' The RTF is loaded into an unshown rich text box only to get its plain text, so the
        ' formatting in the file is not printed.
        Recu.LoadFile(My.Application.Info.DirectoryPath & "\recu.rtf")
        PrintDoc.DocumentName = My.Application.Info.DirectoryPath & "\recu.rtf"
        ' Each page draws the whole text in the box's font inside the margins. No further page is
        ' ever requested, so the print is one page long and any text that does not fit is cut off.
        AddHandler PrintDoc.PrintPage, Sub(s As Object, ev As Printing.PrintPageEventArgs) ev.Graphics.DrawString(Recu.Text, Recu.Font, Brushes.Black, ev.MarginBounds)
        ' Print runs the page event before it returns, so the text box is still alive when it is
        ' drawn and can be disposed of afterwards.
        PrintDoc.Print()
        PrintDoc.Dispose()
        Recu.Dispose()
    End Sub


    ''' <summary>
    ''' Handles two menu entries that open the same tracking table. The loading flag is set before
    ''' the modal display.
    ''' </summary>
    Private Sub TableauDeSuiviDesFacturationsEnTiersPayantsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem.Click, gtiersarecevoir.Click
        Dim instance As New ftableausuivitierspayants()
        instance.enchargement = True
        instance.ShowDialog()
        instance = Nothing
    End Sub

    Private Sub TableauDesVirementsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableauDesVirementsToolStripMenuItem.Click
        ' The shared returns flag is set before the transfer table opens, so that form can read it
        ' when it loads.
        declare32.retoursreglement = True
        ftableaudesvirements.ShowDialog()
    End Sub


    Private Sub TéléAssistanceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TéléAssistanceToolStripMenuItem.Click
        ' Starts the remote-assistance tool through the teleservices helpers, with this window as
        ' the owner.
        Teleservices.mOutils.lancerTeleassistance("Teamviewer", Me)
    End Sub

    Private Sub MiseÀJourDernièreVersionDeTransCAMToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim version As String
        Dim proc As New Process

        Try

            version = "TC_2_12_99999.exe"

            ' The file name is a web address. Process.Start passes it to the shell, which opens it
            ' with the default handler for downloads.
            proc.StartInfo.FileName = "http://www.editeur.example/download/" + version
            proc.StartInfo.Arguments = ""
            proc.EnableRaisingEvents = False
            ' The message shows only when Start reports a new process. A failure to launch goes to
            ' the Catch block and shows the error text.
            If proc.Start() Then
                MsgBox("La Mise a Jour se trouve dans le dossier des Téléchargements, fermez transCAM, executez la et cliquer sur decompresser")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "TransCAM")
        End Try
    End Sub

    Private Sub mnuOutils_Click(sender As Object, e As EventArgs) Handles mnuOutils.Click
    End Sub

    Private Sub spe_Click(sender As Object, e As EventArgs) Handles spe.Click
    End Sub

    Private Sub mnuDRE_Click(sender As Object, e As EventArgs) Handles mnuDRE.Click
    End Sub

    Private Sub MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem.Click
        ' Runs the tariff-base updates one after another in the listed order. The calls return
        ' nothing that is checked here.
        Call interface_entree_tarifs.majbase_maj20170501()
        Call interface_entree_tarifs.majbase_maj20170701()
        Call interface_entree_tarifs.majbase_maj20171001()
        Call interface_entree_tarifs.majbase_maj20171101()
        Call interface_entree_tarifs.majbase_maj20180101()
        Call interface_entree_tarifs.majbase_majCompatibilitePrestations_1_40_11()
        Call interface_entree_tarifs.majbase_maj20180401()
        Call interface_entree_tarifs.majbase_maj20180601()

    End Sub

    Private Sub AjoutActesTéléconsultationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AjoutActesTéléconsultationToolStripMenuItem.Click
        ' Adds the teleconsultation procedures to the tariff base in a single call.
        interface_entree_tarifs.majbase_teleconsultation()
    End Sub

    Private Sub AssistantDeMiseÀJourTransCAMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AssistantDeMiseÀJourTransCAMToolStripMenuItem.Click
    End Sub


    ''' <summary>
    ''' Sets the update icon from the applicable update list and may prompt the user. A major update
    ''' is an application update (CD) with priority at or above majeure. The icon reflects only
    ''' non-CD entries, and installation entries (Logiciel) count only from majeure upward.
    ''' </summary>
    Public Sub retourMaj()
        Dim majAuth As Long
        majAuth = 0
        Dim listeMajMajeur As New List(Of mAssistantMaj.descriptionMaj)
        Try
            ' On an update-check error, the error icon is set and both prompts are skipped.
            If mAssistantMaj.erreurMaj = True Then
                mnuMaj.Image = My.Resources.miseajourErreur
                Exit Sub
            End If

            ' The highest priority starts at 0, so with no qualifying entries it stays at or below
            ' Mineure and the first icon is shown with no prompt.
            Dim maxPrio As mAssistantMaj.tPriorite = 0
            ' Example: a CD entry at majeure and a secondary non-CD entry give the
            ' miseajour2 icon, majAuth = 1, and one major update to offer.
            For i = 0 To mAssistantMaj.listeApplicables.Count - 1
                If mAssistantMaj.listeApplicables(i).type = mAssistantMaj.typeMaj.CD And mAssistantMaj.listeApplicables(i).priorite >= mAssistantMaj.tPriorite.majeure Then
                    listeMajMajeur.Add(mAssistantMaj.listeApplicables(i))
                End If
                If mAssistantMaj.listeApplicables(i).priorite > maxPrio And Not (mAssistantMaj.listeApplicables(i).type = mAssistantMaj.typeMaj.Logiciel And mAssistantMaj.listeApplicables(i).priorite < mAssistantMaj.tPriorite.majeure) And Not (mAssistantMaj.listeApplicables(i).type = mAssistantMaj.typeMaj.CD) Then
                    maxPrio = mAssistantMaj.listeApplicables(i).priorite
                End If
            Next
            ' The bands are: Mineure or lower gives icon 1 and no authorisation; up to
            ' Intermediaire gives icon 2; anything higher gives icon 3. Both of the last two allow
            ' the general update question.
            If maxPrio <= mAssistantMaj.tPriorite.Mineure Then
                mnuMaj.Image = My.Resources.miseajour1
            Else
                If maxPrio <= mAssistantMaj.tPriorite.Intermediaire Then
                    mnuMaj.Image = My.Resources.miseajour2
                    majAuth = 1
                Else
                    mnuMaj.Image = My.Resources.miseajour3
                    majAuth = 1
                End If
            End If
        Catch ex As Exception
            ' The error icon replaces whatever icon was set, but the code still goes on to the
            ' prompts with the entries gathered before the exception.
            mnuMaj.Image = My.Resources.miseajourErreur
            Log(ex.Message)
        End Try
        ' Major application updates get their own dialog first, with the major flag set.
        If listeMajMajeur.Count > 0 Then
            Dim frmDispo As New FrmMajDispo
            frmDispo.majeure = True
            frmDispo.ShowDialog()
            If frmDispo.rep = True Then
                ' Only the first major update is applied. The method then exits, so the general
                ' update question is not asked on that call.
                For i = 0 To listeMajMajeur.Count - 1
                    frmMaj.Show()
                    frmMaj.appliquerMajCDFichier(listeMajMajeur(i))
                    Exit Sub
                Next
            End If

        End If
        Dim miseajoursemi As Integer
        ' The VerifBis option defaults to 1 when absent, so the general question is asked unless
        ' the configuration sets another value.
        miseajoursemi = DeclareCS32.GetPrivateProfileInt("FISImaj", "VerifBis", 1, structures_publiques_generales.tcecini)
        ' The question is asked at most once, because either answer sets the shared flag. A yes
        ' opens the update window and starts updating every item.
        If mAssistantMaj.questionMajPosee = False And majAuth = 1 And miseajoursemi = 1 Then
            Dim frmDispo As New FrmMajDispo
            frmDispo.ShowDialog()
            If frmDispo.rep = True Then
                mAssistantMaj.questionMajPosee = True
                frmMaj.Show()
                frmMaj.btToutMettreAJour.PerformClick()
            Else
                mAssistantMaj.questionMajPosee = True
            End If
        End If
        Return

    End Sub

    Public Sub retourMajContrat()
        Try
            ' With no contract record, the assistance icon is left unchanged.
            If IsNothing(maCorrespondance) = True Then

            Else
                ' The icon is red when the contract end has passed, orange within 30 days of it,
                ' and green otherwise. For example, an end date 10 days away gives 10 ≤ 30, so the
                ' icon is orange. A date that cannot be converted raises an error, which is
                ' logged, and the icon is left as it was.
                If CDate(maCorrespondance.finPeriode) < Date.Now Then
                    mnuAssistance.Image = My.Resources.assistancePetitRouge
                Else
                    If CDate(maCorrespondance.finPeriode).Subtract(Date.Now).TotalDays <= 30 Then
                        mnuAssistance.Image = My.Resources.assistancePetitOrange
                    Else
                        mnuAssistance.Image = My.Resources.assistancePetitVert

                    End If
                End If
            End If

        Catch ex As Exception
            Log(ex.Message)
        End Try
    End Sub
    Private Sub mnuMaj_Click(sender As Object, e As EventArgs) Handles mnuMaj.Click
        ' The update window does not open while the update check is in error.
        If mAssistantMaj.erreurMaj = False Then
            frmMaj.Show()
        End If
    End Sub

    Private Sub MajActesMayotteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MajActesMayotteToolStripMenuItem.Click
        ' Applies the Mayotte procedure update to the tariff base.
        interface_entree_tarifs.majbase_majFR81()
    End Sub


    Private Sub btnIMT_Click(sender As Object, e As EventArgs)
    End Sub


    Private Sub MainMenu1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MainMenu1.ItemClicked

    End Sub

    Private Sub mnuAssistance_Click(sender As Object, e As EventArgs) Handles mnuAssistance.Click
        ' The extension window opens without blocking only when a contract record exists;
        ' otherwise the click does nothing.
        If IsNothing(maCorrespondance) = False Then
            Dim probar As New prolongationAssistanceExpiree
            probar.Show()
        End If
    End Sub

    Private Sub GestionDesPatientsClinadentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestionDesPatientsClinadentToolStripMenuItem.Click
        ' Opens the patient management window without blocking, as a new instance on each click.
        Dim clinadent As New GestionDesPatientsClinadent
        clinadent.Show()
    End Sub

    Public Sub callBackLireVitale()
        ' Automatic reading defaults to on when the option is absent, and it is done by simulating
        ' a click on the card-reading button.
        If DeclareCS32.GetPrivateProfileInt("options", "lireAutomatiquementVitale", 1, structures_publiques_generales.tcecini) = 1 Then
            entvitale.PerformClick()
        End If
    End Sub

    Private Sub lireQRVitale()
        ' The CIP and token from any earlier scan are cleared before the QR reader form is shown,
        ' so old values are not reused.
        LectQrCode.lectQrCode_Instance.cip = ""
        LectQrCode.lectQrCode_Instance.tokenVitale = ""
        frmLectQrCode.frmQrCode.Show()
    End Sub

    Public Sub rafraichirImageQrCode()
        ' The icon is red when no QR reader information is loaded and green once it is.
        If IsNothing(LectQrCode.lectQrCode_Instance.infosLecteurQrCode) Then
            ToolStripQrCode.Image = My.Resources.qrcodePetitRed
        Else
            ToolStripQrCode.Image = My.Resources.qrcodePetitGreen

        End If
    End Sub

    Private Sub entvitale_qr_Click(sender As Object, e As EventArgs) Handles entvitale_qr.Click
        lireQRVitale()
    End Sub
    Public Sub callback_retourAPCV()
        ' Marks the current invoice as identified through the app card and its teleservice before
        ' the beneficiary choice is shown modally.
        Strfse.facfse.ident.avecAPCV = True
        Strfse.facfse.ident.avecAPCVTeleservice = True

        choixbenvit.ShowDialog()
    End Sub

    Private Sub RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem.Click
        Dim maj As New majSaisies

        Dim listeSaisies As Dictionary(Of Integer, String)
        ' The correction dialog opens only when at least one modified entry is found, and it
        ' receives the list before being shown.
        listeSaisies = maj.getListeSaisiesModifiees()

        If listeSaisies.Count > 0 Then
            maj.listeSaisiesModifiees = listeSaisies
            maj.ShowDialog()

        End If
    End Sub

    Private Sub MettreAJourTLAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MettreAJourTLAToolStripMenuItem.Click
        ' Registers the TLA connected as the Vitale reader; its information follows once it is.
        If Interface_entree_cps.TLA_CreerNouveau() = 0 Then
            Dim f As New frmInfo With {.Text = "Informations sur le TLA connecté"}
            f.Texte.Text = interface_entree_Transmission.TLA_AfficherInfo()
            f.ShowDialog()
        End If
    End Sub

    Private Sub RécupérerContexteAPCVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RécupérerContexteAPCVToolStripMenuItem.Click
        ' Requests the app-card context. The callback runs only if the service then holds a last
        ' context.
        Teleservices.accesAPCV.appelAUTH_APCV("", Nothing, Nothing, False, True)
        If Not IsNothing(Teleservices.ApcvService.lastContextAPCV) Then
            callback_retourAPCV()
        End If

    End Sub

    ''' <summary>
    ''' Does the same preparation as the send command, but opens the outbox with the SCOR flag set.
    ''' It has no parameters, so the toolbar router calls it without arguments.
    ''' </summary>
    Public Sub MnuDepartScor_Click()

        set_parametres_mise_en_forme_fse()

        TransCAM_Library.structures_publiques_librairie.regimePatient = Formsoin.FormSoin_Instance.regime.Text
        TransCAM_Library.structures_publiques_librairie.caissePatient = Formsoin.FormSoin_Instance.caisse.Text
        TransCAM_Library.structures_publiques_librairie.centrePatient = Formsoin.FormSoin_Instance.centre.Text
        Dim instance As New OutBox
        instance.pourScor = True
        instance.ShowDialog()
        instance = Nothing
    End Sub


End Class
