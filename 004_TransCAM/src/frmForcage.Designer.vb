<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmForcage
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
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents _listNF_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents listNF As System.Windows.Forms.ListView
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents _listF_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents listF As System.Windows.Forms.ListView
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmForcage))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.listNF = New System.Windows.Forms.ListView
		Me._listNF_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me.Command1 = New System.Windows.Forms.Button
		Me.listF = New System.Windows.Forms.ListView
		Me._listF_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Location = New System.Drawing.Point(329, 327)
		Me.Command4.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(215, 25)
		Me.Command4.TabIndex = 7
		Me.Command4.Text = "Cocher &Toutes les erreurs et fermer"
		Me.Command4.UseVisualStyleBackColor = True
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Location = New System.Drawing.Point(162, 327)
		Me.Command3.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(164, 25)
		Me.Command3.TabIndex = 6
		Me.Command3.Text = "&Décocher toutes les erreurs"
		Me.Command3.UseVisualStyleBackColor = True
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(4, 327)
		Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(155, 25)
		Me.Command2.TabIndex = 5
		Me.Command2.Text = "&Cocher toutes les erreurs"
		Me.Command2.UseVisualStyleBackColor = True
		'
		'listNF
		'
		Me.listNF.BackColor = System.Drawing.SystemColors.Window
		Me.listNF.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._listNF_ColumnHeader_1})
		Me.TableLayoutPanel1.SetColumnSpan(Me.listNF, 4)
		Me.listNF.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listNF.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listNF.GridLines = True
		Me.listNF.Location = New System.Drawing.Point(4, 44)
		Me.listNF.Margin = New System.Windows.Forms.Padding(0)
		Me.listNF.Name = "listNF"
		Me.listNF.Size = New System.Drawing.Size(623, 120)
		Me.listNF.TabIndex = 1
		Me.listNF.UseCompatibleStateImageBehavior = False
		Me.listNF.View = System.Windows.Forms.View.Details
		'
		'_listNF_ColumnHeader_1
		'
		Me._listNF_ColumnHeader_1.Text = "Libellé de l'erreur rencontrée"
		Me._listNF_ColumnHeader_1.Width = 156
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command1.Dock = System.Windows.Forms.DockStyle.Right
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(547, 327)
		Me.Command1.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(70, 25)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "Fermer"
		Me.Command1.UseVisualStyleBackColor = True
		'
		'listF
		'
		Me.listF.BackColor = System.Drawing.SystemColors.Window
		Me.listF.CheckBoxes = True
		Me.listF.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._listF_ColumnHeader_1})
		Me.TableLayoutPanel1.SetColumnSpan(Me.listF, 4)
		Me.listF.Dock = System.Windows.Forms.DockStyle.Fill
		Me.listF.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listF.GridLines = True
		Me.listF.Location = New System.Drawing.Point(4, 204)
		Me.listF.Margin = New System.Windows.Forms.Padding(0)
		Me.listF.Name = "listF"
		Me.listF.Size = New System.Drawing.Size(623, 120)
		Me.listF.TabIndex = 2
		Me.listF.UseCompatibleStateImageBehavior = False
		Me.listF.View = System.Windows.Forms.View.Details
		'
		'_listF_ColumnHeader_1
		'
		Me._listF_ColumnHeader_1.Text = "Libellé de l'erreur rencontrée"
		Me._listF_ColumnHeader_1.Width = 156
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TableLayoutPanel1.SetColumnSpan(Me.Label2, 4)
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(4, 164)
		Me.Label2.Margin = New System.Windows.Forms.Padding(0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(623, 40)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Text1 n qjfmlqjdfmlkqjdsfmlkjqsdmflkjsdmlfjqsdfqsdfqsdfqsdfiuj poqisfuiopqs udfmlkq" & _
			"jsdm flkjqsmdl fjqmlsdfj mlqskfdj mqlksjdfmlk jsdmflkjq smdlfkjq msldgjfmqslkfj " & _
			"mlsfjd mqlksj fdqsdfdsqf"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TableLayoutPanel1.SetColumnSpan(Me.Label1, 4)
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label1.ForeColor = System.Drawing.Color.Red
		Me.Label1.Location = New System.Drawing.Point(4, 4)
		Me.Label1.Margin = New System.Windows.Forms.Padding(0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(623, 40)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Text1 n qjfmlqjdfmlkqjdsfmlkjqsdmflkjsdmlfjqsdfqsdfqsdfqsdfiuj poqisfuiopqs udfmlkq" & _
			"jsdm flkjqsmdl fjqmlsdfj mlqskfdj mqlksjdfmlk jsdmflkjq smdlfkjq msldgjfmqslkfj " & _
			"mlsfjd mqlksj fdqsdfdsqf"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
		Me.TableLayoutPanel1.ColumnCount = 4
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 158.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 167.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 218.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Command1, 3, 4)
		Me.TableLayoutPanel1.Controls.Add(Me.Command4, 2, 4)
		Me.TableLayoutPanel1.Controls.Add(Me.listNF, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.Command3, 1, 4)
		Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.Command2, 0, 4)
		Me.TableLayoutPanel1.Controls.Add(Me.listF, 0, 3)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
		Me.TableLayoutPanel1.RowCount = 5
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(631, 356)
		Me.TableLayoutPanel1.TabIndex = 8
		'
		'frmForcage
		'
		Me.AcceptButton = Me.Command1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.CancelButton = Me.Command1
		Me.ClientSize = New System.Drawing.Size(631, 356)
		Me.ControlBox = False
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MinimumSize = New System.Drawing.Size(647, 372)
		Me.Name = "frmForcage"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Controle CCAM : Liste des erreurs rencontrées"
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
#End Region 
End Class
