' Declares the controls and the per-instance state of the frmdetailCCAM form as one part of a
' partial class, with no methods in this part. Controls are held as WithEvents fields so that
' handlers can bind to them with Handles clauses. Groups of indexed labels and buttons are also
' reachable through VB6 compatibility arrays or a generic list. Constants fix sizes and display
' values, and the Variables region holds counters, flags and the current selection, which live as
' long as each form instance. Option Strict Off allows late binding and implicit narrowing
' conversions anywhere in the class.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Container the Windows Forms designer uses for non-visual components; it stays Nothing until
    ''' it is created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Public rather than Friend, so any code that reaches the form can set tooltip text on its
    ''' controls.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new control to one unhooks the old
    ''' control's Handles handlers and hooks the new one.
    ''' </summary>
    Friend WithEvents _rmo_0 As System.Windows.Forms.CheckBox
    Friend WithEvents _PlusNGAP_0 As System.Windows.Forms.Button
    Friend WithEvents _denombrement_0 As System.Windows.Forms.TextBox
    Friend WithEvents _plusngapb_0 As System.Windows.Forms.Button
    Friend WithEvents _epdate_0 As System.Windows.Forms.TextBox
    Friend WithEvents _ep_0 As System.Windows.Forms.TextBox
    Friend WithEvents _nomenc_0 As System.Windows.Forms.TextBox
    Friend WithEvents _presta_0 As System.Windows.Forms.TextBox
    Friend WithEvents _quantite_0 As System.Windows.Forms.TextBox
    Friend WithEvents _coefficient_0 As System.Windows.Forms.TextBox
    Friend WithEvents _montant_0 As System.Windows.Forms.TextBox
    Friend WithEvents _baseremb_0 As System.Windows.Forms.TextBox
    Friend WithEvents _tauxremb_0 As System.Windows.Forms.TextBox
    Friend WithEvents _comp_0 As System.Windows.Forms.TextBox
    Friend WithEvents _qd_0 As System.Windows.Forms.TextBox
    Friend WithEvents _just_0 As System.Windows.Forms.TextBox
    Friend WithEvents _Label1_0 As System.Windows.Forms.Label
    Friend WithEvents _Label1_1 As System.Windows.Forms.Label
    Friend WithEvents _Label1_2 As System.Windows.Forms.Label
    Friend WithEvents _Label1_3 As System.Windows.Forms.Label
    Friend WithEvents _Label1_4 As System.Windows.Forms.Label
    Friend WithEvents _Label1_5 As System.Windows.Forms.Label
    Friend WithEvents _Label1_6 As System.Windows.Forms.Label
    Friend WithEvents _Label1_7 As System.Windows.Forms.Label
    Friend WithEvents _Label1_8 As System.Windows.Forms.Label
    Friend WithEvents _Label1_9 As System.Windows.Forms.Label
    Friend WithEvents _Label1_11 As System.Windows.Forms.Label
    Friend WithEvents _Label1_12 As System.Windows.Forms.Label
    Friend WithEvents _Label1_13 As System.Windows.Forms.Label
    Friend WithEvents _PlusCCAM_0 As System.Windows.Forms.Button
    Friend WithEvents _puccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents btnRecopAssoc As System.Windows.Forms.Button
    Friend WithEvents _caccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _crccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _qdccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _tauxrccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _brccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _epdateccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _epccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _mtccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _just1_0 As System.Windows.Forms.TextBox
    Friend WithEvents _mod4_0 As System.Windows.Forms.TextBox
    Friend WithEvents _mod3_0 As System.Windows.Forms.TextBox
    Friend WithEvents _mod2_0 As System.Windows.Forms.TextBox
    Friend WithEvents _mod1_0 As System.Windows.Forms.TextBox
    Friend WithEvents _dentccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _ph_0 As System.Windows.Forms.TextBox
    Friend WithEvents _act_0 As System.Windows.Forms.TextBox
    Friend WithEvents _ccam_0 As System.Windows.Forms.TextBox
    Friend WithEvents _LabelCCAM_15 As System.Windows.Forms.Label
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents _listeOptions_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A plain generic list has no events of its own, so WithEvents only wraps the field; the list
    ''' must be created and filled before it is indexed.
    ''' </summary>
    Friend WithEvents Label1 As System.Collections.Generic.List(Of System.Windows.Forms.Label)
    ''' <summary>
    ''' VB6 compatibility arrays let a group of labels or buttons be reached by index and share one
    ''' set of event handlers.
    ''' </summary>
    Friend WithEvents LabelCCAM As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Friend WithEvents PlusCCAM As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Friend WithEvents Listrech As Fisigrille.Fisigrille
    Friend WithEvents ContextMenuActe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuActe_Ajouterfacture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuActe_Affichagedetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuActe_Ajouterperso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuActe_Modifiermontant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuActe_Prixreferentiel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuActe_Supprimerperso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuActe_Supprimerfreq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuCCAM As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuCCAM_SupprimerActe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuCCAM_AffichageDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bt_details As System.Windows.Forms.Button
