' Main-window menu handlers that open dialogs and parameter forms, start outside programs, write
' INI values for them and call library entry points for teleservices, invoice export, coding
' lookup and printing. The handlers share state held elsewhere: benec, where 0 means no patient is
' selected and makes several handlers stop early; the single Formsoin.FormSoin_Instance window,
' which is sized, positioned and read here; typpar, which is set just before a frmpartab is
' created; and the current invoice in facfse. Some handlers end the whole application with End
' after starting another program.
Option Compare Text
Option Strict Off
Option Explicit On

Imports DAO
Imports TransCAM_Library
Imports TransCAM_Library.Strfse
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Interventions de frmMain"
	
	''' <summary>
	''' Places the FormSoin window at the top-left of the client area and fits it to the main
	''' window, then saves the new size.
	''' </summary>
	Public Sub menuReorgWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuReorgWindow.Click
        ' réorganise toutes les fenetres MDI (cascade)
        Dim hauteurTitles As Integer
        ' Any failing step is skipped and the following steps still run, so a partial resize can
        ' still reach the save at the end.
        On Error Resume Next
        Formsoin.FormSoin_Instance.Top = 0
        Formsoin.FormSoin_Instance.Left = 0
        '*********on met la fenetre a la largeur de la barre de menu
        If ClientSize.Width > Me.Width Then
            If ClientSize.Width > Me.ClientRectangle.Width Then
                Formsoin.FormSoin_Instance.Width = ClientSize.Width
            End If
        Else
            ' The gap between outer width and client width is the border allowance; e.g. outer
            ' 1000 and client 984 give 16, so with a main client width of 1200 the window becomes
            ' 1184.
            hauteurTitles = Formsoin.FormSoin_Instance.Width - Formsoin.FormSoin_Instance.ClientSize.Width
            Formsoin.FormSoin_Instance.Width = ClientSize.Width - hauteurTitles
        End If
        '**********on met la hauteur de clientsize pour qu'il n'y ait pas de scroll
        If ClientSize.Height <= Me.Height Then
            ' The allowance here is the frame height plus two menu-bar heights; e.g. 700 − 670 +
            ' 2×24 = 78, so a main client height of 800 gives 722 and no scroll bar appears.
            hauteurTitles = Formsoin.FormSoin_Instance.Height - Formsoin.FormSoin_Instance.ClientSize.Height + (MainMenu1.Height * 2)
            Formsoin.FormSoin_Instance.Height = CInt(ClientSize.Height - hauteurTitles)
        Else
        End If
        ' Runs the enregtaille click handler directly, so the size just set is what it saves.
        enregtaille_Click(enregtaille, New System.EventArgs())
		
	End Sub
	
	Public Sub mgbordord_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mgbordord.Click
		
		' An open, visible dialog is only brought forward; otherwise it is shown modally.
		If Bordaccordo.Visible Then
			Bordaccordo.BringToFront()
		Else
			Dim vbreturn As DialogResult = Bordaccordo.ShowDialog()
			' Clearing the reference after the modal dialog closes means the next click does not
			' reuse the closed instance.
			Bordaccordo = Nothing
		End If
	End Sub
	
	Public Sub mgesdmt_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mgesdmt.Click
		
		' The facfse.ident.avecAPCVTeleservice flag of the current invoice is passed to the
		' teleservice entry point; the next handler passes the same flag.
		Teleservices.interface_entree_TLSI.declarationMedecinTraitant(Strfse.facfse.ident.avecAPCVTeleservice)
	End Sub
	
	Public Sub mgeshri_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mgeshri.Click
		
		Teleservices.interface_entree_TLSI.historiqueDesRemboursements(Strfse.facfse.ident.avecAPCVTeleservice)
	End Sub
	
	Public Sub mhistofac_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mhistofac.Click
		
		historiquefacturation.ShowDialog()
		historiquefacturation = Nothing
	End Sub
	
	Public Sub mnu_numlot_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu_numlot.Click
		
        Dim output As MsgBoxResult	
		
        ' Both warnings must be answered Yes; a No to either one leaves the handler before typpar
        ' changes.
        output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Vous entrez dans une fonction " & "de paramétrage de tables de référence du logiciel" & Chr(10) & Chr(13) & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel." & Chr(10) & Chr(13) & "ATTENTION !!!" & Chr(10) & Chr(13) & "Contactez le service technique TransCAM avant utilisation de ces fonctions.", MsgBoxStyle.YesNo)
        If output = MsgBoxResult.No Then 'Finish
            Exit Sub
        End If
        output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & Chr(10) & Chr(13) & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
        If output = MsgBoxResult.No Then 'Finish
            Exit Sub
        End If

        ' The parameter-table handlers differ only in the typpar value set before a new frmpartab
        ' is shown: 8 here, and 20, 26 and 25 in the others.
        typpar = 8
        Dim ListeparNClick As New frmpartab
        ListeparNClick.Show()
        ListeparNClick = Nothing
		
	End Sub
	
	Public Sub mnu12040_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu12040.Click
		
		Dim netransaction As String
		Dim Appel_exe, stfceinitial, nom As String
		' Requires a selected patient; benec = 0 stops here before any file is copied.
		If benec = 0 Then
			MsgBox("Choisissez d'abord un patient")
			Exit Sub
		End If
		Appel_exe = My.Application.Info.DirectoryPath & "\fcerfa.exe"
		stfceinitial = My.Application.Info.DirectoryPath & "\s3108_02.fce"
		' The PDF goes to a fixed name, so each run replaces the tcCER.pdf of the previous run,
		' whichever form produced it.
		FileCopy(My.Application.Info.DirectoryPath & "\s3108_02.pdf", My.Application.Info.DirectoryPath & "\tcCER.pdf")
		' Right(…, 4) keeps the template's extension, so nom becomes the application folder plus
		' "\tcCer.fce".
		nom = My.Application.Info.DirectoryPath & "\tcCer" & Strings.Right(Trim(stfceinitial), 4)
		netransaction = ""
		' replace_rtf receives the template path, the output path and an empty netransaction; the
		' output file is what the form program opens next.
		Call replace_rtf(stfceinitial, nom, netransaction)
		' The output file goes to executefichier along with the form program and the main window
		' handle converted to a 32-bit integer.
		interface_entree_generale_librairie.executefichier(Appel_exe, nom, Me.Handle.ToInt32)
	End Sub
	
	Public Sub mnu12041_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnu12041.Click
		
		Dim netransaction As String
		Dim Appel_exe, stfceinitial, nom As String
		If benec = 0 Then
			MsgBox("Choisissez d'abord un patient")
			Exit Sub
		End If
		Appel_exe = My.Application.Info.DirectoryPath & "\fcerfa.exe"
		' Same steps as mnu12040 with a different template pair, writing to the same tcCER.pdf and
		' tcCer.fce output names.
		stfceinitial = My.Application.Info.DirectoryPath & "\s6905_01.fce"
		FileCopy(My.Application.Info.DirectoryPath & "\s6905_01.pdf", My.Application.Info.DirectoryPath & "\tcCER.pdf")
		nom = My.Application.Info.DirectoryPath & "\tcCer" & Strings.Right(Trim(stfceinitial), 4)
		netransaction = ""
		Call replace_rtf(stfceinitial, nom, netransaction)
		interface_entree_generale_librairie.executefichier(Appel_exe, nom, Me.Handle.ToInt32)
	End Sub
	
	Public Sub mnuActesPersos_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuActesPersos.Click
		Dim monitor As Integer
		' cpencours selects the entry of tableaucp that sets where the list appears.
		monitor = Formsoin.FormSoin_Instance.cpencours
		Dim premiere_ouverture As Boolean = False
		' The list window is created once and kept on FormSoin; later clicks reuse it and only
		' make it visible again.
		If Formsoin.FormSoin_Instance.fListeActes Is Nothing Then
			Formsoin.FormSoin_Instance.fListeActes = New ListeActes
			premiere_ouverture = True
		End If
		' Placed relative to the main form plus the current control's offset, shifted 12 right and
		' 150 down.
		Formsoin.FormSoin_Instance.fListeActes.Left = fMainForm.Left + Formsoin.FormSoin_Instance.tableaucp(monitor).Left + 12
		Formsoin.FormSoin_Instance.fListeActes.Top = fMainForm.Top + Formsoin.FormSoin_Instance.tableaucp(monitor).Top + 150
		Formsoin.FormSoin_Instance.fListeActes.TopMost = True
		Formsoin.FormSoin_Instance.fListeActes.BringToFront()
		If premiere_ouverture Then
			Formsoin.FormSoin_Instance.fListeActes.Show()
		Else
			Formsoin.FormSoin_Instance.fListeActes.Visible = True
		End If
		' Waits here until the list is hidden, keeping it in front; DoEvents lets the list and
		' other menus respond, and the 10 ms sleep keeps the loop from spinning the CPU.
		While Formsoin.FormSoin_Instance.fListeActes.Visible
			Formsoin.FormSoin_Instance.fListeActes.BringToFront()
			System.Windows.Forms.Application.DoEvents()
			System.Threading.Thread.Sleep(10)
		End While
		' Focus handling of the current control runs only after the list has been hidden.
		Formsoin.FormSoin_Instance.cp_GotFocus(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuAnalyseMemoire_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnalyseMemoire.Click
		Dim fRetourDoublons As Boolean = True
		Dim fMessage As Boolean = True
		' Both DumpFacture flags are passed as True.
		DumpFacture(fRetourDoublons, fMessage)
	End Sub
	
	Public Sub mnuCB_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuCB.Click
		
		'========== Interface avec le terminal de paiement
		On Error Resume Next
		
		Dim fmtpaye As String
		' Amount order: the typed amount if its Val is non-zero, else the stored card amount if
		' non-zero, else "0"; e.g. an empty field and a stored "35.00" send "35.00".
		If Val(Formsoin.FormSoin_Instance.mtpaye.Text) = 0 Then
			If Val(pMontantEnregistreCB) = 0 Then
				fmtpaye = "0"
			Else
				fmtpaye = pMontantEnregistreCB
			End If
		Else
			fmtpaye = Trim(Formsoin.FormSoin_Instance.mtpaye.Text)
		End If
		' Only the modeCBAsc case does anything; modeCBAucun and modeCBSes leave the handler
		' without action.
		Select Case iModeCB
			Case CtModeCB.modeCBAucun
				
			Case CtModeCB.modeCBAsc
				Dim valnorepet As Integer
				Dim chemin, chempgm, Nome, cheminini As String
				chemin = My.Application.Info.DirectoryPath()
				' Adds a trailing backslash so both file names can be appended directly.
				If Strings.Right(chemin, 1) <> "\" Then chemin = chemin & "\"
				cheminini = chemin
				chempgm = chemin & "TC_AscCB.exe"
				cheminini = cheminini & "TC_AscCB.ini"
				' Dir returns an empty string when the program is absent, and then no INI value is
				' written and nothing is started.
				Nome = Dir(chempgm, FileAttribute.Normal)
				If Nome <> "" Then
					'************on enregistre le montant
					valnorepet = WritePrivateProfileString("paiement", "montant", fmtpaye, cheminini)
					valnorepet = WritePrivateProfileString("paiement", "devise", "1", cheminini)
					' Shell returns right away, without waiting for the card program to finish.
					valnorepet = Shell(chempgm, AppWinStyle.NormalFocus)
				End If
				
			Case CtModeCB.modeCBSes
				
				
		End Select
	End Sub
	
	Public Sub mnuCCAM_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuCCAM.Click
		
		' appel de la CCAM
		Dim sDefautSpecialite As String
		Dim sDefautCodeActivite, sDefautCodePhase As String
		' Loads the defaults of the current practitioner; with no matching row the speciality is
		' empty, the activity code "1" and the phase code "0".
		Dim rsTmp As DAO.Recordset = accesbd32.bdd.OpenRecordset("select * from praticien where idps = " & structures_publiques_cps.identtableprat, RecordsetTypeEnum.dbOpenSnapshot, structures_publiques_generales.dbOptions)
		If rsTmp.EOF Then
			sDefautSpecialite = ""
			sDefautCodeActivite = "1"
			sDefautCodePhase = "0"
		Else
			sDefautSpecialite = rsTmp.Fields("specialite").Value
			' A null column falls back to the same default as a missing row.
			If IsDBNull(rsTmp.Fields("defautCodeActivite").Value) Then sDefautCodeActivite = "1" Else sDefautCodeActivite = Trim(rsTmp.Fields("defautCodeActivite").Value)
			If IsDBNull(rsTmp.Fields("defautCodePhase").Value) Then sDefautCodePhase = "0" Else sDefautCodePhase = Trim(rsTmp.Fields("defautCodePhase").Value)
		End If
		rsTmp.Close()
		rsTmp = Nothing
		' The search window opens only when initialisation succeeds; otherwise nothing is shown.
		If interface_entree_CCAM.initialiserCCAM() Then
			indexerCCAM(True, False)
			Dim frmCCAM As New CCAMrecherche
			frmCCAM.rcodeacte.Text = ""
			' All settings are put on CCAMrecherche before the new instance is shown, so they are
			' in place when the dialog opens.
			CCAMrecherche.CCAM_TcsoinIni = structures_publiques_generales.tcecini
			CCAMrecherche.CCAM_bAvecSelection = False
			CCAMrecherche.CCAM_bAvecModification = True
			CCAMrecherche.CCAM_bAvecAutresDonnees = True
			CCAMrecherche.CCAM_DefautCodeActivite = sDefautCodeActivite
			CCAMrecherche.CCAM_DefautCodePhase = sDefautCodePhase
			CCAMrecherche.CCAM_DefautNoCaisseExecutant = getCaisseExecutant()
            ' The date of the current invoice is used as the reference date of the lookup.
            CCAMrecherche.CCAM_DateReference = Strfse.facfse.ident.datfse
			CCAMrecherche.CCAM_DefautSpecialite = sDefautSpecialite
			frmCCAM.ShowDialog()
			frmCCAM = Nothing
		Else
		End If
		
	End Sub
	
	Public Sub mnuccamreindex_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuccamreindex.Click
		' The wait cursor covers both initialisation and indexing and is restored on either
		' branch.
		Cursor.Current = Cursors.WaitCursor
		' Indexing runs only on a base that opened; a failed initialisation gives the error message.
		' Reindexing passes True as the second argument, while the CCAM lookup passes False.
		If Not interface_entree_CCAM.initialiserCCAM() Then
			MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical, "TransCAM")
		Else
			indexerCCAM(True, True)
		End If
		Cursor.Current = Cursors.Default
	End Sub
	
	Public Sub mnucompmajocoor_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnucompmajocoor.Click
		
		Dim output As MsgBoxResult
		
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Vous entrez dans une fonction " & "de paramétrage de tables de référence du logiciel" & Chr(10) & Chr(13) & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & Chr(10) & Chr(13) & "ATTENTION !!!" & Chr(10) & Chr(13) & "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & Chr(10) & Chr(13) & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		' Same confirmation pattern as mnu_numlot_Click, with typpar 20.
		typpar = 20
		Dim ListeparNClick As New frmpartab
		ListeparNClick.Show()
		ListeparNClick = Nothing
		
	End Sub
	
	Public Sub mnuConvDisplay_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuConvDisplay.Click
		
		Dim frm As New ParamImportConventions
		
		frm.ShowDialog()
		
		frm = Nothing
		
	End Sub

    Public Sub mnuderrecu_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuderrecu.Click
        ' When fisipad.exe is present, the last receipt opens in it maximised, with both paths
        ' quoted in case they contain spaces. Otherwise the receipt goes to executefichier with an
        ' empty program path.
        If Dir(My.Application.Info.DirectoryPath & "\recu.rtf", FileAttribute.Normal) <> "" Then
            If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe", FileAttribute.Normal) <> "" Then 'si PAD utilisé
                Dim iRetor1 As Integer = Shell("""" & My.Application.Info.DirectoryPath & "\fisipad.exe"" """ & My.Application.Info.DirectoryPath & "\recu.rtf""", AppWinStyle.MaximizedFocus)
            Else 'editeur normal
                Dim srout, snomp As String
                srout = "" 'pour slection pdf
                snomp = My.Application.Info.DirectoryPath & "\recu.rtf"
                interface_entree_generale_librairie.executefichier(srout, snomp, Formsoin.FormSoin_Instance.Handle.ToInt32)
            End If
        Else
            MsgBox("Dernier reçu non trouvé !", MsgBoxStyle.Information, "TransCAM")
        End If
    End Sub


    Public Sub mnuDevEC_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuDevEC.Click
	End Sub
	
	Public Sub mnuDiag_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuDiag.Click

        Try
            ' Any exception while creating or showing the diagnostic form is caught and its
            ' message shown.
            Dim frm As New FormDiag
            frm.ShowDialog()

            frm = Nothing
        Catch ex As Exception
            MsgBox("Impossible d'exécuter l'outil de diagnostic : " & ex.Message)
        End Try
    End Sub

	Public Sub mnuexpb2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuexpb2.Click
		
		Dim nofactu As Integer
		
		' Val of a cancelled, empty or non-numeric entry is 0, which ends the handler; "123abc"
		' gives 123, and a decimal entry is rounded when stored in the Integer.
		nofactu = Val(InputBox("Numéro de facture :", "", ""))
		If nofactu = 0 Then
			Exit Sub
		End If
		' Only a non-zero invoice number reaches the export.
		interface_entree_Transmission.ExporterB2Facture(nofactu)
		
	End Sub
	
	Public Sub mnuexpfact_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuexpfact.Click
		
		Dim nofactu As Integer
		
		' Same input rule as mnuexpb2_Click; only the export call differs.
		nofactu = Val(InputBox("Numéro de facture :", "", ""))
		If nofactu = 0 Then
			Exit Sub
		End If
		interface_entree_Transmission.ExporterBlocsFacture(nofactu)
		
	End Sub
	
	Public Sub MnuFileprintfac_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFileprintfac.Click
		Dim frep As Integer
		Dim reponse As MsgBoxResult
		
		' Printing needs a patient, chosen or read from a card.
		If benec = 0 Then
			reponse = MsgBox("Il faut au moins choisir un patient" & Chr(10) & Chr(13) & "Ou bien lire une carte VITALE", MsgBoxStyle.OkOnly)
			Exit Sub
		End If
		'****option publique lue dans l'ini
		ssvfse.dernieremiseenforme = False
		If frep < 0 Then
            Formsoin.FormSoin_Instance.enregreg.Enabled = True
            Exit Sub
        Else
            ' A receipt is produced only when the invoice total is above zero; it writes recu.rtf
            ' in the application folder, the file mnuderrecu_Click opens.
            If facfse.ident.mttotal > 0 Then
                Call set_parametres_rtf()
                TransCAM_Library.gmanuelle.edit_rtf(False, "modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
            End If
        End If

    End Sub
	
	Public Sub mnufisimaj_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnufisimaj.Click
		Dim retour As Integer
		' Any runtime error from here on jumps to the message at erreurfisimaj; Exit Sub keeps the
		' normal path from reaching it.
		On Error GoTo erreurfisimaj
		Dim output As MsgBoxResult
		output = MsgBox("Attention vous allez quitter TransCAM pour lancer cette procédure" & _
						Chr(13) & "Etes-vous sur de vouloir poursuivre ?", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.Yes Then 'Finish
			' The INI receives the program name, its folder, the version and the main INI path
			' before the update program starts.
			retour = WritePrivateProfileString("arguments", "logiciel", "TransCAM", "FISImaj.ini")
			retour = WritePrivateProfileString("arguments", "cheminlogiciel", Trim(My.Application.Info.DirectoryPath), "FISImaj.ini")
			Dim sversion As String
			' Two-digit major and minor with a five-digit revision; version 4.2 with revision 17
			' gives "04.02.00017".
			sversion = My.Application.Info.Version.Major.ToString("00") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & My.Application.Info.Version.Revision.ToString("00000")
			retour = WritePrivateProfileString("arguments", "version", sversion, "FISImaj.ini")
			retour = WritePrivateProfileString("arguments", "fichierini", tcecini, "FISImaj.ini")
			'**********ajouté pour situation en reseau avec patch de version
			If Strings.Left(My.Application.Info.DirectoryPath, 14) = "\\srv1.example" Then
				retour = Shell("C:\transcam\FISImaj.exe", AppWinStyle.NormalFocus)
			Else
				retour = Shell(My.Application.Info.DirectoryPath & "\FISImaj.exe", AppWinStyle.NormalFocus)
			End If
			End
		End If
		Exit Sub
erreurfisimaj: 
		MsgBox("Votre répertoire TransCAM ne contient l'assistant de mise à jour." & Chr(13) & "Vérifiez votre configuration.", MsgBoxStyle.Exclamation, "TransCAM")
	End Sub
	
	Private Sub mnuGestion1_Click()
		' With no patient the message is shown and the handler ends before any document is built.
		If benec = 0 Then MsgBox("Pas de patient en cours pour l'entente préalable : Choisissez un patient ou bien lisez une carte VITALE") : Exit Sub
		Call set_parametres_rtf()
        TransCAM_Library.gmanuelle.edit_rtf(False, "modlep.rtf", "ep.rtf")
    End Sub

    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.ShowDialog()
    End Sub
	
	Public Sub mnuMaint_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuMaint.Click
		Dim retour As Integer
		' Errors jump to the message at erreurfisimaj; Exit Sub keeps the normal path from
		' reaching it.
		On Error GoTo erreurfisimaj
		Dim output As MsgBoxResult
		output = MsgBox("Attention vous allez quitter TransCAM pour lancer cette procédure" & Chr(13) & "Etes-vous sur de vouloir poursuivre ?", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.Yes Then 'Finish
			' The existence check gives its own message, so the label only handles other runtime
			' errors.
			If Dir(My.Application.Info.DirectoryPath & "\TCmaint.exe", FileAttribute.Normal) <> "" Then
				retour = Shell(My.Application.Info.DirectoryPath & "\TCmaint.exe", AppWinStyle.NormalFocus)
				End
			Else
				MsgBox(My.Application.Info.DirectoryPath & "\TCmaint.exe non trouvé")
			End If
		End If
		Exit Sub
erreurfisimaj: 
		MsgBox("Votre répertoire TransCAM ne contient pas l'outil de maintenance (TCmaint.exe)." & Chr(13) & "Vérifiez votre configuration.", MsgBoxStyle.Exclamation, "TransCAM")
	End Sub
	
	Public Sub mnunews_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnunews.Click
		' The flag is reset before the call, so the main form closes only if navigate leaves it
		' True.
		coderetourne = False
		frmalerte.navigate(True)
		If coderetourne Then Me.Close()
	End Sub
	
	Public Sub mnuparlistepreso_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuparlistepreso.Click
		
		paramListeActes.ShowDialog()
		paramListeActes = Nothing
		
	End Sub
	
	Public Sub mnuparregroup_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuparregroup.Click
		
		Dim frm As New frmparregroup
		
		frm.ShowDialog()
		
		frm = Nothing
		
	End Sub
	
	Public Sub mnuprestasncf_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuprestasncf.Click
		
		Dim output As MsgBoxResult
		
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Vous entrez dans une fonction " & "de paramétrage de tables de référence du logiciel" & Chr(10) & Chr(13) & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & Chr(10) & Chr(13) & "ATTENTION !!!" & Chr(10) & Chr(13) & "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & Chr(10) & Chr(13) & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		
		' Same confirmation pattern as mnu_numlot_Click, with typpar 26.
		typpar = 26
		Dim ListeparNClick As New frmpartab
		ListeparNClick.Show()
		ListeparNClick = Nothing
		
	End Sub
	
	Public Sub mnurechsv_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnurechsv.Click
		' The usage notice is shown every time, before the directory dialog opens.
		MsgBox("Cette base de données ne peut être utilisée que dans le cadre de SESAM-Vitale." & vbCrLf & "Ces données sont saisies manuellement par les correspondants SESAM-Vitale." & vbCrLf & "Les personnes utilisant cette base ont donc connaissance du processus de saisie manuelle" & vbCrLf & "des données et acceptent en connaissance de cause toute erreur " & "éventuelle figurant dans cette base.")
		annuairecsv.ShowDialog()
		annuairecsv = Nothing
	End Sub
	
	Public Sub mnureinitwin_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnureinitwin.Click
		ReinitialiserFenetres()
	End Sub
	
	Public Sub mnusitefisi_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnusitefisi.Click
		Dim monForm As System.Windows.Forms.Form = Me
		' The main form is passed as the owner window for the site call.
		Teleservices.mOutils.SiteFISI(monForm)
	End Sub
	
	Public Sub mnuspecncf_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuspecncf.Click
		
		Dim output As MsgBoxResult
		
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Vous entrez dans une fonction " & "de paramétrage de tables de référence du logiciel" & Chr(10) & Chr(13) & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & Chr(10) & Chr(13) & "ATTENTION !!!" & Chr(10) & Chr(13) & "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		output = MsgBox("ATTENTION !!!!" & Chr(10) & Chr(13) & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & Chr(10) & Chr(13) & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
		If output = MsgBoxResult.No Then 'Finish
			Exit Sub
		End If
		
		' Same confirmation pattern as mnu_numlot_Click, with typpar 25.
		typpar = 25
		Dim ListeparNClick As New frmpartab
		ListeparNClick.Show()
		ListeparNClick = Nothing
		
	End Sub
	
#End Region
	
End Class
