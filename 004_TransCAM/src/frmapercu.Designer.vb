<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmapercu
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
	Public WithEvents Picapercu As System.Windows.Forms.PictureBox
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmapercu))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.VScroll1 = New System.Windows.Forms.VScrollBar
		Me.Picapercu = New System.Windows.Forms.PictureBox
		CType(Me.Picapercu, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
		Me.VScroll1.LargeChange = 50
		Me.VScroll1.Location = New System.Drawing.Point(746, 0)
		Me.VScroll1.Maximum = 99
		Me.VScroll1.Name = "VScroll1"
		Me.VScroll1.Size = New System.Drawing.Size(17, 697)
		Me.VScroll1.SmallChange = 10
		Me.VScroll1.TabIndex = 1
		Me.VScroll1.TabStop = True
		Me.Picapercu.BackColor = System.Drawing.Color.White
		Me.Picapercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picapercu.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picapercu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picapercu.Location = New System.Drawing.Point(0, 0)
		Me.Picapercu.Name = "Picapercu"
		Me.Picapercu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picapercu.Size = New System.Drawing.Size(743, 697)
		Me.Picapercu.TabIndex = 0
		Me.Picapercu.TabStop = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(763, 699)
		Me.Controls.Add(Me.VScroll1)
		Me.Controls.Add(Me.Picapercu)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(74, 51)
		Me.Name = "frmapercu"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		CType(Me.Picapercu, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
