' Dialog for creating, updating or deleting CCAM act codes kept in the local ActesCCAM table, as
' distinct from codes in the CCAM referential. It has two modes: code entry, where only the code
' combo is enabled, and editing, where the other fields are enabled. cbCodeActe_Leave switches to
' editing once a code validates, and annuler switches back or closes the form. When a caller sets
' creationALaVolee and ligneActe before showing the dialog, the fields are prefilled and okRetour
' reports whether the act was saved. Window position is read from and written back to the tcecini
' profile file in twips.
Option Strict Off
Option Explicit On
Imports System
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class FormCreateActeCCAM
	Inherits System.Windows.Forms.Form
    Public creationALaVolee As Boolean = False
    ''' <summary>
    ''' Read only when creationALaVolee is True, to prefill code, label, regroupement and tariff on
    ''' load.
    ''' </summary>
    Public ligneActe As structures_publiques_fse.ligneCCAM = Nothing
    Public okRetour As Boolean = False

    Private Sub btnannuler_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAnnuler.Click
        ' annuler may close the form here if no code was entered, so a second Cancel from editing
        ' mode closes the dialog.
        annuler()
        okRetour = False
    End Sub
    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        ' With no regroupement list loaded the combo is empty, so saving is impossible.
        If cbRegroup.SelectedIndex < 0 Then
            MsgBox("Le code regroupement est obligatoire", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If

        tbPU.Text = Trim(tbPU.Text)
        If tbPU.Text <> "" Then
            ' InStr returns the position of the first ".", and any nonzero position counts as
            ' True, so only the first dot is swapped for a comma; "12.5" becomes "12,5".
            If InStr(1, tbPU.Text, ".") Then
                If IsNumeric(Replace(tbPU.Text, ".", ",")) Then
                    tbPU.Text = Microsoft.VisualBasic.Left(tbPU.Text, InStr(1, tbPU.Text, ".") - 1) & "," & Microsoft.VisualBasic.Right(tbPU.Text, Len(tbPU.Text) - InStr(1, tbPU.Text, "."))
                End If
            End If
            If Not IsNumeric(tbPU.Text) Then
                MsgBox("Le prix unitaire est invalide", MsgBoxStyle.Exclamation, "TransCAM")
                Exit Sub
            Else
                ' After validation the price is normalised to two decimals, e.g. "12,5" becomes
                ' "12,50" when the comma is the decimal separator. The same format is used as a
                ' key by EstActePersonnel and the delete call.
                tbPU.Text = VB6.Format(tbPU.Text, "0.00")
            End If
        Else
            MsgBox("Le prix unitaire est obligatoire", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If

        Dim infos As New infoActeCCAM
        infos.codeActe = cbCodeActe.Text
        infos.libelle = tbLibelle.Text
        ' Stores the full item text "valeur - libelle"; only its first three characters are
        ' compared when the act is reloaded.
        infos.codeRegroupement = VB6.GetItemString(cbRegroup, cbRegroup.SelectedIndex)
        infos.prixUnitaire = tbPU.Text
        miseAJourActeCCAMBase(cbPersos.Checked, infos)
        ' In prefilled mode a save closes the dialog and reports success. Otherwise the form
        ' resets to code entry so another act can be created.
        If creationALaVolee Then
            Close()
            okRetour = True
        Else
            annuler()
        End If
    End Sub
    Private Sub btnSupprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSupprimer.Click
        If MsgBox("Etes-vous sûr de vouloir supprimer le code acte '" & cbCodeActe.Text & "' ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
            If Not IsNumeric(tbPU.Text) Then
                MsgBox("Le prix unitaire est invalide", MsgBoxStyle.Exclamation, "TransCAM")
                Exit Sub
            End If
            ' The act is identified by code plus the price formatted as on save, so the price
            ' field must still hold the saved value.
            supprimerActePersoCCAMPraticien(cbCodeActe.Text, VB6.Format(tbPU.Text, "0.00"))
            annuler()
        End If
    End Sub
    Private Sub cbCodeActe_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.SelectedIndexChanged
        ' Runs uppercasing and then full validation as soon as an existing code is picked from the
        ' list.
        cbCodeActe_TextChanged(cbCodeActe, New System.EventArgs())
        cbCodeActe_Leave(cbCodeActe, New System.EventArgs())
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Resets to code entry first if the form is editing or holds a typed code. The code list
		' is reloaded after the dialog returns.
		If Not cbCodeActe.Enabled Or Len(cbCodeActe.Text) > 0 Then annuler()
		Dim ccamhorscabInstance As New CCAMhorscab
        ccamhorscabInstance.ShowDialog()
        ChargerCodeActe()
    End Sub
    Private Sub FormCreateActeCCAM_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Position is stored in twips, with defaults 1620 and 2500 used when the profile has no
        ' entry, and converted to pixels for the form.
        Me.Top = mimpgrid._TwipsToPixelsY(declare32.GetPrivateProfileint(Me.Name, "top", 1620, tcecini))
        Me.Left = mimpgrid._TwipsToPixelsX(declare32.GetPrivateProfileint(Me.Name, "left", 2500, tcecini))

        ChargerCodeActe()
        ChargerRegroup()

        interface_entree_CCAM.ouvrirBaseCCAM()
        If creationALaVolee Then
            Label1.Text = "L'acte que vous avez rentré n'existe pas dans la CCAM ambulatoire. Voulez vous rajouter cet acte dans votre liste d'actes? Cet acte apparaitra avec un forcage" & vbCrLf & "(Attention les actes forcés peuvent être refusés)"
            cbCodeActe.Text = ligneActe.code
            tbLibelle.Text = ligneActe.libelle
            For i = 0 To cbRegroup.Items.Count - 1
                ' Items read "valeur - libelle", so the first three characters are matched against
                ' the caller's regroupement code.
                If Microsoft.VisualBasic.Left(cbRegroup.GetItemText(cbRegroup.Items.Item(i)), 3) = ligneActe.codeRegroupement Then
                    cbRegroup.SelectedIndex = i
                    Exit For
                End If
            Next
            tbPU.Text = ligneActe.tarif
        Else
            Label1.Text = "Cet écran permet de créer ou mettre à jour des actes CCAM qui n'existent pas dans le référentiel CCAM fourni avec TransCAM. Pour mettre à jour un acte CCAM présent dans le référentiel, vous devez utiliser l'écran ""Référentiel CCAM"" (Menu 'Paramètres' / Choix de menu 'Référentiel CCAM' / Choix de l'acte à modifier / Bouton 'Détail de l'acte')."
        End If
    End Sub
    Private Sub cbCodeActe_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.TextChanged
        Dim iStartPos As Short
        Dim lLength As Short
        ' Assigning Text resets the caret, so the selection is saved and restored around the
        ' uppercase conversion.
        iStartPos = Me.cbCodeActe.SelectionStart
        lLength = Me.cbCodeActe.SelectionLength
        cbCodeActe.Text = UCase(cbCodeActe.Text)
        Me.cbCodeActe.SelectionStart = iStartPos
        Me.cbCodeActe.SelectionLength = lLength
        ' Reaching seven characters triggers validation without waiting for focus to leave the
        ' combo.
        If Len(cbCodeActe.Text) = 7 Then cbCodeActe_Leave(cbCodeActe, New System.EventArgs())
    End Sub
    Private Sub cbCodeActe_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cbCodeActe.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Moving focus away on Enter raises Leave, which runs the code validation.
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            btnAnnuler.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub cbCodeActe_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbCodeActe.Leave
        Dim MessageControl As String = "Le code acte CCAM doit être composé de 7 caractères : 4 lettres et 3 chiffres"

        tbPU.Text = MontantPoint2Virgule(tbPU.Text)

        cbCodeActe.Text = Trim(cbCodeActe.Text)
        If cbCodeActe.Text <> "" Then
            ' For example "abcd123" is already uppercased by TextChanged, so it passes as
            ' "ABCD123". "ABC1234" fails on its fourth character.
            If Not ControleCodeActe() Then
                MsgBox(MessageControl, MsgBoxStyle.Exclamation, "TransCAM")
                cbCodeActe.Text = ""
                cbCodeActe.Focus()
                Exit Sub
            End If

            ' Codes present in the referential at the current date cannot be edited here.
            ' ChargerCodeActe applies the same test to the stored rows.
            If CCAMmod.CCAM_ActeExiste(Now, cbCodeActe.Text) Then
                MsgBox("Cet acte existe dans le référentiel CCAM. Vous devez utiliser le référentiel pour le modifier." & vbCrLf & "(Menu 'Paramètres' / Choix de menu 'Référentiel CCAM' / Choix de l'acte à modifier / Bouton 'Détail de l'acte')", MsgBoxStyle.Exclamation, "TransCAM")
                cbCodeActe.Text = ""
                cbCodeActe.Focus()
                Exit Sub
            End If

            Dim i As Short
            'on regarde si l'acte existe dans la table
            Dim lacte As infoActeCCAM = rechercheActeCCAMBase(cbCodeActe.Text)
            ' When the code is already in the table its stored label, price and regroupement are
            ' loaded. A new code keeps the blank fields.
            If Not lacte Is Nothing Then
                'on prend le libellé trouvé dans la table
                For i = 0 To cbRegroup.Items.Count - 1
                    tbLibelle.Text = lacte.libelle
                    tbPU.Text = VB6.Format(lacte.prixUnitaire, "0.00")
                    'on cherche l'option regroupement
                    If Microsoft.VisualBasic.Left(lacte.codeRegroupement, 3) = Microsoft.VisualBasic.Left(VB6.GetItemString(cbRegroup, i), 3) Then
                        'on affecte l'option regroupement
                        cbRegroup.SelectedIndex = i
                    End If
                Next i
            End If
            ' The personal flag depends on both the code and the two-decimal price.
            cbPersos.Checked = EstActePersonnel(cbCodeActe.Text, VB6.Format(tbPU.Text, "0.00"))

            ' Locks the code and unlocks the editing fields. annuler reverses each of these
            ' settings.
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
    End Sub
    Private Function ControleCodeActe() As Boolean
        If Len(cbCodeActe.Text) <> 7 Then Return False
        Dim car As String
        For i As Short = 1 To 7
            car = Mid(cbCodeActe.Text, i, 1)
            ' Characters are compared as strings, so positions 1 to 4 must be A–Z and positions 5
            ' to 7 must be 0–9.
            If i <= 4 And (car < "A" Or car > "Z") Then Return False
            If i > 4 And (car < "0" Or car > "9") Then Return False
        Next i
        Return True
    End Function

    Private Sub ChargerCodeActe()
        cbCodeActe.Items.Clear()
        Dim RS As DAO.Recordset = bdd.OpenRecordset("select * from ActesCCAM order by CodeActeCCAM")
        While Not RS.EOF
            ' Rows whose code now exists in the referential are deleted from ActesCCAM rather than
            ' listed. MoveNext then continues past the deleted row.
            If Not CCAMmod.CCAM_ActeExiste(Now, RS.Fields("CodeActeCCAM").Value) Then
                cbCodeActe.Items.Add(RS.Fields("CodeActeCCAM").Value)
            Else
                RS.Delete()
            End If
            RS.MoveNext()
        End While
        RS.Close()
    End Sub

    Private Sub ChargerRegroup()
        cbRegroup.Items.Clear()

        Dim liste As List(Of Interface_entree_librairie.infosRegroupement) = Interface_entree_librairie.getListeRegroupements()
        If liste IsNot Nothing Then
            For i = 0 To liste.Count - 1
                cbRegroup.Items.Add(liste.Item(i).valeur & " - " & liste.Item(i).libelle)
            Next i
        End If
    End Sub
    Private Sub annuler()
        ' In code entry with nothing typed there is nothing to reset, so the dialog closes.
        If cbCodeActe.Enabled And Len(cbCodeActe.Text) = 0 Then
            Close()
            Exit Sub
        End If

        cbCodeActe.Text = ""
        tbLibelle.Text = ""
        ' The price is reset to "0,00" and the list reloaded, so codes saved or deleted appear at
        ' once.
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
    End Sub

    Private Sub FormCreateActeCCAM_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim lngRet As Integer
        ' Position is saved only in the normal window state, so a minimised or maximised position
        ' is not stored.
        If WindowState = System.Windows.Forms.FormWindowState.Normal Then
            lngRet = declare32.WritePrivateProfileString(Me.Name, "top", Trim(Str(mimpgrid._PixelsToTwipsY(Me.Top))), tcecini)
            lngRet = declare32.WritePrivateProfileString(Me.Name, "left", Trim(Str(mimpgrid._PixelsToTwipsX(Me.Left))), tcecini)
        End If
    End Sub

End Class