#End Region

#Region "Constante"
    ''' <summary>
    ''' Short is wide enough for each of these sizes, since all are below its 32767 limit.
    ''' </summary>
    Private Const MIN_WIDTH As Short = 9600
    Private Const MIN_HEIGHT As Short = 6500
    Private Const MIN_HEIGHT_EXECUTANT As Short = 665
    Private Const MIN_HEIGHT_RECHCCAM As Short = 1770
    Private Const MIN_HEIGHT_NGAP As Short = 1582
    Private Const MIN_HEIGHT_CCAM As Short = 1582
    Private Const MIN_HEIGHT_INFOS As Short = 700

    Private Const LIB_AJOUT As String = "(Ajout)"
    Private Const PLUS As Short = 43
    Private Const SUPPR As Short = 46

    ''' <summary>
    ''' Packed colour values kept as Integer, not as System.Drawing.Color.
    ''' </summary>
    Private Const ROUGECLAIR As Integer = &HC0C0FF

    Private Const VERTCLAIR As Integer = &HC0FFC0

    ''' <summary>
    ''' Starts at 0 until code assigns it.
    ''' </summary>
    Private min_lettres_rech_acte As Short
    Private cadreRechercheCCAM As Short

    '16/05/2012 ajout d'intégration des actes
    Private Defaut_Activite As String
    Private Defaut_Phase As String

#End Region

#Region "Variables"
    ''' <summary>
    ''' Starts at 0 for each new form instance.
    ''' </summary>
    Private nbre_lignes As Integer

    Private specia As String

    Private lastkeycode As String


    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or ReDim'd, and
    ''' indexing it before then throws.
    ''' </summary>
    Private tt_tab() As String
    Private ActeCourantPourMenu As String
    Private IndexWorkActeCourantPourMenu As Integer

    ''' <summary>
    ''' Holds a reference to one of the form's text boxes; it is Nothing until assigned, so readers
    ''' must check it first.
    ''' </summary>
    Private ControleCourantPourListe As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Public so other code in the assembly can read and set this flag; like every Boolean field
    ''' here it starts False.
    ''' </summary>
    Public encourschargementliste As Boolean

    Private donneeAM As String 'TLSV4

    ''' <summary>
    ''' Public and starting at 0, so a caller that never sets it reads 0.
    ''' </summary>
    Public indexWork As Integer

    Public enChargementDetCCAM As Boolean
    Public indexAjoutCCAM As Integer

    ''' <summary>
    ''' Private flags that start False and are visible only inside this class.
    ''' </summary>
    Private Affichage_STOP As Boolean
    Private Affichage_EC As Boolean

    'rectification CCAM bug 756
    Public bExecutant As Boolean
    Public bNGAP As Boolean
    Public bCCAM As Boolean

    ''' <summary>
    ''' Paired with nbMaxLignesSaisieNGAP and nbMaxLignesSaisieCCAM below; no declaration links a
    ''' count to its maximum, so any bound between them holds only if the code that changes them
    ''' keeps it.
    ''' </summary>
    Public nbLignesSaisieNGAP As Integer
    Public nbLignesSaisieCCAM As Integer

    Public nbMaxLignesSaisieNGAP As Integer
    Public nbMaxLignesSaisieCCAM As Integer

    Public indaffdetail As Short 'dim objet formulaire

    ''' <summary>
    ''' Short fields limit these values to the range -32768 to 32767.
    ''' </summary>
    Public detpremlig As Short
    Public nbprvis As Short

    ''' <summary>
    ''' Also Short and Public, so assignments from an Integer value narrow implicitly under Option
    ''' Strict Off and overflow if the value falls outside the Short range.
    ''' </summary>
    Public detligec As Short
    Public inddetail As Short
#End Region

End Class
