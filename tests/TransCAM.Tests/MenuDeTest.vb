Imports System.Windows.Forms
Imports TransCAM

' A menu item of the main window chosen as the user does it, on the test's fresh bases (those that
' frmMain's Load hands to the program's screens, with an ini beside them), and the windows that it
' opens answered in turn: each answer is run on the next window that shows, which is closed if the
' answer left it open with no result.
Friend Module MenuDeTest
    Public Sub Choisir(choix As Action(Of frmMain), ParamArray reponses() As Action(Of Form))
        TransCAM_Library.accesbd32.base_envoi = TransCAM_Library.accesbd32.bdd
        Dim dossier = IO.Path.GetDirectoryName(TransCAM_Library.accesbd32.basefactu)
        TransCAM_Library.structures_publiques_librairie.tcecini = IO.Path.Combine(dossier, "tcsoin.ini")
        structures_publiques_generales.tcecini = TransCAM_Library.structures_publiques_librairie.tcecini
        ' A window closed before this one may have left its last messages.
        Application.DoEvents()
        Dim vues As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim suivantes As New Queue(Of Action(Of Form))(reponses)
        Dim fini = False
        ' A timer doesn't tick again while its answer runs, so each window gets a new one, which
        ' also answers the windows that this answer opens.
        Dim surveiller As Action = Nothing
        surveiller = Sub()
                         Dim minuteur As New Timer With {.Interval = 100}
                         AddHandler minuteur.Tick, Sub()
                                                       Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso Not vues.Contains(x))
                                                       If f Is Nothing And Not fini Then Return
                                                       minuteur.Dispose()
                                                       If fini Then Return
                                                       vues.Add(f)
                                                       surveiller()
                                                       Try
                                                           If suivantes.Count > 0 Then suivantes.Dequeue()(f)
                                                       Finally
                                                           If f.Visible And f.DialogResult = DialogResult.None Then f.Close()
                                                       End Try
                                                   End Sub
                         minuteur.Start()
                     End Sub
        surveiller()
        Using fenetre As New frmMain()
            ' The file dialogs open in the test's folder, not in the one where the user's last dialog
            ' was left (Mono keeps it, and a virtual folder such as Desktop:// takes no path typed in).
            fenetre.dlgCommonDialogOpen.InitialDirectory = dossier
            fenetre.dlgCommonDialogSave.InitialDirectory = dossier
            choix(fenetre)
        End Using
        fini = True
    End Sub

    ''' <summary>Presses the window's button of that text.</summary>
    Public Function Bouton(texte As String) As Action(Of Form)
        Return Sub(f) Controles(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = texte).PerformClick()
    End Function

    ''' <summary>Types the text in the window's highest field (a file dialog's file name), then presses its button.</summary>
    Public Function Saisir(texte As String, bouton As String) As Action(Of Form)
        Return Sub(f)
                   Controles(f).Where(Function(c) TypeOf c Is TextBox OrElse c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = texte
                   MenuDeTest.Bouton(bouton)(f)
               End Sub
    End Function

    Private Function Controles(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controles(x)))
    End Function
End Module
