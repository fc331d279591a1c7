' Backs the print-settings, parameter-grid, INI-flag and signature parts of the options form.
' charge_print_option copies two library print-option sets into controls and save_print_option
' builds them back from the same controls; the first set's margins are divided by 15 on load and
' multiplied by 15 on save, while the second set's margins go through unchanged. ChargerParametres
' fills m_dt and paramtab row for row, and EnregistrerParametres and dbgparam_CellValidating
' depend on grid row i matching paramtab(i). Several handlers read or write tcecini directly, and
' the TextChanged handlers mark sauvegardemodifiee only while enchargement is False. Option
' Compare Text makes this file's string = and <> comparisons case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic

Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The set from getOptionsImpressionAssure drives Option8/9, Text10/11, Combo1/2 and
    ''' Checkgras2, and the set from getOptionsImpressionActe drives Option10/11, Text12/13,
    ''' Combo3/4 and Checkgras1. Each margin box's Tag keeps the value shown at load.
    ''' </summary>
    Public Sub charge_print_option()
        Dim t1 As TransCAM_Library.structures_publiques_librairie.optionsImpression
        Dim t2 As TransCAM_Library.structures_publiques_librairie.optionsImpression
        Dim m As Boolean
        t1 = TransCAM_Library.Interface_entree_librairie.getOptionsImpressionAssure
        t2 = TransCAM_Library.Interface_entree_librairie.getOptionsImpressionActe
        m = TransCAM_Library.Interface_entree_librairie.getOptionsImpressionMessageDeConfirmation()
        If t1.orientation Then
            Option9.Checked = True
        Else
            Option8.Checked = True
        End If
        ' A numeric stored margin is divided by 15 for display, so a stored 45 shows as 3; a
        ' non-numeric value is shown as stored.
        Text10.Text = t1.margeh
        Text10.Tag = t1.margeh
        If IsNumeric(Text10.Text) Then
            'saisie en cm par l'utilisateur !
            Text10.Text = CType(Text10.Text, Double) / 15
            Text10.Tag = Text10.Text
        End If
        Text11.Text = t1.margeg
        Text11.Tag = t1.margeg
        If IsNumeric(Text11.Text) Then
            'saisie en cm par l'utilisateur !
            Text11.Text = CType(Text11.Text, Double) / 15
            Text11.Tag = Text11.Text
        End If
        ' A font stored with a " gras" suffix ticks the bold box, and Left(Len - 5) drops the four
        ' letters plus the space before them, so "Arial gras" (10 chars) becomes "Arial".
        If UCase(Microsoft.VisualBasic.Right(t1.police, 4)) = "GRAS" Then
            Checkgras2.Checked = True
            Combo1.Text = Microsoft.VisualBasic.Left(t1.police, Len(t1.police) - 5)
        Else
            Checkgras2.Checked = False
            Combo1.Text = t1.police
        End If
        Combo2.Text = t1.taille
        If t2.orientation Then
            Option11.Checked = True
        Else
            Option10.Checked = True
        End If
        ' These margins are not scaled, and save_print_option writes them back unscaled, so the
        ' round trip keeps their units.
        Text12.Text = t2.margeh
        Text12.Tag = t2.margeh
        Text13.Text = t2.margeg
        Text13.Tag = t2.margeg
        If UCase(Microsoft.VisualBasic.Right(t2.police, 4)) = "GRAS" Then
            Checkgras1.Checked = True
            Combo3.Text = Microsoft.VisualBasic.Left(t2.police, Len(t2.police) - 5)
        Else
            Checkgras1.Checked = False
            Combo3.Text = t2.police
        End If
        Combo4.Text = t2.taille
        Checkmessage.Checked = m
    End Sub
    ''' <summary>
    ''' Here struct receives what charge_print_option read as t1, and t1 receives what it read as
    ''' t2; both go to the library in one setOptionsImpression call together with the
    ''' confirmation-message flag.
    ''' </summary>
    Public Sub save_print_option()
        Dim struct As TransCAM_Library.structures_publiques_librairie.optionsImpression
        Dim t1 As TransCAM_Library.structures_publiques_librairie.optionsImpression
        struct = New TransCAM_Library.structures_publiques_librairie.optionsImpression
        struct.orientation = Option9.Checked
        ' Mirrors the load-time division: an entry of 2.5 is stored as 37.5, while a non-numeric
        ' entry is stored as typed.
        If IsNumeric(Text10.Text) Then
            'saisie en cm par l'utilisateur !
            struct.margeh = CType(Text10.Text, Double) * 15
        Else
            struct.margeh = Text10.Text
        End If
        If IsNumeric(Text11.Text) Then
            'saisie en cm par l'utilisateur !
            struct.margeg = CType(Text11.Text, Double) * 15
        Else
            struct.margeg = Text11.Text
        End If
        ' A blank combo leaves police unset on the new structure; the " gras" suffix is appended
        ' with its space so the five-character strip at load removes it again.
        If Combo1.Text <> "" Then
            struct.police = Combo1.Text
            If Checkgras2.Checked = True Then struct.police = struct.police & " gras"
        End If
        ' Only the first two characters are kept, so a size chosen as "12 points" is stored as
        ' "12".
        If Combo2.Text <> "" Then struct.taille = Microsoft.VisualBasic.Left(Combo2.Text, 2)

        t1 = New TransCAM_Library.structures_publiques_librairie.optionsImpression
        t1.orientation = Option11.Checked
        t1.margeh = Text12.Text
        t1.margeg = Text13.Text
        If Combo3.Text <> "" Then
            t1.police = Combo3.Text
            If Checkgras1.Checked = True Then t1.police = t1.police & " gras"
        End If
        If Combo4.Text <> "" Then t1.taille = Microsoft.VisualBasic.Left(Combo4.Text, 2)
        TransCAM_Library.Interface_entree_librairie.setOptionsImpression(struct, t1, Checkmessage.Checked)
    End Sub

    ''' <summary>
    ''' Every KeyPress handler in this file hands its event args to the library's conv_keyascii,
    ''' which can act on the key before the box receives it.
    ''' </summary>
    Private Sub Text12_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text12.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    Private Sub Text13_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text13.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    Private Sub Text14_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text14.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub


    ''' <summary>
    ''' Edits made while enchargement is True (during loading) do not mark the settings as modified.
    ''' </summary>
    Private Sub Text16_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text16.TextChanged
        If enchargement = False Then
            sauvegardemodifiee = True
        End If
    End Sub


    Private Sub Text17_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text17.TextChanged
        If enchargement = False Then
            sauvegardemodifiee = True
        End If
    End Sub


    Private Sub Text5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text5.TextChanged
        If enchargement = False Then
            sauvegardemodifiee = True
        End If
    End Sub

    Private Sub Text8_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text8.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    Private Sub Text9_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text9.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    ''' <summary>
    ''' The timer switches itself off on its first tick, so each enabling produces one tick.
    ''' </summary>
    Private Sub TimerDBgrid_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerDBgrid.Tick
        TimerDBgrid.Enabled = False
    End Sub

    Private Sub wact_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles wact.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    ''' <summary>
    ''' Any non-zero CheckState, Checked or Indeterminate, enables the dependent controls; only
    ''' Unchecked disables them.
    ''' </summary>
    Private Sub wccam_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles wccam.CheckStateChanged
        If wccam.CheckState Then
            woptccam.Enabled = True
            Label31.Enabled = True
            woptcadre.Enabled = True
            Label32.Enabled = True
            Label33.Enabled = True
            wact.Enabled = True
            Label34.Enabled = True
            wpha.Enabled = True
        Else
            woptccam.Enabled = False
            Label31.Enabled = False
            woptcadre.Enabled = False
            Label32.Enabled = False
            Label33.Enabled = False
            wact.Enabled = False
            Label34.Enabled = False
            wpha.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Two INI lookups: the "transcamini" key of tcecini names the file to use (default
    ''' "transcam.ini"), then section "specia" plus the two-digit code may hold a "specia" key
    ''' redirecting to another section. The line count comes from nbligs1 there, with 2 when
    ''' missing. GetPrivateProfileString returns the number of characters copied, which Left uses to
    ''' drop the space padding of the 255-character buffer.
    ''' </summary>
    Public Function RecupNbLignesSaisie(ByVal specia As String) As Short
        Dim secteur As String
        Dim sect1, tampon As String, Rc, I As Integer

        tampon = New String(" ", 255)
        Rc = GetPrivateProfileString("general", "transcamini", "transcam.ini", tampon, 255, tcecini)
        secteur = VB.Left(tampon, Rc)

        ' The code is normalised to two digits, so " 7" gives "specia07"; a non-numeric code makes
        ' CInt throw.
        specia = CInt(Trim(specia)).ToString("00")            'ajout du 22/02/05
        tampon = New String(" ", 255)
        Rc = GetPrivateProfileString("specia" & specia, "specia", "", tampon, 255, secteur)
        ' No redirect found: the "specia"+code section itself is used.
        If Rc = 0 Then
            sect1 = "specia" & specia
        Else
            sect1 = VB.Left(tampon, Rc)
        End If
        I = GetPrivateProfileInt(sect1, "nbligs1", 2, secteur)

        Return CShort(I)
    End Function

    ''' <summary>
    ''' Resolves the section exactly as RecupNbLignesSaisie does, so the two stay paired on the same
    ''' key.
    ''' </summary>
    Public Sub SauveNbLignesSaisie(ByVal specia As String, ByRef nb As Short)
        Dim secteur As String
        Dim sect1, tampon As String, Rc As Integer

        tampon = New String(" ", 255)
        Rc = GetPrivateProfileString("general", "transcamini", "transcam.ini", tampon, 255, tcecini)
        secteur = VB.Left(tampon, Rc)

        specia = CInt(Trim(specia)).ToString("00")
        tampon = New String(" ", 255)
        Rc = GetPrivateProfileString("specia" & specia, "specia", "", tampon, 255, secteur)
        If Rc = 0 Then
            sect1 = "specia" & specia
        Else
            sect1 = VB.Left(tampon, Rc)
        End If

        ' nb is clamped to 1..20 before writing, e.g. 0 becomes 1 and 25 becomes 20; being ByRef,
        ' the caller also sees the clamped value.
        If nb < 1 Then nb = 1
        If nb > 20 Then nb = 20
        Rc = WritePrivateProfileString(sect1, "nbligs1", Trim(CStr(nb)), secteur)
    End Sub

    Private Sub wpha_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles wpha.KeyPress
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(eventArgs)
    End Sub

    ''' <summary>
    ''' Same enabling pattern as wccam: any non-zero CheckState enables the four dependent controls.
    ''' </summary>
    Private Sub wsts_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles wsts.CheckStateChanged
        If wsts.CheckState Then
            wstsauto.Enabled = True
            wstsinfo.Enabled = True
            Label25.Enabled = True
            formdef.Enabled = True
        Else
            wstsauto.Enabled = False
            wstsinfo.Enabled = False
            Label25.Enabled = False
            formdef.Enabled = False
        End If
    End Sub

    Private Sub dbgParam_BeforeUpdate(ByRef Cancel As Short)
    End Sub
    Private Sub dbgParam_KeyUp(ByRef KeyCode As Short, ByRef Shift As Short)
    End Sub
    Private Sub dbgParam_LostFocus()

    End Sub


    ''' <summary>
    ''' Rebuilds the grid from getListeParametres with two string columns, name and value, adding
    ''' rows in paramtab order so row i corresponds to paramtab(i).
    ''' </summary>
    Private Sub ChargerParametres()
        Dim i As Short
        Dim envelope_column As System.Data.DataColumn

        m_dt = New System.Data.DataTable


        'Clear DataTable if it already contains rows 
        ' (added for reload functionality)
        m_dt.Columns.Clear()
        m_dt.Rows.Clear()

        'Define the columns of the DataTable

        envelope_column = New System.Data.DataColumn("Paramètre")

        envelope_column.DataType = System.Type.GetType("System.String")
        m_dt.Columns.Add(envelope_column)

        envelope_column = New System.Data.DataColumn("Valeur")
        envelope_column.DataType = System.Type.GetType("System.String")
        m_dt.Columns.Add(envelope_column)
        envelope_column = Nothing

        paramtab = TransCAM_Library.Interface_entree_librairie.getListeParametres()

        For i = 0 To paramtab.Count - 1
            m_dt.Rows.Add(paramtab(i).nom, paramtab(i).valeur)
        Next i

        dbgparam.DataSource = m_dt
        ' Column widths are 59% and 29% of the grid width, e.g. 295 and 145 pixels for a 500-pixel
        ' grid.
        dbgparam.Columns(0).Width = (dbgparam.Width * 0.59)
        dbgparam.Columns(1).Width = (dbgparam.Width * 0.29)
        dbgparam.Refresh()

        ' Read-only flags are set after binding and Refresh, once the grid rows exist;
        ' non-modifiable parameters get a locked value cell.
        For i = 0 To paramtab.Count - 1
            If paramtab(i).modifiable Then
            Else
                dbgparam.Rows(i).Cells(1).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends a backslash unless one ends the path, so "C:\App" becomes "C:\App\" and an empty
    ''' string becomes "\"; p itself is not changed despite ByRef.
    ''' </summary>
    Public Function AjouterAntiSlash(ByRef p As String) As String
        If VB.Right(p, 1) <> "\" Then
            Return p & "\"
        Else
            Return p
        End If
    End Function

    ''' <summary>
    ''' Returns True if robocopy.exe is found in the application folder, the Windows folder or the
    ''' system folder. Or does not short-circuit, so all three Dir checks run.
    ''' </summary>
    Public Function UtiliserRobocopy() As Boolean
        Dim r As Boolean
        Dim p As String
        r = False
        p = My.Application.Info.DirectoryPath
        Dim R1 As Boolean = Dir(AjouterAntiSlash(p) & "robocopy.exe") <> ""
        p = Declare32Struct.GetWindowsDir()
        Dim R2 As Boolean = R1 Or Dir(AjouterAntiSlash(p) & "robocopy.exe") <> ""
        p = Declare32Struct.GetWindowsSystemDir()
        If R2 Or Dir(AjouterAntiSlash(p) & "robocopy.exe") <> "" Then
            r = True
        End If
        UtiliserRobocopy = r
    End Function

    ''' <summary>
    ''' Compares each row's value with paramtab's ValeurInitiale and, for a changed modifiable
    ''' parameter, asks for confirmation with No as the default button.
    ''' </summary>
    Private Sub EnregistrerParametres()
        Dim i As Integer
        Dim msg, tb As String
        Dim drw As TransCAM_Library.structures_publiques_librairie.PARAM_DBGRID_ligne
        Try
            For i = 0 To m_dt.Rows.Count - 1
                If m_dt.Rows(i)(1) <> paramtab(i).ValeurInitiale Then
                    If paramtab(i).modifiable Then
                        msg = "Voulez-vous vraiment modifier le paramètre" & vbCrLf
                        msg = msg & "'" & paramtab(i).nom & "' ?" & vbCrLf & vbCrLf
                        msg = msg & "Ancienne valeur : " & paramtab(i).ValeurInitiale & vbCrLf
                        msg = msg & "Nouvelle valeur : " & m_dt.Rows(i)(1) & vbCrLf & vbCrLf
                        msg = msg & "Attention : une mise à jour incorrecte de ce paramètre peut entrainer des ," & vbCrLf
                        msg = msg & "incohérences ou des dysfonctionnements du logiciel..."
                        If MsgBox(msg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes Then
                            ' After Yes, the row entry is copied, updated and stored back, and
                            ' ValeurInitiale takes the new value so a later save does not ask
                            ' again for the same change; the database write uses NomDansTable, not
                            ' the displayed name.
                            drw = paramtab(i)
                            drw.valeur = m_dt.Rows(i)(1)
                            drw.ValeurInitiale = drw.valeur
                            paramtab(i) = drw

                            'm   write the record
                            tb = paramtab(i).NomDansTable
                            TransCAM_Library.interface_entree_generale_librairie.EcrireParametre(TransCAM_Library.accesbd32.bdd, tb, paramtab(i).valeur)
                        End If
                    Else
                        msg = "Le paramètre '" & paramtab(i).nom & "' n'est pas modifiable" & vbCrLf
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Any exception stops the loop; parameters already confirmed stay written.
            MsgBox(ex.ToString, )
        End Try
    End Sub

    ''' <summary>
    ''' Checks only the value column, on the trimmed text. ForcerMajuscule uppercases the copy being
    ''' checked, not the cell. On rejection RefreshEdit puts the cell's stored value back into the
    ''' editor and e.Cancel keeps the user in the cell.
    ''' </summary>
    Private Sub dbgparam_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dbgparam.CellValidating
        Dim ch, p As String
        Dim i As Integer

        If e.ColumnIndex = 0 Then Exit Sub
        p = Trim(CStr(e.FormattedValue))

        If paramtab(Val(e.RowIndex)).ForcerMajuscule Then
            p = UCase(p)
        End If

        ' For type "N" only the digits are kept in ch; any other character, a sign, point or inner
        ' space, makes ch differ from p, so "12a" gives "12" and is rejected.
        If paramtab(e.RowIndex).Type = "N" Then
            ch = ""
            For i = 1 To Len(p)
                If Mid(p, i, 1) >= "0" And Mid(p, i, 1) <= "9" Then
                    ch = ch & Mid(p, i, 1)
                End If
            Next
            If ch <> p Then
                MsgBox("Ce paramètre doit contenir une valeur numérique.", +MsgBoxStyle.Information, "TransCAM")
                dbgparam.RefreshEdit()
                e.Cancel = True
                Exit Sub
            End If
        Else
            ch = p
        End If
        ' A mandatory parameter rejects empty text, and for type "N" also a zero value, so "000"
        ' is refused.
        If (((paramtab(e.RowIndex).Type <> "N") And (Len(ch) = 0)) Or ((paramtab(e.RowIndex).Type = "N") And ((Len(ch) = 0) Or (Val(ch) = 0)))) And (paramtab(e.RowIndex).Obligatoire) Then
            MsgBox("Ce paramètre est obligatoire.", +MsgBoxStyle.Information, "TransCAM")
            dbgparam.RefreshEdit()
            e.Cancel = True
            Exit Sub
        End If
        ' Empty text on an optional parameter is accepted without the length checks.
        If (Len(p) = 0) And Not paramtab(e.RowIndex).Obligatoire Then
            Exit Sub
        End If

        ' Each length limit applies only when above zero; a length equal to LongueurMin passes.
        If paramtab(e.RowIndex).LongueurMin > 0 Then
            If Len(p) < paramtab(e.RowIndex).LongueurMin Then
                MsgBox("La longueur de ce paramètre doit être supérieure à " & paramtab(e.RowIndex).LongueurMin & " caractère(s)", +MsgBoxStyle.Information, "TransCAM")
                dbgparam.RefreshEdit()
                e.Cancel = True
                Exit Sub
            End If
        End If

        If paramtab(e.RowIndex).longueurmax > 0 Then
            If Len(p) > paramtab(e.RowIndex).longueurmax Then
                MsgBox("La longueur de ce paramètre est limitée à " & paramtab(e.RowIndex).longueurmax & " caractère(s)", +MsgBoxStyle.Information, "TransCAM")
                dbgparam.RefreshEdit()
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub
    Private Sub _Option1_3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Option1_3.CheckedChanged

    End Sub
    ''' <summary>
    ''' Shown is raised when the form is first displayed, and that is when charge_options runs.
    ''' </summary>
    Private Sub frmOptions_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        charge_options()
    End Sub
    ''' <summary>
    ''' List4's visibility is recomputed from _Option1_3 at every tab change.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If _Option1_3.Checked Then
            List4.Visible = True
        Else
            List4.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The three tcecini flags are tested in order and a later one overrides an earlier, so with
    ''' several set to 1 the tarifmayotte entry (index 2) wins; with none set, nothing is selected.
    ''' </summary>
    Private Sub CheckBoxOM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOM.CheckedChanged
        If sender.checked Then
            ComboOM.Visible = True
            ComboOM.SelectedIndex = -1
            If GetPrivateProfileInt("general", "tarifantilles", 0, tcecini) = 1 Then ComboOM.SelectedIndex = 0
            If GetPrivateProfileInt("general", "tarifguyanereunion", 0, tcecini) = 1 Then ComboOM.SelectedIndex = 1
            If GetPrivateProfileInt("general", "tarifmayotte", 0, tcecini) = 1 Then ComboOM.SelectedIndex = 2
        Else
            ComboOM.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The flag is written to tcecini on every toggle, not on save. Str(1) yields " 1" with a
    ''' leading space reserved for the sign.
    ''' </summary>
    Private Sub ActiverADR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActiverADR.CheckedChanged
        Dim z As Integer = 0
        If ActiverADR.Checked = True Then
            z = WritePrivateProfileString("general", "activer_Adr", Str(1), tcecini)
        Else
            z = WritePrivateProfileString("general", "activer_Adr", Str(0), tcecini)
        End If
    End Sub
    ''' <summary>
    ''' Same immediate write as ActiverADR, under the appelAuto_IMT key.
    ''' </summary>
    Private Sub ActiverIMT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActiverIMT.CheckedChanged
        Dim z As Integer = 0
        If ActiverIMT.Checked = True Then
            z = WritePrivateProfileString("general", "appelAuto_IMT", Str(1), tcecini)
        Else
            z = WritePrivateProfileString("general", "appelAuto_IMT", Str(0), tcecini)
        End If
    End Sub

    ''' <summary>
    ''' Saves the drawn bitmap to a ".tmp" name, releases fsSignature, deletes the old file and
    ''' moves the temporary one into its place. The file name is prefixed with nomserveurOptr, so
    ''' "srv" gives "srvsignature.bmp" in the application folder.
    ''' </summary>
    Public Sub enregistreSignature()
        Try
            Dim nomserveurOptr As String = ""
            Dim adresse_email As String = ""
            ' nomserveurOptr is filled from fields 8 and 9 of the situcps entry selected by
            ' situec.
            Teleservices.SMTPUtil.retrieveConnectionIniInfos(nomserveurOptr, adresse_email, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(8), structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(9))
            PictureBox1.bmp.Save(My.Application.Info.DirectoryPath + "\" + nomserveurOptr + "signature.bmp.tmp", System.Drawing.Imaging.ImageFormat.Bmp)
            ' The stream is closed first, so the old file can be deleted; errors while closing are
            ' ignored.
            If (fsSignature IsNot Nothing) Then
                Try
                    fsSignature.Close()

                Catch e As Exception

                End Try
                fsSignature = Nothing
            End If
            Try
                System.IO.File.Delete(My.Application.Info.DirectoryPath + "\" + nomserveurOptr + "signature.bmp")
            Catch ex As Exception 'non bloquant
            End Try
            ' If the old file could not be deleted, Move throws. The outer Catch then reports the
            ' error and the old signature stays.
            System.IO.File.Move(My.Application.Info.DirectoryPath + "\" + nomserveurOptr + "signature.bmp.tmp", My.Application.Info.DirectoryPath + "\" + nomserveurOptr + "signature.bmp")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "TransCAM")
        End Try
    End Sub

    ''' <summary>
    ''' Delegates entirely to enregistreSignature.
    ''' </summary>
    Public Sub reduitSignature()
        enregistreSignature()
    End Sub
    Private Sub btEffacerSignature_Click(sender As System.Object, e As System.EventArgs) Handles btEffacerSignature.Click
        PictureBox1.effacer()
    End Sub

    ''' <summary>
    ''' Snaps the value to the nearest multiple of TickFrequency. With 1024000 ticks, 1500000 gives
    ''' 1.46, rounds to 1 and becomes 1024000, and the label reads 1. Math.Round rounds halves to
    ''' even, so 2.5 becomes 2. Setting Value re-raises the event, but the second pass already sits
    ''' on a multiple and changes nothing.
    ''' </summary>
    Private Sub TrackBarTailleLotPJ_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TrackBarTailleLotPJ.ValueChanged
        Dim val As Double = TrackBarTailleLotPJ.Value * 1.0 / TrackBarTailleLotPJ.TickFrequency
        TrackBarTailleLotPJ.Value = TrackBarTailleLotPJ.TickFrequency * System.Math.Round(val)
        lblMaxLotPJ.Text = Math.Round(TrackBarTailleLotPJ.Value / 1024000, 2)
    End Sub

    ''' <summary>
    ''' Same snapping; the label shows the value in Ko, so with 10240 ticks a value of 15000 snaps
    ''' to 10240 and reads "10Ko".
    ''' </summary>
    Private Sub TrackBarTaillePJ_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TrackBarTaillePJ.ValueChanged
        Dim val As Double = TrackBarTaillePJ.Value * 1.0 / TrackBarTaillePJ.TickFrequency
        TrackBarTaillePJ.Value = TrackBarTaillePJ.TickFrequency * System.Math.Round(val)
        lblMaxPJ.Text = Math.Round(TrackBarTaillePJ.Value / 1024) & "Ko"
    End Sub
End Class
