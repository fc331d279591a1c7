' Draws custom text over a ListView that the base class has just painted. It handles window
' message 15 by clearing the background, letting the base class paint, then drawing backText near
' the bottom centre.
Imports System.Drawing
Imports System.Windows.Forms

'Purpose: To provide ability for modification of default empty Listview text.
Public Class ListViewText
    Inherits ListView

    Public backText As String
    Protected Overrides Sub WndProc(ByRef e As Message)
        If (e.Msg = 15) Then
            Using g As Graphics = Graphics.FromHwnd(Handle)
                g.Clear(Me.BackColor)
                MyBase.WndProc(e)
                ' The text is centred horizontally and placed at Height minus 1.5 text heights;
                ' for example, a height of 200 and a text height of 14 give y = 179.
                g.DrawString(backText, System.Drawing.SystemFonts.DefaultFont, Brushes.Black, New PointF((Me.Width / 2) - (g.MeasureString(backText, System.Drawing.SystemFonts.DefaultFont).Width / 2), Me.Height - 3 * (g.MeasureString(backText, System.Drawing.SystemFonts.DefaultFont).Height / 2)))
            End Using
        Else
            MyBase.WndProc(e)
        End If
    End Sub
End Class
