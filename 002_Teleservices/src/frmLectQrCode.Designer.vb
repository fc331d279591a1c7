<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLectQrCode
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
        Me.tbQrCode = New Teleservices.TextBoxPourLectureQrCode()
        Me.SuspendLayout()
        '
        'tbQrCode
        '
        Me.tbQrCode.Location = New System.Drawing.Point(-2, -5)
        Me.tbQrCode.Multiline = True
        Me.tbQrCode.Name = "tbQrCode"
        Me.tbQrCode.Size = New System.Drawing.Size(290, 268)
        Me.tbQrCode.TabIndex = 0
        '
        'frmLectQrCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackgroundImage = My.Resources.Resources.lectQrCode
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.tbQrCode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLectQrCode"
        Me.Text = "frmLectQrCode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents tbQrCode As TextBoxPourLectureQrCode
End Class
