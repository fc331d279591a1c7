' Implements clImpression by drawing straight onto the Graphics of a PrintDocument page event. The
' caller must assign ev before any call, because every method reads it. Brushes come from
' createBrush as clBrushStandard, and getBrush unwraps them when drawing. Measurements are taken
' from the page Graphics without rescaling.
Imports System.Drawing.Printing

Public Class clImpressionStandard
	Implements clImpression
	
	''' <summary>
	''' Supplies the Graphics, the page and margin bounds, and the HasMorePages flag that every
	''' member uses.
	''' </summary>
	Public ev As PrintPageEventArgs
	
	Public Sub drawString(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal rect As RectangleF) Implements clImpression.drawString
		ev.Graphics.DrawString(str, ft, br.getBrush(), rect)
	End Sub
	
	Public Sub drawStringFormat(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single, ByVal drawFormat As StringFormat) Implements clImpression.drawStringFormat
		ev.Graphics.DrawString(str, ft, br.getBrush(), x, y, drawFormat)
	End Sub
	
	Public Sub drawStringPos(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single) Implements clImpression.drawStringPos
		ev.Graphics.DrawString(str, ft, br.getBrush(), x, y)
	End Sub
	
	Public Sub drawImage(ByVal img As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single) Implements clImpression.drawImage
		ev.Graphics.DrawImage(img, x, y, width, height)
	End Sub
	
	Public Sub drawLine(ByVal col As Color, ByVal penWidth As Integer, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single) Implements clImpression.drawLine
		' The pen is created at the requested width and disposed right after its single line is
		' drawn.
		Dim pen As New Pen(col)
		pen.Width = penWidth
		ev.Graphics.DrawLine(pen, x, y, x2, y2)
		pen.Dispose()
	End Sub
	
	Public Sub drawRectangle(ByVal rect As Drawing.RectangleF, ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color) Implements clImpression.drawRectangle
		' Fills the rectangle with a left-to-right gradient from color1 to color2, and the brush
		' is disposed after use.
		Dim br As New Drawing2D.LinearGradientBrush(rect, color1, color2, Drawing2D.LinearGradientMode.Horizontal)
		ev.Graphics.FillRectangle(br, rect)
		br.Dispose()
	End Sub
	
	Public Sub setMorePage(ByVal morePage As Boolean) Implements clImpression.setMorePage
        ' Setting HasMorePages to True makes the print engine raise another page event after this
        ' one.
        ev.HasMorePages = morePage
    End Sub

    Public Function getTotalSize() As SizeF Implements clImpression.getTotalSize
        Return ev.Graphics.VisibleClipBounds.Size()
    End Function

    Public Function createBrush(ByVal col As Color) As clBrush Implements clImpression.createBrush
        Return New clBrushStandard(col)
    End Function

    Public Function getBounds() As RectangleF Implements clImpression.getBounds
        ' Both bounds methods return the same rectangle. Its origin is the top-left corner of the
        ' margin, and its width and height are the gaps between the margin and the right and
        ' bottom edges of the page. For example, PageBounds.Right 850 and MarginBounds.Right 750
        ' give a width of 100.
        Return New RectangleF(ev.MarginBounds.X, ev.MarginBounds.Y, ev.PageBounds.Right - ev.MarginBounds.Right, ev.PageBounds.Bottom - ev.MarginBounds.Bottom)
    End Function


    Public Function getMarginBounds() As RectangleF Implements clImpression.getMarginBounds
        Return New RectangleF(ev.MarginBounds.X, ev.MarginBounds.Y, ev.PageBounds.Right - ev.MarginBounds.Right, ev.PageBounds.Bottom - ev.MarginBounds.Bottom)
    End Function
	
	''' <summary>
	''' This is not part of clImpression, and 1.0 means widths are used exactly as measured.
	''' </summary>
	Public Function getWidthFactor() As Single
		Return 1.0
	End Function
	
	Public Function measureString(ByVal str As String, ByVal ft As Font) As SizeF Implements clImpression.measureString
		Return ev.Graphics.MeasureString(str, ft)
	End Function

    Public Function measureStringFormat(ByVal str As String, ByVal ft As Font, ByVal width As Integer, ByVal format As StringFormat) As SizeF Implements clImpression.measureStringFormat
        Return ev.Graphics.MeasureString(str, ft, width, format)
    End Function

    Public Function compterLesBlancsPourLaLongueur() As Boolean Implements clImpression.compterLesBlancsPourLaLongueur
        Return False
    End Function
End Class
