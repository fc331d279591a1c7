Partial Friend Class Formsoin
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		tpIMT = New System.Windows.Forms.ToolTip()
		UtiliseAdrText = New System.Windows.Forms.Label()
		UtiliseAttentatText = New System.Windows.Forms.Label()
		bloqueTPComp = False
		enTrainDePoserQuestionALD = False
		enLostFocus = False
		enSaisieActe = False
		fListeActes = Nothing
		'This call is required by the Windows Form Designer.
		' The boxes it checks raise their handlers, which recalculate no sheet before it is made.
		enInitialisation = True
		InitializeComponent()
		enInitialisation = False
		MdiParent = frmMain
        frmMain.Show()
    End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents _c_5 As System.Windows.Forms.TextBox
    Public WithEvents _de_0 As System.Windows.Forms.TextBox
    Public WithEvents _c_7 As System.Windows.Forms.TextBox
    Public WithEvents _c_8 As System.Windows.Forms.TextBox
    Public WithEvents _c_9 As System.Windows.Forms.TextBox
    Public WithEvents _c_10 As System.Windows.Forms.TextBox
    Public WithEvents _c_19 As System.Windows.Forms.TextBox
    Public WithEvents _c_20 As System.Windows.Forms.TextBox
    Public WithEvents _c_21 As System.Windows.Forms.TextBox
    Public WithEvents _c_22 As System.Windows.Forms.TextBox
    Public WithEvents Combobanque As System.Windows.Forms.ComboBox
    Public WithEvents Montantregle As System.Windows.Forms.TextBox
    Public WithEvents Comboreglement As System.Windows.Forms.ComboBox
    Public WithEvents Combotiers As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents CheckAg2035 As System.Windows.Forms.CheckBox
    Public WithEvents datenc As System.Windows.Forms.TextBox
    Public WithEvents lblHP As System.Windows.Forms.Label
    Public WithEvents Labreg3 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Labeleuro As System.Windows.Forms.Label
    Public WithEvents Frame8 As System.Windows.Forms.Panel
    Public WithEvents _Label6_4 As System.Windows.Forms.Label
    Public WithEvents _Label6_3 As System.Windows.Forms.Label
    Public WithEvents _Label6_5 As System.Windows.Forms.Label
    Public WithEvents _Label6_7 As System.Windows.Forms.Label
    Public WithEvents _Label6_6 As System.Windows.Forms.Label
    Public WithEvents _Label6_2 As System.Windows.Forms.Label
    Public WithEvents _Label6_0 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents _Label6_8 As System.Windows.Forms.Label
    Public WithEvents tierspay As System.Windows.Forms.Label
    Public WithEvents mtpaye As System.Windows.Forms.Label
    Public WithEvents _Label6_1 As System.Windows.Forms.Label
    Public WithEvents _Label7_9 As System.Windows.Forms.Label
    Public WithEvents _Label7_8 As System.Windows.Forms.Label
    Public WithEvents _Label7_7 As System.Windows.Forms.Label
    Public WithEvents Panelpai0 As System.Windows.Forms.Panel
    Public WithEvents _datact_0 As System.Windows.Forms.TextBox
    Public WithEvents _sigpres_0 As System.Windows.Forms.TextBox
    Public WithEvents _prescs_0 As System.Windows.Forms.TextBox
    Public WithEvents _ordo_0 As System.Windows.Forms.TextBox
    Public WithEvents _BTA_0 As System.Windows.Forms.Button
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents _Labpres_5 As System.Windows.Forms.Label
    Public WithEvents _Labpres_0 As System.Windows.Forms.Label
    Public WithEvents _Labpres_1 As System.Windows.Forms.Label
    Public WithEvents _Labpres_2 As System.Windows.Forms.Label
    Public WithEvents _Labpres_3 As System.Windows.Forms.Label
    Public WithEvents _Labpres_4 As System.Windows.Forms.Label
    Public WithEvents SSPanel15 As System.Windows.Forms.Panel
    Public WithEvents Checkpasmt As System.Windows.Forms.CheckBox
    Public WithEvents Checkjemt As System.Windows.Forms.CheckBox
    Public WithEvents listmt As System.Windows.Forms.ComboBox
    Public WithEvents Checkdeclmt As System.Windows.Forms.CheckBox
    Public WithEvents nomorientebis As System.Windows.Forms.TextBox
    Public WithEvents nomoriente As System.Windows.Forms.ComboBox
    Public WithEvents prenomoriente As System.Windows.Forms.TextBox
    Public WithEvents titreparcours As System.Windows.Forms.Label
    Public WithEvents labparsoin As System.Windows.Forms.Label
    Public WithEvents Labnommed As System.Windows.Forms.Label
#End Region 
End Class
