' Declares the designer-built part of a Windows Forms screen: command buttons, picture boxes,
' radio buttons, a timer, context menus, and several Fisigrille grids held in a tab control and a
' layout panel. Below the designer region it holds form-level state shared with the rest of the
' class: row selection flags and ids, a running total, two DAO recordsets, loading and
' selection-change flags, and a set of configurable colours. The constructor runs
' InitializeComponent, and the designer pattern relies on that call to create the controls before
' any event handler uses them.
Option Strict Off
Option Explicit On
Imports Fisigrille
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports System.Drawing
Imports System.ServiceModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ftableausuivitierspayants
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call, so on the finalizer path the
		' component container is left alone and only the base cleanup runs.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents Picture2 As System.Windows.Forms.PictureBox
	Friend WithEvents Listefs As Fisigrille.Fisigrille
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents RBrapprochees As System.Windows.Forms.RadioButton
	Friend WithEvents RBnonrapprochees As System.Windows.Forms.RadioButton
	Friend WithEvents RBToutes As System.Windows.Forms.RadioButton
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents ContextMenugrille As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents Listereglements As Fisigrille.Fisigrille
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents BtnTRT As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents Listerejets As Fisigrille.Fisigrille
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents Nonaffectes As Fisigrille.Fisigrille
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents oponstuelles As Fisigrille.Fisigrille
	Friend WithEvents ContextMenunonrapproches As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents RapportsDeReclamation As Fisigrille.Fisigrille
#End Region
	''' <summary>
	''' An upper bound of 5000 gives indices 0 to 5000, which is 5001 slots, and any row index above
	''' 5000 raises an IndexOutOfRangeException; idsel below has the same bound.
	''' </summary>
	Dim tabsel(5000) As Boolean 'nombre de LIGNES
	Dim totaltp As Double
	Dim idsel(5000) As Integer
	Dim rsfse As DAO.Recordset
	Dim rsPraticien As DAO.Recordset
	Dim bSelectChange As Boolean
	Public enchargement As Boolean
	Dim lDefaultPrat As Integer
	''' <summary>
	''' Each colour is read once, when the form instance is built, from the tableausuivitierspayants
	''' section of the INI file named by tcecini. GetPrivateProfileInt returns the supplied default
	''' when the key is absent, so a missing colorlimegreen key yields the ARGB of Color.LimeGreen.
	''' </summary>
	Dim colorlimegreen As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "colorlimegreen", Color.LimeGreen.ToArgb(), structures_publiques_librairie.tcecini))
	Dim colorlightyellow As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "colorlightyellow", Color.LightYellow.ToArgb(), structures_publiques_librairie.tcecini))
	Dim colorlightcoral As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "colorlightcoral", Color.LightCoral.ToArgb(), structures_publiques_librairie.tcecini))
	Dim colorlightgreen As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "colorlightgreen", Color.LightGreen.ToArgb(), structures_publiques_librairie.tcecini))
	Dim ColorPaleVioletRed As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "ColorPaleVioletRed", Color.PaleVioletRed.ToArgb(), structures_publiques_librairie.tcecini))
	Dim ColorLightPink As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "ColorLightPink", Color.LightPink.ToArgb(), structures_publiques_librairie.tcecini))
	''' <summary>
	''' This colour is stored under the key Colorred rather than a key matching the field name, and
	''' it falls back to Color.Red.
	''' </summary>
	Dim Colorenanomalie As Color = Color.FromArgb(declare32.GetPrivateProfileint("tableausuivitierspayants", "Colorred", Color.Red.ToArgb(), structures_publiques_librairie.tcecini))
	Dim selectionEstGestionUnique As Boolean
	Dim typeErreurAmo As RapportDeReclamation.typeErreurPourReclamation
	Dim typeErreurAmc As RapportDeReclamation.typeErreurPourReclamation
End Class
