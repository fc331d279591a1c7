<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErreursTrans
	Inherits System.Windows.Forms.Form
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
	Public WithEvents bimprimer As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents bCorrection As System.Windows.Forms.Button
	Public WithEvents bARL As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents CKNCORN As System.Windows.Forms.CheckBox
	Public WithEvents cdatefinErr As System.Windows.Forms.TextBox
	Public WithEvents cLot As System.Windows.Forms.TextBox
	Public WithEvents cFSE As System.Windows.Forms.TextBox
	Public WithEvents cDateErr As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErreursTrans))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bimprimer = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.bCorrection = New System.Windows.Forms.Button()
        Me.bARL = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CKNCORN = New System.Windows.Forms.CheckBox()
        Me.cdatefinErr = New System.Windows.Forms.TextBox()
        Me.cLot = New System.Windows.Forms.TextBox()
        Me.cFSE = New System.Windows.Forms.TextBox()
        Me.cDateErr = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Listeerreur = New Fisigrille.Fisigrille()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Frame1.SuspendLayout()
        CType(Me.Listeerreur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bimprimer
        '
        Me.bimprimer.BackColor = System.Drawing.SystemColors.Control
        Me.bimprimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.bimprimer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bimprimer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bimprimer.Location = New System.Drawing.Point(499, 369)
        Me.bimprimer.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bimprimer.Name = "bimprimer"
        Me.bimprimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bimprimer.Size = New System.Drawing.Size(96, 24)
        Me.bimprimer.TabIndex = 12
        Me.bimprimer.Text = "Imprimer la liste"
        Me.bimprimer.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.AutoEllipsis = True
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Command1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(209, 369)
        Me.Command1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(287, 24)
        Me.Command1.TabIndex = 11
        Me.Command1.Text = "Considérer toutes les erreurs affichées comme traitées "
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(598, 369)
        Me.Command2.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(70, 24)
        Me.Command2.TabIndex = 13
        Me.Command2.Text = "&Fermer"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'bCorrection
        '
        Me.bCorrection.BackColor = System.Drawing.SystemColors.Control
        Me.bCorrection.Cursor = System.Windows.Forms.Cursors.Default
        Me.bCorrection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bCorrection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bCorrection.Location = New System.Drawing.Point(109, 369)
        Me.bCorrection.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bCorrection.Name = "bCorrection"
        Me.bCorrection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bCorrection.Size = New System.Drawing.Size(97, 24)
        Me.bCorrection.TabIndex = 10
        Me.bCorrection.Text = "&Suivi de l'erreur"
        Me.bCorrection.UseVisualStyleBackColor = True
        '
        'bARL
        '
        Me.bARL.BackColor = System.Drawing.SystemColors.Control
        Me.bARL.Cursor = System.Windows.Forms.Cursors.Default
        Me.bARL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bARL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bARL.Location = New System.Drawing.Point(4, 369)
        Me.bARL.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.bARL.Name = "bARL"
        Me.bARL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bARL.Size = New System.Drawing.Size(102, 24)
        Me.bARL.TabIndex = 9
        Me.bARL.Text = "&Détail de l'erreur"
        Me.bARL.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TableLayoutPanel1.SetColumnSpan(Me.Frame1, 5)
        Me.Frame1.Controls.Add(Me.CKNCORN)
        Me.Frame1.Controls.Add(Me.cdatefinErr)
        Me.Frame1.Controls.Add(Me.cLot)
        Me.Frame1.Controls.Add(Me.cFSE)
        Me.Frame1.Controls.Add(Me.cDateErr)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.ForeColor = System.Drawing.Color.Navy
        Me.Frame1.Location = New System.Drawing.Point(4, 4)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(674, 60)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sélection des erreurs de traitement"
        '
        'CKNCORN
        '
        Me.CKNCORN.BackColor = System.Drawing.Color.Transparent
        Me.CKNCORN.Checked = True
        Me.CKNCORN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CKNCORN.Cursor = System.Windows.Forms.Cursors.Default
        Me.CKNCORN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CKNCORN.Location = New System.Drawing.Point(8, 26)
        Me.CKNCORN.Name = "CKNCORN"
        Me.CKNCORN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CKNCORN.Size = New System.Drawing.Size(163, 19)
        Me.CKNCORN.TabIndex = 16
        Me.CKNCORN.Text = "Non traitées uniquement"
        Me.CKNCORN.UseVisualStyleBackColor = False
        '
        'cdatefinErr
        '
        Me.cdatefinErr.AcceptsReturn = True
        Me.cdatefinErr.BackColor = System.Drawing.SystemColors.Window
        Me.cdatefinErr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cdatefinErr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cdatefinErr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cdatefinErr.Location = New System.Drawing.Point(409, 22)
        Me.cdatefinErr.MaxLength = 0
        Me.cdatefinErr.Name = "cdatefinErr"
        Me.cdatefinErr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cdatefinErr.Size = New System.Drawing.Size(71, 20)
        Me.cdatefinErr.TabIndex = 5
        '
        'cLot
        '
        Me.cLot.AcceptsReturn = True
        Me.cLot.BackColor = System.Drawing.SystemColors.Window
        Me.cLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cLot.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cLot.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cLot.Location = New System.Drawing.Point(597, 37)
        Me.cLot.MaxLength = 0
        Me.cLot.Name = "cLot"
        Me.cLot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cLot.Size = New System.Drawing.Size(56, 20)
        Me.cLot.TabIndex = 6
        '
        'cFSE
        '
        Me.cFSE.AcceptsReturn = True
        Me.cFSE.BackColor = System.Drawing.SystemColors.Window
        Me.cFSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cFSE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cFSE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cFSE.Location = New System.Drawing.Point(597, 13)
        Me.cFSE.MaxLength = 0
        Me.cFSE.Name = "cFSE"
        Me.cFSE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cFSE.Size = New System.Drawing.Size(56, 20)
        Me.cFSE.TabIndex = 7
        '
        'cDateErr
        '
        Me.cDateErr.AcceptsReturn = True
        Me.cDateErr.BackColor = System.Drawing.SystemColors.Window
        Me.cDateErr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cDateErr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cDateErr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cDateErr.Location = New System.Drawing.Point(307, 22)
        Me.cDateErr.MaxLength = 0
        Me.cDateErr.Name = "cDateErr"
        Me.cDateErr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cDateErr.Size = New System.Drawing.Size(71, 20)
        Me.cDateErr.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(390, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "au"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(287, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(19, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "du"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(540, 39)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "N° de lot :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(193, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(88, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Date de l'erreur : "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(533, 15)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "N° facture :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Listeerreur
        '
        Me.Listeerreur.AllowUserToAddRows = False
        Me.Listeerreur.AllowUserToDeleteRows = False
        Me.Listeerreur.BackgroundColor = System.Drawing.SystemColors.ScrollBar
        Me.Listeerreur.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.Listeerreur, 5)
        Me.Listeerreur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listeerreur.Location = New System.Drawing.Point(4, 64)
        Me.Listeerreur.Margin = New System.Windows.Forms.Padding(0)
        Me.Listeerreur.MultiSelect = False
        Me.Listeerreur.Name = "Listeerreur"
        Me.Listeerreur.ReadOnly = True
        Me.Listeerreur.RowHeadersVisible = False
        Me.Listeerreur.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Listeerreur.Size = New System.Drawing.Size(674, 302)
        Me.Listeerreur.TabIndex = 14
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 105.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 99.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Listeerreur, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Command2, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bimprimer, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Frame1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Command1, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bARL, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bCorrection, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(682, 397)
        Me.TableLayoutPanel1.TabIndex = 15
        '
        'ErreursTrans
        '
        Me.AcceptButton = Me.Command2
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command2
        Me.ClientSize = New System.Drawing.Size(684, 399)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(149, 335)
        Me.MinimumSize = New System.Drawing.Size(700, 300)
        Me.Name = "ErreursTrans"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Erreurs de traitement"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Listeerreur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Listeerreur As Fisigrille.Fisigrille
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
#End Region
End Class
