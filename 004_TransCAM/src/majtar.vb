<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class majtar
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call; from the finalizer, managed members
		' such as components must not be touched.
		If Disposing Then
			' components stays Nothing when the designer created nothing that needs it, so the
			' check avoids a null reference.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs whether or not Disposing is set, so the form's own handle is always
		' released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command14 As System.Windows.Forms.Button
	Public WithEvents Command13 As System.Windows.Forms.Button
	Public WithEvents List3 As System.Windows.Forms.ListBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Friend WithEvents _tarifdep_5 As System.Windows.Forms.TextBox
	Friend WithEvents _tarifdep_4 As System.Windows.Forms.TextBox
	Friend WithEvents _tarifdep_3 As System.Windows.Forms.TextBox
	Friend WithEvents _tarifdep_2 As System.Windows.Forms.TextBox
	Friend WithEvents _tarifdep_1 As System.Windows.Forms.TextBox
	Friend WithEvents _tarifdep_0 As System.Windows.Forms.TextBox
	Friend WithEvents _Label11_5 As System.Windows.Forms.Label
	Friend WithEvents _Label11_4 As System.Windows.Forms.Label
	Friend WithEvents _Label11_3 As System.Windows.Forms.Label
	Friend WithEvents _Label11_2 As System.Windows.Forms.Label
	Friend WithEvents _Label11_1 As System.Windows.Forms.Label
	Friend WithEvents _Label11_0 As System.Windows.Forms.Label
	Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
	Friend WithEvents Command11 As System.Windows.Forms.Button
	Friend WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents Command15 As System.Windows.Forms.Button
	Friend WithEvents Check3 As System.Windows.Forms.CheckBox
	Friend WithEvents Label19 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
	Friend WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
#End Region

    ' ListBox itemdata is an int that we hijack in the code to carry other information.
    ' In VB6 arrays of strings were an option, but this is not possible in VB.net
    ' So the ViewModel concept from WPF and MVC models is adopted here (pardon the pun).
    ' Each Listbox gets a mirror array of integer model to store stuff
    Public list1ItemData As New List(Of Integer)
    ''' <summary>
    ''' Each mirror list must stay index-aligned with its ListBox: entry i belongs to Items(i), so
    ''' every add, insert, remove or clear on the box needs the same step here, and sorting the box
    ''' would break the pairing.
    ''' </summary>
    Public list2ItemData As New List(Of Integer)
    Public list3ItemData As New List(Of Integer)
    Public list4ItemData As New List(Of Integer)

End Class
