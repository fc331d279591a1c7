' Holds part of the form's fields as VB6-compatibility control arrays of text boxes, buttons and
' check boxes, so one handler can serve every control in a group and tell members apart by index.
Partial Class frmdetailCCAM
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' WithEvents lets Handles clauses bind to each array, so an event raised by any member control
	''' reaches one shared handler.
	''' </summary>
	Public WithEvents ph As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents plusngapb As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents presta As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents puccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents qd As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents qdccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents quantite As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents rmo As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents saisie As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents tauxrccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents tauxremb As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
#End Region 
End Class
