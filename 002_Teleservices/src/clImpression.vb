''' <summary>
''' Surface d'impression commune à l'imprimante (clImpressionStandard) et au PDF (clImpressionSpirePDF) :
''' le texte, les images, les traits et la mesure du texte.
''' </summary>
Public Interface clImpression
    Sub drawString(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal rect As RectangleF)
    Sub drawStringFormat(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single, ByVal drawFormat As StringFormat)
    Sub drawStringPos(ByVal str As String, ByVal ft As Font, ByVal br As clBrush, ByVal x As Single, ByVal y As Single)
    Sub drawImage(ByVal img As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
    Sub drawLine(ByVal col As Color, ByVal penWidth As Integer, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single)
    Sub drawRectangle(ByVal rect As RectangleF, ByVal color1 As Color, ByVal color2 As Color)
    Sub setMorePage(ByVal morePage As Boolean)
    Function getTotalSize() As SizeF
    Function createBrush(ByVal col As Color) As clBrush
    Function getBounds() As RectangleF
    Function getMarginBounds() As RectangleF
    Function measureString(ByVal str As String, ByVal ft As Font) As SizeF
    Function measureStringFormat(ByVal str As String, ByVal ft As Font, ByVal width As Integer, ByVal format As StringFormat) As SizeF
    Function compterLesBlancsPourLaLongueur() As Boolean
End Interface

''' <summary>
''' Pinceau de la surface d'impression ; getBrush rend celui de l'imprimante ou du PDF.
''' </summary>
Public Interface clBrush
    Function getBrush() As Object
End Interface
