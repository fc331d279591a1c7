Partial Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        encourschargementliste = False

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents RECH_mnuActe_AjouterFacture As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents RECH_mnuActe_AffichageDetail As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents RECH_mnuActe_AjouterPerso As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RECH_mnuActe_ModifierMontant As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RECH_mnuActe_PrixReferentiel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RECH_mnuActe_SupprimerPerso As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RECH_mnuActe_Supprimerfreq As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RECH_mnuActe As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CCAM_mnuActe_SupprimerActe As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CCAM_mnuActe_AffichageDetail As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CCAM_mnuActe As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents Textstruc As System.Windows.Forms.TextBox
    Public WithEvents TextRPPS As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frameexecutant As System.Windows.Forms.GroupBox
    Public WithEvents selCCAM As System.Windows.Forms.TextBox
    Public WithEvents _Optionrccam_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optionrccam_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Optionrccam_4 As System.Windows.Forms.RadioButton
    Public WithEvents Combmc As System.Windows.Forms.ComboBox
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents _Optionrccam_1 As System.Windows.Forms.RadioButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lselCCAM As System.Windows.Forms.Label
    Public WithEvents lcombomc As System.Windows.Forms.Label
    Public WithEvents FrameRechCCAM As System.Windows.Forms.GroupBox
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents ald As System.Windows.Forms.CheckBox
    Public WithEvents cprevc As System.Windows.Forms.TextBox
    Public WithEvents preventioncommune As System.Windows.Forms.CheckBox
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents IdFiliere As System.Windows.Forms.TextBox
    Public WithEvents NoFINESS As System.Windows.Forms.TextBox
    Public WithEvents _saisie_0 As System.Windows.Forms.TextBox
    Public WithEvents _datprest_0 As System.Windows.Forms.TextBox
    Public WithEvents radionbis As System.Windows.Forms.ComboBox
    Public WithEvents LabelIdFiliere As System.Windows.Forms.Label
    Public WithEvents labelNoFINESS As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents _Label1_15 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents FrameInfos As System.Windows.Forms.GroupBox
    Public WithEvents List1 As System.Windows.Forms.ListBox
    Public WithEvents List4 As System.Windows.Forms.ListBox
    Public WithEvents List3 As System.Windows.Forms.ListBox
    Public WithEvents List2 As System.Windows.Forms.ListBox
End Class
