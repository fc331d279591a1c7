<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ftableaudesvirements
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Listevirements As System.Windows.Forms.ListBox
	Public WithEvents Listedetail As System.Windows.Forms.ListBox
	Public WithEvents dateDebut As System.Windows.Forms.DateTimePicker
	Public WithEvents dateFin As System.Windows.Forms.DateTimePicker
	Public WithEvents Labeldu As System.Windows.Forms.Label
	Public WithEvents Labelau As System.Windows.Forms.Label
	Public WithEvents cmdFermer As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Listevirements = New System.Windows.Forms.ListBox()
        Me.Listedetail = New System.Windows.Forms.ListBox()
        Me.dateDebut = New System.Windows.Forms.DateTimePicker()
        Me.dateFin = New System.Windows.Forms.DateTimePicker()
        Me.Labeldu = New System.Windows.Forms.Label()
        Me.Labelau = New System.Windows.Forms.Label()
        Me.cmdFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Labeldu
        '
        Me.Labeldu.Location = New System.Drawing.Point(12, 15)
        Me.Labeldu.Name = "Labeldu"
        Me.Labeldu.Size = New System.Drawing.Size(30, 20)
        Me.Labeldu.Text = "Du"
        '
        'dateDebut
        '
        Me.dateDebut.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dateDebut.Location = New System.Drawing.Point(45, 12)
        Me.dateDebut.Name = "dateDebut"
        Me.dateDebut.Size = New System.Drawing.Size(110, 20)
        Me.dateDebut.TabIndex = 2
        '
        'Labelau
        '
        Me.Labelau.Location = New System.Drawing.Point(170, 15)
        Me.Labelau.Name = "Labelau"
        Me.Labelau.Size = New System.Drawing.Size(30, 20)
        Me.Labelau.Text = "au"
        '
        'dateFin
        '
        Me.dateFin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dateFin.Location = New System.Drawing.Point(203, 12)
        Me.dateFin.Name = "dateFin"
        Me.dateFin.Size = New System.Drawing.Size(110, 20)
        Me.dateFin.TabIndex = 3
        '
        'Listevirements
        '
        Me.Listevirements.Location = New System.Drawing.Point(12, 42)
        Me.Listevirements.Name = "Listevirements"
        Me.Listevirements.Size = New System.Drawing.Size(676, 160)
        Me.Listevirements.TabIndex = 0
        '
        'Listedetail
        '
        Me.Listedetail.Location = New System.Drawing.Point(12, 210)
        Me.Listedetail.Name = "Listedetail"
        Me.Listedetail.Size = New System.Drawing.Size(676, 160)
        Me.Listedetail.TabIndex = 4
        '
        'cmdFermer
        '
        Me.cmdFermer.Location = New System.Drawing.Point(613, 380)
        Me.cmdFermer.Name = "cmdFermer"
        Me.cmdFermer.Size = New System.Drawing.Size(75, 25)
        Me.cmdFermer.TabIndex = 1
        Me.cmdFermer.Text = "Fermer"
        Me.cmdFermer.UseVisualStyleBackColor = True
        '
        'ftableaudesvirements
        '
        Me.CancelButton = Me.cmdFermer
        Me.ClientSize = New System.Drawing.Size(700, 417)
        Me.Controls.Add(Me.Labeldu)
        Me.Controls.Add(Me.dateDebut)
        Me.Controls.Add(Me.Labelau)
        Me.Controls.Add(Me.dateFin)
        Me.Controls.Add(Me.Listevirements)
        Me.Controls.Add(Me.Listedetail)
        Me.Controls.Add(Me.cmdFermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ftableaudesvirements"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tableau des virements"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
