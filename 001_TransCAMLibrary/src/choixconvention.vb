' A choice dialog that lists agreements, either from a DAO recordset or from the AMC directory's
' results, and hands the chosen one back through two public fields. A caller fills lv1 with one of
' the two fill functions and then shows the form. Each fill keeps tableaumemo so that list row n
' maps to tableaumemo(n + 1). OK sets the result and Cancel clears it, and both close the form.
' Window placement, width and 17 column widths are read from and written back to the tcecini
' profile file in twips.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports DAO
Public Class choixconvention
    Inherits System.Windows.Forms.Form

    Dim itemclick As Integer


    ''' <summary>
    ''' tableaumemo maps list rows to agreement values: slot 0 is unused and slot n holds the value
    ''' for the row at index n - 1. selindex holds the row index taken in Command1_Click.
    ''' </summary>
    Dim tableaumemo() As Integer, selindex As Integer
    ''' <summary>
    ''' The result that the callers read back once the dialog closes: the chosen agreement's index
    ''' and contract number, 0 and "" when none was chosen.
    ''' </summary>
    Public windicechoixcomp As Integer
    Public wcontchoixcomp As String
    ''' <summary>
    ''' The function's own result starts at 0 and counts the rows added, and that count is the
    ''' tableaumemo slot for each row's numero. A record is listed only when identsignataire is
    ''' non-empty and either rcs is empty or okcorreg accepts rcs split into its first 2, next 3 and
    ''' last 4 characters with the record's criteresecondaire. For a nine-character rcs such as
    ''' "AB123WXYZ", the pieces are "AB", "123" and "WXYZ".
    ''' </summary>
    Public Function remplirlistecomp(ByRef rsa As DAO.Recordset, ByRef frm As Object, ByRef versqui As System.Windows.Forms.ListView, ByRef rcs As String) As Integer
        Dim x As System.Windows.Forms.ListViewItem
        ' The map is reset on each call while rows are only appended, so the list passed in is
        ' expected to start empty to keep row indexes in step with the slots.
        ReDim tableaumemo(0)
        versqui.Visible = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        rsa.MoveFirst()
        Do While Not rsa.EOF
            If (rcs = "" Or Mutuelles.okcorreg(Microsoft.VisualBasic.Left(rcs, 2), Microsoft.VisualBasic.Mid(rcs, 3, 3), Microsoft.VisualBasic.Right(rcs, 4), rsa.Fields("criteresecondaire"))) And videsinull(rsa.Fields("identsignataire")) <> "" Then
                remplirlistecomp = remplirlistecomp + 1
                ReDim Preserve tableaumemo(remplirlistecomp)
                tableaumemo(remplirlistecomp) = rsa.Fields("numero").Value
                x = versqui.Items.Add("")


                x.Text = videsinull(rsa.Fields("identsignataire"))
                x.SubItems.Add("")
                x.SubItems(1).Text = videsinull(rsa.Fields("libellesignataire"))
                x.SubItems.Add("")
                x.SubItems(2).Text = videsinull(rsa.Fields("typeconvention"))
                x.SubItems.Add("")
                ' Column 3 shows TP+HTP for an empty typeaccord, TP for T and HTP for H; any other
                ' value leaves it blank.
                If videsinull(rsa.Fields("typeaccord")) = "" Then x.SubItems(3).Text = "TP+HTP"
                If videsinull(rsa.Fields("typeaccord")) = "T" Then
                    x.SubItems.Add("")
                    x.SubItems(3).Text = "TP"
                End If
                If videsinull(rsa.Fields("typeaccord")) = "H" Then
                    x.SubItems.Add("")
                    x.SubItems(3).Text = "HTP"
                End If
                x.SubItems.Add("")
                x.SubItems(4).Text = videsinull(rsa.Fields("numcontrat"))
                x.SubItems.Add("")
                x.SubItems(5).Text = videsinull(rsa.Fields("libelleorganisme"))
                x.SubItems.Add("")
                x.SubItems(6).Text = videsinull(rsa.Fields("aiguillageSTS"))
                x.SubItems.Add("")
                x.SubItems(7).Text = videsinull(rsa.Fields("Routage"))
                x.SubItems.Add("")
                x.SubItems(8).Text = videsinull(rsa.Fields("dreannul"))
                x.SubItems.Add("")
                x.SubItems(9).Text = videsinull(rsa.Fields("dremodif"))
                x.SubItems.Add("")
                x.SubItems(10).Text = videsinull(rsa.Fields("attestationpapier"))
                x.SubItems.Add("")
                x.SubItems(11).Text = videsinull(rsa.Fields("conventiongroupee"))

                x.SubItems.Add("")
                x.SubItems(12).Text = videsinull(rsa.Fields("criteresecondaire"))
                x.SubItems.Add("")
                x.SubItems(13).Text = videsinull(rsa.Fields("activationsts"))
                x.SubItems.Add("")
                x.SubItems(14).Text = videsinull(rsa.Fields("hote"))
                x.SubItems.Add("")
                x.SubItems(15).Text = videsinull(rsa.Fields("oper"))
                x.SubItems.Add("")
                x.SubItems(16).Text = videsinull(rsa.Fields("domaine"))


            End If
            rsa.MoveNext()
        Loop
        versqui.Visible = True
        ' With exactly one row, the result is set already, so the caller gets that agreement even
        ' if the form closes without either button. With zero or several rows, windicechoixcomp
        ' keeps its previous value.
        If remplirlistecomp = 1 Then windicechoixcomp = tableaumemo(remplirlistecomp)

        System.Windows.Forms.Cursor.Current = declare32.vbnormal
    End Function
    ''' <summary>
    ''' Fills the list from the AMC directory's answer, one row a result; a row's number is its
    ''' place in resultats counted from 1. Returns the number of rows added.
    ''' </summary>
    Public Function remplirlistecompDeResultats(ByRef resultats() As fr.annuaireamc.ws.Resultat, ByRef frm As Object, ByRef versqui As System.Windows.Forms.ListView, ByRef rcs As String) As Integer
        Dim x As System.Windows.Forms.ListViewItem
        Dim i As Integer
        ReDim tableaumemo(0)
        versqui.Visible = False
        ' An empty resultats array skips the loop and returns 0. Each slot holds the row's 1-based
        ' position, so the third result goes to slot 3 with value 3.
        For i = 0 To resultats.Length - 1
            remplirlistecompDeResultats = remplirlistecompDeResultats + 1
            ReDim Preserve tableaumemo(remplirlistecompDeResultats)
            tableaumemo(remplirlistecompDeResultats) = i + 1
            x = versqui.Items.Add(videsinull(resultats(i).code_csr))
            x.SubItems.Add(videsinull(resultats(i).libelle_csr))
            x.SubItems.Add(videsinull(resultats(i).code_type_convention))
            x.SubItems.Add(videsinull(resultats(i).type_adresse))
            x.SubItems.Add(videsinull(resultats(i).resultat))
            x.SubItems.Add(videsinull(resultats(i).libelle_reseau))
            ' Pads each row with empty cells up to the column count, so reads by column index find
            ' a cell in every row.
            Do While x.SubItems.Count < versqui.Columns.Count
                x.SubItems.Add("")
            Loop
        Next i
        versqui.Visible = True
        If remplirlistecompDeResultats = 1 Then windicechoixcomp = tableaumemo(remplirlistecompDeResultats)
    End Function
    ''' <summary>
    ''' Reads lv1 directly, so a fill must have targeted lv1 for its tableaumemo map to match these
    ''' rows.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If lv1.SelectedItems.Count = 0 Then
            MsgBox("Choisissez une convention")
            Exit Sub
        End If
        selindex = lv1.SelectedItems.Item(0).Index
        ' When a focused row exists, it wins over the first selected row; a focused row at index 2
        ' reads tableaumemo(3).
        If Not lv1.FocusedItem Is Nothing Then selindex = lv1.FocusedItem.Index
        windicechoixcomp = tableaumemo(selindex + 1)
        ' Text is assigned and then replaced, so the result is the row's fifth column: numcontrat
        ' after the recordset fill, resultat after the directory fill.
        If lv1.FocusedItem Is Nothing Then
            wcontchoixcomp = lv1.SelectedItems.Item(0).Text
            wcontchoixcomp = lv1.SelectedItems.Item(0).SubItems(4).Text
        Else
            wcontchoixcomp = lv1.FocusedItem.Text
            wcontchoixcomp = lv1.FocusedItem.SubItems(4).Text
        End If
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Clears both results so the caller sees 0 and an empty string.
        windicechoixcomp = 0
        wcontchoixcomp = ""
        Me.Close()
    End Sub

    Private Sub choixconvention_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Reads the saved placement in twips from the choixconvention section, using 2100, 2000
        ' and 9300 when a key is absent, and converts it to pixels; height is not restored.
        Me.Top = VB6.TwipsToPixelsY(GetPrivateProfileint("choixconvention", "top", 2100, tcecini))
        Me.Left = VB6.TwipsToPixelsX(GetPrivateProfileint("choixconvention", "left", 2000, tcecini))
        Me.Width = VB6.TwipsToPixelsX(GetPrivateProfileint("choixconvention", "width", 9300, tcecini))

        ' Widths are restored only once col1width holds a positive value. Keys col1width to
        ' col17width map to columns 0 to 16, so lv1 needs at least 17 columns.
        If GetPrivateProfileint("retours", "col1width", 0, tcecini) > 0 Then
            Dim i As Integer
            For i = 1 To 17
                lv1.Columns.Item(i - 1).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("retours", "col" + Trim(Str(i)) + "width", 0, tcecini))
            Next
        End If
        ' Keeps Command1 against the right edge with a 10 pixel gap, based on the width just
        ' loaded.
        Command1.Left = Me.Width - Command1.Width - 10

    End Sub

    Private Sub choixconvention_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub choixconvention_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim retour As Object, US As Object

        Dim i As Object
        ' Saves only in the normal window state, so the geometry of a minimized or maximized
        ' window is never written. Values go back in twips to match what Load reads.
        If WindowState = FormWindowState.Normal Then
            retour = WritePrivateProfileString("choixconvention", "top", Trim(Str(VB6.PixelsToTwipsY(Me.Top))), tcecini)
            retour = WritePrivateProfileString("choixconvention", "left", Trim(Str(VB6.PixelsToTwipsX(Me.Left))), tcecini)
            retour = WritePrivateProfileString("choixconvention", "Width", Trim(Str(VB6.PixelsToTwipsX(Me.Width))), tcecini)

            ' Writes col1width to col17width for columns 0 to 16, the same keys Load reads back.
            For i = 0 To 16
                retour = WritePrivateProfileString("retours", "col" + Trim(Str(i + 1)) + "width", Trim(Str(VB6.PixelsToTwipsX(lv1.Columns.Item(i).Width))), tcecini)
            Next i

        End If

    End Sub

    Private Sub lv1_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)

    End Sub

    Private Sub lv1_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lv1.ItemSelectionChanged

    End Sub

    Private Sub choixconvention_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ' Selects the only row when the form becomes visible, which pairs with the index
            ' preset by the fill functions.
            If lv1.Items.Count = 1 Then lv1.Items.Item(0).Selected = True
        End If
    End Sub

End Class
