<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChoixCaisse
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChoixCaisse))
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ComboOM = New System.Windows.Forms.ComboBox()
        Me.CheckBoxOM = New System.Windows.Forms.CheckBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ComboOM)
        Me.GroupBox7.Controls.Add(Me.CheckBoxOM)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.Color.Maroon
        Me.GroupBox7.Location = New System.Drawing.Point(12, 153)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(266, 68)
        Me.GroupBox7.TabIndex = 191
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Tarifs Outre-mer"
        '
        'ComboOM
        '
        Me.ComboOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboOM.FormattingEnabled = True
        Me.ComboOM.Items.AddRange(New Object() {"Antilles", "Guyane-Réunion", "Mayotte"})
        Me.ComboOM.Location = New System.Drawing.Point(62, 42)
        Me.ComboOM.Name = "ComboOM"
        Me.ComboOM.Size = New System.Drawing.Size(133, 24)
        Me.ComboOM.TabIndex = 142
        '
        'CheckBoxOM
        '
        Me.CheckBoxOM.AutoSize = True
        Me.CheckBoxOM.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOM.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBoxOM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxOM.Location = New System.Drawing.Point(62, 21)
        Me.CheckBoxOM.Name = "CheckBoxOM"
        Me.CheckBoxOM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxOM.Size = New System.Drawing.Size(146, 20)
        Me.CheckBoxOM.TabIndex = 140
        Me.CheckBoxOM.Text = "Appliquer Tarifs OM"
        Me.CheckBoxOM.UseVisualStyleBackColor = False
        '
        'btOK
        '
        Me.btOK.Font = New System.Drawing.Font("Arial Narrow", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOK.Location = New System.Drawing.Point(74, 233)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(133, 37)
        Me.btOK.TabIndex = 192
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(28, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 114)
        Me.Label1.TabIndex = 193
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(74, 121)
        Me.TextBox1.MaxLength = 3
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(133, 26)
        Me.TextBox1.TabIndex = 194
        '
        'frmChoixCaisse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 282)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.GroupBox7)
        Me.Name = "frmChoixCaisse"
        Me.Text = "Choix de la caisse"
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents ComboOM As ComboBox
    Public WithEvents CheckBoxOM As CheckBox
    Friend WithEvents btOK As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
End Class
