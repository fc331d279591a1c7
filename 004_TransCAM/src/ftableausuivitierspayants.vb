' Declares the controls and state of a Windows Forms screen built around several Fisigrille grids
' on four tab pages, with filter radio buttons, command buttons, a timer and two context menus.
' Option Compare Text makes string comparisons and Like in this file ignore case. Row colours are
' read once, when the form is created, through GetPrivateProfileint from tcecini. The constructor
' builds the controls, and Dispose releases the components container before the base form.
Option Compare Text

Imports System.Runtime.InteropServices
Imports DAO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses attach handlers to these controls, and assigning a new
    ''' instance to the field moves those handlers to it.
    ''' </summary>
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

#Region "declaration des variables"
    ''' <summary>
    ''' An upper bound of 5000 gives tabsel and idsel 5001 slots each (indices 0 to 5000), and any
    ''' index beyond that raises IndexOutOfRangeException.
    ''' </summary>
    Private tabsel(5000) As Boolean
    Private totaltp As Double
    Private idsel(5000) As Integer
    Dim rsfse As Recordset
    Dim rsPraticien As Recordset
    Dim bSelectChange As Boolean
    Public enchargement As Boolean
    Dim lDefaultPrat As Integer
    ''' <summary>
    ''' Each colour is stored as an ARGB integer in section "tableausuivitierspayants". When its key
    ''' is absent, the default is the named colour's ToArgb value, so Color.FromArgb yields that
    ''' same colour.
    ''' </summary>
    Dim colorlimegreen As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "colorlimegreen", Color.LimeGreen.ToArgb, tcecini))
    Dim colorlightyellow As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "colorlightyellow", Color.LightYellow.ToArgb, tcecini))
    Dim colorlightcoral As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "colorlightcoral", Color.LightCoral.ToArgb, tcecini))
    Dim colorlightgreen As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "colorlightgreen", Color.LightGreen.ToArgb, tcecini))
    Dim ColorPaleVioletRed As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "ColorPaleVioletRed", Color.PaleVioletRed.ToArgb, tcecini))
    Dim ColorLightPink As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "ColorLightPink", Color.LightPink.ToArgb, tcecini))
    ''' <summary>
    ''' This colour is read from key "Colorred", not from a key named after the field.
    ''' </summary>
    Dim Colorenanomalie As Color = Color.FromArgb(GetPrivateProfileint("tableausuivitierspayants", "Colorred", Color.Red.ToArgb, tcecini))
#End Region

    ''' <summary>
    ''' Field initializers, including the colour reads, run before InitializeComponent, so they
    ''' cannot rely on any control existing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on explicit disposal, while MyBase.Dispose runs in both
        ' cases.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
End Class
