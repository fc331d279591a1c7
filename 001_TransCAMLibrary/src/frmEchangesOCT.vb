''' <summary>
''' Fills the list box with the OCT messages from interface_entree_Transmission.getMessagesOct when
''' the form loads, and shows the double-clicked line's text in a message box.
''' </summary>
Public Class frmEchangesOCT

    Private Sub frmEchangesOCT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim listeMessages As List(Of String) = interface_entree_Transmission.getMessagesOct()
        For i As Integer = 0 To listeMessages.Count - 1
            EchangesOCTListBox.Items.Add(listeMessages(i))
        Next
    End Sub

    Private Sub EchangesOCTListBox_DoubleClick(sender As Object, e As EventArgs) Handles EchangesOCTListBox.DoubleClick
        ' A double-click with no line selected leaves SelectedIndex at -1, and Items(-1) would
        ' throw.
        If EchangesOCTListBox.SelectedIndex >= 0 Then
            ' Items stores Objects, so the entry is cast back to the String it was added as at
            ' load.
            MessageBox.Show(CType(EchangesOCTListBox.Items(EchangesOCTListBox.SelectedIndex), String))
        End If
    End Sub

End Class
