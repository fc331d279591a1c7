<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCreateActeCCAM
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents cbPersos As System.Windows.Forms.CheckBox
    Public WithEvents tbPU As System.Windows.Forms.TextBox
    Public WithEvents tbLibelle As System.Windows.Forms.TextBox
    Public WithEvents cbRegroup As System.Windows.Forms.ComboBox
    Public WithEvents cbCodeActe As System.Windows.Forms.ComboBox
    Public WithEvents lbPU As System.Windows.Forms.Label
    Public WithEvents lbCodeActe As System.Windows.Forms.Label
    Public WithEvents lbLibelle As System.Windows.Forms.Label
    Public WithEvents lbRegroup As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents btnSupprimer As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents btnAnnuler As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCreateActeCCAM))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cbPersos = New System.Windows.Forms.CheckBox
        Me.tbPU = New System.Windows.Forms.TextBox
        Me.tbLibelle = New System.Windows.Forms.TextBox
        Me.cbRegroup = New System.Windows.Forms.ComboBox
        Me.cbCodeActe = New System.Windows.Forms.ComboBox
        Me.lbPU = New System.Windows.Forms.Label
        Me.lbCodeActe = New System.Windows.Forms.Label
        Me.lbLibelle = New System.Windows.Forms.Label
        Me.lbRegroup = New System.Windows.Forms.Label
        Me.btnSupprimer = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(271, 19)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(29, 23)
        Me.Command1.TabIndex = 15
        Me.Command1.Text = "..."
        Me.ToolTip1.SetToolTip(Me.Command1, "Ajout d'actes de la CCAM hors cabinet (télécharger au préalable la CCAM tarifante" & _
                " sur le site ameli.fr)")
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.White
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.cbPersos)
        Me.Frame2.Controls.Add(Me.tbPU)
        Me.Frame2.Controls.Add(Me.tbLibelle)
        Me.Frame2.Controls.Add(Me.cbRegroup)
        Me.Frame2.Controls.Add(Me.cbCodeActe)
        Me.Frame2.Controls.Add(Me.lbPU)
        Me.Frame2.Controls.Add(Me.lbCodeActe)
        Me.Frame2.Controls.Add(Me.lbLibelle)
        Me.Frame2.Controls.Add(Me.lbRegroup)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 117)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(441, 230)
        Me.Frame2.TabIndex = 10
        Me.Frame2.TabStop = False
        '
        'cbPersos
        '
        Me.cbPersos.BackColor = System.Drawing.Color.Transparent
        Me.cbPersos.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbPersos.Enabled = False
        Me.cbPersos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbPersos.Location = New System.Drawing.Point(156, 196)
        Me.cbPersos.Name = "cbPersos"
        Me.cbPersos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbPersos.Size = New System.Drawing.Size(282, 17)
        Me.cbPersos.TabIndex = 4
        Me.cbPersos.Text = "Ajouter à la liste des tarifs personnels CCAM"
        Me.cbPersos.UseVisualStyleBackColor = False
        '
        'tbPU
        '
        Me.tbPU.AcceptsReturn = True
        Me.tbPU.BackColor = System.Drawing.SystemColors.Window
        Me.tbPU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbPU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbPU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbPU.Location = New System.Drawing.Point(156, 164)
        Me.tbPU.MaxLength = 8
        Me.tbPU.Name = "tbPU"
        Me.tbPU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbPU.Size = New System.Drawing.Size(65, 20)
        Me.tbPU.TabIndex = 3
        Me.tbPU.Text = "0,00"
        Me.tbPU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbLibelle
        '
        Me.tbLibelle.AcceptsReturn = True
        Me.tbLibelle.BackColor = System.Drawing.SystemColors.Window
        Me.tbLibelle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbLibelle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbLibelle.Enabled = False
        Me.tbLibelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbLibelle.Location = New System.Drawing.Point(156, 54)
        Me.tbLibelle.MaxLength = 0
        Me.tbLibelle.Multiline = True
        Me.tbLibelle.Name = "tbLibelle"
        Me.tbLibelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbLibelle.Size = New System.Drawing.Size(261, 69)
        Me.tbLibelle.TabIndex = 1
        '
        'cbRegroup
        '
        Me.cbRegroup.BackColor = System.Drawing.SystemColors.Window
        Me.cbRegroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbRegroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRegroup.Enabled = False
        Me.cbRegroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbRegroup.Location = New System.Drawing.Point(156, 132)
        Me.cbRegroup.Name = "cbRegroup"
        Me.cbRegroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbRegroup.Size = New System.Drawing.Size(261, 21)
        Me.cbRegroup.TabIndex = 2
        '
        'cbCodeActe
        '
        Me.cbCodeActe.BackColor = System.Drawing.SystemColors.Window
        Me.cbCodeActe.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbCodeActe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCodeActe.Location = New System.Drawing.Point(156, 20)
        Me.cbCodeActe.Name = "cbCodeActe"
        Me.cbCodeActe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbCodeActe.Size = New System.Drawing.Size(109, 21)
        Me.cbCodeActe.TabIndex = 0
        '
        'lbPU
        '
        Me.lbPU.BackColor = System.Drawing.Color.Transparent
        Me.lbPU.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbPU.Enabled = False
        Me.lbPU.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbPU.Location = New System.Drawing.Point(28, 168)
        Me.lbPU.Name = "lbPU"
        Me.lbPU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbPU.Size = New System.Drawing.Size(121, 17)
        Me.lbPU.TabIndex = 14
        Me.lbPU.Text = "Prix unitaire : "
        Me.lbPU.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbCodeActe
        '
        Me.lbCodeActe.BackColor = System.Drawing.Color.Transparent
        Me.lbCodeActe.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbCodeActe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCodeActe.Location = New System.Drawing.Point(23, 24)
        Me.lbCodeActe.Name = "lbCodeActe"
        Me.lbCodeActe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbCodeActe.Size = New System.Drawing.Size(126, 17)
        Me.lbCodeActe.TabIndex = 13
        Me.lbCodeActe.Text = "Code acte CCAM : "
        Me.lbCodeActe.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbLibelle
        '
        Me.lbLibelle.BackColor = System.Drawing.Color.Transparent
        Me.lbLibelle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbLibelle.Enabled = False
        Me.lbLibelle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLibelle.Location = New System.Drawing.Point(28, 56)
        Me.lbLibelle.Name = "lbLibelle"
        Me.lbLibelle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbLibelle.Size = New System.Drawing.Size(121, 17)
        Me.lbLibelle.TabIndex = 12
        Me.lbLibelle.Text = "Libellé : "
        Me.lbLibelle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbRegroup
        '
        Me.lbRegroup.BackColor = System.Drawing.Color.Transparent
        Me.lbRegroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbRegroup.Enabled = False
        Me.lbRegroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbRegroup.Location = New System.Drawing.Point(3, 136)
        Me.lbRegroup.Name = "lbRegroup"
        Me.lbRegroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbRegroup.Size = New System.Drawing.Size(146, 17)
        Me.lbRegroup.TabIndex = 11
        Me.lbRegroup.Text = "Code regroupement : "
        Me.lbRegroup.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSupprimer
        '
        Me.btnSupprimer.BackColor = System.Drawing.SystemColors.Control
        Me.btnSupprimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSupprimer.Enabled = False
        Me.btnSupprimer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSupprimer.Location = New System.Drawing.Point(12, 364)
        Me.btnSupprimer.Name = "btnSupprimer"
        Me.btnSupprimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSupprimer.Size = New System.Drawing.Size(201, 25)
        Me.btnSupprimer.TabIndex = 9
        Me.btnSupprimer.TabStop = False
        Me.btnSupprimer.Text = "Supprimer ce code acte CCAM"
        Me.btnSupprimer.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.White
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.Color.Red
        Me.Frame1.Location = New System.Drawing.Point(12, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(441, 118)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Attention !"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(426, 81)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAnnuler
        '
        Me.btnAnnuler.BackColor = System.Drawing.SystemColors.Control
        Me.btnAnnuler.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnuler.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAnnuler.Location = New System.Drawing.Point(362, 364)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAnnuler.Size = New System.Drawing.Size(92, 25)
        Me.btnAnnuler.TabIndex = 6
        Me.btnAnnuler.Text = "&Annuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.Enabled = False
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(264, 364)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(92, 25)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'FormCreateActeCCAM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnAnnuler
        Me.ClientSize = New System.Drawing.Size(466, 402)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.btnSupprimer)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(175, 138)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCreateActeCCAM"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Création/Mise à jour express d'actes CCAM"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
