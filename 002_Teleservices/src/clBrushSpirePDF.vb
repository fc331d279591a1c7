' Wraps a Spire.Pdf solid brush of one colour behind clBrush for PDF drawing.
Imports Spire.Pdf.Graphics

Public Class clBrushSpirePDF
	Implements clBrush
	
	Private br As PdfSolidBrush
	
	Public Sub New(ByVal col As Color)
        br = New PdfSolidBrush(col)
    End Sub

    Public Function getBrush() As Object Implements clBrush.getBrush
        Return br
    End Function
End Class
