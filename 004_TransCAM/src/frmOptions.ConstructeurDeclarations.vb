' Holds the constructor, disposal and control fields of the options form. The constructor runs the
' base Form constructor and then InitializeComponent. Dispose releases the components container
' before handing off to the base class. Every control is a Public WithEvents field, so other
' modules can read or set option states directly, and event handlers can attach through Handles
' clauses. Option Strict Off allows late binding and implicit narrowing conversions anywhere in
' this file.
Option Strict Off
Option Explicit On

Imports System.IO.Ports

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' None of the control fields below has an initializer, so each stays Nothing until it is
    ''' assigned. Code that reads them before InitializeComponent returns would raise a
    ''' NullReferenceException.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so managed objects such as the
        ' components container are released only on that path and never from the finalizer.
        If Disposing Then
            ' The Nothing check stops a NullReferenceException when the components container was
            ' never assigned.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether Disposing is True or False, so the Form still releases its
        ' own resources in both cases.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents means that assigning a new control to one of these fields moves every
    ''' Handles-bound handler from the old instance to the new one. Public access lets other modules
    ''' read or change a setting without going through the form's own methods.
    ''' </summary>
    Public WithEvents opcmd As System.Windows.Forms.CheckBox
    Public WithEvents opctou As System.Windows.Forms.CheckBox
    Public WithEvents opapfse As System.Windows.Forms.CheckBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The leading underscore and numeric suffix, as in _Option1_0 to _Option1_3, mark the controls
    ''' of one indexed set. Code that walks such a set by index must stay in step with these names.
    ''' </summary>
    Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_3 As System.Windows.Forms.RadioButton
    Public WithEvents List4 As System.Windows.Forms.ListBox
    Public WithEvents _optttx_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optttx_1 As System.Windows.Forms.RadioButton
    Public WithEvents Frame34 As System.Windows.Forms.GroupBox
    Public WithEvents frame2 As System.Windows.Forms.GroupBox
    Public WithEvents _Option3_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_2 As System.Windows.Forms.RadioButton
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Frame12 As System.Windows.Forms.GroupBox
    Public WithEvents opboutitx As System.Windows.Forms.CheckBox
    Public WithEvents opboutigi As System.Windows.Forms.CheckBox
    Public WithEvents opbouti As System.Windows.Forms.CheckBox
    Public WithEvents Frame13 As System.Windows.Forms.GroupBox
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents chkcurseur As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' carcurseur is a free TextBox, so nothing declared here limits what text a user can type into
    ''' it.
    ''' </summary>
    Public WithEvents carcurseur As System.Windows.Forms.TextBox
    Public WithEvents Label42 As System.Windows.Forms.Label
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents Frame32 As System.Windows.Forms.GroupBox
    Public WithEvents Framegeneral As System.Windows.Forms.GroupBox
    Public WithEvents _Check1_0 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_1 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_2 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_3 As System.Windows.Forms.CheckBox
    Public WithEvents actedefaut As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _modefse140_1 As System.Windows.Forms.RadioButton
    Public WithEvents _modefse140_2 As System.Windows.Forms.RadioButton
    Public WithEvents _modefse140_3 As System.Windows.Forms.RadioButton
    Public WithEvents _modefse140_4 As System.Windows.Forms.RadioButton
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents Text10 As System.Windows.Forms.TextBox
    Public WithEvents Text11 As System.Windows.Forms.TextBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Frame10 As System.Windows.Forms.GroupBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Combo3 As System.Windows.Forms.ComboBox
    Public WithEvents Text13 As System.Windows.Forms.TextBox
    Public WithEvents Text12 As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Frame11 As System.Windows.Forms.GroupBox
    Public WithEvents Combo5 As System.Windows.Forms.ComboBox
    Public WithEvents depass As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame16 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' _Option2_0 is the only member of its indexed name set declared in this class.
    ''' </summary>
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
End Class
