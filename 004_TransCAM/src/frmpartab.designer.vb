<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmpartab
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
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmpartab))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Btannuler = New System.Windows.Forms.Button
        Me.dbgrid1 = New Fisigrille.Fisigrille
        Me.Btexporter = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        CType(Me.dbgrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(4, 184)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(104, 24)
        Me.Command2.TabIndex = 1
        Me.Command2.Text = "Imprimer la liste"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(365, 184)
        Me.Command1.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(98, 24)
        Me.Command1.TabIndex = 0
        Me.Command1.Text = "&OK"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Btannuler
        '
        Me.Btannuler.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btannuler.Location = New System.Drawing.Point(270, 184)
        Me.Btannuler.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.Btannuler.Name = "Btannuler"
        Me.Btannuler.Size = New System.Drawing.Size(92, 24)
        Me.Btannuler.TabIndex = 3
        Me.Btannuler.Text = "Annuler"
        Me.Btannuler.UseVisualStyleBackColor = True
        '
        'dbgrid1
        '
        Me.dbgrid1.AllowUserToOrderColumns = True
        Me.dbgrid1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dbgrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.dbgrid1, 4)
        Me.dbgrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dbgrid1.Location = New System.Drawing.Point(4, 4)
        Me.dbgrid1.Margin = New System.Windows.Forms.Padding(0)
        Me.dbgrid1.Name = "dbgrid1"
        Me.dbgrid1.Size = New System.Drawing.Size(469, 177)
        Me.dbgrid1.TabIndex = 2
        '
        'Btexporter
        '
        Me.Btexporter.BackColor = System.Drawing.SystemColors.Control
        Me.Btexporter.Cursor = System.Windows.Forms.Cursors.Default
        Me.Btexporter.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btexporter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Btexporter.Location = New System.Drawing.Point(111, 184)
        Me.Btexporter.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Btexporter.Name = "Btexporter"
        Me.Btexporter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Btexporter.Size = New System.Drawing.Size(108, 24)
        Me.Btexporter.TabIndex = 4
        Me.Btexporter.Text = "Exporter la liste"
        Me.Btexporter.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dbgrid1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Command1, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Btannuler, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Btexporter, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(477, 212)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'frmpartab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(477, 212)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(114, 300)
        Me.MinimumSize = New System.Drawing.Size(493, 251)
        Me.Name = "frmpartab"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        CType(Me.dbgrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents dbgrid1 As Fisigrille.Fisigrille
    Friend WithEvents Btannuler As System.Windows.Forms.Button
    Public WithEvents Btexporter As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
#End Region 
End Class
