Partial Class frmOptions
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents _picOptions_1 As System.Windows.Forms.Panel
	Public WithEvents Check1 As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents Option1 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Option13 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Option2 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Option3 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Option4 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Optionclick As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents Optionpav As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents modefse140 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optttx As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents picOptions As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	Public WithEvents signerfse140 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
#End Region 
End Class
