<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEchangesOCT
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
        Me.EchangesOCTListBox = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'EchangesOCTListBox
        '
        Me.EchangesOCTListBox.FormattingEnabled = True
        Me.EchangesOCTListBox.Location = New System.Drawing.Point(12, 0)
        Me.EchangesOCTListBox.Name = "EchangesOCTListBox"
        Me.EchangesOCTListBox.Size = New System.Drawing.Size(471, 433)
        Me.EchangesOCTListBox.TabIndex = 1
        '
        'frmEchangesOCT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 435)
        Me.Controls.Add(Me.EchangesOCTListBox)
        Me.Name = "frmEchangesOCT"
        Me.Text = "Messages de l'OCT"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EchangesOCTListBox As System.Windows.Forms.ListBox
End Class
