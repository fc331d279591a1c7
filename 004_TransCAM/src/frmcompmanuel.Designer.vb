<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmcompmanuel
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
	Public WithEvents Tabstrip1 As System.Windows.Forms.TabControl
	Public WithEvents TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents TabPage2 As System.Windows.Forms.TabPage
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
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Text12 As System.Windows.Forms.TextBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Text13 As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Text8 As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Text9 As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Tabstrip1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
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
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Text12 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Text13 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Text8 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Text9 = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Tabstrip1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabstrip1
        '
        Me.Tabstrip1.Controls.Add(Me.TabPage1)
        Me.Tabstrip1.Controls.Add(Me.TabPage2)
        Me.Tabstrip1.Location = New System.Drawing.Point(8, 8)
        Me.Tabstrip1.Name = "Tabstrip1"
        Me.Tabstrip1.Size = New System.Drawing.Size(454, 280)
        Me.Tabstrip1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Text1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Text2)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Text3)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Text4)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Text5)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Text6)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Text7)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Text10)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Text12)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Text13)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(446, 254)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Contrat"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Text8)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Text9)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(446, 254)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Droits"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "N° d'adhérent"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(170, 10)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(150, 20)
        Me.Text1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "N° de contrat (AMC)"
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(170, 36)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(150, 20)
        Me.Text2.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Code routage"
        '
        'Text3
        '
        Me.Text3.Location = New System.Drawing.Point(170, 62)
        Me.Text3.Name = "Text3"
        Me.Text3.Size = New System.Drawing.Size(150, 20)
        Me.Text3.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Domaine"
        '
        'Text4
        '
        Me.Text4.Location = New System.Drawing.Point(170, 88)
        Me.Text4.Name = "Text4"
        Me.Text4.Size = New System.Drawing.Size(150, 20)
        Me.Text4.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Indicateur de traitement"
        '
        'Text5
        '
        Me.Text5.Location = New System.Drawing.Point(170, 114)
        Me.Text5.Name = "Text5"
        Me.Text5.Size = New System.Drawing.Size(150, 20)
        Me.Text5.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 142)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Hôte"
        '
        'Text6
        '
        Me.Text6.Location = New System.Drawing.Point(170, 140)
        Me.Text6.Name = "Text6"
        Me.Text6.Size = New System.Drawing.Size(150, 20)
        Me.Text6.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Identifiant assuré AMC"
        '
        'Text7
        '
        Me.Text7.Location = New System.Drawing.Point(170, 166)
        Me.Text7.Name = "Text7"
        Me.Text7.Size = New System.Drawing.Size(150, 20)
        Me.Text7.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 194)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(150, 16)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Aiguillage STS"
        '
        'Text10
        '
        Me.Text10.Location = New System.Drawing.Point(170, 192)
        Me.Text10.Name = "Text10"
        Me.Text10.Size = New System.Drawing.Size(150, 20)
        Me.Text10.TabIndex = 18
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(10, 220)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(150, 16)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "Type de convention"
        '
        'Text12
        '
        Me.Text12.Location = New System.Drawing.Point(170, 218)
        Me.Text12.Name = "Text12"
        Me.Text12.Size = New System.Drawing.Size(60, 20)
        Me.Text12.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(240, 220)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 16)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Critère secondaire"
        '
        'Text13
        '
        Me.Text13.Location = New System.Drawing.Point(345, 218)
        Me.Text13.Name = "Text13"
        Me.Text13.Size = New System.Drawing.Size(90, 20)
        Me.Text13.TabIndex = 22
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 16)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Début des droits"
        '
        'Text8
        '
        Me.Text8.Location = New System.Drawing.Point(170, 10)
        Me.Text8.Name = "Text8"
        Me.Text8.Size = New System.Drawing.Size(100, 20)
        Me.Text8.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(150, 16)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Fin des droits"
        '
        'Text9
        '
        Me.Text9.Location = New System.Drawing.Point(170, 36)
        Me.Text9.Name = "Text9"
        Me.Text9.Size = New System.Drawing.Size(100, 20)
        Me.Text9.TabIndex = 26
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(306, 296)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 27
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(387, 296)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmcompmanuel
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(470, 330)
        Me.Controls.Add(Me.Tabstrip1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmcompmanuel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Complémentaire"
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Tabstrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
