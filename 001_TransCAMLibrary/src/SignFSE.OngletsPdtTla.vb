' The form switches its invoice list between a PdT tab and a TLA tab, giving each tab its own
' buttons, checkbox labels and saved filter values. Tabstrip1_Click stores the filter controls of
' one tab in static variables and restores those of the other. It then reloads through Initselect,
' PositionnerPDT_TLA and a direct Timer1_Tick call. The grid handlers open the acts of an invoice,
' build a right-click menu from whichever buttons are enabled, and mark an invoice cancelled when
' a typed key sequence is recognised. WebBrowser1_Navigated shows or hides the news frame
' depending on the loaded page.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.ServiceModel

Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out the tab-specific buttons from the text of the selected tab. Each bTLA button takes
    ''' the vertical position of one PdT button, so the two sets occupy the same slots and only
    ''' their visibility changes.
    ''' </summary>
    Public Sub PositionnerPDT_TLA()
        Me.bTLA1.Top = Me.bAuto.Top
        Me.bTLA2.Top = Me.bRien.Top
        Me.bTLA3.Top = Me.bSigner.Top
        Me.bTLA4.Top = Me.bEnvoi.Top
        Me.bTLA5.Top = Me.bImpARL.Top
        Me.bTLA6.Top = Me.bTrans.Top
        Me.bTLA7.Top = Me.bARL.Top
        Me.bTLA8.Top = Me.bDelete.Top
        Me.bTLA8.Width = Me.bTLA7.Width

        ' Any tab whose text lacks "TLA" gets the PdT layout.
        If InStr(1, Me.Tabstrip1.SelectedTab.Text, "TLA") = 0 Then
            Me.Frame1.Text = "Sélection des factures PdT à afficher"

            Me.bAuto.Visible = True
            Me.bRien.Visible = True
            Me.bSigner.Visible = True
            Me.bEnvoi.Visible = True
            Me.bImpARL.Visible = True
            Me.bTrans.Visible = True
            Me.bARL.Visible = True
            Me.bDelete.Visible = True

            Me.Ckfs1.Visible = True
            Me.CkFS2.Visible = True
            Me.CkFS3.Visible = True
            Me.CkFS4.Visible = True
            Me.ckFS5.Visible = True
            Me.Ckfs6.Visible = True
            Me.CkFS7.Visible = True
            Me.CkFS8.Visible = True
            Me.CkFS9.Visible = True

            ' The same two checkboxes are reused on both tabs, so their captions must be set again
            ' on every call.
            Me.ckFS5.Text = "Non signées"
            Me.Ckfs6.Text = "Signées"

            Me.bTLA1.Visible = False
            Me.bTLA2.Visible = False
            Me.bTLA3.Visible = False
            Me.bTLA4.Visible = False
            Me.bTLA5.Visible = False
            Me.bTLA6.Visible = False
            Me.bTLA7.Visible = False
            Me.bTLA8.Visible = False
        Else
            Me.Frame1.Text = "Sélection des factures TLA à afficher"

            ' En TLA, rien ne peut être fait
            Me.bAuto.Visible = False
            Me.bRien.Visible = False
            Me.bSigner.Visible = False
            Me.bEnvoi.Visible = False
            Me.bImpARL.Visible = False
            Me.bTrans.Visible = False
            Me.bARL.Visible = False
            Me.bDelete.Visible = False

            ' Ckfs1 is not changed in this branch, so it keeps whatever visibility it already had.
            Me.CkFS2.Visible = False
            Me.CkFS3.Visible = False
            Me.CkFS4.Visible = False
            Me.CkFS7.Visible = False
            Me.CkFS8.Visible = False
            Me.CkFS9.Visible = False

            Me.ckFS5.Visible = True
            Me.Ckfs6.Visible = True
            Me.ckFS5.Text = "A charger"
            Me.Ckfs6.Text = "Chargées"

            Me.bTLA1.Visible = True
            Me.bTLA2.Visible = True
            Me.bTLA3.Visible = True
            Me.bTLA4.Visible = True
            Me.bTLA5.Visible = True
            ' The sixth TLA button appears only when the "simulTLA" key of the "general" section
            ' in the tcecini profile file equals 1. A missing key reads as the default 0 and keeps
            ' the button hidden.
            Me.bTLA6.Visible = CBool(IIf(GetPrivateProfileint("general", "simulTLA", 0, tcecini) = 1, True, False))
            Me.bTLA7.Visible = True
            Me.bTLA8.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Counts attenteconnexion down by one per tick and stops the timer once the value reaches zero
    ''' or below, so the counter never goes further negative through this handler.
    ''' </summary>
    Private Sub Timerconnexion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timerconnexion.Tick
        attenteconnexion = attenteconnexion - 1
        If attenteconnexion <= 0 Then
            Timerconnexion.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Hides the news frame when the loaded page contains a French or English 404 text. For a URL
    ''' containing "fisi" it sizes the frame and the browser in twips, converting back to pixels
    ''' through mimpgrid. Any other URL hides the frame.
    ''' </summary>
    Private Sub WebBrowser1_Navigated(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
        Dim urlText As String
        urlText = eventArgs.Url.ToString()

        ' The 404 check runs first, so even a "fisi" URL that returns a not-found page leaves the
        ' frame hidden.
        If InStr(WebBrowser1.DocumentText, "404 Not Found") <> 0 Or InStr(WebBrowser1.DocumentText, "404 Non trouvé") <> 0 Then
            Me.Frameactualites.Visible = False
        Else
            If InStr(1, urlText, "fisi") <> 0 Then
                Me.Frameactualites.Left = CInt(mimpgrid._TwipsToPixelsX(30))
                Me.Frameactualites.Top = 0
                ' The frame spans the form width less 180 twips. For example, a form 15000 twips
                ' wide gives a frame of 14820 twips before conversion to pixels.
                Me.Frameactualites.Width = CInt(mimpgrid._TwipsToPixelsX(mimpgrid._PixelsToTwipsX(Me.Width) - 180))
                Me.Frameactualites.Height = CInt(mimpgrid._TwipsToPixelsY(mimpgrid._PixelsToTwipsY(Me.Height) - 520))

                ' Each bottom control sits 100 twips above the frame's lower edge. Its top is the
                ' frame height minus the control's own height minus 100, all in twips.
                Me.Check1.Top = CInt(mimpgrid._TwipsToPixelsY(mimpgrid._PixelsToTwipsY(Me.Frameactualites.Height) - mimpgrid._PixelsToTwipsY(Me.Check1.Height) - 100))
                Me.Check2.Top = CInt(mimpgrid._TwipsToPixelsY(mimpgrid._PixelsToTwipsY(Me.Frameactualites.Height) - mimpgrid._PixelsToTwipsY(Me.Check2.Height) - 100))
                Me.Command1.Top = CInt(mimpgrid._TwipsToPixelsY(mimpgrid._PixelsToTwipsY(Me.Frameactualites.Height) - mimpgrid._PixelsToTwipsY(Me.Command1.Height) - 100))

                Me.WebBrowser1.Top = CInt(mimpgrid._TwipsToPixelsY(200))
                Me.WebBrowser1.Left = CInt(mimpgrid._TwipsToPixelsX(100))

                ' The browser fills the frame above the bottom row: frame height minus the
                ' Command1 height minus 350 twips, and frame width minus 200 twips.
                Me.WebBrowser1.Height = CInt(mimpgrid._TwipsToPixelsY(mimpgrid._PixelsToTwipsY(Me.Frameactualites.Height) - mimpgrid._PixelsToTwipsY(Me.Command1.Height) - 350))
                Me.WebBrowser1.Width = CInt(mimpgrid._TwipsToPixelsX(mimpgrid._PixelsToTwipsX(Me.Frameactualites.Width) - 200))

                Me.WebBrowser1.Visible = True
                ' Even a valid page shows the frame only while pasactualites is False.
                If pasactualites = False Then
                    Me.Frameactualites.Visible = True
                End If
            Else
                Me.Frameactualites.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the acts of the double-clicked invoice. Row index -1 is the header row, and a
    ''' recordset that is both EOF and BOF is empty; both cases are ignored.
    ''' </summary>
    Private Sub ListeFS_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListeFS.CellDoubleClick
        Dim actes_siuncodepere As Integer
        If e.RowIndex <> -1 Then
            If Not (rsfse.EOF And rsfse.BOF) Then
                ' The first grid cell holds the invoice code. Val followed by Format "0" turns
                ' text such as "0042" into the criterion "SDES_CODE = 42".
                rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(e.RowIndex).Cells(0).Value), "0"))
                ' The code is read back from the recordset's current record after the search, not
                ' from the grid, and passed to VisualiserActes with False.
                actes_siuncodepere = rsfse.Fields("SDES_CODE").Value
                Call Strfse.VisualiserActes(actes_siuncodepere, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click rebuilds the context menu from scratch. Each item reuses the caption and click
    ''' handler of an enabled button, so the menu offers only the actions the buttons currently
    ''' allow.
    ''' </summary>
    Private Sub ListeFS_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ListeFS.CellMouseDown
        If e.Button = MouseButtons.Right Then
            Me.ContextMenugrid.Items.Clear()
            ' bAuto and bRien are tested on both tabs. Only their Enabled state counts, not their
            ' visibility.
            If Me.bAuto.Enabled = True Then
                Me.ContextMenugrid.Items.Add(Me.bAuto.Text, Nothing, AddressOf bAuto_Click)
            End If
            If Me.bRien.Enabled = True Then
                Me.ContextMenugrid.Items.Add(Me.bRien.Text, Nothing, AddressOf bRien_Click)
            End If

            ' The tab is chosen here by its index, 0 being the PdT actions. bTLA1 and bTLA2 are
            ' never added to the menu.
            If Me.Tabstrip1.SelectedIndex = 0 Then
                If Me.bSigner.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bSigner.Text, Nothing, AddressOf bSigner_Click)
                End If
                If Me.bEnvoi.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bEnvoi.Text, Nothing, AddressOf bEnvoi_Click)
                End If
                If Me.bImpARL.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bImpARL.Text, Nothing, AddressOf bImpARL_Click)
                End If
                If Me.bTrans.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bTrans.Text, Nothing, AddressOf bTrans_Click)
                End If
                If Me.bARL.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bARL.Text, Nothing, AddressOf bARL_Click)
                End If
                If Me.bDelete.Enabled = True Then
                    Me.ContextMenugrid.Items.Add(Me.bDelete.Text, Nothing, AddressOf bDelete_Click)
                End If
            Else
                If Me.bTLA3.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA3.Text, Nothing, AddressOf bTLA3_Click)
                End If
                If Me.bTLA4.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA4.Text, Nothing, AddressOf bTLA4_Click)
                End If
                If Me.bTLA5.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA5.Text, Nothing, AddressOf bTLA5_Click)
                End If
                If Me.bTLA6.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA6.Text, Nothing, AddressOf bTLA6_Click)
                End If
                If Me.bTLA7.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA7.Text, Nothing, AddressOf bTLA7_Click)
                End If
                If Me.bTLA8.Enabled Then
                    Me.ContextMenugrid.Items.Add(Me.bTLA8.Text, Nothing, AddressOf bTLA8_Click)
                End If
            End If

            Me.ContextMenugrid.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the last nine typed characters in a static buffer. Typing "/annuler*" in any letter
    ''' case while a row is selected marks that invoice as cancelled. For example, "ab/Annuler*"
    ''' leaves "/Annuler*" in the buffer, which matches once upper-cased.
    ''' </summary>
    Private Sub Fisigrille1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListeFS.KeyPress
        Static AnnulerSup As String
        ' Any error here, such as no selected cell or an empty recordset, ends with a message.
        On Error GoTo 1

        ' The buffer is not cleared after a match, so the next key shifts it out of the match
        ' until the sequence is typed again.
        AnnulerSup = AnnulerSup & e.KeyChar
        AnnulerSup = Strings.Right(AnnulerSup, 9)
        If UCase(AnnulerSup) = "/ANNULER*" Then
            ' Positions the recordset by counting from its first record to the selected row's
            ' index. This relies on the grid rows being in the same order as the recordset
            ' records.
            rsfse.MoveFirst()
            rsfse.Move(Me.ListeFS.SelectedCells.Item(0).OwningRow.Index)
            rsfse.Edit()
            rsfse.Fields("SDES_ANNULEE").Value = True
            rsfse.Update(1, False)
        End If
        Exit Sub
1:
        MsgBox("La facture n'a pas pu être annulée." & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, "TransCAM")
    End Sub

    Private Sub listefs_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The static variables keep one set of filter values per tab across clicks. Index 0 of each
    ''' nine-element array is unused, since the checkboxes map to indexes 1 to 9.
    ''' </summary>
    Private Sub Tabstrip1_Click(sender As Object, e As EventArgs) Handles Tabstrip1.Click
        Static Ancienchoixpdt(9) As Boolean
        Static Ancienprat1 As Integer
        Static Ancienpatient1 As String
        Static Ancienss1 As String
        Static Ancienlot1 As String
        Static Ancienfse1 As String
        Static Ancientdt1 As String
        Static Ancienchoixtla(9) As Boolean
        Static Ancienprat2 As Integer
        Static Ancienpatient2 As String
        Static Ancienss2 As String
        Static Ancienlot2 As String
        Static Ancienfse2 As String
        Static Ancientdt2 As String

        ' Nothing happens until LoadOK is True, which avoids saving or reloading before the form
        ' is ready.
        If LoadOK = True Then
            Me.Cursor = Cursors.WaitCursor
            ' tabstrpt still holds its value from before this handler recomputes it. Value 0
            ' stores the current controls in the TLA set and sets tla_sauve; value 1 stores them
            ' in the PdT set and sets pdt_sauve.
            Select Case tabstrpt
                Case 0
                    'Puis sauvegarde des choix actuels
                    Ancienchoixtla(1) = CType(truesiun(Ckfs1.CheckState), Boolean)
                    Ancienchoixtla(2) = CType(truesiun(CkFS2.CheckState), Boolean)
                    Ancienchoixtla(3) = CType(truesiun(CkFS3.CheckState), Boolean)
                    Ancienchoixtla(4) = CType(truesiun(CkFS4.CheckState), Boolean)
                    Ancienchoixtla(5) = CType(truesiun(ckFS5.CheckState), Boolean)
                    Ancienchoixtla(6) = CType(truesiun(Ckfs6.CheckState), Boolean)
                    Ancienchoixtla(7) = CType(truesiun(CkFS7.CheckState), Boolean)
                    Ancienchoixtla(8) = CType(truesiun(CkFS8.CheckState), Boolean)
                    Ancienchoixtla(9) = CType(truesiun(CkFS9.CheckState), Boolean)
                    Ancienprat2 = Me.comboPrat.SelectedIndex
                    Ancienpatient2 = Me.cPatient.Text
                    Ancienss2 = Me.cNoSS.Text
                    Ancienlot2 = Me.cNoLot.Text
                    Ancienfse2 = Me.cNoFSE.Text
                    Ancientdt2 = Me.cDateFSE.Text
                    tla_sauve = True
                Case 1
                    'Puis sauvegarde des choix actuels
                    Ancienchoixpdt(1) = CType(truesiun(Ckfs1.CheckState), Boolean)
                    Ancienchoixpdt(2) = CType(truesiun(CkFS2.CheckState), Boolean)
                    Ancienchoixpdt(3) = CType(truesiun(CkFS3.CheckState), Boolean)
                    Ancienchoixpdt(4) = CType(truesiun(CkFS4.CheckState), Boolean)
                    Ancienchoixpdt(5) = CType(truesiun(ckFS5.CheckState), Boolean)
                    Ancienchoixpdt(6) = CType(truesiun(Ckfs6.CheckState), Boolean)
                    Ancienchoixpdt(7) = CType(truesiun(CkFS7.CheckState), Boolean)
                    Ancienchoixpdt(8) = CType(truesiun(CkFS8.CheckState), Boolean)
                    Ancienchoixpdt(9) = CType(truesiun(CkFS9.CheckState), Boolean)
                    Ancienprat1 = Me.comboPrat.SelectedIndex
                    Ancienpatient1 = Me.cPatient.Text
                    Ancienss1 = Me.cNoSS.Text
                    Ancienlot1 = Me.cNoLot.Text
                    Ancienfse1 = Me.cNoFSE.Text
                    Ancientdt1 = Me.cDateFSE.Text
                    pdt_sauve = True
            End Select

            ' Quel tabstrip est sélectionné (note : tabstrpt est toujours utilisé pour le tabstrp courant)
            If InStr(1, Me.Tabstrip1.SelectedTab.Text, "PdT") <> 0 Then
                tabstrpt = 0
            Else
                tabstrpt = 1
            End If

            Select Case tabstrpt
                Case 0   'PDT
                    'On récupère les informations précédemment enregistrées
                    If pdt_sauve = True Then
                        Ckfs1.CheckState = CType(unsitrue(Ancienchoixpdt(1)), CheckState)
                        CkFS2.CheckState = CType(unsitrue(Ancienchoixpdt(2)), CheckState)
                        CkFS3.CheckState = CType(unsitrue(Ancienchoixpdt(3)), CheckState)
                        CkFS4.CheckState = CType(unsitrue(Ancienchoixpdt(4)), CheckState)
                        ckFS5.CheckState = CType(unsitrue(Ancienchoixpdt(5)), CheckState)
                        Ckfs6.CheckState = CType(unsitrue(Ancienchoixpdt(6)), CheckState)
                        CkFS7.CheckState = CType(unsitrue(Ancienchoixpdt(7)), CheckState)
                        CkFS8.CheckState = CType(unsitrue(Ancienchoixpdt(8)), CheckState)
                        CkFS9.CheckState = CType(unsitrue(Ancienchoixpdt(9)), CheckState)
                        comboPrat.SelectedIndex = Ancienprat1
                        cPatient.Text = Ancienpatient1
                        cNoSS.Text = Ancienss1
                        cNoLot.Text = Ancienlot1
                        cNoFSE.Text = Ancienfse1
                        cDateFSE.Text = Ancientdt1
                    End If
                Case 1   'TLA
                    'On récupère les informations précédemment enregistrées
                    If Not verifierTLAValide() Then
                        MsgBox("ATTENTION : TransCAM n'a pas pu déterminer le type de TLA connecté." & vbCrLf & "Avant de continuer, vérifiez que votre TLA est bien connecté.", vbExclamation + vbOKOnly, "TransCAM")
                    End If
                    If tla_sauve = True Then

                        Ckfs1.CheckState = CType(unsitrue(Ancienchoixtla(1)), CheckState)
                        CkFS2.CheckState = CType(unsitrue(Ancienchoixtla(2)), CheckState)
                        CkFS3.CheckState = CType(unsitrue(Ancienchoixtla(3)), CheckState)
                        CkFS4.CheckState = CType(unsitrue(Ancienchoixtla(4)), CheckState)
                        ckFS5.CheckState = CType(unsitrue(Ancienchoixtla(5)), CheckState)
                        Ckfs6.CheckState = CType(unsitrue(Ancienchoixtla(6)), CheckState)
                        CkFS7.CheckState = CType(unsitrue(Ancienchoixtla(7)), CheckState)
                        CkFS8.CheckState = CType(unsitrue(Ancienchoixtla(8)), CheckState)
                        CkFS9.CheckState = CType(unsitrue(Ancienchoixtla(9)), CheckState)
                        comboPrat.SelectedIndex = Ancienprat2
                        cPatient.Text = Ancienpatient2
                        cNoSS.Text = Ancienss2
                        cNoLot.Text = Ancienlot2
                        cNoFSE.Text = Ancienfse2
                        cDateFSE.Text = Ancientdt2
                    End If
            End Select

            ' Timer1 is stopped while the selection is rebuilt so that a regular tick cannot run
            ' during the refresh. bTabChanged and bSelectChange are set before the direct tick
            ' call so that the call sees the tab change.
            Timer1.Enabled = False
            'Puis réactualisation des données
            Initselect()
            Me.PositionnerPDT_TLA()
            bTabChanged = True
            bSelectChange = -1
            '          Assure le raffraichissement du FSI
            Timer1_Tick(Timer1, New System.EventArgs())

            ' The timer restarts only after the forced tick. DoEvents then lets pending window
            ' messages run before the wait cursor is set again.
            Timer1.Enabled = True
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor
            ' On the TLA tab the grid starts with no selected row, and PositionnerBoutons is
            ' called with False.
            If tabstrpt = 1 Then
                Me.ListeFS.ClearSelection()

                Call PositionnerBoutons(False)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Sets tabstrpt from the tab selected when the mouse goes down, using the same "PdT" text test
    ''' as Tabstrip1_Click, and sets bSelectChange to -1.
    ''' </summary>
    Private Sub Tabstrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tabstrip1.MouseDown
        If InStr(1, Me.Tabstrip1.SelectedTab.Text, "PdT") <> 0 Then
            tabstrpt = 0
        Else
            tabstrpt = 1
        End If
        bSelectChange = -1
    End Sub

    Private Sub WebBrowser1_StatusTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebBrowser1.StatusTextChanged
        Dim statustext As String
        statustext = WebBrowser1.StatusText
        If statustext <> "" Then
        End If
    End Sub

    Private Sub SignFSE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = e.KeyCode
    End Sub

    Private Sub ListeFS_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ListeFS.CellContentClick
    End Sub
End Class
