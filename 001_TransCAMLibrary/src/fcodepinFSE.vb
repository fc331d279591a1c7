Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Asks for the CPS holder's PIN before a selection of FSE is signed and sent. The PIN typed goes
''' into codepinFSE; a dialog closed without OK leaves codepinFSE at Chr(0), which stops the send.
''' </summary>
Public Class fcodepinFSE
    Inherits System.Windows.Forms.Form

    Private Sub fcodepinFSE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        codepinFSE = Chr(0)
        Command1.Enabled = False
        Label3.Text = Now.ToString("dddd dd MMMM yyyy")
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        codepinFSE = Text1.Text
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        codepinFSE = Chr(0)
        Me.Close()
    End Sub

    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        ' The PIN has four digits: OK is enabled once they are all typed.
        Command1.Enabled = (Len(Text1.Text) > 3)
    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' Only digits and backspace get through.
        If Not Char.IsDigit(eventArgs.KeyChar) And eventArgs.KeyChar <> ChrW(System.Windows.Forms.Keys.Back) Then
            Beep()
            eventArgs.Handled = True
        End If
    End Sub
End Class
