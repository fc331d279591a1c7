' Switches the SignFSE form between its PdT invoice tab and its TLA tab. It keeps a separate set
' of filter checkboxes and search fields for each tab, swaps the visible action buttons, and
' rebuilds the grid's right-click menu from whichever buttons are enabled. The file also handles
' cancelling an invoice with a typed key sequence, sizing the news frame after the web browser
' navigates, and reading the practitioner type from an ini file. Tabstrip1_MouseDown sets tabstrpt
' before Tabstrip1_Click, which saves the controls under that value and then recomputes it. Option
' Compare Text makes string comparisons with = and Select Case ignore case.
Option Compare Text
#Region "Imports directives"
Imports VB = Microsoft.VisualBasic
Imports file_io = Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Compatibility
Imports ESPSL4.TLA.TLAResult

#End Region
Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Makes an acknowledgement string printable by replacing every character with a code below 32
	''' with a space, so the length stays the same. For example, "A" &amp; vbCr &amp; vbLf &amp; "B"
	''' becomes "A  B". An empty input returns "".
	''' </summary>
	Function ConvertirARLpourImpression(ByRef p As String) As String
		
		Dim i As Short
		Dim c As Integer
		
		ConvertirARLpourImpression = ""
		' Mid and Len are 1-based, so i runs from the first character to the last.
		For i = 1 To Len(p)
			c = Asc(Mid(p, i, 1))
			If c < 32 Then
				ConvertirARLpourImpression = ConvertirARLpourImpression & " "
			Else
				ConvertirARLpourImpression = ConvertirARLpourImpression & Mid(p, i, 1)
			End If
		Next 
		
	End Function
	
	''' <summary>
	''' Reads the TypePS value for the practitioner from the protocol's ini file and returns "TP",
	''' "TE" or "SI". The ByRef outputs are filled only for the matching type and are left empty
	''' otherwise.
	''' </summary>
	Function RecupererTypePraticien(ByVal identfactps As String, ByRef nosiret As String, ByRef categorie As String, ByRef statut As String, ByRef modetarif As String) As String
		'=========================================================================
		' procedure qui retourne le type du praticien : pratictien TP/TE
		' SI : Si c'est une structure (nosiret different de Null)
		'=======================================================================
		Dim iret As Integer
		Dim ficini As String
		Dim nsectini As String
		' Fixed 255-character buffer for GetPrivateProfileString; the returned count iret gives
		' how many characters in it are real.
		Dim chaine As New VB6.FixedLengthString(255)
		Dim linesiret As String
		
		ficini = ""
		linesiret = ""
		RecupererTypePraticien = ""
		
		' Clear all outputs first, so a caller never sees values left over from an earlier call.
		nosiret = ""
		categorie = ""
		statut = ""
		modetarif = ""
		
		' iprotocole picks the ini file and the section name. Protocols 1 and 2 use "0" plus the
		' identifier, and 3 and 4 use "WS_0" plus the identifier. For example, protocol 3 with
		' identifier "123" reads section "WS_0123" in fisisv32.ini. Any other protocol leaves both
		' strings empty.
		Select Case iprotocole
			Case 1
				ficini = "rss.ini"
				linesiret = "0" & identfactps
			Case 2
				ficini = "fisisv32.ini"
				linesiret = "0" & identfactps
			Case 3
				ficini = "fisisv32.ini"
				linesiret = "WS_0" & identfactps
			Case 4
				ficini = "fisisv32.ini"
				linesiret = "WS_0" & identfactps
		End Select
		
		nsectini = "TypePS"
		' The section comes first and the key second, and the default is 0, so a missing key is
		' treated as TP.
		Select Case GetPrivateProfileint(linesiret, nsectini, 0, ficini)
			Case Is = 0 'TP
				RecupererTypePraticien = "TP"
			Case Is = 1 'TE
				RecupererTypePraticien = "TE"
				nsectini = "CScategorie"
				iret = GetPrivateProfileString(linesiret, nsectini, "", chaine.Value, 255, ficini)
				' Keep only the iret characters that were copied, which drops the fixed buffer's
				' padding.
				categorie = VB.Left(chaine.Value, iret)
				nsectini = "CSstatut"
				iret = GetPrivateProfileString(linesiret, nsectini, "", chaine.Value, 255, ficini)
				statut = VB.Left(chaine.Value, iret)
				nsectini = "CSmodetarif"
				iret = GetPrivateProfileString(linesiret, nsectini, "", chaine.Value, 255, ficini)
				modetarif = VB.Left(chaine.Value, iret)
			' Values 2 and 3 both mean a structure, and only its SIRET number is read. Any value
			' not listed above falls back to TP.
			Case 2, 3
				RecupererTypePraticien = "SI"
				nsectini = "NoSIRET"
				iret = GetPrivateProfileString(linesiret, nsectini, "", chaine.Value, 255, ficini)
				nosiret = VB.Left(chaine.Value, iret)
			Case Else
				RecupererTypePraticien = "TP"
		End Select
		
	End Function
	
	''' <summary>
	''' Shows either the PdT button set or the TLA button set in the same slots, depending on
	''' whether the selected tab's caption contains "TLA", ignoring case.
	''' </summary>
	Sub PositionnerPDT_TLA()
		
		' Line each TLA button up with a PdT button so the two sets take the same positions when
		' swapped.
		bTLA1.Top = bAuto.Top
		bTLA2.Top = bRien.Top
		bTLA3.Top = bSigner.Top
		bTLA4.Top = bEnvoi.Top
		bTLA5.Top = bImpARL.Top
		bTLA6.Top = bTrans.Top
		bTLA7.Top = bARL.Top
		bTLA8.Top = bDelete.Top
		bTLA8.Width = bTLA7.Width
		
		' InStr returns 0 when "TLA" is absent, so this branch covers every tab not named TLA.
		If InStr(1, Tabstrip1.SelectedTab.Text, "TLA", CompareMethod.Text) = 0 Then
			
			Frame1.Text = "Sélection des factures PdT à afficher"
			
			bAuto.Visible = True
			bRien.Visible = True
			bSigner.Visible = True
			bEnvoi.Visible = True
			bImpARL.Visible = True
			bTrans.Visible = True
			bARL.Visible = True
			bDelete.Visible = True
			
			' All nine filters are shown here. The TLA branch hides only six of them, so Ckfs1,
			' ckFS5 and Ckfs6 stay visible on the TLA tab.
			Ckfs1.Visible = True
			CkFS2.Visible = True
			CkFS3.Visible = True
			CkFS4.Visible = True
			ckFS5.Visible = True
			Ckfs6.Visible = True
			CkFS7.Visible = True
			CkFS8.Visible = True
			CkFS9.Visible = True
			
			' ckFS5 and Ckfs6 are shared by both tabs and are relabelled for each mode.
			ckFS5.Text = "Non signées"
			Ckfs6.Text = "Signées"
			
			bTLA1.Visible = False
			bTLA2.Visible = False
			bTLA3.Visible = False
			bTLA4.Visible = False
			bTLA5.Visible = False
			bTLA6.Visible = False
			bTLA7.Visible = False
			bTLA8.Visible = False
			
		Else
			
			Frame1.Text = "Sélection des factures TLA à afficher"
			
			bAuto.Visible = False
			bRien.Visible = False
			bSigner.Visible = False
			bEnvoi.Visible = False
			bImpARL.Visible = False
			bTrans.Visible = False
			bARL.Visible = False
			bDelete.Visible = False
			
			CkFS2.Visible = False
			CkFS3.Visible = False
			CkFS4.Visible = False
			CkFS7.Visible = False
			CkFS8.Visible = False
			CkFS9.Visible = False
			
			ckFS5.Visible = True
			Ckfs6.Visible = True
			
			ckFS5.Text = "A charger"
			Ckfs6.Text = "Chargées"
			
			bTLA1.Visible = True
			bTLA2.Visible = True
			bTLA3.Visible = True
			bTLA4.Visible = True
			bTLA5.Visible = True
			' The sixth TLA button appears only when simulTLA in the general section of tcecini
			' equals 1. A missing key reads as 0, which hides it.
			bTLA6.Visible = CBool(IIf(GetPrivateProfileint("general", "simulTLA", 0, tcecini) = 1, True, False))
			bTLA7.Visible = True
			bTLA8.Visible = True
			
		End If
		
	End Sub
	
	''' <summary>
	''' Counts attenteconnexion down by one on each tick and switches the timer off once it reaches
	''' zero or below.
	''' </summary>
	Private Sub Timerconnexion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerconnexion.Tick
		
		attenteconnexion = attenteconnexion - 1
		If attenteconnexion <= 0 Then Timerconnexion.Enabled = False
		
	End Sub
	
	''' <summary>
	''' Hides the news frame when the loaded page contains a 404 message in English or French.
	''' Otherwise it lays the frame out over the form only for addresses containing "fisi".
	''' </summary>
	Private Sub WebBrowser1_Navigated(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
		Dim URL As String = eventArgs.Url.ToString
		If (InStr(WebBrowser1.DocumentText, "404 Not Found", CompareMethod.Text) <> 0) Or (InStr(WebBrowser1.DocumentText, "404 Non trouvé", CompareMethod.Text) <> 0) Then
			Frameactualites.Visible = False
		Else
			If (InStr(1, URL, "fisi", CompareMethod.Text) <> 0) Then
				' Sizes are worked out in twips and converted back to pixels. For example, the
				' frame is the form width minus 180 twips and the form height minus 520 twips.
				Frameactualites.Left = VB6.TwipsToPixelsX(30)
				Frameactualites.Top = 0
				Frameactualites.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 180)
				Frameactualites.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 520)
				' Anchor both checkboxes and the button 100 twips above the bottom of the frame.
				Check1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frameactualites.Height) - VB6.PixelsToTwipsY(Check1.Height) - 100)
				Check2.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frameactualites.Height) - VB6.PixelsToTwipsY(Check2.Height) - 100)
				Command1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frameactualites.Height) - VB6.PixelsToTwipsY(Command1.Height) - 100)
				WebBrowser1.Top = VB6.TwipsToPixelsY(200)
				WebBrowser1.Left = VB6.TwipsToPixelsX(100)
				' The browser fills the frame from 200 twips down to just above the button row,
				' and stops 200 twips short of the frame's width.
				WebBrowser1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frameactualites.Height) - VB6.PixelsToTwipsY(Command1.Height) - 350)
				WebBrowser1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Frameactualites.Width) - 200)
				WebBrowser1.Visible = True
				' When pasactualites is set, the layout is still applied but the frame stays in
				' whatever visibility it already had.
				If pasactualites Then Exit Sub
				Frameactualites.Visible = True
			Else
				Frameactualites.Visible = False
			End If
		End If
		
	End Sub

    ''' <summary>
    ''' Opens the acts of the invoice whose code is in the first cell of the double-clicked row.
    ''' </summary>
    Private Sub ListeFS_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListeFS.CellDoubleClick
        Dim nofse As Integer

        ' A RowIndex of -1 means the header was clicked. A recordset that is both BOF and EOF is
        ' empty, so there is nothing to find.
        If e.RowIndex = -1 Then Exit Sub
        If rsfse.EOF And rsfse.BOF Then Exit Sub
        ' Format(Val(...), "0") turns the cell text into a plain integer for the criterion. For
        ' example, "00123" becomes "SDES_CODE = 123".
        rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(e.RowIndex).Cells(0).Value), "0"))
        nofse = rsfse.Fields("SDES_CODE").Value
        Strfse.VisualiserActes(nofse, False)
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the menu on every right click, so it always lists only the buttons that
    ''' are enabled at that moment.
    ''' </summary>
    Private Sub ListeFS_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ListeFS.CellMouseDown
        ' ON gère ici le clique droit sur la grille
        ' on regarde quel bouton est actif pour ensuite l'incruster ou non dans le popup menu


        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContextMenugrid.Items.Clear()
            ' The select-all and select-none entries appear on both tabs, while the other entries
            ' depend on the tab.
            If bAuto.Enabled Then ContextMenugrid.Items.Add(bAuto.Text, Nothing, New EventHandler(AddressOf bAuto_Click))
            If bRien.Enabled Then ContextMenugrid.Items.Add(bRien.Text, Nothing, New EventHandler(AddressOf bRien_Click))
            ' Index 0 is treated as the PdT tab, and any other index gets the TLA actions. TLA
            ' buttons 1 and 2 are never added to the menu.
            If Tabstrip1.SelectedIndex = 0 Then
                If bSigner.Enabled Then ContextMenugrid.Items.Add(bSigner.Text, Nothing, New EventHandler(AddressOf bSigner_Click))
                If bEnvoi.Enabled Then ContextMenugrid.Items.Add(bEnvoi.Text, Nothing, New EventHandler(AddressOf bEnvoi_Click))
                If bImpARL.Enabled Then ContextMenugrid.Items.Add(bImpARL.Text, Nothing, New EventHandler(AddressOf bImpARL_Click))
                If bTrans.Enabled Then ContextMenugrid.Items.Add(bTrans.Text, Nothing, New EventHandler(AddressOf bTrans_Click))
                If bARL.Enabled Then ContextMenugrid.Items.Add(bARL.Text, Nothing, New EventHandler(AddressOf bARL_Click))
                If bDelete.Enabled Then ContextMenugrid.Items.Add(bDelete.Text, Nothing, New EventHandler(AddressOf bDelete_Click))
            Else 'TLA
                If bTLA3.Enabled Then ContextMenugrid.Items.Add(bTLA3.Text, Nothing, New EventHandler(AddressOf bTLA3_Click))
                If bTLA4.Enabled Then ContextMenugrid.Items.Add(bTLA4.Text, Nothing, New EventHandler(AddressOf bTLA4_Click))
                If bTLA5.Enabled Then ContextMenugrid.Items.Add(bTLA5.Text, Nothing, New EventHandler(AddressOf bTLA5_Click))
                If bTLA6.Enabled Then ContextMenugrid.Items.Add(bTLA6.Text, Nothing, New EventHandler(AddressOf bTLA6_Click))
                If bTLA7.Enabled Then ContextMenugrid.Items.Add(bTLA7.Text, Nothing, New EventHandler(AddressOf bTLA7_Click))
                If bTLA8.Enabled Then ContextMenugrid.Items.Add(bTLA8.Text, Nothing, New EventHandler(AddressOf bTLA8_Click))
            End If
            ContextMenugrid.Show(System.Windows.Forms.Cursor.Position)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the last nine typed characters in a static buffer. When they read "/ANNULER*" in any
    ''' case, the selected row's record is marked as cancelled.
    ''' </summary>
    Private Sub Fisigrille1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListeFS.KeyPress
        Static azerty As String
        On Error GoTo eericas
        azerty = azerty & e.KeyChar
        ' Keep only the last nine characters. For example, after typing "xx/annuler*" the buffer
        ' holds "/annuler*".
        azerty = VB.Right(azerty, 9)
        If UCase(azerty) = "/ANNULER*" Then
            ' Moving to the first record and then forward by the grid row index relies on the
            ' recordset being in the same order as the grid rows.
            rsfse.MoveFirst()
            rsfse.Move(ListeFS.SelectedCells(0).OwningRow.Index)
            rsfse.Edit()
            rsfse.Fields("SDES_ANNULEE").Value = True
            rsfse.Update()
        End If
        Exit Sub
' Any failure while editing or updating shows the error text instead of raising it.
eericas:
        MsgBox("La facture n'a pas pu être annulée." & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, "TransCAM")
    End Sub
	
	Private Sub listefs_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Saves the filters and search fields of the tab being left and restores those of the tab
    ''' being entered. It then refreshes the list and the buttons.
    ''' </summary>
    Private Sub Tabstrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabstrip1.Click
        ' Static arrays keep their values across tab changes. Only indexes 1 to 9 are used, one
        ' for each filter checkbox.
        Static backupchecks_pdt(9) As Boolean
        Static backupchecks_tla(9) As Boolean
        Dim i As Short
        Dim ttvall As Object
        Dim PlainCheck As Integer

        Static lastcomboprat_pdt As Integer
        Static lastnopatient_pdt As String
        Static lastnoss_pdt As String
        Static alastnolot_pdt As String
        Static lastnofse_pdt As String
        Static lastdatefse_pdt As String

        Static lastcomboprat_tla As Integer
        Static lastnopatient_tla As String
        Static lastnoss_tla As String
        Static lastnolot_tla As String
        Static lastnofse_tla As String
        Static lastdatefse_tla As String

        ' LoadOK keeps this handler from running before the form has finished loading.
        If LoadOK Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The value of tabstrpt on entry decides which backup receives the current controls: 1
            ' fills the pdt set and 0 fills the tla set.
            Select Case tabstrpt
                Case 1 'ecrans pdt
                    backupchecks_pdt(1) = truesiun(Ckfs1.CheckState)
                    backupchecks_pdt(2) = truesiun(CkFS2.CheckState)
                    backupchecks_pdt(3) = truesiun(CkFS3.CheckState)
                    backupchecks_pdt(4) = truesiun(CkFS4.CheckState)
                    backupchecks_pdt(5) = truesiun(ckFS5.CheckState)
                    backupchecks_pdt(6) = truesiun(Ckfs6.CheckState)
                    backupchecks_pdt(7) = truesiun(CkFS7.CheckState)
                    backupchecks_pdt(8) = truesiun(CkFS8.CheckState)
                    backupchecks_pdt(9) = truesiun(CkFS9.CheckState)
                    lastcomboprat_pdt = comboPrat.SelectedIndex
                    lastnopatient_pdt = cPatient.Text
                    lastnoss_pdt = cNoSS.Text
                    alastnolot_pdt = cNoLot.Text
                    lastnofse_pdt = cNoFSE.Text
                    lastdatefse_pdt = cDateFSE.Text
                    ' These flags mark that a backup exists, so the restore step below never
                    ' writes default values into the controls.
                    pdt_sauve = True
                Case 0 'ecrans tla
                    backupchecks_tla(1) = truesiun(Ckfs1.CheckState)
                    backupchecks_tla(2) = truesiun(CkFS2.CheckState)
                    backupchecks_tla(3) = truesiun(CkFS3.CheckState)
                    backupchecks_tla(4) = truesiun(CkFS4.CheckState)
                    backupchecks_tla(5) = truesiun(ckFS5.CheckState)
                    backupchecks_tla(6) = truesiun(Ckfs6.CheckState)
                    backupchecks_tla(7) = truesiun(CkFS7.CheckState)
                    backupchecks_tla(8) = truesiun(CkFS8.CheckState)
                    backupchecks_tla(9) = truesiun(CkFS9.CheckState)
                    lastcomboprat_tla = comboPrat.SelectedIndex
                    lastnopatient_tla = cPatient.Text
                    lastnoss_tla = cNoSS.Text
                    lastnolot_tla = cNoLot.Text
                    lastnofse_tla = cNoFSE.Text
                    lastdatefse_tla = cDateFSE.Text
                    tla_sauve = True
            End Select

            ' Any tab whose caption does not contain "PdT" counts as the TLA tab, with tabstrpt
            ' set to 1.
            If InStr(1, Tabstrip1.SelectedTab.Text, "PdT", CompareMethod.Text) <> 0 Then
                tabstrpt = 0
            Else
                tabstrpt = 1
            End If

            Select Case tabstrpt
                Case 0 'pdt
                    If pdt_sauve Then
                        Ckfs1.CheckState = unsitrue(backupchecks_pdt(1))
                        CkFS2.CheckState = unsitrue(backupchecks_pdt(2))
                        CkFS3.CheckState = unsitrue(backupchecks_pdt(3))
                        CkFS4.CheckState = unsitrue(backupchecks_pdt(4))
                        ckFS5.CheckState = unsitrue(backupchecks_pdt(5))
                        Ckfs6.CheckState = unsitrue(backupchecks_pdt(6))
                        CkFS7.CheckState = unsitrue(backupchecks_pdt(7))
                        CkFS8.CheckState = unsitrue(backupchecks_pdt(8))
                        CkFS9.CheckState = unsitrue(backupchecks_pdt(9))
                        comboPrat.SelectedIndex = lastcomboprat_pdt
                        cPatient.Text = lastnopatient_pdt
                        cNoSS.Text = lastnoss_pdt
                        cNoLot.Text = alastnolot_pdt
                        cNoFSE.Text = lastnofse_pdt
                        cDateFSE.Text = lastdatefse_pdt
                    End If
                Case 1 'tla
                    ' On entering the TLA tab, identify the connected device and its
                    ' configuration. Warn the user when no configuration could be determined.
                    PlainCheck = TLA_IdentifierCourant()
                    typeTLA = TLA_ConfigTLA(PlainCheck)
                    If typeTLA = eConfigTLA.eConfigTLA_NADA Then MsgBox("ATTENTION : TransCAM n'a pas pu déterminer le type de TLA connecté." & vbCrLf & "Avant de continuer, vérifiez que votre TLA est bien connecté.", MsgBoxStyle.Exclamation, "TransCAM")
                    If tla_sauve Then
                        Ckfs1.CheckState = unsitrue(backupchecks_tla(1))
                        CkFS2.CheckState = unsitrue(backupchecks_tla(2))
                        CkFS3.CheckState = unsitrue(backupchecks_tla(3))
                        CkFS4.CheckState = unsitrue(backupchecks_tla(4))
                        ckFS5.CheckState = unsitrue(backupchecks_tla(5))
                        Ckfs6.CheckState = unsitrue(backupchecks_tla(6))
                        CkFS7.CheckState = unsitrue(backupchecks_tla(7))
                        CkFS8.CheckState = unsitrue(backupchecks_tla(8))
                        CkFS9.CheckState = unsitrue(backupchecks_tla(9))
                        comboPrat.SelectedIndex = lastcomboprat_tla
                        cPatient.Text = lastnopatient_tla
                        cNoSS.Text = lastnoss_tla
                        cNoLot.Text = lastnolot_tla
                        cNoFSE.Text = lastnofse_tla
                        cDateFSE.Text = lastdatefse_tla
                    End If
            End Select

            ' Stop the timer while the selection and layout are rebuilt, then run one tick by hand
            ' so the list refreshes straight away before the timer restarts.
            Timer1.Enabled = False

            Call Initselect()
            Call PositionnerPDT_TLA()

            bTabChanged = True
            ' Both flags are set before the manual tick, which reads them to know that the tab has
            ' just changed.
            bSelectChange = -1

            Timer1_Tick(Timer1, New System.EventArgs())

            Timer1.Enabled = True
            System.Windows.Forms.Application.DoEvents()
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' On the TLA tab, start with nothing selected and the buttons placed for an empty
            ' selection.
            If (tabstrpt = 1) Then
                ListeFS.ClearSelection()
                PositionnerBoutons(False)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Records which tab is selected when the mouse goes down, ahead of the Click handler that uses
    ''' tabstrpt to pick the backup to fill.
    ''' </summary>
    Private Sub Tabstrip1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tabstrip1.MouseDown
        If InStr(1, Tabstrip1.SelectedTab.Text, "PdT", CompareMethod.Text) <> 0 Then
            tabstrpt = 0
        Else
            tabstrpt = 1
        End If
        bSelectChange = -1
    End Sub
	
	Private Sub WebBrowser1_StatusTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.StatusTextChanged
		Select Case (WebBrowser1.StatusText)
			Case ""
			Case Else
		End Select
	End Sub
	
    Private Sub SignFSE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim AideRapideTLA As String
        Select Case e.KeyCode
            Case Keys.F1
                AideRapideTLA = ""
        End Select

    End Sub

    Private Sub ListeFS_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListeFS.CellContentClick

    End Sub
End Class
