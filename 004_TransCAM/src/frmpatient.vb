' Declares a Windows Forms form for patient data: its text boxes, labels, buttons, group boxes,
' combo boxes, list box, panel, progress bar and tooltips, plus public fields that hold patient
' values, two sets of call parameters and a loading flag. The control fields are declared
' WithEvents, so methods can attach to their events through Handles clauses. Option Strict Off
' allows late binding and implicit narrowing conversions on these fields, while Option Explicit On
' still requires every variable to be declared.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports LordeRia.LectQrCode.AssertionAdmin
Imports LordeRia.LectQrCode
Imports LordeRia.AssertionAdmin.SoapClient
Imports LordeRia.FSE

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmpatient
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Holds the form's non-visual components; like every reference field here it stays Nothing
	''' until something assigns it.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Public on a Friend class still limits access to code inside the same assembly, so this is no
	''' wider than the Friend fields around it.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' None of the numbered text boxes is grouped in an array field, so code must reach each one by
	''' its own name.
	''' </summary>
	Friend WithEvents _Text_20 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_19 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_17 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_12 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_9 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_13 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_11 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_10 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_14 As System.Windows.Forms.TextBox
	Friend WithEvents _Label2_21 As System.Windows.Forms.Label
	Friend WithEvents _Label2_20 As System.Windows.Forms.Label
	Friend WithEvents _Label2_2 As System.Windows.Forms.Label
	Friend WithEvents _Label2_3 As System.Windows.Forms.Label
	Friend WithEvents _Label18_2 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents Label19 As System.Windows.Forms.Label
	Friend WithEvents _Label18_0 As System.Windows.Forms.Label
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents Command2 As System.Windows.Forms.Button
	Friend WithEvents btdefaut As System.Windows.Forms.Button
	Friend WithEvents Check2 As System.Windows.Forms.CheckBox
	Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
	Friend WithEvents _Text_27 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_26 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_22 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_21 As System.Windows.Forms.TextBox
	Friend WithEvents Text11 As System.Windows.Forms.TextBox
	Friend WithEvents Text10 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_4 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_5 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_7 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_6 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_3 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_2 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_0 As System.Windows.Forms.TextBox
	Friend WithEvents _Text_1 As System.Windows.Forms.TextBox
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents _Label2_0 As System.Windows.Forms.Label
	Friend WithEvents _Label2_22 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents lnom As System.Windows.Forms.Label
	Friend WithEvents lpnom As System.Windows.Forms.Label
	Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents cok As System.Windows.Forms.Button
	Friend WithEvents cann As System.Windows.Forms.Button
	Friend WithEvents critrech As System.Windows.Forms.TextBox
	Friend WithEvents Command1 As System.Windows.Forms.Button
	Friend WithEvents lispat As System.Windows.Forms.ListBox
	Friend WithEvents supprimer As System.Windows.Forms.Button
	Friend WithEvents nouveau As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents _Text1_19 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_18 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_17 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_16 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_15 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_14 As System.Windows.Forms.TextBox
	Friend WithEvents _Label2_19 As System.Windows.Forms.Label
	Friend WithEvents _Label2_18 As System.Windows.Forms.Label
	Friend WithEvents _Label2_17 As System.Windows.Forms.Label
	Friend WithEvents _Label2_16 As System.Windows.Forms.Label
	Friend WithEvents _Label2_15 As System.Windows.Forms.Label
	Friend WithEvents _Label2_14 As System.Windows.Forms.Label
	''' <summary>
	''' LabelArray from the VB6 compatibility library lets labels be reached by index; the
	''' _Label18_n and _Label2_n fields carry suffixes that match these two array names.
	''' </summary>
	Friend WithEvents Label18 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Friend WithEvents Label2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Friend WithEvents SSPanel1 As System.Windows.Forms.Panel
	Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
	Friend WithEvents ServiceADRLbl As System.Windows.Forms.Label
	Friend WithEvents ProgressADR As System.Windows.Forms.ProgressBar
	Friend WithEvents Button_ADR As System.Windows.Forms.Button
	Friend WithEvents Label_ADR As System.Windows.Forms.Label
	''' <summary>
	''' Declared WithEvents like the other controls, so a change of selection can drive a handler
	''' through a Handles clause.
	''' </summary>
	Friend WithEvents cbNirFictif As System.Windows.Forms.ComboBox
	Friend WithEvents ButtonAdr As System.Windows.Forms.Button
	''' <summary>
	''' Private and without WithEvents, so only this class can set its texts, and it raises no
	''' events to handlers.
	''' </summary>
	Private adrErreurToolTip As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' These four strings start as Nothing; in Visual Basic the = operator treats Nothing and "" as
    ''' equal, so comparing a current value with them gives True for an empty field even before any
    ''' value is stored.
    ''' </summary>
    Public nirOriginalPatient As String
    Public cleNirOriginalPatient As String
    Public caisseOriginalPatient As String
    Public dateNaissanceOriginalPatient As String

    'parametres d appel de service
    Public parametresAppelAdr As Structures_publiques_services.AppelTeleserviceStructure
    Public parametresAppelIMT As Structures_publiques_services.AppelTeleserviceStructure

    ''' <summary>
    ''' Stays Nothing until assigned, so any member access on it must first check that it has been
    ''' set.
    ''' </summary>
    Public infosPatient As LordeRia.LectQrCode.InfosCarteIdentiteClass

    ''' <summary>
    ''' Starts as False; being public, other code can read it to tell whether the form's fields are
    ''' being filled.
    ''' </summary>
    Public isLoadingPatientInfos As Boolean

End Class
