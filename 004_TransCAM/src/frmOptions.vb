' Designer-generated part of a Windows Forms options form, declaring its tooltip, two file-open
' dialogs, a color dialog and a label, plus private state such as a grid parameter list, a
' DataTable, a radio-button list and a file stream.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog2Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	''' <summary>
	''' WithEvents lets event handlers attach to this label through Handles clauses.
	''' </summary>
	Friend WithEvents Label50 As Label
	Dim enchargement As Boolean
	Dim paramtab As List(Of TransCAM_Library.structures_publiques_librairie.PARAM_DBGRID_ligne)
	Dim bd As String
	Dim bal As String
	Dim windir As String
	Dim l As Integer
	Dim sauvegardemodifiee As Boolean
	Dim osversion As Double
	Dim m_dt As DataTable
	Dim OptionsLancement As List(Of RadioButton)
	Dim fsSignature As System.IO.FileStream
End Class
