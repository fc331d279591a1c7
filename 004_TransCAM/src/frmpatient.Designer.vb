Partial Friend Class frmpatient
    ' The patients' form: the search and its list, the patient's and the insured's boxes (Text_Renamed 0 to
    ' 31, as the module code reads them by index) and the complementary cover, with the buttons that the
    ' form's subs and gmanuelle's serve.
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.adrErreurToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Text_Renamed = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me._Text_0 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._Text_1 = New System.Windows.Forms.TextBox()
        Me.lnom = New System.Windows.Forms.Label()
        Me._Text_2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._Text_3 = New System.Windows.Forms.TextBox()
        Me.lpnom = New System.Windows.Forms.Label()
        Me._Text_4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._Text_8 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text10 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._Text_27 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me._Text_5 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me._Text_6 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me._Text_7 = New System.Windows.Forms.TextBox()
        Me._Label2_16 = New System.Windows.Forms.Label()
        Me.cbNirFictif = New System.Windows.Forms.ComboBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me._Text_9 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me._Text_10 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me._Text_11 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me._Text_12 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me._Text_13 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me._Text_15 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me._Text_16 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me._Text_26 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me._Text_17 = New System.Windows.Forms.TextBox()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me._Text_18 = New System.Windows.Forms.TextBox()
        Me._Label2_2 = New System.Windows.Forms.Label()
        Me._Text_19 = New System.Windows.Forms.TextBox()
        Me._Label2_3 = New System.Windows.Forms.Label()
        Me._Text_20 = New System.Windows.Forms.TextBox()
        Me._Label2_14 = New System.Windows.Forms.Label()
        Me._Text_21 = New System.Windows.Forms.TextBox()
        Me._Label2_15 = New System.Windows.Forms.Label()
        Me._Text_22 = New System.Windows.Forms.TextBox()
        Me._Label2_17 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me._Label2_5 = New System.Windows.Forms.Label()
        Me._Text_23 = New System.Windows.Forms.TextBox()
        Me._Label2_4 = New System.Windows.Forms.Label()
        Me._Text_24 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me._Text_25 = New System.Windows.Forms.TextBox()
        Me._Label2_7 = New System.Windows.Forms.Label()
        Me._Text_29 = New System.Windows.Forms.TextBox()
        Me._Label2_6 = New System.Windows.Forms.Label()
        Me._Text_28 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me._Text_30 = New System.Windows.Forms.TextBox()
        Me._Label2_8 = New System.Windows.Forms.Label()
        Me._Text_31 = New System.Windows.Forms.TextBox()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Text5 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Text6 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.aiguillageSTS = New System.Windows.Forms.TextBox()
        Me._Text_14 = New System.Windows.Forms.TextBox()
        Me.ServiceADRLbl = New System.Windows.Forms.Label()
        Me.Label_ADR = New System.Windows.Forms.Label()
        Me.Button_ADR = New System.Windows.Forms.Button()
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.critrech = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.lispat = New System.Windows.Forms.ListBox()
        Me.nouveau = New System.Windows.Forms.Button()
        Me.modifier = New System.Windows.Forms.Button()
        Me.supprimer = New System.Windows.Forms.Button()
        Me.cok = New System.Windows.Forms.Button()
        Me.cann = New System.Windows.Forms.Button()
        CType(Me.Text_Renamed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Label3.Location = New System.Drawing.Point(310, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(190, 14)
        Me.Label3.Text = "N° de dossier"
        Me._Text_0.Location = New System.Drawing.Point(310, 23)
        Me._Text_0.Name = "_Text_0"
        Me._Text_0.Size = New System.Drawing.Size(190, 20)
        Me.Label4.Location = New System.Drawing.Point(310, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(190, 14)
        Me.Label4.Text = "Créé le"
        Me._Text_1.Location = New System.Drawing.Point(310, 65)
        Me._Text_1.Name = "_Text_1"
        Me._Text_1.Size = New System.Drawing.Size(190, 20)
        Me.lnom.Location = New System.Drawing.Point(310, 92)
        Me.lnom.Name = "lnom"
        Me.lnom.Size = New System.Drawing.Size(190, 14)
        Me.lnom.Text = "Nom"
        Me._Text_2.Location = New System.Drawing.Point(310, 107)
        Me._Text_2.Name = "_Text_2"
        Me._Text_2.Size = New System.Drawing.Size(190, 20)
        Me.Label5.Location = New System.Drawing.Point(310, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(190, 14)
        Me.Label5.Text = "Nom de jeune fille"
        Me._Text_3.Location = New System.Drawing.Point(310, 149)
        Me._Text_3.Name = "_Text_3"
        Me._Text_3.Size = New System.Drawing.Size(190, 20)
        Me.lpnom.Location = New System.Drawing.Point(310, 176)
        Me.lpnom.Name = "lpnom"
        Me.lpnom.Size = New System.Drawing.Size(190, 14)
        Me.lpnom.Text = "Prénom"
        Me._Text_4.Location = New System.Drawing.Point(310, 191)
        Me._Text_4.Name = "_Text_4"
        Me._Text_4.Size = New System.Drawing.Size(190, 20)
        Me.Label6.Location = New System.Drawing.Point(310, 218)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(190, 14)
        Me.Label6.Text = "Date de naissance"
        Me._Text_8.Location = New System.Drawing.Point(310, 233)
        Me._Text_8.Name = "_Text_8"
        Me._Text_8.Size = New System.Drawing.Size(190, 20)
        Me.Label7.Location = New System.Drawing.Point(310, 260)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(190, 14)
        Me.Label7.Text = "Rang gémellaire"
        Me.Text10.Location = New System.Drawing.Point(310, 275)
        Me.Text10.Name = "Text10"
        Me.Text10.Size = New System.Drawing.Size(190, 20)
        Me.Label8.Location = New System.Drawing.Point(310, 302)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(190, 14)
        Me.Label8.Text = "Qualité"
        Me._Text_27.Location = New System.Drawing.Point(310, 317)
        Me._Text_27.Name = "_Text_27"
        Me._Text_27.Size = New System.Drawing.Size(190, 20)
        Me.Label9.Location = New System.Drawing.Point(310, 344)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(190, 14)
        Me.Label9.Text = "Adresse"
        Me._Text_5.Location = New System.Drawing.Point(310, 359)
        Me._Text_5.Name = "_Text_5"
        Me._Text_5.Size = New System.Drawing.Size(190, 20)
        Me.Label10.Location = New System.Drawing.Point(310, 386)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(190, 14)
        Me.Label10.Text = "Code postal"
        Me._Text_6.Location = New System.Drawing.Point(310, 401)
        Me._Text_6.Name = "_Text_6"
        Me._Text_6.Size = New System.Drawing.Size(190, 20)
        Me.Label11.Location = New System.Drawing.Point(310, 428)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(190, 14)
        Me.Label11.Text = "Ville"
        Me._Text_7.Location = New System.Drawing.Point(310, 443)
        Me._Text_7.Name = "_Text_7"
        Me._Text_7.Size = New System.Drawing.Size(190, 20)
        Me._Label2_16.Location = New System.Drawing.Point(310, 470)
        Me._Label2_16.Name = "_Label2_16"
        Me._Label2_16.Size = New System.Drawing.Size(190, 14)
        Me._Label2_16.Text = "NIR fictif"
        Me.cbNirFictif.Location = New System.Drawing.Point(310, 485)
        Me.cbNirFictif.Name = "cbNirFictif"
        Me.cbNirFictif.Size = New System.Drawing.Size(190, 20)
        Me.cbNirFictif.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Check2.Location = New System.Drawing.Point(310, 526)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(190, 20)
        Me.Check2.Text = "Médecin référent"
        Me.Label12.Location = New System.Drawing.Point(515, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(190, 14)
        Me.Label12.Text = "Nom de l'assuré"
        Me._Text_9.Location = New System.Drawing.Point(515, 23)
        Me._Text_9.Name = "_Text_9"
        Me._Text_9.Size = New System.Drawing.Size(190, 20)
        Me.Label13.Location = New System.Drawing.Point(515, 50)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(190, 14)
        Me.Label13.Text = "Prénom de l'assuré"
        Me._Text_10.Location = New System.Drawing.Point(515, 65)
        Me._Text_10.Name = "_Text_10"
        Me._Text_10.Size = New System.Drawing.Size(190, 20)
        Me.Label14.Location = New System.Drawing.Point(515, 92)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(190, 14)
        Me.Label14.Text = "Adresse de l'assuré"
        Me._Text_11.Location = New System.Drawing.Point(515, 107)
        Me._Text_11.Name = "_Text_11"
        Me._Text_11.Size = New System.Drawing.Size(190, 20)
        Me.Label15.Location = New System.Drawing.Point(515, 134)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(190, 14)
        Me.Label15.Text = "Code postal"
        Me._Text_12.Location = New System.Drawing.Point(515, 149)
        Me._Text_12.Name = "_Text_12"
        Me._Text_12.Size = New System.Drawing.Size(190, 20)
        Me.Label16.Location = New System.Drawing.Point(515, 176)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(190, 14)
        Me.Label16.Text = "Ville"
        Me._Text_13.Location = New System.Drawing.Point(515, 191)
        Me._Text_13.Name = "_Text_13"
        Me._Text_13.Size = New System.Drawing.Size(190, 20)
        Me.Label17.Location = New System.Drawing.Point(515, 218)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(190, 14)
        Me.Label17.Text = "N° de sécurité sociale"
        Me._Text_15.Location = New System.Drawing.Point(515, 233)
        Me._Text_15.Name = "_Text_15"
        Me._Text_15.Size = New System.Drawing.Size(190, 20)
        Me.Label19.Location = New System.Drawing.Point(515, 260)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(190, 14)
        Me.Label19.Text = "Clé"
        Me._Text_16.Location = New System.Drawing.Point(515, 275)
        Me._Text_16.Name = "_Text_16"
        Me._Text_16.Size = New System.Drawing.Size(190, 20)
        Me.Label20.Location = New System.Drawing.Point(515, 302)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(190, 14)
        Me.Label20.Text = "Type d'immatriculation (A, B)"
        Me._Text_26.Location = New System.Drawing.Point(515, 317)
        Me._Text_26.Name = "_Text_26"
        Me._Text_26.Size = New System.Drawing.Size(190, 20)
        Me.Label21.Location = New System.Drawing.Point(515, 344)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(190, 14)
        Me.Label21.Text = "Régime"
        Me._Text_17.Location = New System.Drawing.Point(515, 359)
        Me._Text_17.Name = "_Text_17"
        Me._Text_17.Size = New System.Drawing.Size(190, 20)
        Me._Label2_0.Location = New System.Drawing.Point(515, 386)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.Size = New System.Drawing.Size(190, 14)
        Me._Label2_0.Text = "Caisse"
        Me._Text_18.Location = New System.Drawing.Point(515, 401)
        Me._Text_18.Name = "_Text_18"
        Me._Text_18.Size = New System.Drawing.Size(190, 20)
        Me._Label2_2.Location = New System.Drawing.Point(515, 428)
        Me._Label2_2.Name = "_Label2_2"
        Me._Label2_2.Size = New System.Drawing.Size(190, 14)
        Me._Label2_2.Text = "Centre"
        Me._Text_19.Location = New System.Drawing.Point(515, 443)
        Me._Text_19.Name = "_Text_19"
        Me._Text_19.Size = New System.Drawing.Size(190, 20)
        Me._Label2_3.Location = New System.Drawing.Point(515, 470)
        Me._Label2_3.Name = "_Label2_3"
        Me._Label2_3.Size = New System.Drawing.Size(190, 14)
        Me._Label2_3.Text = "Code gestion"
        Me._Text_20.Location = New System.Drawing.Point(515, 485)
        Me._Text_20.Name = "_Text_20"
        Me._Text_20.Size = New System.Drawing.Size(190, 20)
        Me._Label2_14.Location = New System.Drawing.Point(515, 512)
        Me._Label2_14.Name = "_Label2_14"
        Me._Label2_14.Size = New System.Drawing.Size(190, 14)
        Me._Label2_14.Text = "Fin des droits"
        Me._Text_21.Location = New System.Drawing.Point(515, 527)
        Me._Text_21.Name = "_Text_21"
        Me._Text_21.Size = New System.Drawing.Size(190, 20)
        Me._Label2_15.Location = New System.Drawing.Point(515, 554)
        Me._Label2_15.Name = "_Label2_15"
        Me._Label2_15.Size = New System.Drawing.Size(190, 14)
        Me._Label2_15.Text = "Fin des droits à 100 %"
        Me._Text_22.Location = New System.Drawing.Point(515, 569)
        Me._Text_22.Name = "_Text_22"
        Me._Text_22.Size = New System.Drawing.Size(190, 20)
        Me._Label2_17.Location = New System.Drawing.Point(720, 8)
        Me._Label2_17.Name = "_Label2_17"
        Me._Label2_17.Size = New System.Drawing.Size(190, 14)
        Me._Label2_17.Text = "Exonération (carte Vitale)"
        Me.Combo1.Location = New System.Drawing.Point(720, 23)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(190, 20)
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Check1.Location = New System.Drawing.Point(720, 64)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(190, 20)
        Me.Check1.Text = "Droits mutuelle"
        Me._Label2_5.Location = New System.Drawing.Point(720, 92)
        Me._Label2_5.Name = "_Label2_5"
        Me._Label2_5.Size = New System.Drawing.Size(190, 14)
        Me._Label2_5.Text = "N° d'organisme complémentaire"
        Me._Text_23.Location = New System.Drawing.Point(720, 107)
        Me._Text_23.Name = "_Text_23"
        Me._Text_23.Size = New System.Drawing.Size(190, 20)
        Me._Label2_4.Location = New System.Drawing.Point(720, 134)
        Me._Label2_4.Name = "_Label2_4"
        Me._Label2_4.Size = New System.Drawing.Size(190, 14)
        Me._Label2_4.Text = "Garanties"
        Me._Text_24.Location = New System.Drawing.Point(720, 149)
        Me._Text_24.Name = "_Text_24"
        Me._Text_24.Size = New System.Drawing.Size(190, 20)
        Me.Label26.Location = New System.Drawing.Point(720, 176)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(190, 14)
        Me.Label26.Text = "N° d'adhérent"
        Me._Text_25.Location = New System.Drawing.Point(720, 191)
        Me._Text_25.Name = "_Text_25"
        Me._Text_25.Size = New System.Drawing.Size(190, 20)
        Me._Label2_7.Location = New System.Drawing.Point(720, 218)
        Me._Label2_7.Name = "_Label2_7"
        Me._Label2_7.Size = New System.Drawing.Size(190, 14)
        Me._Label2_7.Text = "Début des droits"
        Me._Text_29.Location = New System.Drawing.Point(720, 233)
        Me._Text_29.Name = "_Text_29"
        Me._Text_29.Size = New System.Drawing.Size(190, 20)
        Me._Label2_6.Location = New System.Drawing.Point(720, 260)
        Me._Label2_6.Name = "_Label2_6"
        Me._Label2_6.Size = New System.Drawing.Size(190, 14)
        Me._Label2_6.Text = "Fin des droits"
        Me._Text_28.Location = New System.Drawing.Point(720, 275)
        Me._Text_28.Name = "_Text_28"
        Me._Text_28.Size = New System.Drawing.Size(190, 20)
        Me.Label27.Location = New System.Drawing.Point(720, 302)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(190, 14)
        Me.Label27.Text = "Service STS"
        Me._Text_30.Location = New System.Drawing.Point(720, 317)
        Me._Text_30.Name = "_Text_30"
        Me._Text_30.Size = New System.Drawing.Size(190, 20)
        Me._Label2_8.Location = New System.Drawing.Point(720, 344)
        Me._Label2_8.Name = "_Label2_8"
        Me._Label2_8.Size = New System.Drawing.Size(190, 14)
        Me._Label2_8.Text = "N° d'assuré AMC"
        Me._Text_31.Location = New System.Drawing.Point(720, 359)
        Me._Text_31.Name = "_Text_31"
        Me._Text_31.Size = New System.Drawing.Size(190, 20)
        Me._Label2_1.Location = New System.Drawing.Point(720, 386)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.Size = New System.Drawing.Size(190, 14)
        Me._Label2_1.Text = "Routage"
        Me.Text3.Location = New System.Drawing.Point(720, 401)
        Me.Text3.Name = "Text3"
        Me.Text3.Size = New System.Drawing.Size(190, 20)
        Me.Label22.Location = New System.Drawing.Point(720, 428)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(190, 14)
        Me.Label22.Text = "Domaine"
        Me.Text4.Location = New System.Drawing.Point(720, 443)
        Me.Text4.Name = "Text4"
        Me.Text4.Size = New System.Drawing.Size(190, 20)
        Me.Label23.Location = New System.Drawing.Point(720, 470)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(190, 14)
        Me.Label23.Text = "Indicateur de traitement"
        Me.Text5.Location = New System.Drawing.Point(720, 485)
        Me.Text5.Name = "Text5"
        Me.Text5.Size = New System.Drawing.Size(190, 20)
        Me.Label24.Location = New System.Drawing.Point(720, 512)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(190, 14)
        Me.Label24.Text = "Hôte gestionnaire"
        Me.Text6.Location = New System.Drawing.Point(720, 527)
        Me.Text6.Name = "Text6"
        Me.Text6.Size = New System.Drawing.Size(190, 20)
        Me.Label25.Location = New System.Drawing.Point(720, 554)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(190, 14)
        Me.Label25.Text = "Aiguillage STS"
        Me.aiguillageSTS.Location = New System.Drawing.Point(720, 569)
        Me.aiguillageSTS.Name = "aiguillageSTS"
        Me.aiguillageSTS.Size = New System.Drawing.Size(190, 20)
        Me._Text_14.Location = New System.Drawing.Point(310, 560)
        Me._Text_14.Name = "_Text_14"
        Me._Text_14.Size = New System.Drawing.Size(10, 20)
        Me._Text_14.Visible = False
        Me.ServiceADRLbl.Location = New System.Drawing.Point(720, 92)
        Me.ServiceADRLbl.Name = "ServiceADRLbl"
        Me.ServiceADRLbl.Size = New System.Drawing.Size(190, 14)
        Me.ServiceADRLbl.Text = ""
        Me.ServiceADRLbl.Visible = False
        Me.Label_ADR.Location = New System.Drawing.Point(720, 600)
        Me.Label_ADR.Name = "Label_ADR"
        Me.Label_ADR.Size = New System.Drawing.Size(120, 14)
        Me.Label_ADR.Text = ""
        Me.Label_ADR.Visible = False
        Me.Button_ADR.Location = New System.Drawing.Point(850, 596)
        Me.Button_ADR.Name = "Button_ADR"
        Me.Button_ADR.Size = New System.Drawing.Size(60, 24)
        Me.Button_ADR.Text = "ADR"
        Me.List1.Location = New System.Drawing.Point(310, 344)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(190, 80)
        Me.List1.Visible = False
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(284, 14)
        Me.Label1.Text = "Nom, prénom ou n° de sécurité sociale"
        Me.critrech.Location = New System.Drawing.Point(8, 23)
        Me.critrech.Name = "critrech"
        Me.critrech.Size = New System.Drawing.Size(200, 20)
        Me.Command1.Location = New System.Drawing.Point(212, 21)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(80, 24)
        Me.Command1.Text = "Rechercher"
        Me.lispat.Location = New System.Drawing.Point(8, 50)
        Me.lispat.Name = "lispat"
        Me.lispat.Size = New System.Drawing.Size(284, 520)
        Me.nouveau.Location = New System.Drawing.Point(8, 576)
        Me.nouveau.Name = "nouveau"
        Me.nouveau.Size = New System.Drawing.Size(90, 24)
        Me.nouveau.Text = "Nouveau"
        Me.modifier.Location = New System.Drawing.Point(102, 576)
        Me.modifier.Name = "modifier"
        Me.modifier.Size = New System.Drawing.Size(90, 24)
        Me.modifier.Text = "Enregistrer"
        Me.supprimer.Location = New System.Drawing.Point(196, 576)
        Me.supprimer.Name = "supprimer"
        Me.supprimer.Size = New System.Drawing.Size(96, 24)
        Me.supprimer.Text = "Supprimer"
        Me.cok.Location = New System.Drawing.Point(8, 606)
        Me.cok.Name = "cok"
        Me.cok.Size = New System.Drawing.Size(140, 24)
        Me.cok.Text = "Choisir"
        Me.cok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cann.Location = New System.Drawing.Point(152, 606)
        Me.cann.Name = "cann"
        Me.cann.Size = New System.Drawing.Size(140, 24)
        Me.cann.Text = "Fermer"
        Me.cann.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Text_Renamed.SetIndex(Me._Text_0, CType(0, Short))
        Me.Text_Renamed.SetIndex(Me._Text_1, CType(1, Short))
        Me.Text_Renamed.SetIndex(Me._Text_2, CType(2, Short))
        Me.Text_Renamed.SetIndex(Me._Text_3, CType(3, Short))
        Me.Text_Renamed.SetIndex(Me._Text_4, CType(4, Short))
        Me.Text_Renamed.SetIndex(Me._Text_5, CType(5, Short))
        Me.Text_Renamed.SetIndex(Me._Text_6, CType(6, Short))
        Me.Text_Renamed.SetIndex(Me._Text_7, CType(7, Short))
        Me.Text_Renamed.SetIndex(Me._Text_8, CType(8, Short))
        Me.Text_Renamed.SetIndex(Me._Text_9, CType(9, Short))
        Me.Text_Renamed.SetIndex(Me._Text_10, CType(10, Short))
        Me.Text_Renamed.SetIndex(Me._Text_11, CType(11, Short))
        Me.Text_Renamed.SetIndex(Me._Text_12, CType(12, Short))
        Me.Text_Renamed.SetIndex(Me._Text_13, CType(13, Short))
        Me.Text_Renamed.SetIndex(Me._Text_14, CType(14, Short))
        Me.Text_Renamed.SetIndex(Me._Text_15, CType(15, Short))
        Me.Text_Renamed.SetIndex(Me._Text_16, CType(16, Short))
        Me.Text_Renamed.SetIndex(Me._Text_17, CType(17, Short))
        Me.Text_Renamed.SetIndex(Me._Text_18, CType(18, Short))
        Me.Text_Renamed.SetIndex(Me._Text_19, CType(19, Short))
        Me.Text_Renamed.SetIndex(Me._Text_20, CType(20, Short))
        Me.Text_Renamed.SetIndex(Me._Text_21, CType(21, Short))
        Me.Text_Renamed.SetIndex(Me._Text_22, CType(22, Short))
        Me.Text_Renamed.SetIndex(Me._Text_23, CType(23, Short))
        Me.Text_Renamed.SetIndex(Me._Text_24, CType(24, Short))
        Me.Text_Renamed.SetIndex(Me._Text_25, CType(25, Short))
        Me.Text_Renamed.SetIndex(Me._Text_26, CType(26, Short))
        Me.Text_Renamed.SetIndex(Me._Text_27, CType(27, Short))
        Me.Text_Renamed.SetIndex(Me._Text_28, CType(28, Short))
        Me.Text_Renamed.SetIndex(Me._Text_29, CType(29, Short))
        Me.Text_Renamed.SetIndex(Me._Text_30, CType(30, Short))
        Me.Text_Renamed.SetIndex(Me._Text_31, CType(31, Short))
        '
        'frmpatient
        '
        Me.AcceptButton = Me.Command1
        Me.CancelButton = Me.cann
        Me.ClientSize = New System.Drawing.Size(920, 640)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me._Text_0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._Text_1)
        Me.Controls.Add(Me.lnom)
        Me.Controls.Add(Me._Text_2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me._Text_3)
        Me.Controls.Add(Me.lpnom)
        Me.Controls.Add(Me._Text_4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me._Text_8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Text10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me._Text_27)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me._Text_5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me._Text_6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me._Text_7)
        Me.Controls.Add(Me._Label2_16)
        Me.Controls.Add(Me.cbNirFictif)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me._Text_9)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me._Text_10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me._Text_11)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me._Text_12)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me._Text_13)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me._Text_15)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me._Text_16)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me._Text_26)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me._Text_17)
        Me.Controls.Add(Me._Label2_0)
        Me.Controls.Add(Me._Text_18)
        Me.Controls.Add(Me._Label2_2)
        Me.Controls.Add(Me._Text_19)
        Me.Controls.Add(Me._Label2_3)
        Me.Controls.Add(Me._Text_20)
        Me.Controls.Add(Me._Label2_14)
        Me.Controls.Add(Me._Text_21)
        Me.Controls.Add(Me._Label2_15)
        Me.Controls.Add(Me._Text_22)
        Me.Controls.Add(Me._Label2_17)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me._Label2_5)
        Me.Controls.Add(Me._Text_23)
        Me.Controls.Add(Me._Label2_4)
        Me.Controls.Add(Me._Text_24)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me._Text_25)
        Me.Controls.Add(Me._Label2_7)
        Me.Controls.Add(Me._Text_29)
        Me.Controls.Add(Me._Label2_6)
        Me.Controls.Add(Me._Text_28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me._Text_30)
        Me.Controls.Add(Me._Label2_8)
        Me.Controls.Add(Me._Text_31)
        Me.Controls.Add(Me._Label2_1)
        Me.Controls.Add(Me.Text3)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Text4)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Text5)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Text6)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.aiguillageSTS)
        Me.Controls.Add(Me._Text_14)
        Me.Controls.Add(Me.ServiceADRLbl)
        Me.Controls.Add(Me.Label_ADR)
        Me.Controls.Add(Me.Button_ADR)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.critrech)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.lispat)
        Me.Controls.Add(Me.nouveau)
        Me.Controls.Add(Me.modifier)
        Me.Controls.Add(Me.supprimer)
        Me.Controls.Add(Me.cok)
        Me.Controls.Add(Me.cann)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmpatient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Patients"
        ' The search and the choice for the sheet are gmanuelle's, which reads this form's default instance.
        AddHandler Me.Command1.Click, AddressOf chglispat
        AddHandler Me.cok.Click, AddressOf ok_choix_patient
        CType(Me.Text_Renamed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
