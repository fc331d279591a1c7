''' <summary>
''' Text box that paints the QR-code reading image stretched over its whole area. The text is drawn
''' in white on a transparent background.
''' </summary>
Public Class TextBoxPourLectureQrCode
    Inherits TextBox
    ''' <summary>
    ''' Shared, so the resource image is loaded once for all instances.
    ''' </summary>
    Private Shared img2 As Image = Nothing
    Public Sub New()

        ' Use this constructor to create the control 
        MyBase.New()

        ' Set up styles 
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ForeColor = Color.White
        BackColor = Color.Transparent
        If img2 Is Nothing Then
            img2 = My.Resources.lectQrCode
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef e As Message)
        ' 15 is the Win32 WM_PAINT message. The base handler paints (and so validates) the box
        ' first, then the image is drawn over the text box's own painting.
        If e.Msg = 15 Then
            MyBase.WndProc(e)
            Using graphics = System.Drawing.Graphics.FromHwnd(Handle)
                ' Dessiner l'image
                If img2 IsNot Nothing Then
                    graphics.DrawImage(img2, 0, 0, Width, Height)
                End If
            End Using
        Else
            MyBase.WndProc(e)
        End If
    End Sub
End Class
