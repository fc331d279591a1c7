' A modal text-input dialog. The shared InputBox shows a form and returns the typed text when the
' dialog closes with OK, and an empty string otherwise.
Imports System.Windows.Forms
Public Class myInputBox
    Inherits System.Windows.Forms.Form

    Public defaultRet As String = ""

    Shared Function InputBox(ByVal Prompt As String, ByVal Title As String, ByVal DefaultResponse As String) As String
        Dim tmp As New myInputBox
        tmp.Text = Title
        tmp.tbDescription.Text = Prompt
        tmp.TextBox1.Text = DefaultResponse
        tmp.defaultRet = ""
        tmp.TopMost = True
        ' Cancel or close leaves result at defaultRet, which is blank here. The form is disposed
        ' explicitly because ShowDialog does not dispose it.
        Dim result As String = tmp.defaultRet
        If tmp.ShowDialog() = DialogResult.OK Then result = tmp.TextBox1.Text
        tmp.Dispose()
        Return result
    End Function


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closing without setting DialogResult makes ShowDialog report Cancel, so the caller
        ' ignores TextBox1.
        Me.TextBox1.Text = defaultRet
        Me.Close()
    End Sub

    Private Sub myInputBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
