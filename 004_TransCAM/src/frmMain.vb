' Declares the main form's components (common dialogs, toolbar, status strip, printing and help
' components, menu items), two public integers and a native WinHelp entry point; Option Strict Off
' lets this class use late binding and implicit narrowing conversions.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.ServiceModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These four fields are Public and not WithEvents, so no Handles clause can bind to their
    ''' events; any handler must be attached with AddHandler.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgCommonDialogOpen As System.Windows.Forms.OpenFileDialog
    Public dlgCommonDialogSave As System.Windows.Forms.SaveFileDialog
    Public dlgCommonDialogPrint As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause naming this field receive its events, and
    ''' rebinds them whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents SbStatusbar As System.Windows.Forms.StatusStrip
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    ''' <summary>
    ''' These two Integer fields are Public and start at 0 until some code assigns them.
    ''' </summary>
    Public hautmdi As Integer
    Public largmdi As Integer

    ''' <summary>
    ''' Each menu item below is Friend WithEvents, so its Click can be handled through a Handles
    ''' clause, and code in the same assembly can read or change it.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableauDeSuiviDesFacturationsEnTriersPayantsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableauDesVirementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TéléAssistanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MettreAJourTLAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MiseÀJourDesActesAu1erJuin2018ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjoutActesTéléconsultationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssistantDeMiseÀJourTransCAMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MajActesMayotteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssistance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestionDesPatientsClinadentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents entvitale_qr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemettreLesSaisiesEnregistréesAuTarifDeRéférenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RécupérerContexteAPCVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualiserLesARLSCORNonRapprochésToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripQrCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChargementTablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T4TerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T2SpécialitésActesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimplifierPrixPrestEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Binds the ANSI WinHelpA function of user32 under the name OSWinHelp. It is Private, so only
    ''' frmMain can call it. dwData is marshalled as an ANSI BSTR, and the native nonzero-on-success
    ''' result comes back as a Short.
    ''' </summary>
    Private Declare Function OSWinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As Integer, ByRef HelpFile As String, ByVal wCommand As Short, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef dwData As String) As Short
End Class
