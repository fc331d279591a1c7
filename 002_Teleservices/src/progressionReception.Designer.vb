<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class progressionReception
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.LblTitre = New System.Windows.Forms.Label()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.ProgressBarFichier = New System.Windows.Forms.ProgressBar()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.courrier_image_animee_0020
        Me.PictureBox1.Location = New System.Drawing.Point(138, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(173, 204)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 255)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(434, 25)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 1
        '
        'LblProgress
        '
        Me.LblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProgress.Location = New System.Drawing.Point(12, 229)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(434, 23)
        Me.LblProgress.TabIndex = 3
        Me.LblProgress.Text = "Chargement Message /"
        Me.LblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblTitre
        '
        Me.LblTitre.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTitre.ForeColor = System.Drawing.Color.Blue
        Me.LblTitre.Location = New System.Drawing.Point(-1, -1)
        Me.LblTitre.Name = "LblTitre"
        Me.LblTitre.Size = New System.Drawing.Size(463, 38)
        Me.LblTitre.TabIndex = 4
        Me.LblTitre.Text = "Récupération des Messages MsSanté en cours . . . ."
        Me.LblTitre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btAnnuler
        '
        Me.btAnnuler.BackColor = System.Drawing.Color.Transparent
        Me.btAnnuler.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAnnuler.ForeColor = System.Drawing.Color.Maroon
        Me.btAnnuler.Location = New System.Drawing.Point(154, 265)
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.Size = New System.Drawing.Size(138, 39)
        Me.btAnnuler.TabIndex = 5
        Me.btAnnuler.Text = "Annuler"
        Me.btAnnuler.UseVisualStyleBackColor = False
        Me.btAnnuler.Visible = False
        '
        'ProgressBarFichier
        '
        Me.ProgressBarFichier.Location = New System.Drawing.Point(12, 279)
        Me.ProgressBarFichier.Name = "ProgressBarFichier"
        Me.ProgressBarFichier.Size = New System.Drawing.Size(434, 25)
        Me.ProgressBarFichier.TabIndex = 6
        '
        'progressionReception
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(460, 302)
        Me.Controls.Add(Me.btAnnuler)
        Me.Controls.Add(Me.ProgressBarFichier)
        Me.Controls.Add(Me.LblTitre)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "progressionReception"
        Me.Text = "progressionReception"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PictureBox1 As PictureBox
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents LblProgress As Label
    Public WithEvents LblTitre As Label
    Public WithEvents btAnnuler As Button
    Public WithEvents ProgressBarFichier As ProgressBar
End Class
