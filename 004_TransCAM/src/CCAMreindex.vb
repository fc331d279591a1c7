''' <summary>
''' Holds no code; the dialog is a Label1 caption above the Gauge1 progress bar.
''' </summary>
Friend Class CCAMreindex
End Class
