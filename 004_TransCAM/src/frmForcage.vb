Option Strict Off

''' <summary>
''' Dialog listing the coding check errors of an invoice, split into errors to correct and errors
''' that may be overridden.
''' </summary>
Friend Class frmForcage
	Inherits System.Windows.Forms.Form

    Private Const MIN_WIDTH As Short = 640
    Private Const MIN_HEIGHT As Short = 433


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Refills both lists from the library. Overridable errors go to listF with a checkbox that
    ''' starts from their Force flag, and the others go to listNF.
    ''' </summary>
    Public Sub AfficheErreurs()
        Dim Index As Integer
        Dim Erreur As TransCAM_Library.structures_publiques_librairie.tControles
        Dim ListItem As System.Windows.Forms.ListViewItem

        listF.Columns.Item(0).Width = listF.Width - 4 'le -4 sert à enlever les 2 barres verticales du tableau
        listNF.Columns.Item(0).Width = listNF.Width - 4 'le -4 sert à enlever les 2 barres verticales du tableau
        listF.Items.Clear()
        listNF.Items.Clear()
        'On parcourt la liste des erreurs rencontrées
        Dim errs As List(Of TransCAM_Library.structures_publiques_librairie.tControles)
        errs = TransCAM_Library.Interface_entree_librairie.getListeForcages
        For Index = 1 To errs.Count
            ' The library list is zero-based, but Index runs from 1.
            Erreur = errs(Index - 1)

            If Erreur.Forcable Then
                ListItem = listF.Items.Add("") 'Ajout de l'arrêt à  la liste
                If Erreur.Force Then  'Si le forçage est coché , alors on coche l'arrêt
                    ListItem.Checked = True
                Else
                    ListItem.Checked = False
                End If
            Else
                ListItem = listNF.Items.Add("")
            End If
            ListItem.Text = Erreur.Regle & " - " & Erreur.Texte
            ' The tag holds the error's 1-based position in the list from getListeForcages, and
            ' setForcage identifies the error by this value.
            ListItem.Tag = CStr(Index)
        Next Index

        ' Command2 and Command3 only act on listF, so they are disabled when it is empty.
        If listF.Items.Count > 0 Then
            Command2.Enabled = True
            Command3.Enabled = True
        Else
            Command2.Enabled = False
            Command3.Enabled = False
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim Index As Integer
        'Boucle qui coche toutes les cases à cocher de la ListView listF
        'On fait un boucle de 0 à count-1 car la collection ListItems du contrôle ListView
        'ne semble pas indexer à partir de 1 malgré ce qui est écrit dans l'aide VB.
        For Index = 0 To listF.Items.Count - 1
            With listF.Items.Item(Index)
                .Checked = True
                TransCAM_Library.Interface_entree_librairie.setForcage(.Tag, .Checked)
            End With
        Next Index
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim Index As Integer
        'Boucle qui décoche toutes les cases à cocher de la ListView listF
        For Index = 0 To listF.Items.Count - 1
            With listF.Items.Item(Index)
                .Checked = False
                TransCAM_Library.Interface_entree_librairie.setForcage(.Tag, .Checked)
            End With
        Next Index
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' All overridable errors are checked before the form closes.
        Command2_Click(Command2, New System.EventArgs())
        Command1_Click(Command1, New System.EventArgs())
    End Sub
    Private Sub frmForcage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' GetPrivateProfileInt returns the given default (640, 433, 50, 3) when the key is missing
        ' from the file.
        Me.Width = DeclareCS32.GetPrivateProfileInt("Forcage", "widthn", 640, structures_publiques_generales.tcecini)
        Me.Height = DeclareCS32.GetPrivateProfileInt("Forcage", "heightn", 433, structures_publiques_generales.tcecini)
        Me.Top = DeclareCS32.GetPrivateProfileInt("Forcage", "topn", 50, structures_publiques_generales.tcecini)
        Me.Left = DeclareCS32.GetPrivateProfileInt("Forcage", "leftn", 3, structures_publiques_generales.tcecini)
        ' Label1 heads listNF, the errors that must be corrected, and Label2 heads listF, the
        ' errors that may be overridden.
        Label1.Text = "Les erreurs suivantes doivent impérativement être " & vbCrLf & "corrigées avant l'enregistrement de la facture :"
        Label2.Text = "Il est conseillé de corriger les erreurs suivantes :" & vbCrLf & "Vous devez cocher les erreurs que vous ne souhaitez pas corriger (Forçage)"
        AfficheErreurs()


    End Sub


    Private Sub frmForcage_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If Me.Width < 640 Then Me.Width = 640
        ' Only the width can change, and it never goes under 640. The height is held at 433.
        If Me.Height <> 433 Then Me.Height = 433
        ' The labels and lists follow the form's width. For example, a form 800 wide gives 625 +
        ' 800 - 640 = 785.
        Label1.Width = 625 + Me.Width - 640
        Label2.Width = Label1.Width
        listF.Width = 625 + Me.Width - 640
        listNF.Width = listF.Width

    End Sub


    Private Sub frmForcage_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim TextBuffer As String
        Dim res As Integer

        'Il faut sauvegarder la dimension et la position de la fenètre  veant d'étre fermée
        'On ne sauvegarde la dimension et la position que si la fenètre n'est pas maximisée ni minimisée


        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before a positive number, which Trim removes. Sizes are
            ' saved in twips, converted from the pixel values of the form.
            TextBuffer = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Width)))

            res = DeclareCS32.WritePrivateProfileString("Forcage", "width", TextBuffer, structures_publiques_generales.tcecini) 'Do not change the file name! ANSI text.
            TextBuffer = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Height)))

            res = DeclareCS32.WritePrivateProfileString("Forcage", "height", TextBuffer, structures_publiques_generales.tcecini) 'Do not change the file name! ANSI text.
            TextBuffer = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Top)))

            res = DeclareCS32.WritePrivateProfileString("Forcage", "top", TextBuffer, structures_publiques_generales.tcecini) 'Do not change the file name! ANSI text.
            TextBuffer = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Left)))

            res = DeclareCS32.WritePrivateProfileString("Forcage", "left", TextBuffer, structures_publiques_generales.tcecini) 'Do not change the file name! ANSI text.

        End If

    End Sub

    Private Sub listF_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles listF.ItemCheck
    End Sub


    Private Sub listF_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        'Affichage d'un tooltip avec le contenu de la ligne pointée
        ToolTip1.SetToolTip(listF, Item.Text)
    End Sub
    Private Sub listNF_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        'Affichage d'un tooltip avec le contenu de la ligne pointée
        ToolTip1.SetToolTip(listNF, Item.Text)
    End Sub

    ''' <summary>
    ''' This runs on every change of Checked, both from a click and from code such as Command2 and
    ''' Command3.
    ''' </summary>
    Private Sub listF_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles listF.ItemChecked
        With listF.Items(e.Item.Index)
            TransCAM_Library.Interface_entree_librairie.setForcage(.Tag, .Checked)
        End With
    End Sub

    Private Sub listF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listF.SelectedIndexChanged

    End Sub

    Private Sub listNF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listNF.SelectedIndexChanged

    End Sub
End Class
