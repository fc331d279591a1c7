' Maintains tariff rows for the majtar form in three DAO tables whose names end with posteuro:
' prixprest holds prestation prices, prixdep holds travel prices and saisie_actes holds entered
' acts. initmajtar fills the specialty and zone lists and seeds maxnum, which majTarifs then uses
' and raises as the numero of each row it adds, so initmajtar has to run first. The lire routines
' copy the rows for the selected specialty/zone pairs into the form's boxes, the maj routines
' insert or adjust rows from those boxes, and the sup routines delete rows. Each zone item carries
' a three-digit value: its first digit is matched against convention and its last two against
' zonetarif. The module-level recordsets dynatar and dynadep are shared between routines, and most
' routines close the previous one before reopening it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module tmajtar

    ''---------------------------------------------------------------
    '' pour la maj des tarifs de prestations
    ''---------------------------------------------------------------

    Public snapspecia As DAO.Recordset
    Public snapzones As DAO.Recordset
    ''' <summary>
    ''' Shared prestation recordset. initmajtar leaves it on the max(numero) query, and lireTarif,
    ''' lireTarifPerso, majTarifs, majTarifPerso and supTarifs each reassign it, so nothing
    ''' positioned here by one routine carries over to the next.
    ''' </summary>
    Public dynatar As DAO.Recordset
    ''' <summary>
    ''' Travel-price recordset shared by lireTarifDeplace and supTarifDeplace. majTarifDeplace does
    ''' not use it and works on its own local recordset instead.
    ''' </summary>
    Public dynadep As DAO.Recordset
    ''' <summary>
    ''' Next numero to give a new prixprest row. initmajtar sets it to max(numero)+1, or to 0 when
    ''' no numero exists, and majTarifs adds one after each insert. It is only read from the
    ''' database in initmajtar, so rows that other code adds later do not move it.
    ''' </summary>
    Public maxnum As Integer
    Public cligno As Short
    Public majtaction As Short
    ''' <summary>
    ''' majTarifs declares a local of the same name, which hides this field inside that routine.
    ''' </summary>
    Public maspecia As Integer

    ''' <summary>
    ''' Resets the form and loads the reference lists. List1 and List3 get identical items from the
    ''' specialites table, each labelled "(NN) libelle" with the code kept as item data. List2 and
    ''' List4 get the same fixed zone items. When specialites is empty, only the message is shown,
    ''' so the zone lists keep their old content and maxnum keeps its previous value.
    ''' </summary>
    Sub initmajtar()

        'd'abord initialiser les listbox et prix
        '-------------------------------------
        majtar.Text6.Text = CDate("31/12/2999")
        majtar.List1.Items.Clear()
        majtar.List3.Items.Clear()
        ' Check2 starts hidden. lireTarifPerso, majTarifPerso and supTarifPerso switch to the
        ' shared 'ALL' row when it is ticked.
        majtar.Check2.Visible = False

        sqlstr = "select * from specialites order by code"
        snapspecia = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapspecia.EOF And snapspecia.BOF Then
            MsgBox("Erreur !! Pas de spécialité dans la base !!!")
        Else
            snapspecia.MoveFirst()
            Do Until snapspecia.EOF
                ' Format(code,"00") pads one-digit codes, so code 5 with libelle X shows as "(05)
                ' X". The raw code is kept as item data, and every query reads it back with
                ' GetItemData.
                majtar.List1.Items.Add(New VB6.ListBoxItem("(" & VB6.Format(snapspecia.Fields("code").Value, "00") & ") " & snapspecia.Fields("libelle").Value, snapspecia.Fields("code").Value))
                majtar.List3.Items.Add(New VB6.ListBoxItem("(" & VB6.Format(snapspecia.Fields("code").Value, "00") & ") " & snapspecia.Fields("libelle").Value, snapspecia.Fields("code").Value))
                snapspecia.MoveNext()
            Loop

            ' max(numero) returns one row even on an empty table, holding Null, which the IsDBNull
            ' test catches. Otherwise the next free number is max+1; for example, a maximum of 41
            ' gives maxnum 42.
            sqlstr = "select max (numero) as [maxnum] from prixprest" & posteuro
            dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If IsDBNull(dynatar.Fields("maxnum").Value) Then
                maxnum = 0
            Else
                dynatar.MoveFirst()
                maxnum = dynatar.Fields("maxnum").Value + 1
            End If

            majtar.List2.Items.Clear()
            ' The second argument becomes the item's numeric data, so "040" is kept as 40. Readers
            ' rebuild it with Format(...,"000") and split it: the first digit goes to convention
            ' and digits two and three to zonetarif. So "122" gives convention 1 and zonetarif 22,
            ' while 40 becomes "040", giving convention 0 and zonetarif 40.
            majtar.List2.Items.Add(New VB6.ListBoxItem("40 NC Zone A ou pharmacie non conventionnée", "040"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("50 NC Zone B", "050"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("60 NC Zone C", "060"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("70 NC Zone D", "070"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("10 C Zone A sans ID ou pharmacie conventionnée", "110"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("11 C Zone A avec ID(PARIS)", "111"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("20 C Zone B sans ID", "120"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("22 C Zone B avec ID(LYON-MARSEILLE)", "122"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("23 C Zone B avec ID(300000 habitants et plus)", "123"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("24 C Zone B avec ID(100000 habitants et plus)", "124"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("25 C Zone B avec ID(50000 habitants et plus)", "125"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("30 C Zone C sans ID(auxiliaires médicaux sauf infirmiers)", "130"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   C Antilles", "198"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   C Guyane - Réunion", "197"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   C Mayotte", "196"))

            ' Items in this block start with digit 2 and therefore match convention 2. For
            ' example, "285" gives convention 2 and zonetarif 85.
            majtar.List2.Items.Add(New VB6.ListBoxItem("80 CD Zone B sans ID", "280"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("81 CD Zone A avec ID(PARIS)", "281"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("82 CD Zone B avec ID(LYON-MARSEILLE)", "282"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("83 CD Zone B avec ID(300000 habitants et plus)", "283"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("84 CD Zone B avec ID(100000 habitants et plus)", "284"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("85 CD Zone B avec ID(50000 habitants et plus)", "285"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   CD Antilles", "298"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   CD Guyane - Réunion", "297"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("   CD Mayotte", "296"))

            ''C'est les chirurgiens  et gynéco
            majtar.List2.Items.Add(New VB6.ListBoxItem("30 CHL Zone B sans ID", "330"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("31 CHL Zone A avec ID(PARIS)", "331"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("32 CHL Zone B avec ID(LYON-MARSEILLE)", "332"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("33 CHL Zone B avec ID(300000 habitants et plus)", "333"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("34 CHL Zone B avec ID(100000 habitants et plus)", "334"))
            majtar.List2.Items.Add(New VB6.ListBoxItem("35 CHL Zone B avec ID(50000 habitants et plus)", "335"))

            ' List4 repeats List2 item for item. majTarifs and majTarifDeplace read zones from
            ' List4, while the lire routines and both sup routines read List2. An item added to
            ' one list must therefore be added to the other for the codes to line up.
            majtar.List4.Items.Clear()
            majtar.List4.Items.Add(New VB6.ListBoxItem("40 NC Zone A ou pharmacie non conventionnée", "040"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("50 NC Zone B", "050"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("60 NC Zone C", "060"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("70 NC Zone D", "070"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("10 C Zone A sans ID ou pharmacie conventionnée", "110"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("11 C Zone A avec ID(PARIS)", "111"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("20 C Zone B sans ID", "120"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("22 C Zone B avec ID(LYON-MARSEILLE)", "122"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("23 C Zone B avec ID(300000 habitants et plus)", "123"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("24 C Zone B avec ID(100000 habitants et plus)", "124"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("25 C Zone B avec ID(50000 habitants et plus)", "125"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("30 C Zone C sans ID(auxiliaires médicaux sauf infirmiers)", "130"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   C Antilles", "198"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   C Guyane - Réunion", "197"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   C Mayotte", "196"))

            majtar.List4.Items.Add(New VB6.ListBoxItem("80 CD Zone B sans ID", "280"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("81 CD Zone A avec ID(PARIS)", "281"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("82 CD Zone B avec ID(LYON-MARSEILLE)", "282"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("83 CD Zone B avec ID(300000 habitants et plus)", "283"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("84 CD Zone B avec ID(100000 habitants et plus)", "284"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("85 CD Zone B avec ID(50000 habitants et plus)", "285"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   CD Antilles", "298"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   CD Guyane - Réunion", "297"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("   CD Mayotte", "296"))

            ''C'est les chirurgiens  et gynéco
            majtar.List4.Items.Add(New VB6.ListBoxItem("30 CHL Zone B sans ID", "330"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("31 CHL Zone A avec ID(PARIS)", "331"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("32 CHL Zone B avec ID(LYON-MARSEILLE)", "332"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("33 CHL Zone B avec ID(300000 habitants et plus)", "333"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("34 CHL Zone B avec ID(100000 habitants et plus)", "334"))
            majtar.List4.Items.Add(New VB6.ListBoxItem("35 CHL Zone B avec ID(50000 habitants et plus)", "335"))
        End If

    End Sub

    ''' <summary>
    ''' Fills the price boxes from prixprest for the prestation typed in Text1. Every selected List1
    ''' specialty is crossed with every selected List2 zone, and each pair that finds a row
    ''' overwrites the boxes, so the last matching pair wins. Only Text2 to Text4 are cleared first;
    ''' Text5 to Text7 keep their old values until a row is read. The first pair that finds no row
    ''' at any fallback level shows a message and ends the whole routine.
    ''' </summary>
    Sub lireTarif()
        Dim i, j As Short
        Dim sqladd As String
        sqladd = ""
        majtar.Text2.Text = ""
        majtar.Text3.Text = ""
        majtar.Text4.Text = ""
        For i = 0 To majtar.List1.Items.Count - 1
            ''si elt selectionné
            If majtar.List1.GetSelected(i) Then
                For j = 0 To majtar.List2.Items.Count - 1
                    If majtar.List2.GetSelected(j) Then
                        ' DoEvents lets the form process pending messages between queries, so
                        ' other events can run while this loop is still going.
                        Application.DoEvents()

                        ' Exact lookup: specialty, zone digits and convention digit must all
                        ' match. Quotes in the prestation are doubled so the SQL literal stays
                        ' closed. Sorting by debutvalid descending puts the latest validity period
                        ' first, and that is the row the boxes read.
                        sqladd = "select * from prixprest" & posteuro & " where specia=" & VB6.GetItemData(majtar.List1, i) & " and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 2, 2) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 1, 1) & " and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' order by debutvalid desc"

                        ' A recordset left by an earlier pair or routine is closed before reuse.
                        ' The empty Then branch does nothing when none is open.
                        If dynatar Is Nothing Then

                        Else
                            dynatar.Close()
                            dynatar = Nothing
                        End If
                        dynatar = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        If dynatar.EOF And dynatar.BOF Then

                            dynatar.Close()
                            dynatar = Nothing

                            ' First fallback: the same specialty with zonetarif 0. There is no
                            ' convention test, so a row of any convention can match.
                            sqladd = "select * from prixprest" & posteuro & " where specia=" & VB6.GetItemData(majtar.List1, i) & " and zonetarif=0" & " and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' order by debutvalid desc"

                            dynatar = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        End If

                        If dynatar.EOF And dynatar.BOF Then

                            dynatar.Close()
                            dynatar = Nothing

                            ' Second fallback: specia 0 with the selected zone, again without a
                            ' convention filter.
                            sqladd = "select * from prixprest" & posteuro & " where specia=0" & " and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 2, 2) & " and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' order by debutvalid desc"

                            dynatar = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        End If


                        If dynatar.EOF And dynatar.BOF Then

                            dynatar.Close()
                            dynatar = Nothing

                            ' Last fallback: specia 0 and zonetarif 0. Each query runs only when
                            ' the previous one was empty, so a row for the exact specialty, zone
                            ' and convention always takes precedence over the fallbacks.
                            sqladd = "select * from prixprest" & posteuro & " where specia=0" & " and zonetarif=0 and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' order by debutvalid desc"

                            dynatar = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        End If

                        If dynatar.EOF And dynatar.BOF Then
                            Application.DoEvents()
                            MsgBox("Cette prestation n'existe pas pour cette spécialité")
                            Exit Sub
                        Else
                            ' Only the current, first row is read, the one with the latest
                            ' debutvalid. Option Strict Off lets each field value convert to text
                            ' on assignment.
                            majtar.Text2.Text = dynatar.Fields("prixconv").Value
                            majtar.Text3.Text = dynatar.Fields("majornuit").Value
                            majtar.Text4.Text = dynatar.Fields("majordjf").Value
                            majtar.Text5.Text = dynatar.Fields("debutvalid").Value
                            majtar.Text6.Text = dynatar.Fields("finvalid").Value
                            majtar.Text7.Text = dynatar.Fields("prixauto").Value

                        End If
                    End If

                    ''fin du premier if
                Next


            End If

        Next


    End Sub


    ''' <summary>
    ''' Loads the six travel amounts and the validity dates from prixdep for the selected
    ''' List1/List2 pairs. The six amount boxes are cleared first; the date boxes are not. Unlike
    ''' lireTarif, there is no fallback and no message: a pair without a row is skipped silently.
    ''' </summary>
    Sub lireTarifDeplace()

        Dim i, j As Object
        Dim sqladd As Object
        Dim k As Object

        majtar.tarifdep(0).Text = ""
        majtar.tarifdep(1).Text = ""
        majtar.tarifdep(2).Text = ""
        majtar.tarifdep(3).Text = ""
        majtar.tarifdep(4).Text = ""
        majtar.tarifdep(5).Text = ""


        For i = 0 To majtar.List1.Items.Count - 1
            'si elt selectionné
            If majtar.List1.GetSelected(i) Then

                'selon convention Oui ou Non
                For j = 0 To majtar.List2.Items.Count - 1
                    If majtar.List2.GetSelected(j) Then

                        ' Trim turns the numeric item data into text before it is spliced in.
                        ' Sorting by debutvalid descending makes the first row the latest period.
                        sqladd = "select * from prixDep" & posteuro & " where specia=" & Trim(VB6.GetItemData(majtar.List1, i)) & " and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 2, 2) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 1, 1) & " order by debutvalid desc"

                        If Not (dynadep Is Nothing) Then
                            dynadep.Close()
                            dynadep = Nothing
                        End If
                        dynadep = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        If Not (dynadep.EOF And dynadep.BOF) Then

                            majtar.tarifdep(0).Text = dynadep.Fields("prixik").Value
                            majtar.tarifdep(1).Text = dynadep.Fields("prixikm").Value
                            majtar.tarifdep(2).Text = dynadep.Fields("prixiks").Value
                            majtar.tarifdep(3).Text = dynadep.Fields("indemid").Value
                            majtar.tarifdep(4).Text = dynadep.Fields("indemif").Value
                            majtar.tarifdep(5).Text = dynadep.Fields("indemifa").Value

                            majtar.Text5.Text = dynadep.Fields("debutvalid").Value
                            majtar.Text6.Text = dynadep.Fields("finvalid").Value
                            ' Exit For leaves only the zone loop. The next selected specialty is
                            ' still searched, and a later match overwrites what this one wrote.
                            Exit For

                        End If

                    End If

                Next

            End If

        Next


    End Sub


    ''' <summary>
    ''' Loads the saisie_actes row for the code in Text8 into Text8 to Text15 and the two check
    ''' boxes. With Check2 ticked, only the row whose specialite is 'ALL' is read. Otherwise the
    ''' first selected List1 specialty is used, and either its own row or the 'ALL' row is accepted.
    ''' Text14 and Text15 are filled only in the second case and are not cleared at the start.
    ''' </summary>
    Sub lireTarifPerso()

        Dim i As Object
        Dim sqladd As Object

        majtar.Text9.Text = ""
        majtar.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Text10.Text = ""
        majtar.Text11.Text = ""
        majtar.Text12.Text = ""
        majtar.Text13.Text = ""
        If majtar.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then

            sqlstr = "select * from saisie_actes" & posteuro & " where specialite='ALL' and acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "' order by specialite"

            dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not (dynatar.EOF And dynatar.BOF) Then
                ' Text8 is rewritten from the stored acte_saisi, so the box ends up showing the
                ' code as it is stored.
                majtar.Text8.Text = dynatar.Fields("acte_saisi").Value
                majtar.Text9.Text = dynatar.Fields("acte").Value

                ' The check boxes take the stored yes/no values directly. videsinull wraps the
                ' columns that may be empty, while prix_acte goes through Str, which puts a
                ' leading space before positive numbers.
                majtar.Check1.Checked = dynatar.Fields("coef_autorise").Value
                majtar.Check3.Checked = dynatar.Fields("pasliste").Value
                majtar.Text10.Text = videsinull(dynatar.Fields("acte_equiv"))
                majtar.Text11.Text = Str(dynatar.Fields("prix_acte").Value)
                majtar.Text12.Text = videsinull(dynatar.Fields("complement_prest"))
                majtar.Text13.Text = (videsinull(dynatar.Fields("qualif_depense")))
            Else
                MsgBox("Cette prestation n'existe pas, ou n'est pas commune à toutes les spécialités")
                Exit Sub
            End If
        End If


        ' The Checked branch does not exit on success, so this separate test on Unchecked is what
        ' stops the per-specialty search from running after it.
        If majtar.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked Then

            For i = 0 To majtar.List1.Items.Count - 1
                'si elt selectionné
                If majtar.List1.GetSelected(i) Then
                    Application.DoEvents()

                    ' specialite is compared with a quoted value, the same column that holds
                    ' 'ALL'. The OR lets the shared row stand in when the specialty has no row of
                    ' its own.
                    sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & VB6.GetItemData(majtar.List1, i) & "' or specialite ='ALL') and acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "' order by specialite"
                    dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                    ''si une réponse pour cette spécialité
                    If Not (dynatar.EOF And dynatar.BOF) Then

                        majtar.Text8.Text = dynatar.Fields("acte_saisi").Value
                        majtar.Text9.Text = videsinull(dynatar.Fields("acte"))
                        majtar.Check1.Checked = dynatar.Fields("coef_autorise").Value
                        majtar.Check3.Checked = dynatar.Fields("pasliste").Value
                        majtar.Text10.Text = (videsinull(dynatar.Fields("acte_equiv")))
                        majtar.Text11.Text = Str(dynatar.Fields("prix_acte").Value)
                        majtar.Text12.Text = videsinull(dynatar.Fields("complement_prest"))
                        majtar.Text13.Text = (videsinull(dynatar.Fields("qualif_depense")))
                        majtar.Text14.Text = (videsinull(dynatar.Fields("ancien_prix_acte")))
                        majtar.Text15.Text = (videsinull(dynatar.Fields("ANCIEN_PRIX_DATE_FIN")))


                        ' Both this branch and the message branch return, so only the first
                        ' selected specialty in List1 is ever looked up.
                        Exit Sub

                    Else  ''aucune réponse pour cette spécialité
                        MsgBox("Cette prestation n'existe pas pour cette spécialité, ou n'est pas commune à toutes les spécialités")
                        Exit Sub
                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes the six travel amounts from tarifdep and the period in Text5 to Text6 into prixdep,
    ''' for every selected List3 specialty crossed with every selected List4 zone. Rows overlapping
    ''' the new period are either overwritten or cut short, and a new row is added when none was
    ''' overwritten. Amounts go through CSng and dates through CDate with no prior check. An empty
    ''' or non-numeric box therefore raises an error at that point, after earlier pairs have already
    ''' been written.
    ''' </summary>
    Sub majTarifDeplace()
        '' met à jour les tarifs dans les zones qui ont été sélectionnées
        '-------------------------------------------------------------
        Dim k As Object
        Dim result As Object
        Dim sqladd As Object
        Dim rst1 As DAO.Recordset
        Dim itrouve As Boolean
        Dim i, j As Short

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        majtar.Label5.Text = "Mise à jour en cours, Patientez ...."
        For i = 0 To majtar.List3.Items.Count - 1
            ''si elt selectionné
            If majtar.List3.GetSelected(i) Then

                For j = 0 To majtar.List4.Items.Count - 1
                    If majtar.List4.GetSelected(j) Then
                        Application.DoEvents()
                        itrouve = False

                        ' Selects all rows of the pair without ordering, because the loop below
                        ' visits every one of them. The trailing empty string adds nothing to the
                        ' query.
                        sqladd = "select * from prixdep" & posteuro & " where specia =" & VB6.GetItemData(majtar.List3, i) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1) & " and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2) & ""

                        rst1 = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        ''s'il n'y a pas de réponse
                        If rst1.EOF And rst1.BOF Then
                            ' When the pair has no row yet, a single row is inserted covering
                            ' exactly the entered period.
                            rst1.AddNew()
                            rst1.Fields("specia").Value = Val(VB6.GetItemData(majtar.List3, i))
                            rst1.Fields("convention").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1)
                            rst1.Fields("zonetarif").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2)
                            rst1.Fields("indemid").Value = CSng(majtar.tarifdep(3).Text)
                            rst1.Fields("indemif").Value = CSng(majtar.tarifdep(4).Text)
                            rst1.Fields("indemifa").Value = CSng(majtar.tarifdep(5).Text)
                            rst1.Fields("prixik").Value = CSng(majtar.tarifdep(0).Text)
                            rst1.Fields("prixikm").Value = CSng(majtar.tarifdep(1).Text)
                            rst1.Fields("prixiks").Value = CSng(majtar.tarifdep(2).Text)
                            rst1.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                            rst1.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                            rst1.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                        Else

                            ' A row overlaps when it ends on or after the new start and begins on
                            ' or before the new end. An overlapping row that starts on or after
                            ' the new start is overwritten with the new amounts and start date.
                            ' One that starts earlier is kept but ends the day before the new
                            ' start. Example: a row for days 1 to 365 and a new period from day
                            ' 100 leaves the row at days 1 to 99, and since nothing was
                            ' overwritten, the new period is appended as its own row.
                            Do Until rst1.EOF
                                'si la date de fin est postérieure à la date de début du nouveau prix
                                If rst1.Fields("finvalid").Value >= CDate(majtar.Text5.Text) Then
                                    'si la date de deb est antérieure à la date de fin du nouveau prix
                                    If rst1.Fields("debutvalid").Value <= CDate(majtar.Text6.Text) Then

                                        'si le prix commence à la même date que le nouveau prix
                                        If rst1.Fields("debutvalid").Value >= CDate(majtar.Text5.Text) Then
                                            'On met a jour le prix correspondant à cette période
                                            rst1.Edit()
                                            rst1.Fields("indemid").Value = CSng(majtar.tarifdep(3).Text)
                                            rst1.Fields("indemif").Value = CSng(majtar.tarifdep(4).Text)
                                            rst1.Fields("indemifa").Value = CSng(majtar.tarifdep(5).Text)
                                            rst1.Fields("prixik").Value = CSng(majtar.tarifdep(0).Text)
                                            rst1.Fields("prixikm").Value = CSng(majtar.tarifdep(1).Text)
                                            rst1.Fields("prixiks").Value = CSng(majtar.tarifdep(2).Text)
                                            rst1.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                            ' Here the end date only moves forward: a row that
                                            ' already ends later than the new end keeps its own
                                            ' end.
                                            If CDate(majtar.Text6.Text) > rst1.Fields("finvalid").Value Then
                                                rst1.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                            End If

                                            rst1.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                                            itrouve = True
                                        Else
                                            rst1.Edit()
                                            rst1.Fields("finvalid").Value = DateAdd(DateInterval.Day, -1, CDate(majtar.Text5.Text))
                                            rst1.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

                                        End If
                                    End If
                                End If

                                rst1.MoveNext()
                            Loop

                            ' itrouve stays False when no row was overwritten, including when
                            ' every row lay outside the period or was only cut short. In that case
                            ' the entered period is added exactly once.
                            If itrouve = False Then
                                'on rajoute une entrée
                                rst1.AddNew()
                                rst1.Fields("specia").Value = Val(VB6.GetItemData(majtar.List3, i))
                                rst1.Fields("convention").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1)
                                rst1.Fields("zonetarif").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2)
                                rst1.Fields("indemid").Value = CSng(majtar.tarifdep(3).Text)
                                rst1.Fields("indemif").Value = CSng(majtar.tarifdep(4).Text)
                                rst1.Fields("indemifa").Value = CSng(majtar.tarifdep(5).Text)
                                rst1.Fields("prixik").Value = CSng(majtar.tarifdep(0).Text)
                                rst1.Fields("prixikm").Value = CSng(majtar.tarifdep(1).Text)
                                rst1.Fields("prixiks").Value = CSng(majtar.tarifdep(2).Text)
                                rst1.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                rst1.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                rst1.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                            End If

                        End If
                        ' rst1 is local and is closed after each pair, so no recordset is carried
                        ' between iterations or left open for other routines.
                        rst1.Close()


                    End If
                    ''fin du premier if
                Next

            End If
            ''suivant
        Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        majtar.Label5.Text = ""
        ' Raises the click handlers of four form buttons before the selections and boxes are
        ' cleared.
        majtar.Command4.PerformClick()
        majtar.Command5.PerformClick()
        majtar.Command6.PerformClick()
        majtar.Command11.PerformClick()
        ' All four lists are deselected and the amount boxes and the start date are emptied. Text6
        ' keeps the entered end date.
        For i = 0 To majtar.List3.Items.Count - 1
            majtar.List3.SetSelected(i, False)
        Next

        For j = 0 To majtar.List4.Items.Count - 1
            majtar.List4.SetSelected(j, False)
        Next

        For i = 0 To majtar.List1.Items.Count - 1
            majtar.List1.SetSelected(i, False)
        Next

        For j = 0 To majtar.List2.Items.Count - 1
            majtar.List2.SetSelected(j, False)
        Next

        majtar.List1.Visible = True
        majtar.List1.Enabled = True
        majtar.List1.BringToFront()

        majtar.List2.Visible = True
        majtar.List2.Enabled = True
        majtar.List2.BringToFront()

        For i = 0 To 5
            majtar.tarifdep(i).Text = ""
        Next

        majtar.Text5.Text = ""

    End Sub

    ''' <summary>
    ''' Writes the prices from Text2, Text3, Text4 and Text7 and the period in Text5 to Text6 into
    ''' prixprest for the prestation in Text1. This is done for every selected List3 specialty
    ''' crossed with every selected List4 zone. The overlap rules match majTarifDeplace, except that
    ''' an overwritten row takes the new end date unconditionally. Both dates are checked with
    ''' IsDate and for order before anything is written; prices are converted with CDbl without a
    ''' check. New rows take their numero from maxnum.
    ''' </summary>
    Sub majTarifs()

        '' met à jour les tarifs dans les zones qui ont été sélectionnées
        '-------------------------------------------------------------
        Dim i As Object
        Dim j As Object
        Dim sqladd As Object
        Dim itrouve As Boolean
        Dim datetemp1, datetemp2 As Date
        Dim montuit, montdim, montcons As Object
        Dim resultrech As Integer
        Dim maspecia As Object
        montcons = ""
        montuit = ""
        montdim = ""
        montcons = ""
        maspecia = System.DBNull.Value
        sqladd = ""
        If Not IsDate(majtar.Text5.Text) Then
            MsgBox("Veuillez Entrer une Date Valide .SVP")
            majtar.Text5.Focus()
        ElseIf Not IsDate(majtar.Text6.Text) Then
            MsgBox("Veuillez Entrer une Date Valide .SVP")
            majtar.Text6.Focus()
        Else
            ' datetemp1 and datetemp2 serve only the order check below. The rows themselves
            ' receive CDate of the raw box text.
            datetemp1 = CDate(Trim(VB6.Format(majtar.Text5.Text, "dd/mm/yyyy")))
            datetemp2 = CDate(Trim(VB6.Format(majtar.Text6.Text, "dd/mm/yyyy")))
            ' DateDiff counts whole days from start to end. Equal dates give 0 and pass, while an
            ' end one day before the start gives -1 and is rejected.
            resultrech = DateDiff(DateInterval.Day, datetemp1, datetemp2)

            If resultrech < 0 Then
                MsgBox("la Date de Début de Validité doit etre Antérieure à la Date de Fin de Validité =" & majtar.Text6.Text & "")
                majtar.Text5.Focus()
                Exit Sub
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            majtar.Label5.Text = "Mise à jour en cours, Patientez ...."
            For i = 0 To majtar.List3.Items.Count - 1
                ''si elt selectionné
                If majtar.List3.GetSelected(i) Then

                    For j = 0 To majtar.List4.Items.Count - 1
                        If majtar.List4.GetSelected(j) Then
                            Application.DoEvents()

                            ''cherche d'abord si une réponse existe

                            itrouve = False

                            If Not (dynatar Is Nothing) Then
                                dynatar.Close()
                                dynatar = Nothing
                            End If
                            ' Selects every row of this prestation for the pair, unordered,
                            ' because the loop below inspects each one.
                            sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.GetItemData(majtar.List3, i) & " and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1) & ""

                            dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                            ''s'il n'y a pas de réponse
                            If dynatar.EOF And dynatar.BOF Then

                                ' First price for this pair: one row for the entered period,
                                ' numbered with maxnum. maxnum then moves on so the next insert
                                ' gets a different number.
                                dynatar.AddNew()
                                dynatar.Fields("numero").Value = maxnum
                                dynatar.Fields("Prestation").Value = Trim(majtar.Text1.Text)
                                dynatar.Fields("zonetarif").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2)
                                dynatar.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                dynatar.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                dynatar.Fields("specia").Value = Val(VB6.GetItemData(majtar.List3, i))
                                dynatar.Fields("convention").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1)
                                dynatar.Fields("prixauto").Value = CDbl(majtar.Text7.Text)
                                dynatar.Fields("prixconv").Value = CDbl(majtar.Text2.Text)
                                dynatar.Fields("majornuit").Value = CDbl(majtar.Text3.Text)
                                dynatar.Fields("majordjf").Value = CDbl(majtar.Text4.Text)
                                dynatar.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                dynatar.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                                maxnum = maxnum + 1
                            Else
                                ''l'acte existe déjà il faut alors comparer si ses dates de validité bien
                                ''que déjà entrée ne se superposent pas à la période saisie , on le met
                                ''aussi à jour
                                ''parcourir tous les enr de Prixprest répondant aux critères
                                Do Until dynatar.EOF
                                    'si la date de fin est postérieure à la date de début du nouveau prix
                                    If dynatar.Fields("finvalid").Value >= CDate(majtar.Text5.Text) Then

                                        'si la date de deb est antérieure à la date de fin du nouveau prix
                                        If dynatar.Fields("debutvalid").Value <= CDate(majtar.Text6.Text) Then

                                            'si le prix commence à la même date que le nouveau prix
                                            If dynatar.Fields("debutvalid").Value >= CDate(majtar.Text5.Text) Then
                                                'On met a jour le prix correspondant à cette période
                                                dynatar.Edit()
                                                ' Overwrite branch: an overlapping row that starts
                                                ' on or after the new start takes the new prices and
                                                ' both new dates. For example, an existing row for
                                                ' days 100 to 200 with a new period of days 100 to
                                                ' 150 leaves the row at days 100 to 150.
                                                dynatar.Fields("prixauto").Value = CDbl(majtar.Text7.Text)
                                                dynatar.Fields("prixconv").Value = CDbl(majtar.Text2.Text)
                                                dynatar.Fields("majornuit").Value = CDbl(majtar.Text3.Text)
                                                dynatar.Fields("majordjf").Value = CDbl(majtar.Text4.Text)
                                                dynatar.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                                dynatar.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                                dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                                                itrouve = True

                                            Else
                                                dynatar.Edit()
                                                ' Truncate branch: an overlapping row that began
                                                ' earlier now ends the day before the new start. For
                                                ' example, days 1 to 365 with a new start on day 100
                                                ' ends on day 99.
                                                dynatar.Fields("finvalid").Value = DateAdd(DateInterval.Day, -1, CDate(majtar.Text5.Text))
                                                dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

                                            End If
                                        End If
                                    End If
                                    dynatar.MoveNext()
                                Loop
                                ''on rajoute une entrée
                                If Not itrouve Then
                                    ' Added only when no overlapping row was overwritten, so a
                                    ' truncated row and the new row then sit side by side.
                                    dynatar.AddNew()
                                    dynatar.Fields("numero").Value = maxnum
                                    dynatar.Fields("Prestation").Value = Trim(majtar.Text1.Text)
                                    dynatar.Fields("zonetarif").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 2, 2)
                                    dynatar.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                    dynatar.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                    dynatar.Fields("specia").Value = Val(VB6.GetItemData(majtar.List3, i))
                                    dynatar.Fields("convention").Value = Mid(VB6.Format(VB6.GetItemData(majtar.List4, j), "000"), 1, 1)
                                    dynatar.Fields("prixauto").Value = CDbl(majtar.Text7.Text)
                                    dynatar.Fields("prixconv").Value = CDbl(majtar.Text2.Text)
                                    dynatar.Fields("majornuit").Value = CDbl(majtar.Text3.Text)
                                    dynatar.Fields("majordjf").Value = CDbl(majtar.Text4.Text)
                                    dynatar.Fields("debutvalid").Value = CDate(majtar.Text5.Text)
                                    dynatar.Fields("finvalid").Value = CDate(majtar.Text6.Text)
                                    dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                                    maxnum = maxnum + 1
                                End If

                            End If


                        End If
                        ''fin du premier if
                    Next

                End If
                ''suivant
            Next
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            majtar.Label5.Text = ""
            ' Swaps which command buttons are enabled, then deselects every list and empties all
            ' prestation, price and date boxes, including Text1.
            majtar.Command1.Enabled = False
            majtar.Command2.Enabled = False
            majtar.Command3.Enabled = True
            majtar.Command10.Enabled = True

            For i = 0 To majtar.List3.Items.Count - 1
                majtar.List3.SetSelected(i, False)
            Next

            For j = 0 To majtar.List4.Items.Count - 1
                majtar.List4.SetSelected(j, False)
            Next

            For i = 0 To majtar.List1.Items.Count - 1
                majtar.List1.SetSelected(i, False)
            Next

            For j = 0 To majtar.List2.Items.Count - 1
                majtar.List2.SetSelected(j, False)
            Next

            majtar.List1.Visible = True
            majtar.List1.Enabled = True
            majtar.List1.BringToFront()

            majtar.List2.Visible = True
            majtar.List2.Enabled = True
            majtar.List2.BringToFront()
            majtar.Text1.Text = ""
            majtar.Text2.Text = ""
            majtar.Text3.Text = ""
            majtar.Text4.Text = ""
            majtar.Text5.Text = ""
            majtar.Text6.Text = ""
            majtar.Text7.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Saves the act described by Text8 to Text15 and the two check boxes into saisie_actes. With
    ''' Check2 ticked, every existing row with this acte_saisi is deleted whatever its specialite,
    ''' and one 'ALL' row is written. Then, in either mode, each selected List1 specialty gets its
    ''' own row, edited when present and added otherwise. Codes and text fields are stored in upper
    ''' case.
    ''' </summary>
    Sub majTarifPerso()

        '' met à jour les tarifs dans les zones qui ont été sélectionnées
        '-------------------------------------------------------------
        Dim i As Object
        Dim sqladd As Object


        If majtar.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Not (dynatar Is Nothing) Then
                dynatar.Close()
                dynatar = Nothing
            End If
            ' There is no specialite filter here, so the delete loop removes this code's
            ' per-specialty rows as well as any earlier 'ALL' row.
            sqlstr = "select * from saisie_actes" & posteuro & " where acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "'"

            dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not (dynatar.EOF And dynatar.BOF) Then
                Do Until dynatar.EOF
                    ' After Delete, DAO leaves the cursor on the deleted row, so MoveNext is
                    ' needed to reach the next one. The loop ends at EOF.
                    dynatar.Delete()
                    dynatar.MoveNext()
                Loop


            End If
            ' AddNew on the same recordset inserts the shared row whether or not anything was
            ' deleted.
            dynatar.AddNew()
            dynatar.Fields("specialite").Value = "ALL"
            dynatar.Fields("acte_saisi").Value = UCase(majtar.Text8.Text)
            dynatar.Fields("acte").Value = UCase(majtar.Text9.Text)
            dynatar.Fields("coef_autorise").Value = majtar.Check1.Checked
            dynatar.Fields("pasliste").Value = majtar.Check3.Checked
            dynatar.Fields("acte_equiv").Value = UCase(majtar.Text10.Text)
            ' The price box is passed through MontantPoint2Virgule and written back before the
            ' IsNumeric test, so the box shows the value that was stored. A non-numeric price is
            ' stored as 0.
            majtar.Text11.Text = MontantPoint2Virgule(majtar.Text11.Text)
            If IsNumeric(majtar.Text11.Text) Then
                dynatar.Fields("prix_acte").Value = CDbl(majtar.Text11.Text)
            Else
                dynatar.Fields("prix_acte").Value = 0
            End If
            dynatar.Fields("complement_prest").Value = UCase(majtar.Text12.Text)
            dynatar.Fields("qualif_depense").Value = UCase(majtar.Text13.Text)
            'montant2Virgule
            majtar.Text14.Text = MontantPoint2Virgule(majtar.Text14.Text)
            ' Unlike prix_acte, a non-numeric old price is stored as Null. An empty Text15 stores
            ' a Null end date, while a non-empty Text15 that is not a date makes CDate raise an
            ' error before Update.
            If IsNumeric(majtar.Text14.Text) Then
                dynatar.Fields("ancien_prix_acte").Value = CDbl(majtar.Text14.Text)
            Else
                dynatar.Fields("ancien_prix_acte").Value = System.DBNull.Value

            End If
            If Not majtar.Text15.Text = "" Then
                dynatar.Fields("ANCIEN_PRIX_DATE_FIN").Value = CDate(majtar.Text15.Text)
            Else
                dynatar.Fields("ANCIEN_PRIX_DATE_FIN").Value = System.DBNull.Value
            End If
            dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        End If


        For i = 0 To majtar.List1.Items.Count - 1
            ''si elt selectionné
            If majtar.List1.GetSelected(i) Then
                Application.DoEvents()
                ''cherche d'abord si une réponse existe
                If Not (dynatar Is Nothing) Then
                    dynatar.Close()
                    dynatar = Nothing
                End If
                ' Per-specialty lookup. The item data is compared as a quoted value, in the same
                ' column that holds 'ALL'.
                sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & VB6.GetItemData(majtar.List1, i) & "' and acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "'"

                dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                ''s'il n'y a pas de réponse
                If dynatar.EOF And dynatar.BOF Then

                    ' Inserts when missing, otherwise edits the first match. The same field
                    ' assignments follow in both cases, so specialite is rewritten even on an
                    ' edit.
                    dynatar.AddNew()
                Else
                    dynatar.Edit()
                End If
                ' The wait cursor and message are set only once a selected specialty is reached,
                ' so with nothing selected they never appear.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                majtar.Label5.Text = "Mise à jour en cours, Patientez ...."
                dynatar.Fields("specialite").Value = VB6.GetItemData(majtar.List1, i)
                dynatar.Fields("acte_saisi").Value = UCase(majtar.Text8.Text)
                dynatar.Fields("acte").Value = UCase(majtar.Text9.Text)
                dynatar.Fields("coef_autorise").Value = majtar.Check1.Checked
                dynatar.Fields("pasliste").Value = majtar.Check3.Checked
                ' acte_equiv is cut to its first 50 characters only in this per-specialty write;
                ' the 'ALL' row above stores it uncut.
                dynatar.Fields("acte_equiv").Value = UCase(Left(majtar.Text10.Text, 50))
                majtar.Text11.Text = MontantPoint2Virgule(majtar.Text11.Text)
                If IsNumeric(majtar.Text11.Text) Then
                    dynatar.Fields("prix_acte").Value = CDbl(majtar.Text11.Text)
                Else
                    dynatar.Fields("prix_acte").Value = 0
                End If
                dynatar.Fields("complement_prest").Value = UCase(majtar.Text12.Text)
                dynatar.Fields("qualif_depense").Value = UCase(majtar.Text13.Text)
                'montant2Virgule
                majtar.Text14.Text = MontantPoint2Virgule(majtar.Text14.Text)
                If IsNumeric(majtar.Text14.Text) Then
                    dynatar.Fields("ancien_prix_acte").Value = CDbl(majtar.Text14.Text)
                Else
                    dynatar.Fields("ancien_prix_acte").Value = System.DBNull.Value

                End If
                If Not majtar.Text15.Text = "" Then
                    dynatar.Fields("ANCIEN_PRIX_DATE_FIN").Value = CDate(majtar.Text15.Text)
                Else
                    dynatar.Fields("ANCIEN_PRIX_DATE_FIN").Value = System.DBNull.Value
                End If
                dynatar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

            End If

            ''prochain

        Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        majtar.Label5.Text = ""

        majtar.Text8.Text = ""
        majtar.Text9.Text = ""
        majtar.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Text10.Text = ""
        majtar.Text11.Text = ""
        majtar.Text12.Text = ""
        majtar.Text13.Text = ""
        majtar.Text14.Text = ""
        majtar.Text15.Text = ""

        For i = 0 To majtar.List1.Items.Count - 1
            majtar.List1.SetSelected(i, False)
        Next

        majtar.List1.BringToFront()
        ' When the shared mode was used, Check2 is cleared and List1 is shown and enabled again.
        ' The command buttons are then reset in either mode.
        If majtar.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            majtar.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            majtar.List1.Visible = True
            majtar.List1.Enabled = True
            majtar.List1.BringToFront()
        End If
        majtar.Command9.Enabled = True
        majtar.Command7.Enabled = False
        majtar.Command8.Enabled = False
        majtar.Command12.Enabled = True

    End Sub
    ''' <summary>
    ''' Deletes prixdep rows for every selected List3 specialty crossed with every selected List2
    ''' zone; the zones come from List2 here, not List4. For each pair only the first matching row
    ''' is removed, and pairs without a row are skipped silently.
    ''' </summary>
    Sub supTarifDeplace()

        ' Supprime les tarifs de toutes les zones qui ont été sélectionnées
        '-------------------------------------------------------------
        Dim temp As String
        Dim i, j As Object
        Dim sqladd As Object

        For i = 0 To majtar.List3.Items.Count - 1
            ''si elt selectionné
            If majtar.List3.GetSelected(i) Then

                For j = 0 To majtar.List2.Items.Count - 1
                    If majtar.List2.GetSelected(j) Then
                        Application.DoEvents()

                        ' Convention and zone come from the same three-digit item data; for
                        ' example, 282 gives convention 2 and zonetarif 82.
                        sqladd = "select * from prixdep" & posteuro & " where specia =" & VB6.GetItemData(majtar.List3, i) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 1, 1) & " and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 2, 2) & ""

                        If Not (dynadep Is Nothing) Then
                            dynadep.Close()
                            dynadep = Nothing
                        End If

                        dynadep = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        If Not (dynadep.EOF And dynadep.BOF) Then


                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            majtar.Label5.Text = "Suppression en cours, Patientez ...."
                            ' Removes only the current row of the pair, so other validity periods
                            ' of the same pair remain.
                            dynadep.Delete()
                        End If
                    End If
                Next

            End If

        Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        majtar.Label5.Text = ""
        ' Same closing sequence as majTarifDeplace, except that List4 and List1 keep their
        ' selections.
        majtar.Command4.PerformClick()
        majtar.Command5.PerformClick()
        majtar.Command6.PerformClick()
        majtar.Command11.PerformClick()
        For i = 0 To majtar.List3.Items.Count - 1
            majtar.List3.SetSelected(i, False)
        Next

        For j = 0 To majtar.List2.Items.Count - 1
            majtar.List2.SetSelected(j, False)
        Next


        For i = 0 To 5
            majtar.tarifdep(i).Text = ""
        Next

        majtar.Text5.Text = ""

    End Sub
    ''' <summary>
    ''' Deletes prixprest rows of the prestation in Text1 for each selected List3 specialty crossed
    ''' with each selected List2 zone. It then resets the buttons and boxes the way majTarifs does.
    ''' The wait cursor is set before the loop and again on each deletion.
    ''' </summary>
    Sub supTarifs()

        Dim i, j As Short
        Dim sqladd As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        majtar.Label5.Text = "Suppression en cours, Patientez ...."

        For i = 0 To majtar.List3.Items.Count - 1
            ''si elt selectionné
            If majtar.List3.GetSelected(i) Then

                For j = 0 To majtar.List2.Items.Count - 1
                    If majtar.List2.GetSelected(j) Then
                        Application.DoEvents()

                        ' The convention is part of this filter. Only the first matching row is
                        ' deleted.
                        sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.GetItemData(majtar.List3, i) & " and prestation='" & Replace(Trim(majtar.Text1.Text), "'", "''") & "' and zonetarif=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 2, 2) & " and convention=" & Mid(VB6.Format(VB6.GetItemData(majtar.List2, j), "000"), 1, 1) & ""
                        If Not (dynatar Is Nothing) Then
                            dynatar.Close()
                            dynatar = Nothing
                        End If

                        dynatar = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        ''s'il n'y a pas de réponse
                        If dynatar.EOF And dynatar.BOF Then

                        Else
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            majtar.Label5.Text = "Suppression en cours, Patientez ...."
                            dynatar.Delete()
                        End If

                    End If


                Next

            End If

        Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        majtar.Label5.Text = ""
        '------>Validation
        majtar.Command1.Enabled = False
        majtar.Command2.Enabled = False
        majtar.Command3.Enabled = True
        majtar.Command10.Enabled = True
        ' Only List3 and List2 are deselected; List1 and List4 keep their selections.
        For i = 0 To majtar.List3.Items.Count - 1
            majtar.List3.SetSelected(i, False)
        Next

        For j = 0 To majtar.List2.Items.Count - 1
            majtar.List2.SetSelected(j, False)
        Next


        majtar.Text1.Text = ""
        majtar.Text2.Text = ""
        majtar.Text3.Text = ""
        majtar.Text4.Text = ""
        majtar.Text5.Text = ""
        majtar.Text6.Text = ""
        majtar.Text7.Text = ""

    End Sub
    ''' <summary>
    ''' Deletes saisie_actes rows for the code in Text8: first the 'ALL' row when Check2 is ticked,
    ''' then the row of the first selected List1 specialty that has one. A missing row shows a
    ''' message, resets part of the form and ends the routine, and any deletion already done stays
    ''' done.
    ''' </summary>
    Sub supTarifPerso()

        Dim dyna2 As DAO.Recordset
        Dim dyna3 As DAO.Recordset
        dyna2 = Nothing
        dyna3 = Nothing
        Dim sqladd As String
        Dim sqltmp As String
        Dim i As Object

        If majtar.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Not (dyna2 Is Nothing) Then
                dyna2.Close()
                dyna2 = Nothing
            End If
            sqladd = "select * from Saisie_Actes" & posteuro & " where specialite='ALL' and acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "'"

            dyna2 = bdd.OpenRecordset(sqladd, DAO.RecordsetTypeEnum.dbOpenDynaset)

            If Not (dyna2.EOF And dyna2.BOF) Then

                ' Only the first 'ALL' row for the code is removed.
                dyna2.Delete()

            Else
                MsgBox("Cette Prestation n'existe pas ou n'est pas commune à toutes les Spécialités")
                majtar.Text8.Text = ""
                majtar.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
                majtar.List3.Enabled = True
                Exit Sub

            End If

        End If
        ' Check2 is cleared before the per-specialty pass, whatever its previous state.
        majtar.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        For i = 0 To majtar.List1.Items.Count - 1
            ''si elt selectionné
            If majtar.List1.GetSelected(i) Then

                ' Str puts a leading space before positive numbers; for example, Str(12) is " 12".
                ' Trim is therefore needed for the quoted comparison to match "12".
                sqltmp = "select * from Saisie_Actes" & posteuro & " where specialite='" & Trim(Str(VB6.GetItemData(majtar.List1, i))) & "' and acte_saisi='" & Replace(Trim(majtar.Text8.Text), "'", "''") & "'"

                If Not (dyna3 Is Nothing) Then
                    dyna3.Close()
                    dyna3 = Nothing
                End If
                dyna3 = bdd.OpenRecordset(sqltmp, DAO.RecordsetTypeEnum.dbOpenDynaset)

                If Not (dyna3.EOF And dyna3.BOF) Then

                    dyna3.Delete()
                    ' Exit For stops after the first selected specialty that had a row, so other
                    ' selected specialties keep their rows.
                    Exit For
                Else
                    MsgBox("Cette Prestation n'existe pas ")
                    majtar.Text8.Text = ""
                    majtar.List1.SetSelected(i, False)
                    Exit Sub
                End If
            End If

        Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        majtar.Label5.Text = ""
        ' Only the first still-selected item is deselected; any other selections in List1 remain.
        For i = 0 To majtar.List1.Items.Count - 1
            If majtar.List1.GetSelected(i) Then
                majtar.List1.SetSelected(i, False)
                Exit For
            End If
        Next

        majtar.Text8.Text = ""
        majtar.Text9.Text = ""
        majtar.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        majtar.Text10.Text = ""
        majtar.Text11.Text = ""
        majtar.Text12.Text = ""
        majtar.Text13.Text = ""
        majtar.Command9.Enabled = True
        majtar.Command7.Enabled = False
        majtar.Command8.Enabled = False
        majtar.Command12.Enabled = True

    End Sub
    ''' <summary>
    ''' Sets saisiedetaillee and opens a second DAO database according to the specialty code. Code
    ''' 50 opens basemedic into base_medic, codes 38 to 40 open basetnb into base_tnbio, and code 37
    ''' opens basetnb without setting the flag. Any other code only leaves the flag False. On Error
    ''' Resume Next hides a failing OpenDatabase; the target variable then keeps its prior value,
    ''' while saisiedetaillee is still set for codes 50 and 38 to 40.
    ''' </summary>
    Sub voirbaseselonspecialite(ByRef specialite As Object)

        ''Pour ouvrir la bonne base NOemie selon la spécialité de formation
        ''ou pour selectionner la bonne procedure
        ''-------------------------------------------------------------

        On Error Resume Next
        saisiedetaillee = False
        Select Case specialite
            Case 50
                base_medic = UpgradeSupport.DAODBEngine_definst.OpenDatabase(basemedic)
                saisiedetaillee = True
            Case 38 To 40
                saisiedetaillee = True
                base_tnbio = UpgradeSupport.DAODBEngine_definst.OpenDatabase(basetnb)
            Case 37
                base_tnbio = UpgradeSupport.DAODBEngine_definst.OpenDatabase(basetnb)
            Case Else
        End Select

    End Sub

End Module
