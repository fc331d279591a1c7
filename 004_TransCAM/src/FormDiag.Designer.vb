<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDiag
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _btnTest_3 As System.Windows.Forms.Button
	Public WithEvents _rouge_3 As System.Windows.Forms.Button
	Public WithEvents _orange_3 As System.Windows.Forms.Button
	Public WithEvents _vert_3 As System.Windows.Forms.Button
	Public WithEvents _vert_2 As System.Windows.Forms.Button
	Public WithEvents _orange_2 As System.Windows.Forms.Button
	Public WithEvents _rouge_2 As System.Windows.Forms.Button
	Public WithEvents _btnTest_2 As System.Windows.Forms.Button
	Public WithEvents _btnTest_1 As System.Windows.Forms.Button
	Public WithEvents _rouge_1 As System.Windows.Forms.Button
	Public WithEvents _orange_1 As System.Windows.Forms.Button
	Public WithEvents _vert_1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents btnTestAll As System.Windows.Forms.Button
	Public WithEvents _vert_0 As System.Windows.Forms.Button
	Public WithEvents _orange_0 As System.Windows.Forms.Button
	Public WithEvents _rouge_0 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents _btnTest_0 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public WithEvents btnTest As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents orange As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents rouge As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents vert As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDiag))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._btnTest_3 = New System.Windows.Forms.Button()
        Me._rouge_3 = New System.Windows.Forms.Button()
        Me._orange_3 = New System.Windows.Forms.Button()
        Me._vert_3 = New System.Windows.Forms.Button()
        Me._vert_2 = New System.Windows.Forms.Button()
        Me._orange_2 = New System.Windows.Forms.Button()
        Me._rouge_2 = New System.Windows.Forms.Button()
        Me._btnTest_2 = New System.Windows.Forms.Button()
        Me._btnTest_1 = New System.Windows.Forms.Button()
        Me._rouge_1 = New System.Windows.Forms.Button()
        Me._orange_1 = New System.Windows.Forms.Button()
        Me._vert_1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.btnTestAll = New System.Windows.Forms.Button()
        Me._vert_0 = New System.Windows.Forms.Button()
        Me._orange_0 = New System.Windows.Forms.Button()
        Me._rouge_0 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me._btnTest_0 = New System.Windows.Forms.Button()
        Me.btnTest = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.orange = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.rouge = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.vert = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.btnTest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.orange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rouge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.vert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_btnTest_3
        '
        Me._btnTest_3.BackColor = System.Drawing.SystemColors.Control
        Me._btnTest_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnTest_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTest.SetIndex(Me._btnTest_3, CType(3, Short))
        Me._btnTest_3.Location = New System.Drawing.Point(57, 112)
        Me._btnTest_3.Name = "_btnTest_3"
        Me._btnTest_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnTest_3.Size = New System.Drawing.Size(355, 25)
        Me._btnTest_3.TabIndex = 4
        Me._btnTest_3.Text = "Tester le système de fichiers"
        Me._btnTest_3.UseVisualStyleBackColor = True
        '
        '_rouge_3
        '
        Me._rouge_3.BackColor = System.Drawing.Color.White
        Me._rouge_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._rouge_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._rouge_3.Image = CType(resources.GetObject("_rouge_3.Image"), System.Drawing.Image)
        Me.rouge.SetIndex(Me._rouge_3, CType(3, Short))
        Me._rouge_3.Location = New System.Drawing.Point(16, 112)
        Me._rouge_3.Name = "_rouge_3"
        Me._rouge_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._rouge_3.Size = New System.Drawing.Size(25, 25)
        Me._rouge_3.TabIndex = 18
        Me._rouge_3.TabStop = False
        Me._rouge_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._rouge_3.UseVisualStyleBackColor = False
        '
        '_orange_3
        '
        Me._orange_3.BackColor = System.Drawing.Color.White
        Me._orange_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._orange_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._orange_3.Image = CType(resources.GetObject("_orange_3.Image"), System.Drawing.Image)
        Me.orange.SetIndex(Me._orange_3, CType(3, Short))
        Me._orange_3.Location = New System.Drawing.Point(17, 113)
        Me._orange_3.Name = "_orange_3"
        Me._orange_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._orange_3.Size = New System.Drawing.Size(25, 25)
        Me._orange_3.TabIndex = 17
        Me._orange_3.TabStop = False
        Me._orange_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._orange_3.UseVisualStyleBackColor = False
        '
        '_vert_3
        '
        Me._vert_3.BackColor = System.Drawing.Color.White
        Me._vert_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._vert_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._vert_3.Image = CType(resources.GetObject("_vert_3.Image"), System.Drawing.Image)
        Me.vert.SetIndex(Me._vert_3, CType(3, Short))
        Me._vert_3.Location = New System.Drawing.Point(16, 112)
        Me._vert_3.Name = "_vert_3"
        Me._vert_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._vert_3.Size = New System.Drawing.Size(25, 25)
        Me._vert_3.TabIndex = 16
        Me._vert_3.TabStop = False
        Me._vert_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._vert_3.UseVisualStyleBackColor = False
        '
        '_vert_2
        '
        Me._vert_2.BackColor = System.Drawing.Color.White
        Me._vert_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._vert_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._vert_2.Image = CType(resources.GetObject("_vert_2.Image"), System.Drawing.Image)
        Me.vert.SetIndex(Me._vert_2, CType(2, Short))
        Me._vert_2.Location = New System.Drawing.Point(16, 80)
        Me._vert_2.Name = "_vert_2"
        Me._vert_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._vert_2.Size = New System.Drawing.Size(25, 25)
        Me._vert_2.TabIndex = 15
        Me._vert_2.TabStop = False
        Me._vert_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._vert_2.UseVisualStyleBackColor = False
        '
        '_orange_2
        '
        Me._orange_2.BackColor = System.Drawing.Color.White
        Me._orange_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._orange_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._orange_2.Image = CType(resources.GetObject("_orange_2.Image"), System.Drawing.Image)
        Me.orange.SetIndex(Me._orange_2, CType(2, Short))
        Me._orange_2.Location = New System.Drawing.Point(17, 81)
        Me._orange_2.Name = "_orange_2"
        Me._orange_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._orange_2.Size = New System.Drawing.Size(25, 25)
        Me._orange_2.TabIndex = 14
        Me._orange_2.TabStop = False
        Me._orange_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._orange_2.UseVisualStyleBackColor = False
        '
        '_rouge_2
        '
        Me._rouge_2.BackColor = System.Drawing.Color.White
        Me._rouge_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._rouge_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._rouge_2.Image = CType(resources.GetObject("_rouge_2.Image"), System.Drawing.Image)
        Me.rouge.SetIndex(Me._rouge_2, CType(2, Short))
        Me._rouge_2.Location = New System.Drawing.Point(16, 80)
        Me._rouge_2.Name = "_rouge_2"
        Me._rouge_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._rouge_2.Size = New System.Drawing.Size(25, 25)
        Me._rouge_2.TabIndex = 13
        Me._rouge_2.TabStop = False
        Me._rouge_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._rouge_2.UseVisualStyleBackColor = False
        '
        '_btnTest_2
        '
        Me._btnTest_2.BackColor = System.Drawing.SystemColors.Control
        Me._btnTest_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnTest_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTest.SetIndex(Me._btnTest_2, CType(2, Short))
        Me._btnTest_2.Location = New System.Drawing.Point(57, 80)
        Me._btnTest_2.Name = "_btnTest_2"
        Me._btnTest_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnTest_2.Size = New System.Drawing.Size(355, 25)
        Me._btnTest_2.TabIndex = 3
        Me._btnTest_2.Text = "Tester le lecteur SESAM-Vitale"
        Me._btnTest_2.UseVisualStyleBackColor = True
        '
        '_btnTest_1
        '
        Me._btnTest_1.BackColor = System.Drawing.SystemColors.Control
        Me._btnTest_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnTest_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTest.SetIndex(Me._btnTest_1, CType(1, Short))
        Me._btnTest_1.Location = New System.Drawing.Point(57, 49)
        Me._btnTest_1.Name = "_btnTest_1"
        Me._btnTest_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnTest_1.Size = New System.Drawing.Size(355, 25)
        Me._btnTest_1.TabIndex = 2
        Me._btnTest_1.Text = "Tester le serveur d'envoi des fichiers (SMTP)"
        Me._btnTest_1.UseVisualStyleBackColor = True
        '
        '_rouge_1
        '
        Me._rouge_1.BackColor = System.Drawing.Color.White
        Me._rouge_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._rouge_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._rouge_1.Image = CType(resources.GetObject("_rouge_1.Image"), System.Drawing.Image)
        Me.rouge.SetIndex(Me._rouge_1, CType(1, Short))
        Me._rouge_1.Location = New System.Drawing.Point(16, 48)
        Me._rouge_1.Name = "_rouge_1"
        Me._rouge_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._rouge_1.Size = New System.Drawing.Size(25, 25)
        Me._rouge_1.TabIndex = 12
        Me._rouge_1.TabStop = False
        Me._rouge_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._rouge_1.UseVisualStyleBackColor = False
        '
        '_orange_1
        '
        Me._orange_1.BackColor = System.Drawing.Color.White
        Me._orange_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._orange_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._orange_1.Image = CType(resources.GetObject("_orange_1.Image"), System.Drawing.Image)
        Me.orange.SetIndex(Me._orange_1, CType(1, Short))
        Me._orange_1.Location = New System.Drawing.Point(17, 49)
        Me._orange_1.Name = "_orange_1"
        Me._orange_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._orange_1.Size = New System.Drawing.Size(25, 25)
        Me._orange_1.TabIndex = 11
        Me._orange_1.TabStop = False
        Me._orange_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._orange_1.UseVisualStyleBackColor = False
        '
        '_vert_1
        '
        Me._vert_1.BackColor = System.Drawing.Color.White
        Me._vert_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._vert_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._vert_1.Image = CType(resources.GetObject("_vert_1.Image"), System.Drawing.Image)
        Me.vert.SetIndex(Me._vert_1, CType(1, Short))
        Me._vert_1.Location = New System.Drawing.Point(16, 48)
        Me._vert_1.Name = "_vert_1"
        Me._vert_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._vert_1.Size = New System.Drawing.Size(25, 25)
        Me._vert_1.TabIndex = 10
        Me._vert_1.TabStop = False
        Me._vert_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._vert_1.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(115, 156)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(298, 35)
        Me.Command2.TabIndex = 5
        Me.Command2.Text = "Générer un Dossier pour le Support Technique DALNERIA"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'btnTestAll
        '
        Me.btnTestAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnTestAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnTestAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTestAll.Location = New System.Drawing.Point(16, 156)
        Me.btnTestAll.Name = "btnTestAll"
        Me.btnTestAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnTestAll.Size = New System.Drawing.Size(93, 35)
        Me.btnTestAll.TabIndex = 0
        Me.btnTestAll.Text = "Test complet"
        Me.btnTestAll.UseVisualStyleBackColor = True
        '
        '_vert_0
        '
        Me._vert_0.BackColor = System.Drawing.Color.White
        Me._vert_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._vert_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._vert_0.Image = CType(resources.GetObject("_vert_0.Image"), System.Drawing.Image)
        Me.vert.SetIndex(Me._vert_0, CType(0, Short))
        Me._vert_0.Location = New System.Drawing.Point(16, 16)
        Me._vert_0.Name = "_vert_0"
        Me._vert_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._vert_0.Size = New System.Drawing.Size(25, 25)
        Me._vert_0.TabIndex = 9
        Me._vert_0.TabStop = False
        Me._vert_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._vert_0.UseVisualStyleBackColor = False
        '
        '_orange_0
        '
        Me._orange_0.BackColor = System.Drawing.Color.White
        Me._orange_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._orange_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._orange_0.Image = CType(resources.GetObject("_orange_0.Image"), System.Drawing.Image)
        Me.orange.SetIndex(Me._orange_0, CType(0, Short))
        Me._orange_0.Location = New System.Drawing.Point(17, 17)
        Me._orange_0.Name = "_orange_0"
        Me._orange_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._orange_0.Size = New System.Drawing.Size(25, 25)
        Me._orange_0.TabIndex = 8
        Me._orange_0.TabStop = False
        Me._orange_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._orange_0.UseVisualStyleBackColor = False
        '
        '_rouge_0
        '
        Me._rouge_0.BackColor = System.Drawing.Color.White
        Me._rouge_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._rouge_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._rouge_0.Image = CType(resources.GetObject("_rouge_0.Image"), System.Drawing.Image)
        Me.rouge.SetIndex(Me._rouge_0, CType(0, Short))
        Me._rouge_0.Location = New System.Drawing.Point(16, 16)
        Me._rouge_0.Name = "_rouge_0"
        Me._rouge_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._rouge_0.Size = New System.Drawing.Size(25, 25)
        Me._rouge_0.TabIndex = 7
        Me._rouge_0.TabStop = False
        Me._rouge_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._rouge_0.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(322, 270)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(91, 25)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "&Fermer"
        Me.Command1.UseVisualStyleBackColor = True
        '
        '_btnTest_0
        '
        Me._btnTest_0.BackColor = System.Drawing.SystemColors.Control
        Me._btnTest_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnTest_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTest.SetIndex(Me._btnTest_0, CType(0, Short))
        Me._btnTest_0.Location = New System.Drawing.Point(57, 16)
        Me._btnTest_0.Name = "_btnTest_0"
        Me._btnTest_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnTest_0.Size = New System.Drawing.Size(355, 25)
        Me._btnTest_0.TabIndex = 1
        Me._btnTest_0.Text = "Tester la Boite aux lettres de réception des fichiers (POP3)"
        Me._btnTest_0.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(18, 199)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(393, 43)
        Me.Label1.TabIndex = 19
        '
        'FormDiag
        '
        Me.AcceptButton = Me.btnTestAll
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(423, 307)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._btnTest_3)
        Me.Controls.Add(Me._rouge_3)
        Me.Controls.Add(Me._orange_3)
        Me.Controls.Add(Me._vert_3)
        Me.Controls.Add(Me._vert_2)
        Me.Controls.Add(Me._orange_2)
        Me.Controls.Add(Me._rouge_2)
        Me.Controls.Add(Me._btnTest_2)
        Me.Controls.Add(Me._btnTest_1)
        Me.Controls.Add(Me._rouge_1)
        Me.Controls.Add(Me._orange_1)
        Me.Controls.Add(Me._vert_1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.btnTestAll)
        Me.Controls.Add(Me._vert_0)
        Me.Controls.Add(Me._orange_0)
        Me.Controls.Add(Me._rouge_0)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me._btnTest_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 101)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDiag"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Outil de diagnostic"
        CType(Me.btnTest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.orange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rouge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.vert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region 
End Class
