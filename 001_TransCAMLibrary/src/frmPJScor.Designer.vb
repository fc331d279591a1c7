<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPJScor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPJScor))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Feuille de Soins Papier (FSNC)", 1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("PJ Non Prévue Dans ce Tableau (AUTP)", 2)
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.btScanner = New System.Windows.Forms.Button()
        Me.PanelChoixTypeOrdonnance = New System.Windows.Forms.Panel()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelTrackbar = New System.Windows.Forms.Panel()
        Me.LabelQualite = New System.Windows.Forms.Label()
        Me.LabelMin = New System.Windows.Forms.Label()
        Me.LabelMax = New System.Windows.Forms.Label()
        Me.LblGlisser = New System.Windows.Forms.Label()
        Me.PanelChoixTypeOrdonnance.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTrackbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.BackColor = System.Drawing.SystemColors.Window
        Me.TableLayoutPanel1.SetColumnSpan(Me.ListView1, 2)
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(3, 81)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(448, 376)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.List
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "15ordo.bmp")
        Me.ImageList1.Images.SetKeyName(1, "fsp.png")
        Me.ImageList1.Images.SetKeyName(2, "interrogation.jpg")
        Me.ImageList1.Images.SetKeyName(3, "SoinsInfirmiers.bmp")
        '
        'btScanner
        '
        Me.btScanner.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btScanner.BackColor = System.Drawing.Color.Azure
        Me.btScanner.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btScanner.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btScanner.Location = New System.Drawing.Point(338, 3)
        Me.btScanner.Name = "btScanner"
        Me.TableLayoutPanel1.SetRowSpan(Me.btScanner, 3)
        Me.btScanner.Size = New System.Drawing.Size(113, 72)
        Me.btScanner.TabIndex = 1
        Me.btScanner.Text = "SCANNER"
        Me.btScanner.UseVisualStyleBackColor = False
        '
        'PanelChoixTypeOrdonnance
        '
        Me.PanelChoixTypeOrdonnance.Controls.Add(Me.ListView2)
        Me.PanelChoixTypeOrdonnance.Location = New System.Drawing.Point(0, 0)
        Me.PanelChoixTypeOrdonnance.Name = "PanelChoixTypeOrdonnance"
        Me.PanelChoixTypeOrdonnance.Size = New System.Drawing.Size(453, 450)
        Me.PanelChoixTypeOrdonnance.TabIndex = 2
        Me.PanelChoixTypeOrdonnance.Visible = False
        '
        'ListView2
        '
        Me.ListView2.HideSelection = False
        Me.ListView2.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.ListView2.LargeImageList = Me.ImageList1
        Me.ListView2.Location = New System.Drawing.Point(26, 83)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(390, 261)
        Me.ListView2.TabIndex = 0
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.95144!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.04856!))
        Me.TableLayoutPanel1.Controls.Add(Me.btScanner, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ListView1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TrackBar1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelTrackbar, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(454, 450)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TrackBar1
        '
        Me.TrackBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackBar1.Location = New System.Drawing.Point(3, 23)
        Me.TrackBar1.Maximum = 4
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(329, 24)
        Me.TrackBar1.TabIndex = 2
        Me.TrackBar1.Value = 2
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(329, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Qualité du Scan"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelTrackbar
        '
        Me.PanelTrackbar.Controls.Add(Me.LabelQualite)
        Me.PanelTrackbar.Controls.Add(Me.LabelMin)
        Me.PanelTrackbar.Controls.Add(Me.LabelMax)
        Me.PanelTrackbar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTrackbar.Location = New System.Drawing.Point(3, 53)
        Me.PanelTrackbar.Name = "PanelTrackbar"
        Me.PanelTrackbar.Size = New System.Drawing.Size(329, 22)
        Me.PanelTrackbar.TabIndex = 4
        '
        'LabelQualite
        '
        Me.LabelQualite.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelQualite.AutoSize = True
        Me.LabelQualite.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelQualite.Location = New System.Drawing.Point(138, 4)
        Me.LabelQualite.Name = "LabelQualite"
        Me.LabelQualite.Size = New System.Drawing.Size(59, 16)
        Me.LabelQualite.TabIndex = 4
        Me.LabelQualite.Text = "Normale"
        Me.LabelQualite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelMin
        '
        Me.LabelMin.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelMin.AutoSize = True
        Me.LabelMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMin.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.LabelMin.Location = New System.Drawing.Point(3, 4)
        Me.LabelMin.Name = "LabelMin"
        Me.LabelMin.Size = New System.Drawing.Size(61, 16)
        Me.LabelMin.TabIndex = 4
        Me.LabelMin.Text = "Minimale"
        Me.LabelMin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelMax
        '
        Me.LabelMax.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelMax.AutoSize = True
        Me.LabelMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMax.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.LabelMax.Location = New System.Drawing.Point(264, 4)
        Me.LabelMax.Name = "LabelMax"
        Me.LabelMax.Size = New System.Drawing.Size(65, 16)
        Me.LabelMax.TabIndex = 4
        Me.LabelMax.Text = "Maximale"
        Me.LabelMax.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblGlisser
        '
        Me.LblGlisser.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LblGlisser.AutoSize = True
        Me.LblGlisser.BackColor = System.Drawing.Color.Transparent
        Me.LblGlisser.Location = New System.Drawing.Point(150, 437)
        Me.LblGlisser.Name = "LblGlisser"
        Me.LblGlisser.Size = New System.Drawing.Size(138, 13)
        Me.LblGlisser.TabIndex = 5
        Me.LblGlisser.Text = "Faites Glisser les Fichiers Ici"
        '
        'frmPJScor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 450)
        Me.Controls.Add(Me.LblGlisser)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.PanelChoixTypeOrdonnance)
        Me.Name = "frmPJScor"
        Me.Text = "Pièces Jointes SCOR"
        Me.PanelChoixTypeOrdonnance.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTrackbar.ResumeLayout(False)
        Me.PanelTrackbar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents btScanner As System.Windows.Forms.Button
    Friend WithEvents PanelChoixTypeOrdonnance As System.Windows.Forms.Panel
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelTrackbar As System.Windows.Forms.Panel
    Friend WithEvents LabelQualite As System.Windows.Forms.Label
    Friend WithEvents LabelMin As System.Windows.Forms.Label
    Friend WithEvents LabelMax As System.Windows.Forms.Label
    Friend WithEvents LblGlisser As System.Windows.Forms.Label

End Class
