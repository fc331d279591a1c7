Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmOptions

	' The options come from where the program reads them: tcsoin.ini (tcecini), the parameters
	' table, the practitioner's row (CCAM, STS, performer; the Ag2035 and Ixranix links) and the
	' printing options of the library. charge_options shows them when the window is shown,
	' sauver_options writes them back (OK, Apply).

	Private optionsPraticien As structures_publiques_cps.optionsPraticienStr

	''' <summary>
	''' Reads an integer key from the tcecini file; GetPrivateProfileInt returns the default when
	''' the key is absent. Flags are stored as 1 or 0, which is what sauver_options writes.
	''' </summary>
	Private Function lireOption(ByVal section As String, ByVal cle As String, ByVal defaut As Integer) As Integer
		Return GetPrivateProfileInt(section, cle, defaut, tcecini)
	End Function

	Private Function lireTexte(ByVal section As String, ByVal cle As String, ByVal defaut As String) As String
		' The buffer is filled in place, and the count returned is the length of the text copied.
		' Left keeps only that text and drops the space padding; a value longer than the size
		' passed is cut.
		Dim tampon As String = Space(255)
		Dim n As Integer = GetPrivateProfileString(section, cle, defaut, tampon, 250, tcecini)
		Return VB.Left(tampon, n)
	End Function

	Private Sub ecrireOption(ByVal section As String, ByVal cle As String, ByVal valeur As Object)
		' Every value goes through CStr. Callers turn each Boolean into 1 or 0 with IIf first, so
		' the readers' tests "<> 0" and "= 1" agree on what was written.
		WritePrivateProfileString(section, cle, CStr(valeur), tcecini)
	End Sub

	Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		' The flag stays raised while the lists fill and ChargerParametres runs, so the Option4,
		' Passauver and compression handlers neither enable Command9 nor mark the backup as
		' changed.
		enchargement = True
		For Each famille As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
			Combo1.Items.Add(famille.Name)
			Combo3.Items.Add(famille.Name)
		Next
		' The sizes are stored as text: nine entries, from "8" to "16".
		For i = 8 To 16
			Combo2.Items.Add(CStr(i))
			Combo4.Items.Add(CStr(i))
		Next i
		' Printers are listed by name; charge_options selects the saved one by exact name match.
		For Each imprimante As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
			List4.Items.Add(imprimante)
		Next
		' The order fixes the indices 0, 1 and 2 that sauver_options maps to tarifantilles,
		' tarifguyanereunion and tarifmayotte.
		ComboOM.Items.Add("Antilles")
		ComboOM.Items.Add("Guyane - Réunion")
		ComboOM.Items.Add("Mayotte")
		' The position of each entry is the number stored as actionboutonacte (0 to 2).
		cbbtnsaisieactes.Items.Add("Recopier les prestations à une autre date")
		cbbtnsaisieactes.Items.Add("Liste des actes personnels")
		cbbtnsaisieactes.Items.Add("Saisie détaillée")
		' woptccam holds 1 to 4, so index = value − 1; woptcadre holds 0 to 2, so index = value.
		For i = 1 To 4
			woptccam.Items.Add(CStr(i))
		Next i
		For i = 0 To 2
			woptcadre.Items.Add(CStr(i))
		Next i
		' List2 and List3 follow the order of getListePraticiens, so their SelectedIndex is passed
		' to the library as the practitioner's index.
		For Each p As TransCAM_Library.Interface_entree_cps.infoPraticien In TransCAM_Library.Interface_entree_cps.getListePraticiens()
			List2.Items.Add(p.nomPs & " " & p.prenomPs & " (" & p.identifiantPs & ")")
			List3.Items.Add(p.nomPs & " " & p.prenomPs & " (" & p.identifiantPs & ")")
		Next
		' Ten ticks of 102,400 give a maximum of 1,024,000; the lot bar has ten ticks of
		' 1,024,000, a maximum of 10,240,000.
		TrackBarTaillePJ.Maximum = 10 * 102400
		TrackBarTaillePJ.TickFrequency = 102400
		TrackBarTailleLotPJ.Maximum = 10 * 1024000
		TrackBarTailleLotPJ.TickFrequency = 1024000
		ChargerParametres()
		enchargement = False
	End Sub

	Public Sub charge_options()
		' The flag covers every assignment below, and sauvegardemodifiee is cleared at the end, so
		' values set while loading don't count as user changes.
		enchargement = True
		opcmd.Checked = lireOption("options", "opcmd", 0) <> 0
		opctou.Checked = lireOption("options", "opctou", 0) <> 0
		opapfse.Checked = lireOption("options", "opapfse", 0) <> 0
		depass.Text = lireTexte("options", "depass", "9999")
		tpamo.Checked = lireOption("options", "tpamo", 0) <> 0
		tpmut.Checked = lireOption("options", "tpmut", 0) <> 0
		avecDRE.Checked = lireOption("options", "avecdre", 0) <> 0
		' Mod 4 keeps the index inside the four Option1 buttons: a stored 6 checks Option1(2); the
		' default 2 checks the same button.
		Option1(lireOption("options", "oprecu", 2) Mod 4).Checked = True
		' FindStringExact returns −1 for an unknown or empty name, which leaves no printer
		' selected; sauver_options then doesn't write printerrecu.
		List4.SelectedIndex = List4.FindStringExact(lireTexte("options", "printerrecu", ""))
		List4.Visible = _Option1_3.Checked
		' A stored 1 checks optttx(1); sauver_options writes back 1 only when _optttx_1 is
		' checked.
		optttx(lireOption("options", "utittx", 0) Mod 2).Checked = True
		chkcurseur.Checked = lireOption("options", "curseurclignotant", 0) = 1
		cbbtnsaisieactes.SelectedIndex = lireOption("options", "actionboutonacte", 0) Mod 3
		cbSuggestions.Checked = lireOption("options", "suggestionsListes", 1) = 1
		' Mod 6 keeps the index inside the six Optionpav buttons; the default checks Optionpav(1).
		Optionpav(lireOption("options", "niveauPAV", 1) Mod 6).Checked = True
		montantPAV.Text = lireTexte("options", "montantPAV", "24,00")
		Checkactsaisie.Checked = lireOption("options", "agactsaisie", 0) = 1
		' Math.Min caps a stored size at the bar's Maximum, so a value saved above 1,024,000 shows
		' as 1,024,000. The defaults 250,000 and 4,000,000 fall within the two maxima.
		TrackBarTaillePJ.Value = Math.Min(TrackBarTaillePJ.Maximum, lireOption("options", "taillePJScor", 250000))
		TrackBarTailleLotPJ.Value = Math.Min(TrackBarTailleLotPJ.Maximum, lireOption("options", "tailleLotPJScor", 4000000))
		cbAffConvUnique.Checked = lireOption("general", "afficheconventionunique", 1) = 1
		ActiverADR.Checked = lireOption("general", "activer_Adr", 0) = 1
		ActiverIMT.Checked = lireOption("general", "appelAuto_IMT", 0) = 1
		CheckBoxOM.Checked = lireOption("general", "tarifOM", 0) = 1
		ComboOM.Visible = CheckBoxOM.Checked
		nocontratAME.Text = lireTexte("general", "contratAME", "75500017")
		Boutonag.Checked = lireOption("gestionfse", "boutonag", 0) = 1
		' The PMSS comes from the parameters table, not from the ini file, with an empty default.
		PMSS.Text = TransCAM_Library.interface_entree_generale_librairie.LireParametre(TransCAM_Library.accesbd32.bdd, "PMSS", "")
		' The line count is read only when the current situation has its Fields; field 13 goes to
		' RecupNbLignesSaisie.
		If Not situcps(situec).Fields Is Nothing Then
			nbsaisie.Text = RecupNbLignesSaisie(situcps(situec).Fields(13))
		End If
		' The practitioner's options are kept in optionsPraticien so that sauver_options changes
		' only the fields shown here and passes the others back as they were read.
		optionsPraticien = TransCAM_Library.Interface_entree_cps.getOptionsPraticienStr(0)
		wccam.Checked = optionsPraticien.gestionCCAM
		wngap.Checked = optionsPraticien.gestionNGAP
		wsts.Checked = optionsPraticien.utilisationSTS
		wstsauto.Checked = optionsPraticien.stsassistanceauto
		wstsinfo.Checked = optionsPraticien.stsaffichageinformation
		wexec.Checked = optionsPraticien.gestionexecutant
		nocaiss.Text = optionsPraticien.caisseexecutant
		' Out-of-range values leave the list's selection as it was. With no selection,
		' sauver_options keeps the value read.
		If optionsPraticien.detailoptionRechCCAM >= 1 And optionsPraticien.detailoptionRechCCAM <= 4 Then woptccam.SelectedIndex = optionsPraticien.detailoptionRechCCAM - 1
		If optionsPraticien.detailcadrerechccam >= 0 And optionsPraticien.detailcadrerechccam <= 2 Then woptcadre.SelectedIndex = optionsPraticien.detailcadrerechccam
		wact.Text = optionsPraticien.defautcodeactivite
		wpha.Text = optionsPraticien.defautcodephase
		charge_print_option()
		sauvegardemodifiee = False
		enchargement = False
	End Sub

	''' <summary>
	''' Called only after controle_options succeeds. Order: ini keys, the PMSS parameter, the line
	''' count, the practitioner's options, the links, the printing options, then the parameters
	''' table.
	''' </summary>
	Public Sub sauver_options()
		Dim nb As Short
		ecrireOption("options", "opcmd", IIf(opcmd.Checked, 1, 0))
		ecrireOption("options", "opctou", IIf(opctou.Checked, 1, 0))
		ecrireOption("options", "opapfse", IIf(opapfse.Checked, 1, 0))
		ecrireOption("options", "depass", depass.Text)
		ecrireOption("options", "tpamo", IIf(tpamo.Checked, 1, 0))
		ecrireOption("options", "tpmut", IIf(tpmut.Checked, 1, 0))
		ecrireOption("options", "avecdre", IIf(avecDRE.Checked, 1, 0))
		' Only the index of the checked button is written; with none checked, oprecu keeps its
		' previous value.
		For i As Short = 0 To 3
			If Option1(i).Checked Then ecrireOption("options", "oprecu", i)
		Next i
		If List4.SelectedIndex > -1 Then ecrireOption("options", "printerrecu", List4.Text)
		ecrireOption("options", "utittx", IIf(_optttx_1.Checked, 1, 0))
		ecrireOption("options", "curseurclignotant", IIf(chkcurseur.Checked, 1, 0))
		If cbbtnsaisieactes.SelectedIndex > -1 Then ecrireOption("options", "actionboutonacte", cbbtnsaisieactes.SelectedIndex)
		ecrireOption("options", "suggestionsListes", IIf(cbSuggestions.Checked, 1, 0))
		For i As Short = 0 To 5
			If Optionpav(i).Checked Then ecrireOption("options", "niveauPAV", i)
		Next i
		ecrireOption("options", "montantPAV", montantPAV.Text)
		ecrireOption("options", "agactsaisie", IIf(Checkactsaisie.Checked, 1, 0))
		ecrireOption("options", "taillePJScor", TrackBarTaillePJ.Value)
		ecrireOption("options", "tailleLotPJScor", TrackBarTailleLotPJ.Value)
		ecrireOption("general", "afficheconventionunique", IIf(cbAffConvUnique.Checked, 1, 0))
		ecrireOption("general", "tarifOM", IIf(CheckBoxOM.Checked, 1, 0))
		' Three keys follow from the box and the list. For example, checked with index 1 writes
		' tarifantilles 0, tarifguyanereunion 1 and tarifmayotte 0; unchecked writes 0 to all
		' three.
		ecrireOption("general", "tarifantilles", IIf(CheckBoxOM.Checked And ComboOM.SelectedIndex = 0, 1, 0))
		ecrireOption("general", "tarifguyanereunion", IIf(CheckBoxOM.Checked And ComboOM.SelectedIndex = 1, 1, 0))
		ecrireOption("general", "tarifmayotte", IIf(CheckBoxOM.Checked And ComboOM.SelectedIndex = 2, 1, 0))
		ecrireOption("general", "contratAME", nocontratAME.Text)
		ecrireOption("gestionfse", "boutonag", IIf(Boutonag.Checked, 1, 0))
		TransCAM_Library.interface_entree_generale_librairie.EcrireParametre(TransCAM_Library.accesbd32.bdd, "PMSS", PMSS.Text)
		If Not situcps(situec).Fields Is Nothing Then
			' Val gives 0 for empty or non-numeric text, so an empty field saves 0 lines.
			nb = Val(nbsaisie.Text)
			SauveNbLignesSaisie(situcps(situec).Fields(13), nb)
		End If
		' These fields overwrite the copy read in charge_options before it is sent back whole.
		optionsPraticien.gestionCCAM = wccam.Checked
		optionsPraticien.gestionNGAP = wngap.Checked
		optionsPraticien.utilisationSTS = wsts.Checked
		optionsPraticien.stsassistanceauto = wstsauto.Checked
		optionsPraticien.stsaffichageinformation = wstsinfo.Checked
		optionsPraticien.gestionexecutant = wexec.Checked
		optionsPraticien.caisseexecutant = nocaiss.Text
		' Index 0 gives 1, so the 1-to-4 range read in charge_options round-trips.
		If woptccam.SelectedIndex > -1 Then optionsPraticien.detailoptionRechCCAM = woptccam.SelectedIndex + 1
		If woptcadre.SelectedIndex > -1 Then optionsPraticien.detailcadrerechccam = woptcadre.SelectedIndex
		' Val turns an empty code into 0.
		optionsPraticien.defautcodeactivite = Val(wact.Text)
		optionsPraticien.defautcodephase = Val(wpha.Text)
		TransCAM_Library.Interface_entree_cps.setOptionsPraticien(optionsPraticien)
		sauverLiens()
		save_print_option()
		EnregistrerParametres()
	End Sub

	' The links of the practitioner chosen in List2 (Ag2035) and in List3 (Ixranix).

	Private Sub sauverLiens()
		' The Ag2035 structure is built anew from the text boxes and written for the practitioner
		' at List2's index; nothing is written without a selection.
		If List2.SelectedIndex > -1 Then
			Dim ag As New TransCAM_Library.structures_publiques_librairie.optionsAg2035
			ag.cheminLienBanques = Text1.Text
			ag.cheminAg2035_Exe = Text2.Text
			ag.cheminRecettes = Text7.Text
			ag.cheminRetoursNoemie = Text6.Text
			ag.suffixeActes = Text15.Text
			ag.compteRecettes = Text14.Text
			ag.compteTpAmo = Text9.Text
			ag.compteTpAmc = Text8.Text
			ag.exportAutoRSP = traiterretours.Checked
			' The checked Option4 index, 0 to 2, is the CCAM export choice; with none checked, the
			' field keeps the value New gave it.
			For i As Short = 0 To 2
				If Option4(i).Checked Then ag.optionExportActesCCAM = i
			Next i
			TransCAM_Library.Interface_entree_cps.setOptionsAg2035Praticien(List2.SelectedIndex, ag)
		End If
		If List3.SelectedIndex > -1 Then
			' Only the two paths shown in Text3 and Text4 are written for List3's practitioner.
			TransCAM_Library.Interface_entree_cps.setCheminsFichiersConfigurationPraticien(List3.SelectedIndex, Text3.Text, Text4.Text)
		End If
	End Sub

	Private Sub List2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List2.SelectedIndexChanged
		If List2.SelectedIndex < 0 Then Exit Sub
		' Each practitioner selected refills the boxes from the library.
		Dim ag As TransCAM_Library.structures_publiques_librairie.optionsAg2035 = TransCAM_Library.Interface_entree_cps.getOptionsAg2035Praticien(List2.SelectedIndex)
		Text1.Text = ag.cheminLienBanques
		Text2.Text = ag.cheminAg2035_Exe
		Text7.Text = ag.cheminRecettes
		Text6.Text = ag.cheminRetoursNoemie
		Text15.Text = ag.suffixeActes
		Text14.Text = ag.compteRecettes
		Text9.Text = ag.compteTpAmo
		Text8.Text = ag.compteTpAmc
		traiterretours.Checked = ag.exportAutoRSP
		' Checking the stored button raises Option4_CheckedChanged, which enables Command9 when
		' not loading. The stored value must be a valid Option4 index.
		Option4(ag.optionExportActesCCAM).Checked = True
	End Sub

	Private Sub List3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List3.SelectedIndexChanged
		If List3.SelectedIndex < 0 Then Exit Sub
		Dim fichierIni As String = ""
		Dim fichierLien As String = ""
		' The two empty strings are passed to the library call and then shown.
		TransCAM_Library.Interface_entree_cps.getCheminsFichiersConfigurationPraticien(List3.SelectedIndex, fichierIni, fichierLien)
		Text3.Text = fichierIni
		Text4.Text = fichierLien
	End Sub

	' OK, Apply, Cancel.

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' A failed check leaves the window open with nothing saved.
		If Not controle_options() Then Exit Sub
		sauver_options()
		Me.Close()
	End Sub

	Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
		' Same check as OK, but the window stays open after saving.
		If controle_options() Then sauver_options()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Closes without writing. Settings already written by Command5, Command6, Command9 or
		' Command14 stay written.
		Me.Close()
	End Sub

	Private Sub frmOptions_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Runs on every close, whichever button caused it; the reference is cleared after closing.
		If Not fsSignature Is Nothing Then
			fsSignature.Close()
			fsSignature = Nothing
		End If
	End Sub

	' The paths: a file or a folder chosen rather than typed.

	Private Function choisirFichier(ByVal actuel As String) As String
		' Canceling returns the current value, so the text box is unchanged.
		CommonDialog1Open.FileName = actuel
		If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return CommonDialog1Open.FileName
		Return actuel
	End Function

	Private Function choisirDossier(ByVal actuel As String) As String
		' A new dialog each call, starting at the current folder; canceling keeps the current
		' path.
		Dim dialogue As New System.Windows.Forms.FolderBrowserDialog
		dialogue.SelectedPath = actuel
		If dialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return dialogue.SelectedPath
		Return actuel
	End Function

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Text1.Text = choisirFichier(Text1.Text)
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Text2.Text = choisirFichier(Text2.Text)
	End Sub

	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		Text7.Text = choisirDossier(Text7.Text)
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Text3.Text = choisirFichier(Text3.Text)
	End Sub

	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		Text17.Text = choisirDossier(Text17.Text)
	End Sub

	' The serial ports, for the reader.
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The list is cleared first so repeated clicks don't add the ports twice.
		List1.Items.Clear()
		For Each port As String In System.IO.Ports.SerialPort.GetPortNames()
			List1.Items.Add(port)
		Next
	End Sub

	' The parameters table: saved, or read again.
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		' Saves the parameters table alone, without the other options.
		EnregistrerParametres()
	End Sub

	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		' Reloading shows the saved parameters again, discarding unsaved edits.
		ChargerParametres()
	End Sub

	' The printing options: applied now, or shown again as saved.
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		save_print_option()
	End Sub

	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		charge_print_option()
	End Sub

	' The colour of the field being typed on the care sheet, shown by Label39.
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		' The colour is kept as an OLE colour in pfds.couleurzs; the dialog starts from it, and
		' canceling changes nothing.
		CommonDialog1Color.Color = System.Drawing.ColorTranslator.FromOle(pfds.couleurzs)
		If CommonDialog1Color.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		pfds.couleurzs = System.Drawing.ColorTranslator.ToOle(CommonDialog1Color.Color)
		Label39.BackColor = CommonDialog1Color.Color
		' Written at once to the specialty's section of fisisoinini, not through OK or Apply.
		WritePrivateProfileString("specia" & wspecia, "couleurzs", CStr(pfds.couleurzs), fisisoinini)
	End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		' Restores the same contract number charge_options uses as its default.
		nocontratAME.Text = "75500017"
	End Sub

	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		' Clears the cursor option and its character together.
		chkcurseur.Checked = False
		carcurseur.Text = ""
	End Sub

	' The receipt is printed on a printer chosen in List4 only with the last choice.
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		' One handler for every Option1 button; only the fourth shows the printer list.
		List4.Visible = _Option1_3.Checked
	End Sub

	' The links of the practitioners chosen, saved at once once their export is changed.
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
		' A change made while loading doesn't enable Command9.
		If Not enchargement Then Command9.Enabled = True
	End Sub

	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		' Writes only the links, then disables the button until the next export change.
		sauverLiens()
		Command9.Enabled = False
	End Sub

	' Numbers only: the ceiling in cents, the fund, the AME contract.
	Private Sub chiffres_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PMSS.KeyPress, nocaiss.KeyPress, nocontratAME.KeyPress
		' Marking a key as handled drops it. Digits and control keys such as Backspace still pass.
		If Not Char.IsDigit(eventArgs.KeyChar) And Not Char.IsControl(eventArgs.KeyChar) Then eventArgs.Handled = True
	End Sub

	Private Sub formdef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles formdef.Leave
		' The text is trimmed and set in upper case when the field loses focus.
		formdef.Text = UCase(Trim(formdef.Text))
	End Sub

	Private Sub CheckTS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTS.CheckStateChanged
		TextTS.Enabled = CheckTS.Checked
	End Sub

	' Downloading the updates needs looking for them.
	Private Sub cfisimajVerif_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cfisimajVerif.CheckStateChanged
		' Unchecking the search also unchecks the download, so the download is never left on
		' alone.
		cfisimajDownload.Enabled = cfisimajVerif.Checked
		If Not cfisimajVerif.Checked Then cfisimajDownload.Checked = False
	End Sub

	' The buttons of the bar: the GIE one goes with the first.
	Private Sub opbouti_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opbouti.CheckStateChanged, opboutigi.CheckStateChanged
		' Shared by both boxes; a change to opboutigi only re-applies the same rule.
		opboutigi.Enabled = opbouti.Checked
		If Not opbouti.Checked Then opboutigi.Checked = False
	End Sub

	' The backup: none, or its folders and compression.
	Private Sub Passauver_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Passauver.CheckStateChanged
		' The flag is raised only outside loading; charge_options clears it at its end.
		Frame8.Enabled = Not Passauver.Checked
		If Not enchargement Then sauvegardemodifiee = True
	End Sub

	Private Sub compression_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pascompress.CheckedChanged, compresszip.CheckedChanged, compressbak.CheckedChanged, pascompressfc.CheckedChanged
		' One handler for four buttons: nbcpy is usable unless pascompressfc is checked.
		nbcpy.Enabled = Not pascompressfc.Checked
		If Not enchargement Then sauvegardemodifiee = True
	End Sub
End Class
