<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RapportDeReclamation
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.reclamationText = New System.Windows.Forms.RichTextBox()
        Me.btEnvoyer = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(223, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Entrez l'objet de votre réclamation (obligatoire)"
        '
        'reclamationText
        '
        Me.reclamationText.Location = New System.Drawing.Point(12, 32)
        Me.reclamationText.Name = "reclamationText"
        Me.reclamationText.Size = New System.Drawing.Size(335, 194)
        Me.reclamationText.TabIndex = 2
        Me.reclamationText.Text = ""
        '
        'btEnvoyer
        '
        Me.btEnvoyer.Location = New System.Drawing.Point(212, 231)
        Me.btEnvoyer.Name = "btEnvoyer"
        Me.btEnvoyer.Size = New System.Drawing.Size(134, 31)
        Me.btEnvoyer.TabIndex = 3
        Me.btEnvoyer.Text = "Envoyer"
        Me.btEnvoyer.UseVisualStyleBackColor = True
        '
        'btAnnuler
        '
        Me.btAnnuler.Location = New System.Drawing.Point(12, 232)
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.Size = New System.Drawing.Size(134, 31)
        Me.btAnnuler.TabIndex = 4
        Me.btAnnuler.Text = "Annuler"
        Me.btAnnuler.UseVisualStyleBackColor = True
        '
        'RapportDeReclamation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 271)
        Me.Controls.Add(Me.btAnnuler)
        Me.Controls.Add(Me.btEnvoyer)
        Me.Controls.Add(Me.reclamationText)
        Me.Controls.Add(Me.Label1)
        Me.Name = "RapportDeReclamation"
        Me.Text = "Rapport De Reclamation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents reclamationText As System.Windows.Forms.RichTextBox
    Friend WithEvents btEnvoyer As System.Windows.Forms.Button
    Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
