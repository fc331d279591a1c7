' Paints a centered percentage over a progress bar, computed from the shared counters etatMajTot
' and tailleMajTot rather than from the bar's own Value; while tailleMajTot is zero, painting is
' left entirely to the base control.
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports Teleservices.mAssistantMaj
Imports System.Text.Encoding

Public Class ProgressBarPercent
    Inherits ProgressBar

    Protected Overrides Sub WndProc(ByRef e As System.Windows.Forms.Message)
        'WM_PAINT = 15
        If e.Msg = 15 And tailleMajTot <> 0 Then
            Dim pourcentage As Integer
            Using TextGraphic = Graphics.FromHwnd(Me.Handle)
                TextGraphic.Clear(Me.BackColor)
                MyBase.WndProc(e)
                ' The division yields a Double that is rounded into the Integer, e.g. 250 * 100 /
                ' 1000 = 25, drawn as 25%.
                pourcentage = etatMajTot * 100 / tailleMajTot
                Dim Text As String = pourcentage.ToString
                If Me.Value <> 0 Then
                    TextGraphic.DrawString(Text & "%", SystemFonts.DefaultFont, Brushes.Black, New PointF(CType(Me.Width / 2 - TextGraphic.MeasureString(Text & "%", SystemFonts.DefaultFont).Width / 2, Single), CType(Me.Height / 2 - TextGraphic.MeasureString(Text & "%", SystemFonts.DefaultFont).Height / 2, Single)))
                End If
            End Using
        Else
            MyBase.WndProc(e)
        End If
    End Sub
End Class
