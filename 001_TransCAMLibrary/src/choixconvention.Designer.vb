<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class choixconvention
#Region "Code généré par le Concepteur Windows Form "
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Cet appel est requis par le Concepteur Windows Form.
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
	
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(choixconvention))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.lv1 = New System.Windows.Forms.ListView
        Me._lv1_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_5 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_6 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_7 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_8 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_9 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_10 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_11 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_12 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_13 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_14 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_15 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_16 = New System.Windows.Forms.ColumnHeader
        Me._lv1_ColumnHeader_17 = New System.Windows.Forms.ColumnHeader
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(265, 164)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(101, 25)
        Me.Command2.TabIndex = 2
        Me.Command2.Text = "Annuler"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(372, 164)
        Me.Command1.Margin = New System.Windows.Forms.Padding(3, 5, 0, 0)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(101, 25)
        Me.Command1.TabIndex = 1
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'lv1
        '
        Me.lv1.BackColor = System.Drawing.SystemColors.Window
        Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lv1_ColumnHeader_1, Me._lv1_ColumnHeader_2, Me._lv1_ColumnHeader_3, Me._lv1_ColumnHeader_4, Me._lv1_ColumnHeader_5, Me._lv1_ColumnHeader_6, Me._lv1_ColumnHeader_7, Me._lv1_ColumnHeader_8, Me._lv1_ColumnHeader_9, Me._lv1_ColumnHeader_10, Me._lv1_ColumnHeader_11, Me._lv1_ColumnHeader_12, Me._lv1_ColumnHeader_13, Me._lv1_ColumnHeader_14, Me._lv1_ColumnHeader_15, Me._lv1_ColumnHeader_16, Me._lv1_ColumnHeader_17})
        Me.TableLayoutPanel1.SetColumnSpan(Me.lv1, 2)
        Me.lv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lv1.FullRowSelect = True
        Me.lv1.GridLines = True
        Me.lv1.LabelEdit = True
        Me.lv1.Location = New System.Drawing.Point(4, 4)
        Me.lv1.Margin = New System.Windows.Forms.Padding(0)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(483, 155)
        Me.lv1.TabIndex = 0
        Me.lv1.UseCompatibleStateImageBehavior = False
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        '_lv1_ColumnHeader_1
        '
        Me._lv1_ColumnHeader_1.Text = "Signataire"
        Me._lv1_ColumnHeader_1.Width = 165
        '
        '_lv1_ColumnHeader_2
        '
        Me._lv1_ColumnHeader_2.Text = "Libellé"
        Me._lv1_ColumnHeader_2.Width = 170
        '
        '_lv1_ColumnHeader_3
        '
        Me._lv1_ColumnHeader_3.Text = "TC"
        Me._lv1_ColumnHeader_3.Width = 52
        '
        '_lv1_ColumnHeader_4
        '
        Me._lv1_ColumnHeader_4.Text = "Accord"
        Me._lv1_ColumnHeader_4.Width = 87
        '
        '_lv1_ColumnHeader_5
        '
        Me._lv1_ColumnHeader_5.Text = "Contrat"
        Me._lv1_ColumnHeader_5.Width = 153
        '
        '_lv1_ColumnHeader_6
        '
        Me._lv1_ColumnHeader_6.Text = "Libellé"
        Me._lv1_ColumnHeader_6.Width = 165
        '
        '_lv1_ColumnHeader_7
        '
        Me._lv1_ColumnHeader_7.Text = "AS"
        Me._lv1_ColumnHeader_7.Width = 52
        '
        '_lv1_ColumnHeader_8
        '
        Me._lv1_ColumnHeader_8.Text = "RO"
        Me._lv1_ColumnHeader_8.Width = 52
        '
        '_lv1_ColumnHeader_9
        '
        Me._lv1_ColumnHeader_9.Text = "DA"
        Me._lv1_ColumnHeader_9.Width = 52
        '
        '_lv1_ColumnHeader_10
        '
        Me._lv1_ColumnHeader_10.Text = "DM"
        Me._lv1_ColumnHeader_10.Width = 52
        '
        '_lv1_ColumnHeader_11
        '
        Me._lv1_ColumnHeader_11.Text = "AT"
        Me._lv1_ColumnHeader_11.Width = 52
        '
        '_lv1_ColumnHeader_12
        '
        Me._lv1_ColumnHeader_12.Text = "GR"
        Me._lv1_ColumnHeader_12.Width = 52
        '
        '_lv1_ColumnHeader_13
        '
        Me._lv1_ColumnHeader_13.Text = "Crit.sec"
        Me._lv1_ColumnHeader_13.Width = 170
        '
        '_lv1_ColumnHeader_14
        '
        Me._lv1_ColumnHeader_14.Text = "AC"
        Me._lv1_ColumnHeader_14.Width = 52
        '
        '_lv1_ColumnHeader_15
        '
        Me._lv1_ColumnHeader_15.Text = "Hote"
        Me._lv1_ColumnHeader_15.Width = 71
        '
        '_lv1_ColumnHeader_16
        '
        Me._lv1_ColumnHeader_16.Text = "OPER"
        Me._lv1_ColumnHeader_16.Width = 170
        '
        '_lv1_ColumnHeader_17
        '
        Me._lv1_ColumnHeader_17.Text = "Domaine"
        Me._lv1_ColumnHeader_17.Width = 170
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 118.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Command1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lv1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(491, 193)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'choixconvention
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(491, 193)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(89, 169)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(507, 232)
        Me.Name = "choixconvention"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Choix convention complémentaire"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _lv1_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_4 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_5 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_6 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_7 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_8 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_9 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_10 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_11 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_12 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_13 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_14 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_15 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_16 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lv1_ColumnHeader_17 As System.Windows.Forms.ColumnHeader
    Public WithEvents lv1 As System.Windows.Forms.ListView
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
#End Region 
End Class
