''' <summary>
''' Shows the details of one hospitalisation, chosen by hospind, across six tabs, each with its own
''' list view. Each list is filled by hriremplirlistview from donnees_Histo_Response whenever its
''' tab is selected, and again on load for the tab shown first. Column widths are read from
''' FISIHRI.ini next to the executable, with the designer widths as defaults. Clicking any list
''' selects the matching tab on an HRForm and closes this form.
''' </summary>
Public Class Frm2HriService
    ''' <summary>
    ''' Resolved once, when the form is constructed, so later clicks drive that same HRForm
    ''' instance.
    ''' </summary>
    Dim frmHr As HRForm = FindHrForm()

    ''' <summary>
    ''' Returns the first open HRForm; if none is open, it returns a new instance that has not been
    ''' shown.
    ''' </summary>
    Private Shared Function FindHrForm() As HRForm
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If TypeOf f Is HRForm Then Return DirectCast(f, HRForm)
        Next
        Return New HRForm
    End Function
    
    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Called by hand because the initial tab raises no SelectedIndexChanged, so the first
        ' tab's list would otherwise stay empty.
        TabControl1_SelectedIndexChanged(TabControl1, Nothing)
        Label1.Text = "Détail de l'hospitalisation du " & Format(hospdatedeb(hospind), "dd/MM/yyyy") & " au " & Format(hospdatefin(hospind), "dd/MM/yyyy")
        For i = 0 To 7
            ' GetPrivateProfileInt returns the current width when the key is missing. For example,
            ' column 3 of ListView4 reads key "colwidth3" in section LISTVIEW4. Each loop bound
            ' must match that list's column count (8, 7, 7, 8, 4, 5), or Columns(i) throws.
            ListView1.Columns(i).Width = GetPrivateProfileInt("LISTVIEW1", "colwidth" & Format(i, "#0"), ListView1.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i = 0 To 6
            ListView2.Columns(i).Width = GetPrivateProfileInt("LISTVIEW2", "colwidth" & Format(i, "#0"), ListView2.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i = 0 To 6
            ListView3.Columns(i).Width = GetPrivateProfileInt("LISTVIEW3", "colwidth" & Format(i, "#0"), ListView3.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i = 0 To 7
            ListView4.Columns(i).Width = GetPrivateProfileInt("LISTVIEW4", "colwidth" & Format(i, "#0"), ListView4.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i = 0 To 3
            ListView5.Columns(i).Width = GetPrivateProfileInt("LISTVIEW5", "colwidth" & Format(i, "#0"), ListView5.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i = 0 To 4
            ListView7.Columns(i).Width = GetPrivateProfileInt("LISTVIEW7", "colwidth" & Format(i, "#0"), ListView7.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next

    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' The tab index is passed on as the first argument, and each list is refilled on every
        ' selection. An index outside 0 to 5 fills nothing.
        Select Case TabControl1.SelectedIndex
            Case 0
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView1, True)
            Case 1
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView2, True)
            Case 2
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView3, True)
            Case 3
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView4, True)
            Case 4
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView5, True)
            Case 5
                hriremplirlistview(TabControl1.SelectedIndex, donnees_Histo_Response, ListView7, True)
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex
        Close()
    End Sub


    Private Sub ListView2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.Click
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex
        Close()
    End Sub

    Private Sub ListView3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView3.Click
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex
        Close()
    End Sub

    Private Sub ListView4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView4.Click
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex
        Close()
    End Sub

    Private Sub ListView5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView5.Click
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex
        Close()
    End Sub

    Private Sub ListView7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView7.Click
        ' This list sits on tab 5 here but selects index 6 on HRForm. Every other list keeps the
        ' same index.
        frmHr.TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
        Close()
    End Sub
End Class
