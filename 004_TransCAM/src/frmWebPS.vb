Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' A window that shows a web page (the payment page of the support extension).
''' </summary>
Friend Class frmWebPS
	Inherits System.Windows.Forms.Form
End Class
