' Declares the fields of a Windows Forms form: designer-created controls and common dialogs, a
' shared field that can hold one instance of the form, and public and private state that other
' code can read and set. Option Strict Off allows late binding and implicit narrowing conversions
' in this file.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.Resources 
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Formsoin
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Panelpresc2 As System.Windows.Forms.Panel
	Friend WithEvents Check6 As System.Windows.Forms.CheckBox
	Friend WithEvents _Labprescripteur_0 As System.Windows.Forms.Label
	Friend WithEvents _Labprescripteur_1 As System.Windows.Forms.Label
	Friend WithEvents _Labprescripteur_2 As System.Windows.Forms.Label
	Friend WithEvents SScheckHP As System.Windows.Forms.CheckBox
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents Infopatient As System.Windows.Forms.Label
	Friend WithEvents Timertraitant As System.Windows.Forms.Timer
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents btnIMT As System.Windows.Forms.Button
#End Region 
	
	''' <summary>
	''' Shared, so one reference is held for the whole class rather than per form; it stays Nothing
	''' until code assigns it.
	''' </summary>
	Public Shared FormSoin_Instance As Formsoin 
	
	Public nom_medecinBD As String
	Public prenom_medecinBD As String
	Public frmInfosMT As TransCAM_Library.FrmIMT
	''' <summary>
	''' Created when the form object is constructed, apart from the designer-built controls.
	''' </summary>
	Public tpIMT As New ToolTip
	Public cpencours As Integer
	Public encoursgp As Boolean
	Public encoursmt As Boolean
	
	Private nbancienneliste As Integer
	''' <summary>
	''' Nothing until ReDim; the count fields are separate, so the language does not keep them in
	''' step with the array lengths.
	''' </summary>
	Private ancienneliste() As String
	Private nbnouvelleliste As Integer
	Private nouvelleliste() As String
	
	
	Public wprestasaisie As String
	Public wdatesaisie As String
	Public UtiliseAdrText As Label
	Public UtiliseAttentatText As Label
	''' <summary>
	''' Object elements; with Option Strict Off they can be used late-bound.
	''' </summary>
	Public tableaucp() As Object
	''' <summary>
	''' Short, so values above 32767 overflow.
	''' </summary>
	Public nbligtot As Short
	''' <summary>
	''' Matches Keys.Delete, so it can be compared with KeyCode or KeyValue.
	''' </summary>
	Public Const KEY_DELETE As Integer = 46
	Public chgfds As Boolean
	Public bloqueTPComp As Boolean
	
	''' <summary>
	''' These private flags start as False.
	''' </summary>
	Private enTrainDePoserQuestionALD As Boolean
	Private enLostFocus As Boolean
	Private enSaisieActe As Boolean
	Public fListeActes As ListeActes
End Class
