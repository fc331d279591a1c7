<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CCAMnouveauRegroupement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lib_Renamed As System.Windows.Forms.TextBox
    Public WithEvents code As System.Windows.Forms.TextBox
    Public WithEvents effet As System.Windows.Forms.TextBox
    Public WithEvents enreg As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents libelle As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CCAMnouveauRegroupement))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lib_Renamed = New System.Windows.Forms.TextBox()
        Me.code = New System.Windows.Forms.TextBox()
        Me.effet = New System.Windows.Forms.TextBox()
        Me.enreg = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.libelle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lib_Renamed
        '
        Me.lib_Renamed.AcceptsReturn = True
        Me.lib_Renamed.BackColor = System.Drawing.SystemColors.Window
        Me.lib_Renamed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lib_Renamed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lib_Renamed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lib_Renamed.Location = New System.Drawing.Point(170, 68)
        Me.lib_Renamed.MaxLength = 80
        Me.lib_Renamed.Name = "lib_Renamed"
        Me.lib_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lib_Renamed.Size = New System.Drawing.Size(272, 20)
        Me.lib_Renamed.TabIndex = 1
        '
        'code
        '
        Me.code.AcceptsReturn = True
        Me.code.BackColor = System.Drawing.SystemColors.Window
        Me.code.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.code.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.code.ForeColor = System.Drawing.SystemColors.WindowText
        Me.code.Location = New System.Drawing.Point(170, 36)
        Me.code.MaxLength = 3
        Me.code.Name = "code"
        Me.code.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.code.Size = New System.Drawing.Size(45, 20)
        Me.code.TabIndex = 0
        '
        'effet
        '
        Me.effet.AcceptsReturn = True
        Me.effet.BackColor = System.Drawing.SystemColors.Window
        Me.effet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.effet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.effet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.effet.Location = New System.Drawing.Point(170, 6)
        Me.effet.MaxLength = 10
        Me.effet.Name = "effet"
        Me.effet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.effet.Size = New System.Drawing.Size(73, 20)
        Me.effet.TabIndex = 4
        '
        'enreg
        '
        Me.enreg.BackColor = System.Drawing.SystemColors.Control
        Me.enreg.Cursor = System.Windows.Forms.Cursors.Default
        Me.enreg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.enreg.Location = New System.Drawing.Point(242, 104)
        Me.enreg.Name = "enreg"
        Me.enreg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.enreg.Size = New System.Drawing.Size(92, 25)
        Me.enreg.TabIndex = 2
        Me.enreg.Text = "&Enregistrer"
        Me.enreg.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(350, 104)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(92, 25)
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "&Annuler"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(124, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Libellé : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(156, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Date d'effet de la modification : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'libelle
        '
        Me.libelle.AutoSize = True
        Me.libelle.BackColor = System.Drawing.Color.Transparent
        Me.libelle.Cursor = System.Windows.Forms.Cursors.Default
        Me.libelle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.libelle.Location = New System.Drawing.Point(61, 38)
        Me.libelle.Name = "libelle"
        Me.libelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.libelle.Size = New System.Drawing.Size(109, 13)
        Me.libelle.TabIndex = 5
        Me.libelle.Text = "Code regroupement : "
        Me.libelle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CCAMnouveauRegroupement
        '
        Me.AcceptButton = Me.enreg
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(454, 143)
        Me.Controls.Add(Me.lib_Renamed)
        Me.Controls.Add(Me.code)
        Me.Controls.Add(Me.effet)
        Me.Controls.Add(Me.enreg)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.libelle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CCAMnouveauRegroupement"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Création d'une donnée CCAM de type 'Code regroupement'"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
