' Info dialog whose text box Texte fills most of the client area, with the close button Command1
' kept under the box's bottom-right corner on each resize. Clicking the button closes the form.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Class frmInfo
    Inherits System.Windows.Forms.Form
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()

    End Sub

    Private Sub frmInfo_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' The 330 margin is in twips and is converted back to pixels, so at 96 DPI (15 twips per
        ' pixel) it is 22 pixels; the 40 below is plain pixels.
        Texte.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientSize.Width) - 330)
        Texte.Height = (Me.ClientSize.Height) - Texte.Top - 40
        Command1.Left = Texte.Width + Texte.Left - Command1.Width
        Command1.Top = Texte.Height + Texte.Top + 5
    End Sub
    ''' <summary>
    ''' Focus is passed straight to Command1 whenever Texte is entered, so the text box never keeps
    ''' focus.
    ''' </summary>
    Private Sub Texte_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Texte.Enter
        Command1.Focus()
    End Sub

    Private Sub frmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
