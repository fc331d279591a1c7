Public Class SimpleInputBoxCl
    Public Property Result As String = Nothing
    Public node As TreeNode = Nothing
    Public Event editComment()
    Private cancelled As Boolean = False
    Private Sub SimpleInputBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Focus()
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown

        If e.KeyCode = Keys.Enter Then
            Result = TextBox1.Text
            cancelled = False
        ElseIf e.KeyCode = Keys.Escape Then
            Result = Nothing
            cancelled = True
        End If
    End Sub

    ''' <summary>
    ''' Fires only after focus has left the whole control, not when it moves between its children.
    ''' Result then takes the box's current text, unless Escape cancelled the edit.
    ''' </summary>
    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        If Me.ContainsFocus = False Then
            If cancelled Then
                cancelled = False
            Else
                Result = TextBox1.Text
                RaiseEvent editComment()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Made visible before Focus, since a hidden control cannot take focus.
    ''' </summary>
    Public Sub showOverlay()
        cancelled = False
        Me.Visible = True
        Me.BringToFront()
        TextBox1.Focus()
    End Sub
End Class
