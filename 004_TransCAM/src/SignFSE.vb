' Holds the controls and form-level state of a Windows Forms form that is split across partial
' class files. The constructor runs InitializeComponent before returning, and Dispose releases the
' components container. Option Compare Text makes string comparisons such as = and Like in this
' file case-insensitive. Option Strict Off allows implicit narrowing conversions and late binding.
Option Compare Text
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' This can stay Nothing, so Dispose tests it before calling Dispose on it.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets Handles clauses attach to these controls, and assigning a new instance to a
	''' field moves those handlers to the new instance.
	''' </summary>
	Public WithEvents CkFS9 As System.Windows.Forms.CheckBox
	Public WithEvents CkFS8 As System.Windows.Forms.CheckBox
	Public WithEvents CkFS7 As System.Windows.Forms.CheckBox
	Public WithEvents CkFS4 As System.Windows.Forms.CheckBox
	Public WithEvents CkFS3 As System.Windows.Forms.CheckBox
	Public WithEvents CkFS2 As System.Windows.Forms.CheckBox
	Public WithEvents Ckfs6 As System.Windows.Forms.CheckBox
	Public WithEvents ckFS5 As System.Windows.Forms.CheckBox
	Public WithEvents Ckfs1 As System.Windows.Forms.CheckBox
	Public WithEvents cNoFSE As System.Windows.Forms.TextBox
	Public WithEvents cNoLot As System.Windows.Forms.TextBox
	Public WithEvents cPatient As System.Windows.Forms.TextBox
	Public WithEvents cNoSS As System.Windows.Forms.TextBox
	Public WithEvents cDateFSE As System.Windows.Forms.TextBox
	Public WithEvents comboPrat As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Frameactualites As System.Windows.Forms.GroupBox
	Public WithEvents Timerconnexion As System.Windows.Forms.Timer
	Public WithEvents PicChecked As System.Windows.Forms.PictureBox
	Public WithEvents bTLA7 As System.Windows.Forms.Button
	Public WithEvents Tabstrip1 As System.Windows.Forms.TabControl
	Public WithEvents TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents ListeFS As Fisigrille.Fisigrille
	Public WithEvents ContextMenugrid As System.Windows.Forms.ContextMenuStrip
	Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Private pasactualites As Boolean
    Dim bSelectChange As Short 'selectchange
    Dim rsfse As DAO.Recordset
    Dim rsPraticien As DAO.Recordset    'Gestion du N° du praticien CDC
    Dim lDefaultPrat As Integer
    Dim iDefaultButton As Short
    Dim inimaxfse As Short
    Dim LoadOK As Boolean
    Dim iSelectAuto As Short
    Dim bTabChanged As Boolean
    Dim pdt_sauve As Boolean
    Dim tla_sauve As Boolean
	''' <summary>
	''' This is the only Public field among the form's own state, so code outside the form can set
	''' it directly.
	''' </summary>
	Public ModeRechercheLot As Short
	Private pdt_premiereinitok As Boolean
	Private tla_premiereinitok As Boolean
	Private tabstrpt As Short

	''' <summary>
	''' InitializeComponent runs inside the constructor, so its work is finished before the new form
	''' reaches the caller.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Disposing is True for an explicit Dispose call and False from the finalizer, and only the
	''' True case releases the components container. MyBase.Dispose runs in both cases, so the base
	''' Form still frees its own resources.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
End Class
