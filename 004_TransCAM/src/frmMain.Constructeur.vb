' Sets up the main window form and later tears it down. The constructor runs the designer
' initialization once, and Dispose frees the component container before the base Form cleans up.
' The rest declares the form's controls: two tooltips, a menu item built with a fixed caption, and
' a long run of menu items and separators. Each menu field is WithEvents, so a Handles clause
' bound to it attaches whenever the field is assigned and moves to the new object when the field
' is reassigned.
Imports VB = Microsoft.VisualBasic
Imports StripeNet = Stripe
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library.Business_Objects.MessageReceipt
Imports TransCAM_Library.Business_Objects.Terminal
Imports TransXChange.Domain
Imports TransXChange.Infra
Imports Types.eLOGS_TXN


Imports LordeRia.TLSAL

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers like this run right after MyBase.New and before InitializeComponent, so
    ''' both tooltips exist before any designer code can use them.
    ''' </summary>
    Dim ToolTipAPCV As New ToolTip()
    Dim toolTipDegrade As New ToolTip
    ''' <summary>
    ''' Unlike the designer-style fields below, this item is built by its own initializer, so it
    ''' exists before InitializeComponent runs. The ampersand makes S its keyboard access key.
    ''' </summary>
    Private WithEvents MnuDepartScor As New ToolStripMenuItem("Corbeille Départ &Scor")

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' VB requires the base constructor call to be the first statement, and field initializers
        ' run only after it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Owned components are released only on an explicit Dispose (Disposing True). On the
        ' finalizer path, only the base cleanup below runs.
        If Disposing Then
            ' The check guards against the container never having been created, which would
            ' otherwise throw a NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases and runs last, so the base Form frees its own resources after the
        ' owned components are gone.
        MyBase.Dispose(Disposing)
    End Sub
    ''' <summary>
    ''' Public on a Friend class, so these fields can be reached from any code in the same assembly,
    ''' not from outside it.
    ''' </summary>
    Public WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents noufnoup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents patges As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents gprati As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents brouillon_lire As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents brouillon_enreg As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSaveAll As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileProperties As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFilePageSetup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFilePrintPreview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFileprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFileprintfac As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileSend As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar5 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The three items carry index suffixes 0 to 2 but are separate fields; nothing here groups
    ''' them into an array.
    ''' </summary>
    Public WithEvents _mnuFileMRU_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileMRU_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileMRU_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents printact As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents printassu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents printnou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnubid As System.Windows.Forms.ToolStripSeparator
    Public WithEvents enregfse As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents enregregseul As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A second indexed trio numbered 0 to 2, followed by separators and commands, all declared
    ''' ahead of mnuEdit.
    ''' </summary>
    Public WithEvents _nenuclpb_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _nenuclpb_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _nenuclpb_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnusepar887 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditPasteSpecial As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents recnow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents reclen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents recop200 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents premacte As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents deract As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The last group ends with a separator, and like the others it is declared here but not
    ''' assigned in this class part's shown members.
    ''' </summary>
    Public WithEvents mnuViewToolbar As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewStatusBar As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents entvitale As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents entcps As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewBar2 As System.Windows.Forms.ToolStripSeparator

End Class
