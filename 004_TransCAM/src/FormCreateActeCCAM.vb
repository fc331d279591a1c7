' Maintains the practitioner's own CCAM act codes, meaning codes absent from the official
' reference, in two places: the ActesCCAM table of bdd and the CCAM_Praticien table of a separate
' CCAM database. The user types or picks a 7-character code. cbCodeActe_Leave validates it, opens
' rs and rs_ccam on the matching rows and switches the form into edit mode. btnOK and btnSupprimer
' then write to or delete through those same recordsets, so they depend on Leave having run, and
' they are only enabled afterwards. annuler returns the form to code entry, or closes it when
' nothing was entered.
Option Compare Text
Partial Friend Class FormCreateActeCCAM
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rows of ActesCCAM for the current code, opened in cbCodeActe_Leave; EOF means the code is
	''' new.
	''' </summary>
	Dim rs As DAO.Recordset
    ''' <summary>
    ''' Practitioner row in CCAM_Praticien matching code, amount, activity 1 and phase 0; reopened
    ''' in btnSupprimer before deleting.
    ''' </summary>
    Dim rs_ccam As DAO.Recordset
    ''' <summary>
    ''' Opened once at load from the path found in the ini files and closed in FormClosed.
    ''' </summary>
    Dim base_ccam As DAO.Database

    Private Sub btnannuler_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAnnuler.Click
        annuler()
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        If cbRegroup.SelectedIndex < 0 Then
            MsgBox("Le code regroupement est obligatoire", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If
        tbPU.Text = Trim(tbPU.Text)
        If tbPU.Text <> "" Then
            ' A dot decimal becomes a comma when that form is numeric: for "12.5" the dot is at
            ' position 3, Left gives "12", Right gives the last 1 character "5", result "12,5".
            If InStr(1, tbPU.Text, ".") <> 0 Then
                If IsNumeric(Replace(tbPU.Text, ".", ",")) Then
                    tbPU.Text = Strings.Left(tbPU.Text, InStr(1, tbPU.Text, ".") - 1) & "," & Strings.Right(tbPU.Text, Len(tbPU.Text) - InStr(1, tbPU.Text, "."))
                Else

                End If
            End If
            If Not IsNumeric(tbPU.Text) Then
                MsgBox("Le prix unitaire est invalide", MsgBoxStyle.Exclamation, "TransCAM")
                Exit Sub
            Else
                tbPU.Text = VB6.Format(tbPU.Text, "0.00")
            End If
        Else
            MsgBox("Le prix unitaire est obligatoire", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If
        ' No ActesCCAM row was found in Leave, so a new record is added; otherwise the loaded row
        ' is edited.
        If rs.EOF Then
            rs.AddNew()
        Else
            rs.Edit()
        End If
        rs.Fields("CodeActeCCAM").Value = cbCodeActe.Text
        rs.Fields("Libelle").Value = tbLibelle.Text
        ' Items are built by ChargerRegroup as "code - label", so the first three characters are
        ' the group code.
        rs.Fields("CodeRegroupement").Value = Strings.Left(VB6.GetItemString(cbRegroup, cbRegroup.SelectedIndex), 3)
        rs.Fields("PrixUnitaire").Value = tbPU.Text
        rs.Update(1)
        ' CShort of CheckState is nonzero for Checked (and Indeterminate), which converts to True.
        If CShort(cbPersos.CheckState) Then
            ' With no matching practitioner row a new one is created, starting its frequence at 0.
            If rs_ccam.EOF Then
                rs_ccam.AddNew()
                rs_ccam.Fields("frequence").Value = 0
            Else
                rs_ccam.Edit()
            End If
            rs_ccam.Fields("idps").Value = vbcartecps.identtableprat
            rs_ccam.Fields("code_acte").Value = cbCodeActe.Text
            rs_ccam.Fields("activite").Value = "1"
            rs_ccam.Fields("phase").Value = "0"
            rs_ccam.Fields("libelle").Value = ""
            rs_ccam.Fields("libelle_long").Value = ""
            rs_ccam.Fields("montant").Value = tbPU.Text
            rs_ccam.Fields("acteperso").Value = True
            rs_ccam.Update(1)
        Else
            ' Unchecking never creates a row; it only clears the flag on an existing one.
            If Not rs_ccam.EOF Then
                rs_ccam.Edit()
                rs_ccam.Fields("acteperso").Value = False
                rs_ccam.Update(1)
            End If
        End If
        ' The code box is disabled here, so annuler resets the form rather than closing it.
        annuler()
    End Sub

    Private Sub btnSupprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSupprimer.Click
        Dim Resp As MsgBoxResult
        Resp = MsgBox("Etes-vous sûr de vouloir supprimer le code acte '" & cbCodeActe.Text & "' ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "TransCAM")
        If Resp = MsgBoxResult.Yes Then
            If Not IsNumeric(tbPU.Text) Then
                MsgBox("Le prix unitaire est invalide", MsgBoxStyle.Exclamation, "TransCAM")
                Exit Sub
            End If
            ' Deletes the ActesCCAM row only when Leave found one.
            If Not rs.EOF Then rs.Delete()
            ' Reopened with the price currently shown, so only the practitioner row whose amount
            ' equals that price is deleted.
            rs_ccam = base_ccam.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & _
                                            " and code_acte = '" & cbCodeActe.Text & "' and montant = " & Mt2SQl(CDec(VB6.Format(tbPU.Text, "0.00"))) & _
                                            " and activite = '1' and phase = '0' ")
            If rs_ccam.EOF Then
            Else
                rs_ccam.Delete()
            End If

            annuler()
        End If
    End Sub

    Private Sub cbCodeActe_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.SelectedIndexChanged
        ' Picking from the list runs the same path as typing: uppercase, then validate and load.
        cbCodeActe_TextChanged(cbCodeActe, New System.EventArgs())
        cbCodeActe_Leave(cbCodeActe, New System.EventArgs())
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' annuler closes the form when the code box is enabled and empty, so it is called only
        ' when there is something to reset.
        If Not cbCodeActe.Enabled Or Len(cbCodeActe.Text) > 0 Then annuler()
        CCAMhorscab.ShowDialog()
        ' Reloaded after the dialog closes so the list matches the ActesCCAM table at that point.
        ChargerCodeActe()
    End Sub

    Private Sub FormCreateActeCCAM_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim lu As Integer
        Dim retours As String

        ' Positions are stored in twips (defaults 1620 and 2500) and converted to pixels;
        ' FormClosed writes them back in twips.
        Me.Top = VB6.TwipsToPixelsY(GetPrivateProfileint(Me.Name, "top", 1620, tcecini))
        Me.Left = VB6.TwipsToPixelsX(GetPrivateProfileint(Me.Name, "left", 2500, tcecini))
        ChargerCodeActe()
        ChargerRegroup()

        ' The API fills this 255-space buffer and returns the number of characters copied, which
        ' Left uses to cut the result.
        retours = New String(" ", 255)
        lu = GetPrivateProfileString("general", "baseccam", "", retours, 255, "FISIccam.ini")
        ' When FISIccam.ini gives nothing (lu = 0), tcecini is read, defaulting to bd\CCAM.mdb
        ' under the application folder.
        If lu = 0 Then
            lu = GetPrivateProfileString("general", "baseccam", My.Application.Info.DirectoryPath & "\bd\CCAM.mdb", retours, 255, tcecini)
        End If
        base_ccam = DAODBEngine_definst.OpenDatabase(Strings.Left(retours, lu))
    End Sub

    Private Sub cbCodeActe_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.TextChanged
        Dim KS As Short
        Dim KL As Short

        ' Setting Text resets the caret, so selection is saved and restored around the uppercase
        ' conversion.
        KS = cbCodeActe.SelectionStart
        KL = cbCodeActe.SelectionLength
        cbCodeActe.Text = UCase(cbCodeActe.Text)
        cbCodeActe.SelectionStart = KS
        cbCodeActe.SelectionLength = KL
        ' Reaching 7 characters runs the Leave logic at once, without the user leaving the box.
        If Len(cbCodeActe.Text) = 7 Then
            cbCodeActe_Leave(cbCodeActe, New System.EventArgs())
        End If
    End Sub

    Private Sub cbCodeActe_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cbCodeActe.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Enter moves focus to Annuler, which makes the combo fire Leave.
        If KeyCode = System.Windows.Forms.Keys.Enter Then btnAnnuler.Focus()
    End Sub

    Private Sub cbCodeActe_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.Leave
        Dim j As Short
        Dim Message As String

        tbPU.Text = MontantPoint2Virgule(tbPU.Text)
        Message = "Le code acte CCAM doit être composé de 7 caractères : 4 lettres et 3 chiffres"
        cbCodeActe.Text = Trim(cbCodeActe.Text)
        ' An empty code is accepted silently so the user can leave the box blank.
        If cbCodeActe.Text = "" Then
        Else
            If Not ControleCodeActe() Then
                MsgBox(Message, MsgBoxStyle.Exclamation, "TransCAM")
                cbCodeActe.Text = ""
                cbCodeActe.Focus()
            ElseIf CCAM_ActeExiste(Now(), cbCodeActe.Text) Then
                MsgBox("Cet acte existe dans le référentiel CCAM. Vous devez utiliser le référentiel pour le modifier." & vbNewLine & "(Menu 'Paramètres' / Choix de menu 'Référentiel CCAM' / Choix de l'acte à modifier / Bouton 'Détail de l'acte')", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM")
                cbCodeActe.Text = ""
                cbCodeActe.Focus()
            Else
                rs = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & cbCodeActe.Text & "'")
                If Not rs.EOF Then
                    tbLibelle.Text = rs.Fields("libelle").Value
                    tbPU.Text = VB6.Format(rs.Fields("PrixUnitaire").Value, "0.00")
                    ' Every item whose 3-character prefix matches the stored group is selected in
                    ' turn, so the last match wins.
                    For j = 0 To CShort(cbRegroup.Items.Count - 1)
                        If Strings.Left(rs.Fields("CodeRegroupement").Value, 3) = Strings.Left(VB6.GetItemString(cbRegroup, j), 3) Then cbRegroup.SelectedIndex = j
                    Next j
                Else

                End If
                ' The amount filter uses the price just loaded into tbPU, so the checkbox reflects
                ' the practitioner row at that exact amount.
                rs_ccam = base_ccam.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & _
                                            " and code_acte = '" & cbCodeActe.Text & "' and montant = " & Mt2SQl(CDec(VB6.Format(tbPU.Text, "0.00"))) & _
                                            " and activite = '1' and phase = '0' ")
                If rs_ccam.EOF Then
                    cbPersos.CheckState = System.Windows.Forms.CheckState.Unchecked
                Else
                    If rs_ccam.Fields("acteperso").Value Then
                        cbPersos.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        cbPersos.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                End If
                ' Edit mode: the code is locked and detail fields and buttons are enabled; annuler
                ' reverses each of these.
                cbCodeActe.Enabled = False
                lbCodeActe.Enabled = False
                tbLibelle.Enabled = True
                lbLibelle.Enabled = True
                tbPU.Enabled = True
                lbPU.Enabled = True

                cbPersos.Enabled = True

                cbRegroup.Enabled = True
                lbRegroup.Enabled = True
                btnOK.Enabled = True
                btnSupprimer.Enabled = True
                tbLibelle.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires exactly 4 letters A–Z followed by 3 digits: "ABCD123" passes, while "ABC1234" stops
    ''' at position 4 because "1" is not a letter.
    ''' </summary>
    Private Function ControleCodeActe() As Boolean
        Dim i As Short
        Dim car As String

        ControleCodeActe = False
        If Len(cbCodeActe.Text) <> 7 Then Exit Function
        For i = 1 To 7
            car = Mid(cbCodeActe.Text, i, 1)
            If i <= 4 And (car < "A" Or car > "Z") Then Exit Function
            If i > 4 And (car < "0" Or car > "9") Then Exit Function
        Next i
        ControleCodeActe = True
    End Function

    ''' <summary>
    ''' Lists ActesCCAM codes in order, deleting from the table any code now found in the reference
    ''' instead of listing it; the local rs_ccam hides the field.
    ''' </summary>
    Private Sub ChargerCodeActe()
        Dim rs_ccam As DAO.Recordset

        cbCodeActe.Items.Clear()

        rs_ccam = bdd.OpenRecordset("select * from ActesCCAM order by CodeActeCCAM")
        Do While Not rs_ccam.EOF
            If Not CCAM_ActeExiste(Now(), rs_ccam.Fields("CodeActeCCAM").Value) Then
                cbCodeActe.Items.Add(rs_ccam.Fields("CodeActeCCAM").Value)
            Else
                rs_ccam.Delete()
            End If
            rs_ccam.MoveNext()
        Loop
        rs_ccam.Close()
    End Sub

    Private Sub ChargerRegroup()
        Dim result As Integer
        Dim buffer As String
        Dim Groupe As GroupeSV = New GroupeSV()
        Dim datestr As String = VB6.Format(Now, "yyyymmdd")

        cbRegroup.Items.Clear()
        ' Opens an input zone and queries table TB13-1 for today's date (yyyymmdd); on an error
        ' reported by TrapSSVError the list stays empty.
        result = FISISV_SRT_CommencerZoneEntree()
        result = FISISV_SRT_ConsulterDonnee("TB13-1", datestr)
        If TrapSSVError(result, -1, "") <> 0 Then
            Exit Sub
        Else
            Dim i As Integer = 0

            ' Structures are fetched by index until the call returns -4; a 3130 result is skipped
            ' but still advances the index.
            While result <> -4
                buffer = New String(" ", 1000)
                result = FISISV_RecupStruct(i, buffer, 1000)
                If result <> -4 Then
                    If result <> 3130 Then 'Code ADRi non défini
                        ' GroupeSV parses the buffer; fields 0 and 1 become the "code - label"
                        ' text whose first three characters btnOK stores.
                        Groupe.Buffer = buffer
                        cbRegroup.Items.Add(Groupe(0) & " - " & Groupe(1))
                    End If
                    i = i + 1
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Closes the form if no code was entered; otherwise clears the fields (price "0,00") and
    ''' returns to code entry with a fresh list.
    ''' </summary>
    Private Sub annuler()
        If cbCodeActe.Enabled And Len(cbCodeActe.Text) = 0 Then
            Me.Close()
        Else
            cbCodeActe.Text = ""
            tbLibelle.Text = ""
            tbPU.Text = "0,00"
            cbPersos.CheckState = System.Windows.Forms.CheckState.Unchecked
            cbRegroup.SelectedIndex = -1
            ChargerCodeActe()
            cbCodeActe.Enabled = True
            lbCodeActe.Enabled = True
            tbLibelle.Enabled = False
            lbLibelle.Enabled = False
            tbPU.Enabled = False
            lbPU.Enabled = False
            cbPersos.Enabled = False
            cbRegroup.Enabled = False
            lbRegroup.Enabled = False
            btnOK.Enabled = False
            btnSupprimer.Enabled = False
            cbCodeActe.Focus()
        End If
    End Sub

    Private Sub FormCreateActeCCAM_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim retour As Integer

        ' Only a normal window state is saved, so minimised or maximised coordinates are not
        ' stored.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            retour = WritePrivateProfileString(Me.Name, "top", Trim(Str(VB6.PixelsToTwipsY(Me.Top))), tcecini)
            retour = WritePrivateProfileString(Me.Name, "left", Trim(Str(VB6.PixelsToTwipsX(Me.Left))), tcecini)
        End If
        ' The recordsets stay Nothing if no code was ever loaded, hence the checks before closing.
        If Not rs Is Nothing Then rs.Close()
        If Not rs_ccam Is Nothing Then rs_ccam.Close()
        If Not base_ccam Is Nothing Then base_ccam.Close()
    End Sub

End Class
