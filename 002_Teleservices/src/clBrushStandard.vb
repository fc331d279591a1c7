' Wraps a System.Drawing solid brush of one colour behind clBrush for printing.
Imports System.Drawing.Printing

Public Class clBrushStandard
	Implements clBrush
	
	Private br As SolidBrush
	
	Public Sub New(ByVal col As Color)
        br = New SolidBrush(col)
    End Sub

    Public Function getBrush() As Object Implements clBrush.getBrush
        Return br
    End Function
End Class
