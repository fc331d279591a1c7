<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class majSaisies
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
        Me.ListeMaj = New System.Windows.Forms.ListView()
        Me.btMettreAJour = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ListeMaj
        '
        Me.ListeMaj.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListeMaj.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListeMaj.Location = New System.Drawing.Point(8, 33)
        Me.ListeMaj.Name = "ListeMaj"
        Me.ListeMaj.Size = New System.Drawing.Size(319, 195)
        Me.ListeMaj.TabIndex = 4
        Me.ListeMaj.UseCompatibleStateImageBehavior = False
        Me.ListeMaj.View = System.Windows.Forms.View.List
        '
        'btMettreAJour
        '
        Me.btMettreAJour.Location = New System.Drawing.Point(182, 234)
        Me.btMettreAJour.Name = "btMettreAJour"
        Me.btMettreAJour.Size = New System.Drawing.Size(145, 27)
        Me.btMettreAJour.TabIndex = 5
        Me.btMettreAJour.Text = "Mettre a jour"
        Me.btMettreAJour.UseVisualStyleBackColor = True
        '
        'btAnnuler
        '
        Me.btAnnuler.Location = New System.Drawing.Point(8, 234)
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.Size = New System.Drawing.Size(145, 27)
        Me.btAnnuler.TabIndex = 6
        Me.btAnnuler.Text = "Annuler"
        Me.btAnnuler.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Les Actes Suivants ont étés modifiés :"
        '
        'majSaisies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 267)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btAnnuler)
        Me.Controls.Add(Me.btMettreAJour)
        Me.Controls.Add(Me.ListeMaj)
        Me.Name = "majSaisies"
        Me.Text = "Mise à Jour des Saisies Enregistrées"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListeMaj As System.Windows.Forms.ListView
    Friend WithEvents btMettreAJour As System.Windows.Forms.Button
    Friend WithEvents btAnnuler As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
