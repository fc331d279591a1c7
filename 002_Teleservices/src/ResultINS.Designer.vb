<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ResultINS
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
        Me.lbl_status = New System.Windows.Forms.Label()
        Me.GridINS = New System.Windows.Forms.DataGridView()
        Me.GB_nom = New System.Windows.Forms.GroupBox()
        Me.lblAncienNom = New System.Windows.Forms.Label()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.GB_prenom = New System.Windows.Forms.GroupBox()
        Me.lblAnciensPrenoms = New System.Windows.Forms.Label()
        Me.lblPrenoms = New System.Windows.Forms.Label()
        Me.GB_INS_actif = New System.Windows.Forms.GroupBox()
        Me.lblNIA = New System.Windows.Forms.Label()
        Me.lblCle = New System.Windows.Forms.Label()
        Me.lbl_titreCle = New System.Windows.Forms.Label()
        Me.lblNIR = New System.Windows.Forms.Label()
        Me.lbl_titreNIR = New System.Windows.Forms.Label()
        Me.lblOID = New System.Windows.Forms.Label()
        Me.lbl_titreOID = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblAncienLieuNaiss = New System.Windows.Forms.Label()
        Me.lblAncienneDateNaiss = New System.Windows.Forms.Label()
        Me.lblLieuNaissance = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDateNaissance = New System.Windows.Forms.Label()
        Me.lbl_titreDate = New System.Windows.Forms.Label()
        Me.GBsexe = New System.Windows.Forms.GroupBox()
        Me.lblSexe = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GB_Doc = New System.Windows.Forms.GroupBox()
        Me.lblDoc = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.col_OID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_NIR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_Cle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.GridINS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_nom.SuspendLayout()
        Me.GB_prenom.SuspendLayout()
        Me.GB_INS_actif.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GBsexe.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GB_Doc.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_status
        '
        Me.lbl_status.AutoSize = True
        Me.lbl_status.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.lbl_status.Location = New System.Drawing.Point(4, 573)
        Me.lbl_status.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_status.Name = "lbl_status"
        Me.lbl_status.Size = New System.Drawing.Size(107, 16)
        Me.lbl_status.TabIndex = 0
        Me.lbl_status.Text = "status du service"
        '
        'GridINS
        '
        Me.GridINS.AllowUserToAddRows = False
        Me.GridINS.AllowUserToDeleteRows = False
        Me.GridINS.BackgroundColor = System.Drawing.Color.White
        Me.GridINS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridINS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_OID, Me.col_NIR, Me.col_Cle})
        Me.GridINS.Location = New System.Drawing.Point(11, 23)
        Me.GridINS.Margin = New System.Windows.Forms.Padding(4)
        Me.GridINS.Name = "GridINS"
        Me.GridINS.ReadOnly = True
        Me.GridINS.Size = New System.Drawing.Size(333, 79)
        Me.GridINS.TabIndex = 1
        '
        'GB_nom
        '
        Me.GB_nom.BackColor = System.Drawing.Color.SkyBlue
        Me.GB_nom.Controls.Add(Me.lblAncienNom)
        Me.GB_nom.Controls.Add(Me.lblNom)
        Me.GB_nom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_nom.Location = New System.Drawing.Point(15, 15)
        Me.GB_nom.Margin = New System.Windows.Forms.Padding(4)
        Me.GB_nom.Name = "GB_nom"
        Me.GB_nom.Padding = New System.Windows.Forms.Padding(4)
        Me.GB_nom.Size = New System.Drawing.Size(350, 47)
        Me.GB_nom.TabIndex = 2
        Me.GB_nom.TabStop = False
        Me.GB_nom.Text = "Nom de Naissance"
        '
        'lblAncienNom
        '
        Me.lblAncienNom.AutoSize = True
        Me.lblAncienNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAncienNom.ForeColor = System.Drawing.Color.Red
        Me.lblAncienNom.Location = New System.Drawing.Point(183, 21)
        Me.lblAncienNom.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAncienNom.Name = "lblAncienNom"
        Me.lblAncienNom.Size = New System.Drawing.Size(83, 16)
        Me.lblAncienNom.TabIndex = 1
        Me.lblAncienNom.Text = "Nom_patient"
        Me.lblAncienNom.Visible = False
        '
        'lblNom
        '
        Me.lblNom.AutoSize = True
        Me.lblNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNom.ForeColor = System.Drawing.Color.Navy
        Me.lblNom.Location = New System.Drawing.Point(13, 21)
        Me.lblNom.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Size = New System.Drawing.Size(83, 16)
        Me.lblNom.TabIndex = 0
        Me.lblNom.Text = "Nom_patient"
        '
        'GB_prenom
        '
        Me.GB_prenom.BackColor = System.Drawing.Color.SkyBlue
        Me.GB_prenom.Controls.Add(Me.lblAnciensPrenoms)
        Me.GB_prenom.Controls.Add(Me.lblPrenoms)
        Me.GB_prenom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_prenom.Location = New System.Drawing.Point(15, 69)
        Me.GB_prenom.Margin = New System.Windows.Forms.Padding(4)
        Me.GB_prenom.Name = "GB_prenom"
        Me.GB_prenom.Padding = New System.Windows.Forms.Padding(4)
        Me.GB_prenom.Size = New System.Drawing.Size(350, 79)
        Me.GB_prenom.TabIndex = 3
        Me.GB_prenom.TabStop = False
        Me.GB_prenom.Text = "Prénom(s) de Naissance"
        '
        'lblAnciensPrenoms
        '
        Me.lblAnciensPrenoms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnciensPrenoms.ForeColor = System.Drawing.Color.Red
        Me.lblAnciensPrenoms.Location = New System.Drawing.Point(186, 19)
        Me.lblAnciensPrenoms.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnciensPrenoms.Name = "lblAnciensPrenoms"
        Me.lblAnciensPrenoms.Size = New System.Drawing.Size(156, 55)
        Me.lblAnciensPrenoms.TabIndex = 3
        Me.lblAnciensPrenoms.Text = "Prenoms_patient"
        Me.lblAnciensPrenoms.Visible = False
        '
        'lblPrenoms
        '
        Me.lblPrenoms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrenoms.ForeColor = System.Drawing.Color.Navy
        Me.lblPrenoms.Location = New System.Drawing.Point(13, 20)
        Me.lblPrenoms.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPrenoms.Name = "lblPrenoms"
        Me.lblPrenoms.Size = New System.Drawing.Size(165, 55)
        Me.lblPrenoms.TabIndex = 1
        Me.lblPrenoms.Text = "Prenoms_patient"
        '
        'GB_INS_actif
        '
        Me.GB_INS_actif.Controls.Add(Me.lblNIA)
        Me.GB_INS_actif.Controls.Add(Me.lblCle)
        Me.GB_INS_actif.Controls.Add(Me.lbl_titreCle)
        Me.GB_INS_actif.Controls.Add(Me.lblNIR)
        Me.GB_INS_actif.Controls.Add(Me.lbl_titreNIR)
        Me.GB_INS_actif.Controls.Add(Me.lblOID)
        Me.GB_INS_actif.Controls.Add(Me.lbl_titreOID)
        Me.GB_INS_actif.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_INS_actif.Location = New System.Drawing.Point(13, 295)
        Me.GB_INS_actif.Margin = New System.Windows.Forms.Padding(4)
        Me.GB_INS_actif.Name = "GB_INS_actif"
        Me.GB_INS_actif.Padding = New System.Windows.Forms.Padding(4)
        Me.GB_INS_actif.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GB_INS_actif.Size = New System.Drawing.Size(352, 96)
        Me.GB_INS_actif.TabIndex = 4
        Me.GB_INS_actif.TabStop = False
        Me.GB_INS_actif.Text = "INS Actif"
        '
        'lblNIA
        '
        Me.lblNIA.AutoSize = True
        Me.lblNIA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNIA.ForeColor = System.Drawing.Color.Chocolate
        Me.lblNIA.Location = New System.Drawing.Point(201, 31)
        Me.lblNIA.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNIA.Name = "lblNIA"
        Me.lblNIA.Size = New System.Drawing.Size(132, 15)
        Me.lblNIA.TabIndex = 6
        Me.lblNIA.Text = "Numéro temporaire"
        Me.lblNIA.Visible = False
        '
        'lblCle
        '
        Me.lblCle.AutoSize = True
        Me.lblCle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCle.ForeColor = System.Drawing.Color.Navy
        Me.lblCle.Location = New System.Drawing.Point(276, 59)
        Me.lblCle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCle.Name = "lblCle"
        Me.lblCle.Size = New System.Drawing.Size(53, 15)
        Me.lblCle.TabIndex = 5
        Me.lblCle.Text = "Cle_NIR"
        Me.lblCle.Visible = False
        '
        'lbl_titreCle
        '
        Me.lbl_titreCle.AutoSize = True
        Me.lbl_titreCle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titreCle.Location = New System.Drawing.Point(234, 59)
        Me.lbl_titreCle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_titreCle.Name = "lbl_titreCle"
        Me.lbl_titreCle.Size = New System.Drawing.Size(34, 15)
        Me.lbl_titreCle.TabIndex = 4
        Me.lbl_titreCle.Text = "Clé : "
        Me.lbl_titreCle.Visible = False
        '
        'lblNIR
        '
        Me.lblNIR.AutoSize = True
        Me.lblNIR.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNIR.ForeColor = System.Drawing.Color.Navy
        Me.lblNIR.Location = New System.Drawing.Point(115, 59)
        Me.lblNIR.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNIR.Name = "lblNIR"
        Me.lblNIR.Size = New System.Drawing.Size(73, 15)
        Me.lblNIR.TabIndex = 3
        Me.lblNIR.Text = "NIR_Patient"
        '
        'lbl_titreNIR
        '
        Me.lbl_titreNIR.AutoSize = True
        Me.lbl_titreNIR.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titreNIR.Location = New System.Drawing.Point(8, 59)
        Me.lbl_titreNIR.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_titreNIR.Name = "lbl_titreNIR"
        Me.lbl_titreNIR.Size = New System.Drawing.Size(105, 15)
        Me.lbl_titreNIR.TabIndex = 2
        Me.lbl_titreNIR.Text = "MATRICULE INS :"
        '
        'lblOID
        '
        Me.lblOID.AutoSize = True
        Me.lblOID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOID.ForeColor = System.Drawing.Color.Navy
        Me.lblOID.Location = New System.Drawing.Point(46, 31)
        Me.lblOID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOID.Name = "lblOID"
        Me.lblOID.Size = New System.Drawing.Size(72, 15)
        Me.lblOID.TabIndex = 1
        Me.lblOID.Text = "OID_patient"
        '
        'lbl_titreOID
        '
        Me.lbl_titreOID.AutoSize = True
        Me.lbl_titreOID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titreOID.Location = New System.Drawing.Point(8, 31)
        Me.lbl_titreOID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_titreOID.Name = "lbl_titreOID"
        Me.lbl_titreOID.Size = New System.Drawing.Size(40, 15)
        Me.lbl_titreOID.TabIndex = 0
        Me.lbl_titreOID.Text = "O.I.D :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblAncienLieuNaiss)
        Me.GroupBox1.Controls.Add(Me.lblAncienneDateNaiss)
        Me.GroupBox1.Controls.Add(Me.lblLieuNaissance)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblDateNaissance)
        Me.GroupBox1.Controls.Add(Me.lbl_titreDate)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 206)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(350, 81)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Naissance"
        '
        'lblAncienLieuNaiss
        '
        Me.lblAncienLieuNaiss.AutoSize = True
        Me.lblAncienLieuNaiss.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAncienLieuNaiss.ForeColor = System.Drawing.Color.Red
        Me.lblAncienLieuNaiss.Location = New System.Drawing.Point(251, 53)
        Me.lblAncienLieuNaiss.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAncienLieuNaiss.Name = "lblAncienLieuNaiss"
        Me.lblAncienLieuNaiss.Size = New System.Drawing.Size(85, 15)
        Me.lblAncienLieuNaiss.TabIndex = 11
        Me.lblAncienLieuNaiss.Text = "lieuNaissance"
        Me.lblAncienLieuNaiss.UseMnemonic = False
        Me.lblAncienLieuNaiss.Visible = False
        '
        'lblAncienneDateNaiss
        '
        Me.lblAncienneDateNaiss.AutoSize = True
        Me.lblAncienneDateNaiss.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAncienneDateNaiss.ForeColor = System.Drawing.Color.Red
        Me.lblAncienneDateNaiss.Location = New System.Drawing.Point(251, 19)
        Me.lblAncienneDateNaiss.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAncienneDateNaiss.Name = "lblAncienneDateNaiss"
        Me.lblAncienneDateNaiss.Size = New System.Drawing.Size(99, 16)
        Me.lblAncienneDateNaiss.TabIndex = 10
        Me.lblAncienneDateNaiss.Text = "dateNaissance"
        Me.lblAncienneDateNaiss.Visible = False
        '
        'lblLieuNaissance
        '
        Me.lblLieuNaissance.AutoSize = True
        Me.lblLieuNaissance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLieuNaissance.ForeColor = System.Drawing.Color.Navy
        Me.lblLieuNaissance.Location = New System.Drawing.Point(144, 53)
        Me.lblLieuNaissance.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLieuNaissance.Name = "lblLieuNaissance"
        Me.lblLieuNaissance.Size = New System.Drawing.Size(85, 15)
        Me.lblLieuNaissance.TabIndex = 9
        Me.lblLieuNaissance.Text = "lieuNaissance"
        Me.lblLieuNaissance.UseMnemonic = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 53)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(122, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Lieu de naissance :"
        '
        'lblDateNaissance
        '
        Me.lblDateNaissance.AutoSize = True
        Me.lblDateNaissance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateNaissance.ForeColor = System.Drawing.Color.Navy
        Me.lblDateNaissance.Location = New System.Drawing.Point(148, 20)
        Me.lblDateNaissance.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDateNaissance.Name = "lblDateNaissance"
        Me.lblDateNaissance.Size = New System.Drawing.Size(99, 16)
        Me.lblDateNaissance.TabIndex = 7
        Me.lblDateNaissance.Text = "dateNaissance"
        '
        'lbl_titreDate
        '
        Me.lbl_titreDate.AutoSize = True
        Me.lbl_titreDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titreDate.Location = New System.Drawing.Point(13, 20)
        Me.lbl_titreDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_titreDate.Name = "lbl_titreDate"
        Me.lbl_titreDate.Size = New System.Drawing.Size(126, 16)
        Me.lbl_titreDate.TabIndex = 6
        Me.lbl_titreDate.Text = "Date de naissance :"
        '
        'GBsexe
        '
        Me.GBsexe.Controls.Add(Me.lblSexe)
        Me.GBsexe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBsexe.Location = New System.Drawing.Point(15, 156)
        Me.GBsexe.Margin = New System.Windows.Forms.Padding(4)
        Me.GBsexe.Name = "GBsexe"
        Me.GBsexe.Padding = New System.Windows.Forms.Padding(4)
        Me.GBsexe.Size = New System.Drawing.Size(350, 42)
        Me.GBsexe.TabIndex = 6
        Me.GBsexe.TabStop = False
        Me.GBsexe.Text = "Sexe"
        '
        'lblSexe
        '
        Me.lblSexe.AutoSize = True
        Me.lblSexe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSexe.Location = New System.Drawing.Point(12, 20)
        Me.lblSexe.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSexe.Name = "lblSexe"
        Me.lblSexe.Size = New System.Drawing.Size(55, 16)
        Me.lblSexe.TabIndex = 0
        Me.lblSexe.Text = "Homme"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GridINS)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(13, 399)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(352, 112)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Historique INS"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(292, 573)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GB_Doc
        '
        Me.GB_Doc.BackColor = System.Drawing.Color.SkyBlue
        Me.GB_Doc.Controls.Add(Me.lblDoc)
        Me.GB_Doc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_Doc.Location = New System.Drawing.Point(15, 519)
        Me.GB_Doc.Margin = New System.Windows.Forms.Padding(4)
        Me.GB_Doc.Name = "GB_Doc"
        Me.GB_Doc.Padding = New System.Windows.Forms.Padding(4)
        Me.GB_Doc.Size = New System.Drawing.Size(350, 47)
        Me.GB_Doc.TabIndex = 3
        Me.GB_Doc.TabStop = False
        Me.GB_Doc.Text = "Type de document d'identité"
        Me.GB_Doc.Visible = False
        '
        'lblDoc
        '
        Me.lblDoc.AutoSize = True
        Me.lblDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDoc.ForeColor = System.Drawing.Color.Navy
        Me.lblDoc.Location = New System.Drawing.Point(13, 21)
        Me.lblDoc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDoc.Name = "lblDoc"
        Me.lblDoc.Size = New System.Drawing.Size(80, 16)
        Me.lblDoc.TabIndex = 0
        Me.lblDoc.Text = "doc_identite"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(131, 573)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Annuler"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'col_OID
        '
        Me.col_OID.HeaderText = "O.I.D"
        Me.col_OID.Name = "col_OID"
        Me.col_OID.ReadOnly = True
        Me.col_OID.Width = 110
        '
        'col_NIR
        '
        Me.col_NIR.HeaderText = "MATRICULE INS"
        Me.col_NIR.Name = "col_NIR"
        Me.col_NIR.ReadOnly = True
        Me.col_NIR.Width = 140
        '
        'col_Cle
        '
        Me.col_Cle.HeaderText = "Clé"
        Me.col_Cle.Name = "col_Cle"
        Me.col_Cle.ReadOnly = True
        Me.col_Cle.Width = 38
        '
        'ResultINS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SkyBlue
        Me.ClientSize = New System.Drawing.Size(377, 605)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GB_Doc)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GBsexe)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GB_INS_actif)
        Me.Controls.Add(Me.GB_prenom)
        Me.Controls.Add(Me.GB_nom)
        Me.Controls.Add(Me.lbl_status)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResultINS"
        Me.ShowIcon = False
        Me.Text = "ResultINS"
        CType(Me.GridINS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_nom.ResumeLayout(False)
        Me.GB_nom.PerformLayout()
        Me.GB_prenom.ResumeLayout(False)
        Me.GB_INS_actif.ResumeLayout(False)
        Me.GB_INS_actif.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GBsexe.ResumeLayout(False)
        Me.GBsexe.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GB_Doc.ResumeLayout(False)
        Me.GB_Doc.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_status As Label
    Friend WithEvents GridINS As DataGridView
    Friend WithEvents GB_nom As GroupBox
    Friend WithEvents GB_prenom As GroupBox
    Friend WithEvents DocumentRegistry_Service1 As DMPLibrary.DocumentRegistry_Service2.IDocumentRegistry_Service
    Friend WithEvents GB_INS_actif As GroupBox
    Friend WithEvents lbl_titreOID As Label
    Friend WithEvents lblCle As Label
    Friend WithEvents lbl_titreCle As Label
    Friend WithEvents lblNIR As Label
    Friend WithEvents lbl_titreNIR As Label
    Friend WithEvents lblOID As Label
    Friend WithEvents lblNom As Label
    Friend WithEvents lblPrenoms As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblLieuNaissance As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblDateNaissance As Label
    Friend WithEvents lbl_titreDate As Label
    Friend WithEvents GBsexe As GroupBox
    Friend WithEvents lblSexe As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblNIA As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents GB_Doc As GroupBox
    Friend WithEvents lblDoc As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents lblAncienNom As Label
    Friend WithEvents lblAncienLieuNaiss As Label
    Friend WithEvents lblAncienneDateNaiss As Label
    Friend WithEvents lblAnciensPrenoms As Label
    Friend WithEvents col_OID As DataGridViewTextBoxColumn
    Friend WithEvents col_NIR As DataGridViewTextBoxColumn
    Friend WithEvents col_Cle As DataGridViewTextBoxColumn
End Class
