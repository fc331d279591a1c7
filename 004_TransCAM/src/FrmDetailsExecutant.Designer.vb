<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDetailsExecutant
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ExecutantCb As System.Windows.Forms.ComboBox
	Public WithEvents Label0 As System.Windows.Forms.Label
	Public WithEvents TextIdent As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents TextSpecialite As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents TextZone As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents TextCondition As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents TextConvention As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents TextRPPS As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents TextStructure As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents cmdOK As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ExecutantCb = New System.Windows.Forms.ComboBox()
		Me.Label0 = New System.Windows.Forms.Label()
		Me.TextIdent = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.TextSpecialite = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.TextZone = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.TextCondition = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.TextConvention = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.TextRPPS = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.TextStructure = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.Label0.Location = New System.Drawing.Point(12, 15)
		Me.Label0.Size = New System.Drawing.Size(150, 20)
		Me.Label0.Text = "Exécutant"
		Me.ExecutantCb.Location = New System.Drawing.Point(168, 12)
		Me.ExecutantCb.Name = "ExecutantCb"
		Me.ExecutantCb.Size = New System.Drawing.Size(200, 20)
		Me.ExecutantCb.TabIndex = 0
		Me.Label1.Location = New System.Drawing.Point(12, 41)
		Me.Label1.Size = New System.Drawing.Size(150, 20)
		Me.Label1.Text = "Identifiant de facturation"
		Me.TextIdent.Location = New System.Drawing.Point(168, 38)
		Me.TextIdent.Name = "TextIdent"
		Me.TextIdent.Size = New System.Drawing.Size(200, 20)
		Me.TextIdent.TabIndex = 1
		Me.Label2.Location = New System.Drawing.Point(12, 67)
		Me.Label2.Size = New System.Drawing.Size(150, 20)
		Me.Label2.Text = "Spécialité"
		Me.TextSpecialite.Location = New System.Drawing.Point(168, 64)
		Me.TextSpecialite.Name = "TextSpecialite"
		Me.TextSpecialite.Size = New System.Drawing.Size(200, 20)
		Me.TextSpecialite.TabIndex = 2
		Me.Label3.Location = New System.Drawing.Point(12, 93)
		Me.Label3.Size = New System.Drawing.Size(150, 20)
		Me.Label3.Text = "Zone tarifaire"
		Me.TextZone.Location = New System.Drawing.Point(168, 90)
		Me.TextZone.Name = "TextZone"
		Me.TextZone.Size = New System.Drawing.Size(200, 20)
		Me.TextZone.TabIndex = 3
		Me.Label4.Location = New System.Drawing.Point(12, 119)
		Me.Label4.Size = New System.Drawing.Size(150, 20)
		Me.Label4.Text = "Condition d'exercice"
		Me.TextCondition.Location = New System.Drawing.Point(168, 116)
		Me.TextCondition.Name = "TextCondition"
		Me.TextCondition.Size = New System.Drawing.Size(200, 20)
		Me.TextCondition.TabIndex = 4
		Me.Label5.Location = New System.Drawing.Point(12, 145)
		Me.Label5.Size = New System.Drawing.Size(150, 20)
		Me.Label5.Text = "Code convention"
		Me.TextConvention.Location = New System.Drawing.Point(168, 142)
		Me.TextConvention.Name = "TextConvention"
		Me.TextConvention.Size = New System.Drawing.Size(200, 20)
		Me.TextConvention.TabIndex = 5
		Me.Label6.Location = New System.Drawing.Point(12, 171)
		Me.Label6.Size = New System.Drawing.Size(150, 20)
		Me.Label6.Text = "RPPS"
		Me.TextRPPS.Location = New System.Drawing.Point(168, 168)
		Me.TextRPPS.Name = "TextRPPS"
		Me.TextRPPS.Size = New System.Drawing.Size(200, 20)
		Me.TextRPPS.TabIndex = 6
		Me.Label7.Location = New System.Drawing.Point(12, 197)
		Me.Label7.Size = New System.Drawing.Size(150, 20)
		Me.Label7.Text = "Structure"
		Me.TextStructure.Location = New System.Drawing.Point(168, 194)
		Me.TextStructure.Name = "TextStructure"
		Me.TextStructure.Size = New System.Drawing.Size(200, 20)
		Me.TextStructure.TabIndex = 7
		Me.cmdOK.Location = New System.Drawing.Point(293, 220)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.TabIndex = 8
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(380, 257)
		Me.Controls.Add(Me.Label0)
		Me.Controls.Add(Me.ExecutantCb)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.TextIdent)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.TextSpecialite)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.TextZone)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.TextCondition)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.TextConvention)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.TextRPPS)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.TextStructure)
		Me.Controls.Add(Me.cmdOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmDetailsExecutant"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Détail de l'exécutant"
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
