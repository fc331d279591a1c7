<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class definitionremplacementregulier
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lundi = New System.Windows.Forms.CheckBox()
        Me.mardi = New System.Windows.Forms.CheckBox()
        Me.mercredi = New System.Windows.Forms.CheckBox()
        Me.jeudi = New System.Windows.Forms.CheckBox()
        Me.vendredi = New System.Windows.Forms.CheckBox()
        Me.samedi = New System.Windows.Forms.CheckBox()
        Me.dimanche = New System.Windows.Forms.CheckBox()
        Me.periode = New System.Windows.Forms.CheckBox()
        Me.debut = New System.Windows.Forms.DateTimePicker()
        Me.fin = New System.Windows.Forms.DateTimePicker()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lundi
        '
        Me.lundi.Location = New System.Drawing.Point(12, 12)
        Me.lundi.Name = "lundi"
        Me.lundi.Size = New System.Drawing.Size(100, 20)
        Me.lundi.TabIndex = 0
        Me.lundi.Text = "Lundi"
        '
        'mardi
        '
        Me.mardi.Location = New System.Drawing.Point(12, 35)
        Me.mardi.Name = "mardi"
        Me.mardi.Size = New System.Drawing.Size(100, 20)
        Me.mardi.TabIndex = 1
        Me.mardi.Text = "Mardi"
        '
        'mercredi
        '
        Me.mercredi.Location = New System.Drawing.Point(12, 58)
        Me.mercredi.Name = "mercredi"
        Me.mercredi.Size = New System.Drawing.Size(100, 20)
        Me.mercredi.TabIndex = 2
        Me.mercredi.Text = "Mercredi"
        '
        'jeudi
        '
        Me.jeudi.Location = New System.Drawing.Point(12, 81)
        Me.jeudi.Name = "jeudi"
        Me.jeudi.Size = New System.Drawing.Size(100, 20)
        Me.jeudi.TabIndex = 3
        Me.jeudi.Text = "Jeudi"
        '
        'vendredi
        '
        Me.vendredi.Location = New System.Drawing.Point(12, 104)
        Me.vendredi.Name = "vendredi"
        Me.vendredi.Size = New System.Drawing.Size(100, 20)
        Me.vendredi.TabIndex = 4
        Me.vendredi.Text = "Vendredi"
        '
        'samedi
        '
        Me.samedi.Location = New System.Drawing.Point(12, 127)
        Me.samedi.Name = "samedi"
        Me.samedi.Size = New System.Drawing.Size(100, 20)
        Me.samedi.TabIndex = 5
        Me.samedi.Text = "Samedi"
        '
        'dimanche
        '
        Me.dimanche.Location = New System.Drawing.Point(12, 150)
        Me.dimanche.Name = "dimanche"
        Me.dimanche.Size = New System.Drawing.Size(100, 20)
        Me.dimanche.TabIndex = 6
        Me.dimanche.Text = "Dimanche"
        '
        'periode
        '
        Me.periode.Location = New System.Drawing.Point(130, 12)
        Me.periode.Name = "periode"
        Me.periode.Size = New System.Drawing.Size(180, 20)
        Me.periode.TabIndex = 7
        Me.periode.Text = "Sur la période du"
        '
        'debut
        '
        Me.debut.Enabled = False
        Me.debut.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.debut.Location = New System.Drawing.Point(150, 38)
        Me.debut.Name = "debut"
        Me.debut.Size = New System.Drawing.Size(120, 20)
        Me.debut.TabIndex = 8
        '
        'fin
        '
        Me.fin.Enabled = False
        Me.fin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.fin.Location = New System.Drawing.Point(150, 64)
        Me.fin.Name = "fin"
        Me.fin.Size = New System.Drawing.Size(120, 20)
        Me.fin.TabIndex = 9
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(150, 150)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 25)
        Me.OK_Button.TabIndex = 10
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(235, 150)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 25)
        Me.Cancel_Button.TabIndex = 11
        Me.Cancel_Button.Text = "Annuler"
        '
        'definitionremplacementregulier
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(322, 187)
        Me.Controls.Add(Me.lundi)
        Me.Controls.Add(Me.mardi)
        Me.Controls.Add(Me.mercredi)
        Me.Controls.Add(Me.jeudi)
        Me.Controls.Add(Me.vendredi)
        Me.Controls.Add(Me.samedi)
        Me.Controls.Add(Me.dimanche)
        Me.Controls.Add(Me.periode)
        Me.Controls.Add(Me.debut)
        Me.Controls.Add(Me.fin)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "definitionremplacementregulier"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remplacement régulier"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lundi As CheckBox
    Friend WithEvents mardi As CheckBox
    Friend WithEvents mercredi As CheckBox
    Friend WithEvents jeudi As CheckBox
    Friend WithEvents vendredi As CheckBox
    Friend WithEvents samedi As CheckBox
    Friend WithEvents dimanche As CheckBox
    Friend WithEvents periode As CheckBox
    Friend WithEvents debut As DateTimePicker
    Friend WithEvents fin As DateTimePicker
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
End Class
