<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class choixbenvit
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
	Public adrErreurToolTip As System.Windows.Forms.ToolTip
	Public WithEvents Listebenef As System.Windows.Forms.ListBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents LabCMU As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Text3 As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Text4 As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Text5 As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Text6 As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Text7 As System.Windows.Forms.TextBox
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Text10 As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Text8 As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Text9 As System.Windows.Forms.TextBox
	Public WithEvents Label_ADR As System.Windows.Forms.Label
	Public WithEvents PictureBox_ADR As System.Windows.Forms.PictureBox
	Public WithEvents ProgressADR As System.Windows.Forms.ProgressBar
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.adrErreurToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Listebenef = New System.Windows.Forms.ListBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.LabCMU = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Text5 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Text6 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text7 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Text10 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Text8 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Text9 = New System.Windows.Forms.TextBox()
        Me.Label_ADR = New System.Windows.Forms.Label()
        Me.PictureBox_ADR = New System.Windows.Forms.PictureBox()
        Me.ProgressADR = New System.Windows.Forms.ProgressBar()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Listebenef
        '
        Me.Listebenef.Location = New System.Drawing.Point(12, 12)
        Me.Listebenef.Name = "Listebenef"
        Me.Listebenef.Size = New System.Drawing.Size(496, 150)
        Me.Listebenef.TabIndex = 0
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.LabCMU)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.Text1)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Text2)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Text3)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.Controls.Add(Me.Text4)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.Text5)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me.Text6)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.Controls.Add(Me.Text7)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Text10)
        Me.Frame2.Controls.Add(Me.Label8)
        Me.Frame2.Controls.Add(Me.Text8)
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Controls.Add(Me.Text9)
        Me.Frame2.Location = New System.Drawing.Point(12, 170)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(496, 180)
        Me.Frame2.TabIndex = 1
        Me.Frame2.Text = "Complémentaire"
        '
        'LabCMU
        '
        Me.LabCMU.Location = New System.Drawing.Point(10, 18)
        Me.LabCMU.Name = "LabCMU"
        Me.LabCMU.Size = New System.Drawing.Size(476, 16)
        Me.LabCMU.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "N° d'adhérent"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(125, 40)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(120, 20)
        Me.Text1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(255, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "N° de contrat"
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(370, 40)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(116, 20)
        Me.Text2.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Code routage"
        '
        'Text3
        '
        Me.Text3.Location = New System.Drawing.Point(125, 66)
        Me.Text3.Name = "Text3"
        Me.Text3.Size = New System.Drawing.Size(120, 20)
        Me.Text3.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(255, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Domaine"
        '
        'Text4
        '
        Me.Text4.Location = New System.Drawing.Point(370, 66)
        Me.Text4.Name = "Text4"
        Me.Text4.Size = New System.Drawing.Size(116, 20)
        Me.Text4.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Ind. de traitement"
        '
        'Text5
        '
        Me.Text5.Location = New System.Drawing.Point(125, 92)
        Me.Text5.Name = "Text5"
        Me.Text5.Size = New System.Drawing.Size(120, 20)
        Me.Text5.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(255, 94)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Hôte"
        '
        'Text6
        '
        Me.Text6.Location = New System.Drawing.Point(370, 92)
        Me.Text6.Name = "Text6"
        Me.Text6.Size = New System.Drawing.Size(116, 20)
        Me.Text6.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(110, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Ident. assuré AMC"
        '
        'Text7
        '
        Me.Text7.Location = New System.Drawing.Point(125, 118)
        Me.Text7.Name = "Text7"
        Me.Text7.Size = New System.Drawing.Size(120, 20)
        Me.Text7.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(255, 120)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 16)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Aiguillage STS"
        '
        'Text10
        '
        Me.Text10.Location = New System.Drawing.Point(370, 118)
        Me.Text10.Name = "Text10"
        Me.Text10.Size = New System.Drawing.Size(116, 20)
        Me.Text10.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 146)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Début des droits"
        '
        'Text8
        '
        Me.Text8.Location = New System.Drawing.Point(125, 144)
        Me.Text8.Name = "Text8"
        Me.Text8.Size = New System.Drawing.Size(120, 20)
        Me.Text8.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(255, 146)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 16)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Fin des droits"
        '
        'Text9
        '
        Me.Text9.Location = New System.Drawing.Point(370, 144)
        Me.Text9.Name = "Text9"
        Me.Text9.Size = New System.Drawing.Size(116, 20)
        Me.Text9.TabIndex = 22
        '
        'Label_ADR
        '
        Me.Label_ADR.Location = New System.Drawing.Point(12, 360)
        Me.Label_ADR.Name = "Label_ADR"
        Me.Label_ADR.Size = New System.Drawing.Size(250, 16)
        Me.Label_ADR.TabIndex = 23
        Me.Label_ADR.Visible = False
        '
        'PictureBox_ADR
        '
        Me.PictureBox_ADR.Location = New System.Drawing.Point(268, 358)
        Me.PictureBox_ADR.Name = "PictureBox_ADR"
        Me.PictureBox_ADR.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox_ADR.TabIndex = 24
        Me.PictureBox_ADR.Visible = False
        '
        'ProgressADR
        '
        Me.ProgressADR.Location = New System.Drawing.Point(12, 360)
        Me.ProgressADR.Name = "ProgressADR"
        Me.ProgressADR.Size = New System.Drawing.Size(250, 16)
        Me.ProgressADR.TabIndex = 25
        Me.ProgressADR.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressADR.Visible = False
        '
        'Command4
        '
        Me.Command4.Location = New System.Drawing.Point(296, 365)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(50, 25)
        Me.Command4.TabIndex = 26
        Me.Command4.Text = "TP"
        Me.Command4.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(352, 365)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 27
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(433, 365)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'choixbenvit
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(520, 400)
        Me.Controls.Add(Me.Listebenef)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label_ADR)
        Me.Controls.Add(Me.PictureBox_ADR)
        Me.Controls.Add(Me.ProgressADR)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "choixbenvit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choix du bénéficiaire"
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
