' Implements clImpression over a Spire.Pdf page canvas so that shared layout code can produce PDF
' output. Each drawing method divides its coordinates by 1.4151261 before drawing on page.Canvas.
' getTotalSize multiplies the canvas size by the same factor, so positions laid out within that
' total map back onto the page. page must be set before use. Text is measured with a private GDI+
' Graphics rather than the PDF canvas, and widths are widened by getWidthFactor.
Option Compare Text
Imports Spire.Pdf.Graphics
Imports System.Drawing.Printing

Public Class clImpressionSpirePDF
	Implements clImpression
	
	Public page As Spire.Pdf.PdfPageBase
	''' <summary>
	''' Set by setMorePage in place of the HasMorePages flag of a print event, and nothing here
	''' starts a new page.
	''' </summary>
	Public nextPage As Boolean
	
	''' <summary>
	''' When set, drawStringFormat restores the canvas to this saved state before each draw.
	''' </summary>
	Public state As Spire.Pdf.Graphics.PdfGraphicsState = Nothing
	
	Private measurementGraphic As Drawing.Graphics = Nothing
	
	Public Sub drawString(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal rect As RectangleF) Implements clImpression.drawString
		Dim ratio As Single = 1.4151261F
		Dim fts As New Spire.Pdf.Graphics.PdfTrueTypeFont(ft)
		' For example, a rectangle at X 283 lands near 200 on the canvas, and the scaled width and
		' height are rounded to whole units by CInt.
		page.Canvas.DrawString(str, fts, br.getBrush(), New RectangleF(rect.X / ratio, rect.Y / ratio, CInt(rect.Width / ratio), CInt(rect.Height / ratio)))
	End Sub
	
	Public Sub drawStringPos(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single) Implements clImpression.drawStringPos
		Dim ratio As Single = 1.4151261F
		Dim fts As New Spire.Pdf.Graphics.PdfTrueTypeFont(ft)
		Dim formatStr As Spire.Pdf.Graphics.PdfStringFormat = Nothing
		' Empty text draws nothing. Only the first character decides the script. If it is one of
		' RtfPrinter's superscript characters, the string is converted back to normal characters
		' and drawn raised, and subscript works the same way. A leading space keeps normal
		' drawing.
		If str.Length <> 0 Then
			If str.Chars(0) <> " " Then
				If RtfPrinter.superscriptChr.Contains(str.Chars(0)) Then
					str = RtfPrinter.SuperscriptToNormal(str)
					formatStr = New Spire.Pdf.Graphics.PdfStringFormat()
					formatStr.SubSuperScript = PdfSubSuperScript.SuperScript
				Else
					If RtfPrinter.lowerscriptChr.Contains(str.Chars(0)) Then
						str = RtfPrinter.LowerscriptToNormal(str)
						formatStr = New Spire.Pdf.Graphics.PdfStringFormat()
						formatStr.SubSuperScript = PdfSubSuperScript.SubScript
					End If
				End If
			End If
			If formatStr Is Nothing Then
				page.Canvas.DrawString(str, fts, br.getBrush(), x / ratio, y / ratio)
			Else
				page.Canvas.DrawString(str, fts, br.getBrush(), x / ratio, y / ratio, formatStr)
			End If
		End If
	End Sub
	
	Public Sub drawStringFormat(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single, ByVal drawFormat As Drawing.StringFormat) Implements clImpression.drawStringFormat
		' Blank text in the Code 128 font, and any empty text, returns without drawing.
		If ft.Name = "Code 128" AndAlso Trim(str).Length = 0 Then Exit Sub
		
		If str.Length = 0 Then Exit Sub
		
		Dim formatStr As Spire.Pdf.Graphics.PdfStringFormat = Nothing
		If str.Chars(0) <> " " Then
			If RtfPrinter.superscriptChr.Contains(str.Chars(0)) Then
				str = RtfPrinter.SuperscriptToNormal(str)
				formatStr = New Spire.Pdf.Graphics.PdfStringFormat()
				formatStr.SubSuperScript = PdfSubSuperScript.SuperScript
			Else
				If RtfPrinter.lowerscriptChr.Contains(str.Chars(0)) Then
					str = RtfPrinter.LowerscriptToNormal(str)
					formatStr = New Spire.Pdf.Graphics.PdfStringFormat()
					formatStr.SubSuperScript = PdfSubSuperScript.SubScript
				End If
			End If
		End If
		
		
		' Returns the canvas to the stored state, if there is one, before this call applies its
		' own transforms.
		If Not (state Is Nothing) Then page.Canvas.Restore(state)
		
		Dim ratio As Single = 1.4151261F
		
		Dim fts As New Spire.Pdf.Graphics.PdfTrueTypeFont(ft)
		' For vertical text, the canvas is shifted 10 to the right and rotated 90 degrees about
		' the scaled anchor point. After drawing, both steps are undone in reverse order so later
		' calls are not rotated.
		If (drawFormat.FormatFlags And Drawing.StringFormatFlags.DirectionVertical) <> 0 Then
			page.Canvas.TranslateTransform(10, 0)
			page.Canvas.RotateTransform(90, New Drawing.PointF(x / ratio, y / ratio))
		End If
		If formatStr Is Nothing Then
			page.Canvas.DrawString(str, fts, br.getBrush(), New Drawing.PointF(x / ratio, y / ratio))
		Else
			page.Canvas.DrawString(str, fts, br.getBrush(), New Drawing.PointF(x / ratio, y / ratio), formatStr)
		End If
		
		If (drawFormat.FormatFlags And Drawing.StringFormatFlags.DirectionVertical) <> 0 Then
			page.Canvas.RotateTransform(-90, New Drawing.PointF(x / ratio, y / ratio))
			page.Canvas.TranslateTransform(-10, 0)
		End If
	End Sub
	
	Public Sub drawImage(ByVal img As Drawing.Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single) Implements clImpression.drawImage
		Dim ratio As Single = 1.4151261F
		' Position and size are scaled and then rounded to whole numbers before drawing.
		page.Canvas.DrawImage(Spire.Pdf.Graphics.PdfImage.FromImage(img), CInt(x / ratio), CInt(y / ratio), CInt(width / ratio), CInt(height / ratio))
	End Sub
	
	Public Sub drawLine(ByVal col As Color, ByVal penWidth As Integer, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single) Implements clImpression.drawLine
		Dim pen As New Spire.Pdf.Graphics.PdfPen(col)
		pen.Width = penWidth
		Dim ratio As Single = 1.4151261F
		page.Canvas.DrawLine(pen, x / ratio, y / ratio, x2 / ratio, y2 / ratio)
	End Sub
	
	Public Sub drawRectangle(ByVal rect As Drawing.RectangleF, ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color) Implements clImpression.drawRectangle
		Dim ratio As Single = 1.4151261F
		' Draws only the outline of the scaled rectangle, using a color1 pen.
		page.Canvas.DrawRectangle(New Spire.Pdf.Graphics.PdfPen(color1), New RectangleF(rect.X / ratio, rect.Y / ratio, rect.Width / ratio, rect.Height / ratio))
	End Sub
	
    Public Sub setMorePage(ByVal morePage As Boolean) Implements clImpression.setMorePage
        Me.nextPage = morePage
    End Sub

    Public Function getTotalSize() As SizeF Implements clImpression.getTotalSize
        Dim ratio As Single = 1.4151261
        Return New SizeF(page.Canvas.Size.Width * ratio, page.Canvas.Size.Height * ratio)
    End Function

    Public Function createBrush(ByVal col As Color) As clBrush Implements clImpression.createBrush
        Return New clBrushSpirePDF(col)
    End Function

    Public Function getBounds() As RectangleF Implements clImpression.getBounds
        ' Always an empty rectangle at the origin for this target.
        Return New RectangleF(0, 0, 0, 0)
    End Function


    Public Function getMarginBounds() As RectangleF Implements clImpression.getMarginBounds
        ' Size minus ClientSize gives the total canvas margin on each axis. For example, a width
        ' difference of 80 gives X 46 and width 75.
        Dim canvaswidth As Single = page.Canvas.Size.Width - page.Canvas.ClientSize.Width
        Dim canvaheight As Single = page.Canvas.Size.Height - page.Canvas.ClientSize.Height
        Return New RectangleF(canvaswidth / 2.0 + 6, canvaheight / 2.0 - 70, canvaswidth / 2.0 + 35, canvaheight / 2.0 + 125)
    End Function
	
	''' <summary>
	''' Measured text widths are multiplied by this factor, so a measured width of 100 becomes
	''' 108.5.
	''' </summary>
	Public Function getWidthFactor() As Single
		Return 1.085
	End Function
	
	Public Function measureString(ByVal str As String, ByVal ft As Font) As SizeF Implements clImpression.measureString
		' Built once on first use from a bitmap the size of the canvas, then reused for every
		' later measurement.
		If measurementGraphic Is Nothing Then
			Dim img As Image = New Bitmap(CInt(page.Canvas.Size.Width), CInt(page.Canvas.Size.Height))
			measurementGraphic = Drawing.Graphics.FromImage(img)
		End If
		Dim s As SizeF = measurementGraphic.MeasureString(str, ft)
		s.Width = s.Width * getWidthFactor()
		Return s
	End Function
	
	''' <summary>
	''' Wraps at the given width without applying the ratio, then widens the result by
	''' getWidthFactor, as measureString does.
	''' </summary>
	Public Function measureStringFormat(ByVal str As String, ByVal ft As Font, ByVal width As Integer, ByVal format As StringFormat) As SizeF Implements clImpression.measureStringFormat
		If measurementGraphic Is Nothing Then
			Dim img As Image = New Bitmap(CInt(page.Canvas.Size.Width), CInt(page.Canvas.Size.Height))
			measurementGraphic = Drawing.Graphics.FromImage(img)
		End If
		Dim s As SizeF = measurementGraphic.MeasureString(str, ft, width, format)
		s.Width = s.Width * getWidthFactor()
		Return s
	End Function

    Public Function compterLesBlancsPourLaLongueur() As Boolean Implements clImpression.compterLesBlancsPourLaLongueur
        ' Returns True, where clImpressionStandard returns False.
        Return True
    End Function
End Class
