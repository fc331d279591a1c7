<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFrEu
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LblRE As System.Windows.Forms.Label
    Public WithEvents LblRF As System.Windows.Forms.Label
    Public WithEvents FrRendre As System.Windows.Forms.GroupBox
    Public WithEvents _OptEd_1 As System.Windows.Forms.RadioButton
    Public WithEvents _OptFd_1 As System.Windows.Forms.RadioButton
    Public WithEvents _TxtMonDon_1 As System.Windows.Forms.TextBox
    Public WithEvents FrMD As System.Windows.Forms.GroupBox
    Public WithEvents CmdFermer As System.Windows.Forms.Button
    Public WithEvents CmdReinit As System.Windows.Forms.Button
    Public WithEvents CmdCalcul As System.Windows.Forms.Button
    Public WithEvents _OptEf_0 As System.Windows.Forms.RadioButton
    Public WithEvents _OptFf_0 As System.Windows.Forms.RadioButton
    Public WithEvents _TxtMonFac_0 As System.Windows.Forms.TextBox
    Public WithEvents FrMF As System.Windows.Forms.GroupBox
    Public WithEvents OptEd As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptEf As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptFd As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptFf As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents TxtMonDon As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents TxtMonFac As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFrEu))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrRendre = New System.Windows.Forms.GroupBox
        Me.LblRE = New System.Windows.Forms.Label
        Me.LblRF = New System.Windows.Forms.Label
        Me.FrMD = New System.Windows.Forms.GroupBox
        Me._OptEd_1 = New System.Windows.Forms.RadioButton
        Me._OptFd_1 = New System.Windows.Forms.RadioButton
        Me._TxtMonDon_1 = New System.Windows.Forms.TextBox
        Me.CmdFermer = New System.Windows.Forms.Button
        Me.CmdReinit = New System.Windows.Forms.Button
        Me.CmdCalcul = New System.Windows.Forms.Button
        Me.FrMF = New System.Windows.Forms.GroupBox
        Me._OptEf_0 = New System.Windows.Forms.RadioButton
        Me._OptFf_0 = New System.Windows.Forms.RadioButton
        Me._TxtMonFac_0 = New System.Windows.Forms.TextBox
        Me.OptEd = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.OptEf = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.OptFd = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.OptFf = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.TxtMonDon = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.TxtMonFac = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.FrRendre.SuspendLayout()
        Me.FrMD.SuspendLayout()
        Me.FrMF.SuspendLayout()
        CType(Me.OptEd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OptEf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OptFd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OptFf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtMonDon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtMonFac, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrRendre
        '
        Me.FrRendre.BackColor = System.Drawing.SystemColors.Control
        Me.FrRendre.Controls.Add(Me.LblRE)
        Me.FrRendre.Controls.Add(Me.LblRF)
        Me.FrRendre.ForeColor = System.Drawing.Color.Navy
        Me.FrRendre.Location = New System.Drawing.Point(8, 160)
        Me.FrRendre.Name = "FrRendre"
        Me.FrRendre.Padding = New System.Windows.Forms.Padding(0)
        Me.FrRendre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrRendre.Size = New System.Drawing.Size(361, 81)
        Me.FrRendre.TabIndex = 11
        Me.FrRendre.TabStop = False
        Me.FrRendre.Text = "A rendre"
        '
        'LblRE
        '
        Me.LblRE.BackColor = System.Drawing.SystemColors.Control
        Me.LblRE.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblRE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblRE.Location = New System.Drawing.Point(8, 40)
        Me.LblRE.Name = "LblRE"
        Me.LblRE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblRE.Size = New System.Drawing.Size(329, 33)
        Me.LblRE.TabIndex = 13
        '
        'LblRF
        '
        Me.LblRF.BackColor = System.Drawing.SystemColors.Control
        Me.LblRF.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblRF.ForeColor = System.Drawing.Color.Black
        Me.LblRF.Location = New System.Drawing.Point(8, 16)
        Me.LblRF.Name = "LblRF"
        Me.LblRF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblRF.Size = New System.Drawing.Size(313, 25)
        Me.LblRF.TabIndex = 12
        '
        'FrMD
        '
        Me.FrMD.BackColor = System.Drawing.SystemColors.Control
        Me.FrMD.Controls.Add(Me._OptEd_1)
        Me.FrMD.Controls.Add(Me._OptFd_1)
        Me.FrMD.Controls.Add(Me._TxtMonDon_1)
        Me.FrMD.ForeColor = System.Drawing.Color.Navy
        Me.FrMD.Location = New System.Drawing.Point(8, 84)
        Me.FrMD.Name = "FrMD"
        Me.FrMD.Padding = New System.Windows.Forms.Padding(0)
        Me.FrMD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrMD.Size = New System.Drawing.Size(361, 65)
        Me.FrMD.TabIndex = 9
        Me.FrMD.TabStop = False
        Me.FrMD.Text = "Montant donné"
        '
        '_OptEd_1
        '
        Me._OptEd_1.BackColor = System.Drawing.Color.Transparent
        Me._OptEd_1.CausesValidation = False
        Me._OptEd_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptEd_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEd.SetIndex(Me._OptEd_1, CType(1, Short))
        Me._OptEd_1.Location = New System.Drawing.Point(304, 37)
        Me._OptEd_1.Name = "_OptEd_1"
        Me._OptEd_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptEd_1.Size = New System.Drawing.Size(33, 16)
        Me._OptEd_1.TabIndex = 8
        Me._OptEd_1.TabStop = True
        Me._OptEd_1.Text = "€"
        Me._OptEd_1.UseVisualStyleBackColor = False
        '
        '_OptFd_1
        '
        Me._OptFd_1.BackColor = System.Drawing.Color.Transparent
        Me._OptFd_1.CausesValidation = False
        Me._OptFd_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptFd_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFd.SetIndex(Me._OptFd_1, CType(1, Short))
        Me._OptFd_1.Location = New System.Drawing.Point(304, 16)
        Me._OptFd_1.Name = "_OptFd_1"
        Me._OptFd_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptFd_1.Size = New System.Drawing.Size(33, 17)
        Me._OptFd_1.TabIndex = 7
        Me._OptFd_1.TabStop = True
        Me._OptFd_1.Text = "F"
        Me._OptFd_1.UseVisualStyleBackColor = False
        '
        '_TxtMonDon_1
        '
        Me._TxtMonDon_1.AcceptsReturn = True
        Me._TxtMonDon_1.BackColor = System.Drawing.SystemColors.Window
        Me._TxtMonDon_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._TxtMonDon_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMonDon.SetIndex(Me._TxtMonDon_1, CType(1, Short))
        Me._TxtMonDon_1.Location = New System.Drawing.Point(112, 12)
        Me._TxtMonDon_1.MaxLength = 0
        Me._TxtMonDon_1.Name = "_TxtMonDon_1"
        Me._TxtMonDon_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._TxtMonDon_1.Size = New System.Drawing.Size(176, 20)
        Me._TxtMonDon_1.TabIndex = 0
        '
        'CmdFermer
        '
        Me.CmdFermer.BackColor = System.Drawing.SystemColors.Control
        Me.CmdFermer.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdFermer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdFermer.Location = New System.Drawing.Point(280, 248)
        Me.CmdFermer.Name = "CmdFermer"
        Me.CmdFermer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdFermer.Size = New System.Drawing.Size(89, 25)
        Me.CmdFermer.TabIndex = 3
        Me.CmdFermer.Text = "&Fermer"
        Me.CmdFermer.UseVisualStyleBackColor = True
        '
        'CmdReinit
        '
        Me.CmdReinit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdReinit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdReinit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdReinit.Location = New System.Drawing.Point(104, 248)
        Me.CmdReinit.Name = "CmdReinit"
        Me.CmdReinit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdReinit.Size = New System.Drawing.Size(89, 25)
        Me.CmdReinit.TabIndex = 4
        Me.CmdReinit.Text = "&Réinitialiser"
        Me.CmdReinit.UseVisualStyleBackColor = True
        '
        'CmdCalcul
        '
        Me.CmdCalcul.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCalcul.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCalcul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCalcul.Location = New System.Drawing.Point(8, 248)
        Me.CmdCalcul.Name = "CmdCalcul"
        Me.CmdCalcul.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCalcul.Size = New System.Drawing.Size(89, 25)
        Me.CmdCalcul.TabIndex = 2
        Me.CmdCalcul.Text = "&Calculer"
        Me.CmdCalcul.UseVisualStyleBackColor = True
        Me.CmdCalcul.Visible = False
        '
        'FrMF
        '
        Me.FrMF.BackColor = System.Drawing.SystemColors.Control
        Me.FrMF.Controls.Add(Me._OptEf_0)
        Me.FrMF.Controls.Add(Me._OptFf_0)
        Me.FrMF.Controls.Add(Me._TxtMonFac_0)
        Me.FrMF.ForeColor = System.Drawing.Color.Navy
        Me.FrMF.Location = New System.Drawing.Point(8, 8)
        Me.FrMF.Name = "FrMF"
        Me.FrMF.Padding = New System.Windows.Forms.Padding(0)
        Me.FrMF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrMF.Size = New System.Drawing.Size(361, 65)
        Me.FrMF.TabIndex = 10
        Me.FrMF.TabStop = False
        Me.FrMF.Text = "Montant facturé"
        '
        '_OptEf_0
        '
        Me._OptEf_0.BackColor = System.Drawing.Color.Transparent
        Me._OptEf_0.CausesValidation = False
        Me._OptEf_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptEf_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEf.SetIndex(Me._OptEf_0, CType(0, Short))
        Me._OptEf_0.Location = New System.Drawing.Point(304, 37)
        Me._OptEf_0.Name = "_OptEf_0"
        Me._OptEf_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptEf_0.Size = New System.Drawing.Size(33, 16)
        Me._OptEf_0.TabIndex = 6
        Me._OptEf_0.TabStop = True
        Me._OptEf_0.Text = "€"
        Me._OptEf_0.UseVisualStyleBackColor = False
        '
        '_OptFf_0
        '
        Me._OptFf_0.BackColor = System.Drawing.Color.Transparent
        Me._OptFf_0.CausesValidation = False
        Me._OptFf_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptFf_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFf.SetIndex(Me._OptFf_0, CType(0, Short))
        Me._OptFf_0.Location = New System.Drawing.Point(304, 16)
        Me._OptFf_0.Name = "_OptFf_0"
        Me._OptFf_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptFf_0.Size = New System.Drawing.Size(33, 17)
        Me._OptFf_0.TabIndex = 5
        Me._OptFf_0.TabStop = True
        Me._OptFf_0.Text = "F"
        Me._OptFf_0.UseVisualStyleBackColor = False
        '
        '_TxtMonFac_0
        '
        Me._TxtMonFac_0.AcceptsReturn = True
        Me._TxtMonFac_0.BackColor = System.Drawing.SystemColors.Window
        Me._TxtMonFac_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._TxtMonFac_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMonFac.SetIndex(Me._TxtMonFac_0, CType(0, Short))
        Me._TxtMonFac_0.Location = New System.Drawing.Point(112, 12)
        Me._TxtMonFac_0.MaxLength = 0
        Me._TxtMonFac_0.Name = "_TxtMonFac_0"
        Me._TxtMonFac_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._TxtMonFac_0.Size = New System.Drawing.Size(176, 20)
        Me._TxtMonFac_0.TabIndex = 1
        '
        'FrmFrEu
        '
        Me.AcceptButton = Me.CmdCalcul
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(375, 279)
        Me.Controls.Add(Me.FrRendre)
        Me.Controls.Add(Me.FrMD)
        Me.Controls.Add(Me.CmdFermer)
        Me.Controls.Add(Me.CmdReinit)
        Me.Controls.Add(Me.CmdCalcul)
        Me.Controls.Add(Me.FrMF)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(283, 140)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFrEu"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Gestion des règlements Francs/Euros"
        Me.FrRendre.ResumeLayout(False)
        Me.FrMD.ResumeLayout(False)
        Me.FrMD.PerformLayout()
        Me.FrMF.ResumeLayout(False)
        Me.FrMF.PerformLayout()
        CType(Me.OptEd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OptEf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OptFd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OptFf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtMonDon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtMonFac, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
