<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class newdelai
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
	Public WithEvents noordre As System.Windows.Forms.TextBox
	Public WithEvents libelle As System.Windows.Forms.TextBox
	Public WithEvents nbre As System.Windows.Forms.TextBox
	Public WithEvents intervalle As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.nbre = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.noordre = New System.Windows.Forms.TextBox()
        Me.libelle = New System.Windows.Forms.TextBox()
        Me.intervalle = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'nbre
        '
        Me.nbre.AcceptsReturn = True
        Me.nbre.BackColor = System.Drawing.SystemColors.Window
        Me.nbre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nbre.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.nbre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nbre.Location = New System.Drawing.Point(130, 94)
        Me.nbre.MaxLength = 0
        Me.nbre.Name = "nbre"
        Me.nbre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nbre.Size = New System.Drawing.Size(41, 19)
        Me.nbre.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.nbre, "Pour revenir dans le passé, indiquez un nombre négatif...")
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.noordre)
        Me.Frame1.Controls.Add(Me.libelle)
        Me.Frame1.Controls.Add(Me.nbre)
        Me.Frame1.Controls.Add(Me.intervalle)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(10, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(331, 129)
        Me.Frame1.TabIndex = 5
        Me.Frame1.TabStop = False
        '
        'noordre
        '
        Me.noordre.AcceptsReturn = True
        Me.noordre.BackColor = System.Drawing.SystemColors.Window
        Me.noordre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.noordre.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.noordre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.noordre.Location = New System.Drawing.Point(130, 16)
        Me.noordre.MaxLength = 0
        Me.noordre.Name = "noordre"
        Me.noordre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.noordre.Size = New System.Drawing.Size(41, 19)
        Me.noordre.TabIndex = 0
        '
        'libelle
        '
        Me.libelle.AcceptsReturn = True
        Me.libelle.BackColor = System.Drawing.SystemColors.Window
        Me.libelle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.libelle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.libelle.Location = New System.Drawing.Point(130, 42)
        Me.libelle.MaxLength = 50
        Me.libelle.Name = "libelle"
        Me.libelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.libelle.Size = New System.Drawing.Size(171, 19)
        Me.libelle.TabIndex = 1
        '
        'intervalle
        '
        Me.intervalle.BackColor = System.Drawing.SystemColors.Window
        Me.intervalle.Cursor = System.Windows.Forms.Cursors.Default
        Me.intervalle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.intervalle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.intervalle.Items.AddRange(New Object() {"Jours", "Semaines", "Mois", "Années"})
        Me.intervalle.Location = New System.Drawing.Point(130, 68)
        Me.intervalle.Name = "intervalle"
        Me.intervalle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.intervalle.Size = New System.Drawing.Size(121, 21)
        Me.intervalle.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(97, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Position : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(20, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Libellé : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(20, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Intervalle : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(20, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Nombre à ajouter : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(140, 143)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(92, 25)
        Me.Command2.TabIndex = 4
        Me.Command2.Text = "Annuler"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(249, 143)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(92, 25)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'newdelai
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(352, 179)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(241, 247)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "newdelai"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Création/modification d'un délai"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
