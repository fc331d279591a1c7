<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionSansCIBA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectionSansCIBA))
        Me.btPSC = New System.Windows.Forms.Button()
        Me.btAutre = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btPSC
        '
        Me.btPSC.BackgroundImage = Global.Teleservices.My.Resources.Resources.R
        Me.btPSC.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btPSC.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btPSC.Location = New System.Drawing.Point(-1, 0)
        Me.btPSC.Name = "btPSC"
        Me.btPSC.Size = New System.Drawing.Size(330, 80)
        Me.btPSC.TabIndex = 0
        Me.btPSC.UseVisualStyleBackColor = True
        '
        'btAutre
        '
        Me.btAutre.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAutre.Location = New System.Drawing.Point(-1, 86)
        Me.btAutre.Name = "btAutre"
        Me.btAutre.Size = New System.Drawing.Size(330, 80)
        Me.btAutre.TabIndex = 1
        Me.btAutre.Text = "Connecter Autrement"
        Me.btAutre.UseVisualStyleBackColor = True
        '
        'ConnectionSansCIBA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 169)
        Me.Controls.Add(Me.btAutre)
        Me.Controls.Add(Me.btPSC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ConnectionSansCIBA"
        Me.Text = "Connection"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btPSC As System.Windows.Forms.Button
    Friend WithEvents btAutre As System.Windows.Forms.Button
End Class
