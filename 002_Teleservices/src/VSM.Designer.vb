<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VSM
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
        Me._y1_4 = New System.Windows.Forms.Label()
        Me._y1_3 = New System.Windows.Forms.Label()
        Me.label_ant_obs = New System.Windows.Forms.Label()
        Me._y1_1 = New System.Windows.Forms.Label()
        Me._y1_0 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lATCDMed = New System.Windows.Forms.ListView()
        Me.lATCDChir = New System.Windows.Forms.ListView()
        Me.lAll = New System.Windows.Forms.ListView()
        Me.lPatho = New System.Windows.Forms.ListView()
        Me.lATCDFamil = New System.Windows.Forms.ListView()
        Me.lALD = New System.Windows.Forms.ListView()
        Me.lFactRisquesPro = New System.Windows.Forms.ListView()
        Me.lFactRisquesFamil = New System.Windows.Forms.ListView()
        Me.lPtVigilance = New System.Windows.Forms.ListView()
        Me.lAutres = New System.Windows.Forms.ListView()
        Me.btIntegrer = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.lDispositifsMedicaux = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lEffetsIndesirables = New System.Windows.Forms.ListView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lStatutFonctionel = New System.Windows.Forms.ListView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lGrossesses = New System.Windows.Forms.ListView()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lDirectivesAnticipees = New System.Windows.Forms.ListView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lSignesVitaux = New System.Windows.Forms.ListView()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lVaccins = New System.Windows.Forms.ListView()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lDocuments = New System.Windows.Forms.ListView()
        Me.lblDocuments = New System.Windows.Forms.Label()
        Me.rtbPlanDeSoins = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        '_y1_4
        '
        Me._y1_4.AutoSize = True
        Me._y1_4.BackColor = System.Drawing.Color.Transparent
        Me._y1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._y1_4.Enabled = False
        Me._y1_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y1_4.ForeColor = System.Drawing.Color.Maroon
        Me._y1_4.Location = New System.Drawing.Point(687, 315)
        Me._y1_4.Name = "_y1_4"
        Me._y1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._y1_4.Size = New System.Drawing.Size(147, 24)
        Me._y1_4.TabIndex = 27
        Me._y1_4.Text = "ATCD Familiaux"
        '
        '_y1_3
        '
        Me._y1_3.AutoSize = True
        Me._y1_3.BackColor = System.Drawing.Color.Transparent
        Me._y1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._y1_3.Enabled = False
        Me._y1_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y1_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._y1_3.Location = New System.Drawing.Point(189, 640)
        Me._y1_3.Name = "_y1_3"
        Me._y1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._y1_3.Size = New System.Drawing.Size(83, 24)
        Me._y1_3.TabIndex = 26
        Me._y1_3.Text = "Allergies"
        '
        'label_ant_obs
        '
        Me.label_ant_obs.AutoSize = True
        Me.label_ant_obs.BackColor = System.Drawing.Color.Transparent
        Me.label_ant_obs.Cursor = System.Windows.Forms.Cursors.Default
        Me.label_ant_obs.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_ant_obs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.label_ant_obs.Location = New System.Drawing.Point(189, 315)
        Me.label_ant_obs.Name = "label_ant_obs"
        Me.label_ant_obs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.label_ant_obs.Size = New System.Drawing.Size(108, 24)
        Me.label_ant_obs.TabIndex = 25
        Me.label_ant_obs.Text = "Pathologies"
        '
        '_y1_1
        '
        Me._y1_1.AutoSize = True
        Me._y1_1.BackColor = System.Drawing.Color.Transparent
        Me._y1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._y1_1.Enabled = False
        Me._y1_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y1_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._y1_1.Location = New System.Drawing.Point(661, 9)
        Me._y1_1.Name = "_y1_1"
        Me._y1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._y1_1.Size = New System.Drawing.Size(173, 24)
        Me._y1_1.TabIndex = 24
        Me._y1_1.Text = "ATCD Chirurgicaux"
        '
        '_y1_0
        '
        Me._y1_0.AutoSize = True
        Me._y1_0.BackColor = System.Drawing.Color.Transparent
        Me._y1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._y1_0.Enabled = False
        Me._y1_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y1_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._y1_0.Location = New System.Drawing.Point(166, 9)
        Me._y1_0.Name = "_y1_0"
        Me._y1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._y1_0.Size = New System.Drawing.Size(149, 24)
        Me._y1_0.TabIndex = 23
        Me._y1_0.Text = "ATCD Médicaux"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Maroon
        Me.Label2.Location = New System.Drawing.Point(618, 1022)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(269, 24)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Facteurs de Risques Familiaux"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Enabled = False
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(618, 1373)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(281, 24)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Traitement au Long Cours (ALD)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(118, 1022)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(300, 24)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Facteurs de Risques Professionels"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Enabled = False
        Me.Label5.ForeColor = System.Drawing.Color.Maroon
        Me.Label5.Location = New System.Drawing.Point(460, 2692)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Autres"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(171, 2416)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(171, 24)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Points de Vigilance"
        '
        'lATCDMed
        '
        Me.lATCDMed.CheckBoxes = True
        Me.lATCDMed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lATCDMed.HideSelection = False
        Me.lATCDMed.Location = New System.Drawing.Point(12, 42)
        Me.lATCDMed.Name = "lATCDMed"
        Me.lATCDMed.Size = New System.Drawing.Size(480, 245)
        Me.lATCDMed.TabIndex = 40
        Me.lATCDMed.UseCompatibleStateImageBehavior = False
        '
        'lATCDChir
        '
        Me.lATCDChir.CheckBoxes = True
        Me.lATCDChir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lATCDChir.HideSelection = False
        Me.lATCDChir.Location = New System.Drawing.Point(516, 42)
        Me.lATCDChir.Name = "lATCDChir"
        Me.lATCDChir.Size = New System.Drawing.Size(468, 245)
        Me.lATCDChir.TabIndex = 41
        Me.lATCDChir.UseCompatibleStateImageBehavior = False
        '
        'lAll
        '
        Me.lAll.CheckBoxes = True
        Me.lAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lAll.HideSelection = False
        Me.lAll.Location = New System.Drawing.Point(12, 687)
        Me.lAll.Name = "lAll"
        Me.lAll.Size = New System.Drawing.Size(480, 319)
        Me.lAll.TabIndex = 42
        Me.lAll.UseCompatibleStateImageBehavior = False
        '
        'lPatho
        '
        Me.lPatho.CheckBoxes = True
        Me.lPatho.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lPatho.HideSelection = False
        Me.lPatho.Location = New System.Drawing.Point(12, 346)
        Me.lPatho.Name = "lPatho"
        Me.lPatho.Size = New System.Drawing.Size(480, 266)
        Me.lPatho.TabIndex = 43
        Me.lPatho.UseCompatibleStateImageBehavior = False
        '
        'lATCDFamil
        '
        Me.lATCDFamil.CheckBoxes = True
        Me.lATCDFamil.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lATCDFamil.HideSelection = False
        Me.lATCDFamil.Location = New System.Drawing.Point(516, 346)
        Me.lATCDFamil.Name = "lATCDFamil"
        Me.lATCDFamil.Size = New System.Drawing.Size(468, 266)
        Me.lATCDFamil.TabIndex = 44
        Me.lATCDFamil.UseCompatibleStateImageBehavior = False
        '
        'lALD
        '
        Me.lALD.CheckBoxes = True
        Me.lALD.HideSelection = False
        Me.lALD.Location = New System.Drawing.Point(510, 1413)
        Me.lALD.Name = "lALD"
        Me.lALD.Size = New System.Drawing.Size(474, 195)
        Me.lALD.TabIndex = 45
        Me.lALD.UseCompatibleStateImageBehavior = False
        '
        'lFactRisquesPro
        '
        Me.lFactRisquesPro.CheckBoxes = True
        Me.lFactRisquesPro.HideSelection = False
        Me.lFactRisquesPro.Location = New System.Drawing.Point(12, 1053)
        Me.lFactRisquesPro.Name = "lFactRisquesPro"
        Me.lFactRisquesPro.Size = New System.Drawing.Size(480, 307)
        Me.lFactRisquesPro.TabIndex = 46
        Me.lFactRisquesPro.UseCompatibleStateImageBehavior = False
        '
        'lFactRisquesFamil
        '
        Me.lFactRisquesFamil.CheckBoxes = True
        Me.lFactRisquesFamil.HideSelection = False
        Me.lFactRisquesFamil.Location = New System.Drawing.Point(510, 1053)
        Me.lFactRisquesFamil.Name = "lFactRisquesFamil"
        Me.lFactRisquesFamil.Size = New System.Drawing.Size(474, 307)
        Me.lFactRisquesFamil.TabIndex = 47
        Me.lFactRisquesFamil.UseCompatibleStateImageBehavior = False
        '
        'lPtVigilance
        '
        Me.lPtVigilance.CheckBoxes = True
        Me.lPtVigilance.HideSelection = False
        Me.lPtVigilance.Location = New System.Drawing.Point(12, 2452)
        Me.lPtVigilance.Name = "lPtVigilance"
        Me.lPtVigilance.Size = New System.Drawing.Size(474, 237)
        Me.lPtVigilance.TabIndex = 48
        Me.lPtVigilance.UseCompatibleStateImageBehavior = False
        '
        'lAutres
        '
        Me.lAutres.CheckBoxes = True
        Me.lAutres.HideSelection = False
        Me.lAutres.Location = New System.Drawing.Point(323, 2708)
        Me.lAutres.Name = "lAutres"
        Me.lAutres.Size = New System.Drawing.Size(333, 58)
        Me.lAutres.TabIndex = 49
        Me.lAutres.UseCompatibleStateImageBehavior = False
        '
        'btIntegrer
        '
        Me.btIntegrer.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btIntegrer.Location = New System.Drawing.Point(678, 2781)
        Me.btIntegrer.Name = "btIntegrer"
        Me.btIntegrer.Size = New System.Drawing.Size(149, 27)
        Me.btIntegrer.TabIndex = 50
        Me.btIntegrer.Text = "Intégrer"
        Me.btIntegrer.UseVisualStyleBackColor = True
        '
        'btAnnuler
        '
        Me.btAnnuler.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAnnuler.Location = New System.Drawing.Point(494, 2781)
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.Size = New System.Drawing.Size(149, 27)
        Me.btAnnuler.TabIndex = 51
        Me.btAnnuler.Text = "Annuler"
        Me.btAnnuler.UseVisualStyleBackColor = True
        '
        'lDispositifsMedicaux
        '
        Me.lDispositifsMedicaux.CheckBoxes = True
        Me.lDispositifsMedicaux.HideSelection = False
        Me.lDispositifsMedicaux.Location = New System.Drawing.Point(12, 1413)
        Me.lDispositifsMedicaux.Name = "lDispositifsMedicaux"
        Me.lDispositifsMedicaux.Size = New System.Drawing.Size(480, 195)
        Me.lDispositifsMedicaux.TabIndex = 53
        Me.lDispositifsMedicaux.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Enabled = False
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(145, 1373)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(180, 24)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Dispositifs Médicaux"
        '
        'lEffetsIndesirables
        '
        Me.lEffetsIndesirables.CheckBoxes = True
        Me.lEffetsIndesirables.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lEffetsIndesirables.HideSelection = False
        Me.lEffetsIndesirables.Location = New System.Drawing.Point(510, 687)
        Me.lEffetsIndesirables.Name = "lEffetsIndesirables"
        Me.lEffetsIndesirables.Size = New System.Drawing.Size(474, 319)
        Me.lEffetsIndesirables.TabIndex = 55
        Me.lEffetsIndesirables.UseCompatibleStateImageBehavior = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Enabled = False
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(673, 640)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(161, 24)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Effets Indésirables"
        '
        'lStatutFonctionel
        '
        Me.lStatutFonctionel.CheckBoxes = True
        Me.lStatutFonctionel.HideSelection = False
        Me.lStatutFonctionel.Location = New System.Drawing.Point(12, 1667)
        Me.lStatutFonctionel.Name = "lStatutFonctionel"
        Me.lStatutFonctionel.Size = New System.Drawing.Size(480, 195)
        Me.lStatutFonctionel.TabIndex = 59
        Me.lStatutFonctionel.UseCompatibleStateImageBehavior = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Enabled = False
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(145, 1629)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(149, 24)
        Me.Label8.TabIndex = 58
        Me.Label8.Text = "Statut Fonctionel"
        '
        'lGrossesses
        '
        Me.lGrossesses.CheckBoxes = True
        Me.lGrossesses.HideSelection = False
        Me.lGrossesses.Location = New System.Drawing.Point(505, 1667)
        Me.lGrossesses.Name = "lGrossesses"
        Me.lGrossesses.Size = New System.Drawing.Size(474, 195)
        Me.lGrossesses.TabIndex = 57
        Me.lGrossesses.UseCompatibleStateImageBehavior = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Enabled = False
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(696, 1629)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(108, 24)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "Grossesses"
        '
        'lDirectivesAnticipees
        '
        Me.lDirectivesAnticipees.CheckBoxes = True
        Me.lDirectivesAnticipees.HideSelection = False
        Me.lDirectivesAnticipees.Location = New System.Drawing.Point(3, 1932)
        Me.lDirectivesAnticipees.Name = "lDirectivesAnticipees"
        Me.lDirectivesAnticipees.Size = New System.Drawing.Size(480, 195)
        Me.lDirectivesAnticipees.TabIndex = 63
        Me.lDirectivesAnticipees.UseCompatibleStateImageBehavior = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Enabled = False
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(145, 1892)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(184, 24)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "Directives Anticipées"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Enabled = False
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(706, 2139)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(126, 24)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "Plan de Soins"
        '
        'lSignesVitaux
        '
        Me.lSignesVitaux.CheckBoxes = True
        Me.lSignesVitaux.HideSelection = False
        Me.lSignesVitaux.Location = New System.Drawing.Point(12, 2166)
        Me.lSignesVitaux.Name = "lSignesVitaux"
        Me.lSignesVitaux.Size = New System.Drawing.Size(471, 237)
        Me.lSignesVitaux.TabIndex = 65
        Me.lSignesVitaux.UseCompatibleStateImageBehavior = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(180, 2139)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(125, 24)
        Me.Label12.TabIndex = 64
        Me.Label12.Text = "Signes Vitaux"
        '
        'lVaccins
        '
        Me.lVaccins.CheckBoxes = True
        Me.lVaccins.HideSelection = False
        Me.lVaccins.Location = New System.Drawing.Point(508, 1932)
        Me.lVaccins.Name = "lVaccins"
        Me.lVaccins.Size = New System.Drawing.Size(471, 195)
        Me.lVaccins.TabIndex = 67
        Me.lVaccins.UseCompatibleStateImageBehavior = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(715, 1904)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(77, 24)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "Vaccins"
        '
        'lDocuments
        '
        Me.lDocuments.CheckBoxes = True
        Me.lDocuments.FullRowSelect = True
        Me.lDocuments.HideSelection = False
        Me.lDocuments.HoverSelection = True
        Me.lDocuments.Location = New System.Drawing.Point(513, 2452)
        Me.lDocuments.Name = "lDocuments"
        Me.lDocuments.Size = New System.Drawing.Size(471, 237)
        Me.lDocuments.TabIndex = 69
        Me.lDocuments.UseCompatibleStateImageBehavior = False
        '
        'lblDocuments
        '
        Me.lblDocuments.AutoSize = True
        Me.lblDocuments.BackColor = System.Drawing.Color.Transparent
        Me.lblDocuments.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDocuments.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocuments.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDocuments.Location = New System.Drawing.Point(706, 2425)
        Me.lblDocuments.Name = "lblDocuments"
        Me.lblDocuments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDocuments.Size = New System.Drawing.Size(106, 24)
        Me.lblDocuments.TabIndex = 68
        Me.lblDocuments.Text = "Documents"
        '
        'rtbPlanDeSoins
        '
        Me.rtbPlanDeSoins.Location = New System.Drawing.Point(513, 2166)
        Me.rtbPlanDeSoins.Name = "rtbPlanDeSoins"
        Me.rtbPlanDeSoins.Size = New System.Drawing.Size(471, 237)
        Me.rtbPlanDeSoins.TabIndex = 70
        Me.rtbPlanDeSoins.Text = ""
        '
        'VSM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1008, 661)
        Me.Controls.Add(Me.rtbPlanDeSoins)
        Me.Controls.Add(Me.lDocuments)
        Me.Controls.Add(Me.lblDocuments)
        Me.Controls.Add(Me.lVaccins)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lSignesVitaux)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lDirectivesAnticipees)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lStatutFonctionel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lGrossesses)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lEffetsIndesirables)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lDispositifsMedicaux)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btAnnuler)
        Me.Controls.Add(Me.btIntegrer)
        Me.Controls.Add(Me.lAutres)
        Me.Controls.Add(Me.lPtVigilance)
        Me.Controls.Add(Me.lFactRisquesFamil)
        Me.Controls.Add(Me.lFactRisquesPro)
        Me.Controls.Add(Me.lALD)
        Me.Controls.Add(Me.lATCDFamil)
        Me.Controls.Add(Me.lPatho)
        Me.Controls.Add(Me.lAll)
        Me.Controls.Add(Me.lATCDChir)
        Me.Controls.Add(Me.lATCDMed)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._y1_4)
        Me.Controls.Add(Me._y1_3)
        Me.Controls.Add(Me.label_ant_obs)
        Me.Controls.Add(Me._y1_1)
        Me.Controls.Add(Me._y1_0)
        Me.Name = "VSM"
        Me.Text = "VSM"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents _y1_4 As System.Windows.Forms.Label
    Public WithEvents _y1_3 As System.Windows.Forms.Label
    Public WithEvents label_ant_obs As System.Windows.Forms.Label
    Public WithEvents _y1_1 As System.Windows.Forms.Label
    Public WithEvents _y1_0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lATCDMed As System.Windows.Forms.ListView
    Friend WithEvents lATCDChir As System.Windows.Forms.ListView
    Friend WithEvents lAll As System.Windows.Forms.ListView
    Friend WithEvents lPatho As System.Windows.Forms.ListView
    Friend WithEvents lATCDFamil As System.Windows.Forms.ListView
    Friend WithEvents lALD As System.Windows.Forms.ListView
    Friend WithEvents lFactRisquesPro As System.Windows.Forms.ListView
    Friend WithEvents lFactRisquesFamil As System.Windows.Forms.ListView
    Friend WithEvents lPtVigilance As System.Windows.Forms.ListView
    Friend WithEvents lAutres As System.Windows.Forms.ListView
    Friend WithEvents btIntegrer As System.Windows.Forms.Button
    Friend WithEvents btAnnuler As System.Windows.Forms.Button
    Friend WithEvents lDispositifsMedicaux As System.Windows.Forms.ListView
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lEffetsIndesirables As System.Windows.Forms.ListView
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lStatutFonctionel As System.Windows.Forms.ListView
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lGrossesses As System.Windows.Forms.ListView
    Public WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lDirectivesAnticipees As System.Windows.Forms.ListView
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lSignesVitaux As System.Windows.Forms.ListView
    Public WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lVaccins As System.Windows.Forms.ListView
    Public WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lDocuments As System.Windows.Forms.ListView
    Public WithEvents lblDocuments As System.Windows.Forms.Label
    Friend WithEvents rtbPlanDeSoins As System.Windows.Forms.RichTextBox
End Class
