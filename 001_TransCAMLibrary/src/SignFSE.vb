<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Every control field below stays Nothing until InitializeComponent runs, so nothing may use
    ''' them before this constructor has made that call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed parts are released only on an explicit Dispose. A call from the finalizer passes
        ' False and must not touch other objects that may already have been finalized.
        If Disposing Then
            ' components stays Nothing if InitializeComponent never created the container, so it
            ' is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether Disposing is True or False, so the form's own resources are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 is not declared WithEvents, so no Handles clause can attach to its events; a
    ''' handler would need AddHandler.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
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
#End Region

    Friend WithEvents Tabstrip1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListeFS As Fisigrille.Fisigrille

    Friend WithEvents ContextMenugrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

	Private pasactualites As Boolean
    '+++ HISTORIQUE
    '   5.0.11.1  26/01/2019  Dim menu contextuel Grille
    '   5.0.12.0  16/10/2019  Correction regioin Actualites, PB avec actualites au démarage quand lancement ds FSE en auto pendant 'Bienvenue ds l'assistant TLV Expert' (affichage TLV expert directement)
    '   5.0.12.2  09/12/2019  Correction régression précédente : actualités apparaissent au lancement de sign (après détail sign sélectionnée)

    Private bSelectChange As Short
    Private lDefaultPrat As Integer
    Private iDefaultButton As Short

    ''' <summary>
    ''' Like the other Boolean fields here, this starts as False until something sets it.
    ''' </summary>
    Private LoadOK As Boolean
    Private iSelectAuto As Short

    Private bTabChanged As Boolean
    Private pdt_sauve As Boolean
    Private tla_sauve As Boolean

    ' 05/03/2019
    Public ModeRechercheLot As Short ' 0 = Standard, 1 = Com, 6 = CCAM, 7 = Com+Ent, 8= Com+Sign

    ' Passage de TAB à TAB ==> clic sur Tab => Choix
    Private pdt_premiereinitok As Boolean
    Private tla_premiereinitok As Boolean

    ' Déclaration des constantes
    Private tabstrpt As Short ' Valeur du focus
End Class
