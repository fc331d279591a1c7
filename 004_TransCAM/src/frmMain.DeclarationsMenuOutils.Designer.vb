Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents mnuMaint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep19 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mdecalage As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnutcini As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuccamreindex As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexpfact As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexpb2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnalyseMemoire As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuVerifTarifsPersos As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents spe As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDevEC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents testssv As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents instcnda As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents testtarifs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents generertest As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutils As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents enregtaille As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuReorgWindow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWinSepar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnureinitwin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnusitefisi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnunews As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents versiontc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents Timerconnexion As System.Windows.Forms.Timer
    Public WithEvents Timercps2 As System.Windows.Forms.Timer
    Public WithEvents Timxml As System.Windows.Forms.Timer
    Public WithEvents TimerSignalerRejets As System.Windows.Forms.Timer
    Public WithEvents TimerEnvoiAuto As System.Windows.Forms.Timer
    Public WithEvents timercps As System.Windows.Forms.Timer
    Public WithEvents timervitale As System.Windows.Forms.Timer
    Public WithEvents mnuFileMRU As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents nenuclpb As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
End Class
