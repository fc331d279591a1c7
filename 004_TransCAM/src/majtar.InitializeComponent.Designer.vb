Partial Class majtar
    ''' <summary>
    ''' The selection of specialties and zones on the left (List1/List2 to read, List3/List4 laid
    ''' over them to update), the validity dates under it, and one tab each for the acts' prices,
    ''' the travel allowances and the personal acts.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.List3 = New System.Windows.Forms.ListBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.List2 = New System.Windows.Forms.ListBox()
		Me.List4 = New System.Windows.Forms.ListBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Text5 = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Text6 = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Text7 = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Text3 = New System.Windows.Forms.TextBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Text4 = New System.Windows.Forms.TextBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command10 = New System.Windows.Forms.Button()
		Me.Command13 = New System.Windows.Forms.Button()
		Me.Command14 = New System.Windows.Forms.Button()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me._Label11_0 = New System.Windows.Forms.Label()
		Me._Label11_1 = New System.Windows.Forms.Label()
		Me._Label11_2 = New System.Windows.Forms.Label()
		Me._Label11_3 = New System.Windows.Forms.Label()
		Me._Label11_4 = New System.Windows.Forms.Label()
		Me._Label11_5 = New System.Windows.Forms.Label()
		Me._tarifdep_0 = New System.Windows.Forms.TextBox()
		Me._tarifdep_1 = New System.Windows.Forms.TextBox()
		Me._tarifdep_2 = New System.Windows.Forms.TextBox()
		Me._tarifdep_3 = New System.Windows.Forms.TextBox()
		Me._tarifdep_4 = New System.Windows.Forms.TextBox()
		Me._tarifdep_5 = New System.Windows.Forms.TextBox()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Command5 = New System.Windows.Forms.Button()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command11 = New System.Windows.Forms.Button()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Text8 = New System.Windows.Forms.TextBox()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Text9 = New System.Windows.Forms.TextBox()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Check3 = New System.Windows.Forms.CheckBox()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.Text10 = New System.Windows.Forms.TextBox()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.Text11 = New System.Windows.Forms.TextBox()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.Text12 = New System.Windows.Forms.TextBox()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Text13 = New System.Windows.Forms.TextBox()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Text14 = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Text15 = New System.Windows.Forms.TextBox()
		Me.Check2 = New System.Windows.Forms.CheckBox()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Command12 = New System.Windows.Forms.Button()
		Me.Command15 = New System.Windows.Forms.Button()
		Me.List5 = New System.Windows.Forms.ListBox()
		Me.Label11 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.tarifdep = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.SuspendLayout()
		Me.Frame2.Location = New System.Drawing.Point(8, 8)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(300, 380)
		Me.Frame2.Text = "Sélection"
		Me.Frame2.TabIndex = 0
		Me.Label8.Location = New System.Drawing.Point(8, 18)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(280, 16)
		Me.Label8.Text = "Spécialités"
		Me.List1.Location = New System.Drawing.Point(8, 36)
		Me.List1.Name = "List1"
		Me.List1.Size = New System.Drawing.Size(284, 160)
		Me.List1.TabIndex = 1
		Me.List1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.List3.Location = New System.Drawing.Point(8, 36)
		Me.List3.Name = "List3"
		Me.List3.Size = New System.Drawing.Size(284, 160)
		Me.List3.TabIndex = 1
		Me.List3.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Label9.Location = New System.Drawing.Point(8, 202)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(280, 16)
		Me.Label9.Text = "Zones tarifaires"
		Me.List2.Location = New System.Drawing.Point(8, 220)
		Me.List2.Name = "List2"
		Me.List2.Size = New System.Drawing.Size(284, 150)
		Me.List2.TabIndex = 2
		Me.List2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.List4.Location = New System.Drawing.Point(8, 220)
		Me.List4.Name = "List4"
		Me.List4.Size = New System.Drawing.Size(284, 150)
		Me.List4.TabIndex = 2
		Me.List4.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.Controls.Add(Me.List1)
		Me.Frame2.Controls.Add(Me.List3)
		Me.Frame2.Controls.Add(Me.Label9)
		Me.Frame2.Controls.Add(Me.List2)
		Me.Frame2.Controls.Add(Me.List4)
		Me.Label1.Location = New System.Drawing.Point(8, 398)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(110, 16)
		Me.Label1.Text = "Début de validité"
		Me.Text5.Location = New System.Drawing.Point(120, 396)
		Me.Text5.Name = "Text5"
		Me.Text5.Size = New System.Drawing.Size(80, 20)
		Me.Text5.TabIndex = 3
		Me.Label2.Location = New System.Drawing.Point(8, 424)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(110, 16)
		Me.Label2.Text = "Fin de validité"
		Me.Text6.Location = New System.Drawing.Point(120, 422)
		Me.Text6.Name = "Text6"
		Me.Text6.Size = New System.Drawing.Size(80, 20)
		Me.Text6.TabIndex = 4
		Me.Label5.Location = New System.Drawing.Point(210, 398)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(300, 40)
		Me.Label5.Text = ""
		Me.Label5.ForeColor = System.Drawing.Color.Red
		Me.Button1.Location = New System.Drawing.Point(552, 420)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(80, 25)
		Me.Button1.Text = "Fermer"
		Me.Button1.TabIndex = 6
		Me.SSTab1.Location = New System.Drawing.Point(316, 8)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.Size = New System.Drawing.Size(316, 380)
		Me.SSTab1.TabIndex = 5
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Text = "Tarifs"
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Text = "Déplacements"
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Text = "Actes personnels"
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.Frame1.Location = New System.Drawing.Point(6, 6)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(296, 340)
		Me.Frame1.Text = "Tarif de la prestation"
		Me.Label4.Location = New System.Drawing.Point(8, 25)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(170, 16)
		Me.Label4.Text = "Code prestation"
		Me.Text1.Location = New System.Drawing.Point(180, 22)
		Me.Text1.Name = "Text1"
		Me.Text1.Size = New System.Drawing.Size(100, 20)
		Me.Label6.Location = New System.Drawing.Point(8, 53)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(170, 16)
		Me.Label6.Text = "Prix conventionnel"
		Me.Text2.Location = New System.Drawing.Point(180, 50)
		Me.Text2.Name = "Text2"
		Me.Text2.Size = New System.Drawing.Size(100, 20)
		Me.Label7.Location = New System.Drawing.Point(8, 81)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(170, 16)
		Me.Label7.Text = "Prix automatique"
		Me.Text7.Location = New System.Drawing.Point(180, 78)
		Me.Text7.Name = "Text7"
		Me.Text7.Size = New System.Drawing.Size(100, 20)
		Me.Label10.Location = New System.Drawing.Point(8, 109)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(170, 16)
		Me.Label10.Text = "Majoration de nuit"
		Me.Text3.Location = New System.Drawing.Point(180, 106)
		Me.Text3.Name = "Text3"
		Me.Text3.Size = New System.Drawing.Size(100, 20)
		Me.Label12.Location = New System.Drawing.Point(8, 137)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(170, 16)
		Me.Label12.Text = "Majoration dimanche et férié"
		Me.Text4.Location = New System.Drawing.Point(180, 134)
		Me.Text4.Name = "Text4"
		Me.Text4.Size = New System.Drawing.Size(100, 20)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Text1)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Text2)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Text7)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Controls.Add(Me.Text3)
		Me.Frame1.Controls.Add(Me.Label12)
		Me.Frame1.Controls.Add(Me.Text4)
		Me.Command3.Location = New System.Drawing.Point(8, 170)
		Me.Command3.Name = "Command3"
		Me.Command3.Size = New System.Drawing.Size(68, 25)
		Me.Command3.Text = "Lire"
		Me.Command1.Location = New System.Drawing.Point(80, 170)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(68, 25)
		Me.Command1.Text = "Mise à jour"
		Me.Command2.Location = New System.Drawing.Point(152, 170)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(68, 25)
		Me.Command2.Text = "Supprimer"
		Me.Command10.Location = New System.Drawing.Point(224, 170)
		Me.Command10.Name = "Command10"
		Me.Command10.Size = New System.Drawing.Size(68, 25)
		Me.Command10.Text = "Annuler"
		Me.Command13.Location = New System.Drawing.Point(8, 202)
		Me.Command13.Name = "Command13"
		Me.Command13.Size = New System.Drawing.Size(40, 25)
		Me.Command13.Text = "<<"
		Me.Command14.Location = New System.Drawing.Point(52, 202)
		Me.Command14.Name = "Command14"
		Me.Command14.Size = New System.Drawing.Size(40, 25)
		Me.Command14.Text = ">>"
		Me.Frame1.Controls.Add(Me.Command3)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.Command2)
		Me.Frame1.Controls.Add(Me.Command10)
		Me.Frame1.Controls.Add(Me.Command13)
		Me.Frame1.Controls.Add(Me.Command14)
		Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
		Me.Frame3.Location = New System.Drawing.Point(6, 6)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Size = New System.Drawing.Size(296, 340)
		Me.Frame3.Text = "Indemnités de déplacement"
		Me._Label11_0.Location = New System.Drawing.Point(8, 25)
		Me._Label11_0.Name = "_Label11_0"
		Me._Label11_0.Size = New System.Drawing.Size(170, 16)
		Me._Label11_0.Text = "IK plaine"
		Me._tarifdep_0.Location = New System.Drawing.Point(180, 22)
		Me._tarifdep_0.Name = "_tarifdep_0"
		Me._tarifdep_0.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_0, CType(0, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_0, CType(0, Short))
		Me.Frame3.Controls.Add(Me._Label11_0)
		Me.Frame3.Controls.Add(Me._tarifdep_0)
		Me._Label11_1.Location = New System.Drawing.Point(8, 53)
		Me._Label11_1.Name = "_Label11_1"
		Me._Label11_1.Size = New System.Drawing.Size(170, 16)
		Me._Label11_1.Text = "IK montagne"
		Me._tarifdep_1.Location = New System.Drawing.Point(180, 50)
		Me._tarifdep_1.Name = "_tarifdep_1"
		Me._tarifdep_1.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_1, CType(1, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_1, CType(1, Short))
		Me.Frame3.Controls.Add(Me._Label11_1)
		Me.Frame3.Controls.Add(Me._tarifdep_1)
		Me._Label11_2.Location = New System.Drawing.Point(8, 81)
		Me._Label11_2.Name = "_Label11_2"
		Me._Label11_2.Size = New System.Drawing.Size(170, 16)
		Me._Label11_2.Text = "IK à pied ou à ski"
		Me._tarifdep_2.Location = New System.Drawing.Point(180, 78)
		Me._tarifdep_2.Name = "_tarifdep_2"
		Me._tarifdep_2.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_2, CType(2, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_2, CType(2, Short))
		Me.Frame3.Controls.Add(Me._Label11_2)
		Me.Frame3.Controls.Add(Me._tarifdep_2)
		Me._Label11_3.Location = New System.Drawing.Point(8, 109)
		Me._Label11_3.Name = "_Label11_3"
		Me._Label11_3.Size = New System.Drawing.Size(170, 16)
		Me._Label11_3.Text = "Indemnité de déplacement"
		Me._tarifdep_3.Location = New System.Drawing.Point(180, 106)
		Me._tarifdep_3.Name = "_tarifdep_3"
		Me._tarifdep_3.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_3, CType(3, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_3, CType(3, Short))
		Me.Frame3.Controls.Add(Me._Label11_3)
		Me.Frame3.Controls.Add(Me._tarifdep_3)
		Me._Label11_4.Location = New System.Drawing.Point(8, 137)
		Me._Label11_4.Name = "_Label11_4"
		Me._Label11_4.Size = New System.Drawing.Size(170, 16)
		Me._Label11_4.Text = "Indemnité forfaitaire"
		Me._tarifdep_4.Location = New System.Drawing.Point(180, 134)
		Me._tarifdep_4.Name = "_tarifdep_4"
		Me._tarifdep_4.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_4, CType(4, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_4, CType(4, Short))
		Me.Frame3.Controls.Add(Me._Label11_4)
		Me.Frame3.Controls.Add(Me._tarifdep_4)
		Me._Label11_5.Location = New System.Drawing.Point(8, 165)
		Me._Label11_5.Name = "_Label11_5"
		Me._Label11_5.Size = New System.Drawing.Size(170, 16)
		Me._Label11_5.Text = "Indemnité forfaitaire (autre)"
		Me._tarifdep_5.Location = New System.Drawing.Point(180, 162)
		Me._tarifdep_5.Name = "_tarifdep_5"
		Me._tarifdep_5.Size = New System.Drawing.Size(100, 20)
		Me.Label11.SetIndex(Me._Label11_5, CType(5, Short))
		Me.tarifdep.SetIndex(Me._tarifdep_5, CType(5, Short))
		Me.Frame3.Controls.Add(Me._Label11_5)
		Me.Frame3.Controls.Add(Me._tarifdep_5)
		Me.Command4.Location = New System.Drawing.Point(8, 200)
		Me.Command4.Name = "Command4"
		Me.Command4.Size = New System.Drawing.Size(68, 25)
		Me.Command4.Text = "Lire"
		Me.Command5.Location = New System.Drawing.Point(80, 200)
		Me.Command5.Name = "Command5"
		Me.Command5.Size = New System.Drawing.Size(68, 25)
		Me.Command5.Text = "Mise à jour"
		Me.Command6.Location = New System.Drawing.Point(152, 200)
		Me.Command6.Name = "Command6"
		Me.Command6.Size = New System.Drawing.Size(68, 25)
		Me.Command6.Text = "Supprimer"
		Me.Command11.Location = New System.Drawing.Point(224, 200)
		Me.Command11.Name = "Command11"
		Me.Command11.Size = New System.Drawing.Size(68, 25)
		Me.Command11.Text = "Annuler"
		Me.Frame3.Controls.Add(Me.Command4)
		Me.Frame3.Controls.Add(Me.Command5)
		Me.Frame3.Controls.Add(Me.Command6)
		Me.Frame3.Controls.Add(Me.Command11)
		Me._SSTab1_TabPage1.Controls.Add(Me.Frame3)
		Me.Frame4.Location = New System.Drawing.Point(6, 6)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Size = New System.Drawing.Size(296, 340)
		Me.Frame4.Text = "Actes personnels"
		Me.Label13.Location = New System.Drawing.Point(8, 23)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(170, 16)
		Me.Label13.Text = "Acte saisi"
		Me.Text8.Location = New System.Drawing.Point(180, 20)
		Me.Text8.Name = "Text8"
		Me.Text8.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label13)
		Me.Frame4.Controls.Add(Me.Text8)
		Me.Label14.Location = New System.Drawing.Point(8, 49)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(170, 16)
		Me.Label14.Text = "Acte facturé"
		Me.Text9.Location = New System.Drawing.Point(180, 46)
		Me.Text9.Name = "Text9"
		Me.Text9.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label14)
		Me.Frame4.Controls.Add(Me.Text9)
		Me.Label15.Location = New System.Drawing.Point(8, 75)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(170, 16)
		Me.Label15.Text = "Acte équivalent"
		Me.Text10.Location = New System.Drawing.Point(180, 72)
		Me.Text10.Name = "Text10"
		Me.Text10.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label15)
		Me.Frame4.Controls.Add(Me.Text10)
		Me.Label16.Location = New System.Drawing.Point(8, 101)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(170, 16)
		Me.Label16.Text = "Prix"
		Me.Text11.Location = New System.Drawing.Point(180, 98)
		Me.Text11.Name = "Text11"
		Me.Text11.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label16)
		Me.Frame4.Controls.Add(Me.Text11)
		Me.Label17.Location = New System.Drawing.Point(8, 127)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(170, 16)
		Me.Label17.Text = "Complément de prestation"
		Me.Text12.Location = New System.Drawing.Point(180, 124)
		Me.Text12.Name = "Text12"
		Me.Text12.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label17)
		Me.Frame4.Controls.Add(Me.Text12)
		Me.Label18.Location = New System.Drawing.Point(8, 153)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(170, 16)
		Me.Label18.Text = "Qualificatif de dépense"
		Me.Text13.Location = New System.Drawing.Point(180, 150)
		Me.Text13.Name = "Text13"
		Me.Text13.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label18)
		Me.Frame4.Controls.Add(Me.Text13)
		Me.Label19.Location = New System.Drawing.Point(8, 179)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(170, 16)
		Me.Label19.Text = "Ancien prix"
		Me.Text14.Location = New System.Drawing.Point(180, 176)
		Me.Text14.Name = "Text14"
		Me.Text14.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label19)
		Me.Frame4.Controls.Add(Me.Text14)
		Me.Label3.Location = New System.Drawing.Point(8, 205)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(170, 16)
		Me.Label3.Text = "Fin de l'ancien prix"
		Me.Text15.Location = New System.Drawing.Point(180, 202)
		Me.Text15.Name = "Text15"
		Me.Text15.Size = New System.Drawing.Size(100, 20)
		Me.Frame4.Controls.Add(Me.Label3)
		Me.Frame4.Controls.Add(Me.Text15)
		Me.Check1.Location = New System.Drawing.Point(8, 228)
		Me.Check1.Name = "Check1"
		Me.Check1.Size = New System.Drawing.Size(140, 20)
		Me.Check1.Text = "Coefficient autorisé"
		Me.Check3.Location = New System.Drawing.Point(150, 228)
		Me.Check3.Name = "Check3"
		Me.Check3.Size = New System.Drawing.Size(140, 20)
		Me.Check3.Text = "Hors liste"
		Me.Check2.Location = New System.Drawing.Point(8, 252)
		Me.Check2.Name = "Check2"
		Me.Check2.Size = New System.Drawing.Size(280, 20)
		Me.Check2.Text = "Commun à toutes les spécialités"
		Me.Frame4.Controls.Add(Me.Check1)
		Me.Frame4.Controls.Add(Me.Check3)
		Me.Frame4.Controls.Add(Me.Check2)
		Me.Command9.Location = New System.Drawing.Point(8, 278)
		Me.Command9.Name = "Command9"
		Me.Command9.Size = New System.Drawing.Size(68, 25)
		Me.Command9.Text = "Lire"
		Me.Command7.Location = New System.Drawing.Point(80, 278)
		Me.Command7.Name = "Command7"
		Me.Command7.Size = New System.Drawing.Size(68, 25)
		Me.Command7.Text = "Mise à Jour"
		Me.Command8.Location = New System.Drawing.Point(152, 278)
		Me.Command8.Name = "Command8"
		Me.Command8.Size = New System.Drawing.Size(68, 25)
		Me.Command8.Text = "Supprimer"
		Me.Command12.Location = New System.Drawing.Point(224, 278)
		Me.Command12.Name = "Command12"
		Me.Command12.Size = New System.Drawing.Size(68, 25)
		Me.Command12.Text = "Annuler"
		Me.Command15.Location = New System.Drawing.Point(8, 308)
		Me.Command15.Name = "Command15"
		Me.Command15.Size = New System.Drawing.Size(68, 25)
		Me.Command15.Text = "Actes"
		Me.List5.Location = New System.Drawing.Point(180, 20)
		Me.List5.Name = "List5"
		Me.List5.Size = New System.Drawing.Size(100, 200)
		Me.List5.Visible = False
		Me.Frame4.Controls.Add(Me.List5)
		Me.Frame4.Controls.Add(Me.Command9)
		Me.Frame4.Controls.Add(Me.Command7)
		Me.Frame4.Controls.Add(Me.Command8)
		Me.Frame4.Controls.Add(Me.Command12)
		Me.Frame4.Controls.Add(Me.Command15)
		Me.List5.BringToFront()
		Me._SSTab1_TabPage2.Controls.Add(Me.Frame4)
		Me.ClientSize = New System.Drawing.Size(640, 456)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Text5)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Text6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.SSTab1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "majtar"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Mise à jour des tarifs"
		Me.ResumeLayout(False)
    End Sub
End Class
