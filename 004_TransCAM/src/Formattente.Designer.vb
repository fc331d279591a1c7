<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formattente
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents Labattente As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Labattente = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Labattente
        '
        Me.Labattente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Labattente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Labattente.Name = "Labattente"
        Me.Labattente.TabIndex = 0
        Me.Labattente.Text = "TransCAM ...."
        Me.Labattente.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Formattente
        '
        Me.ClientSize = New System.Drawing.Size(420, 60)
        Me.ControlBox = False
        Me.Controls.Add(Me.Labattente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Formattente"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TransCAM"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
