Option Compare Text

Imports DAO

Partial Public Module majbaseref

    ''' <summary>
    ''' Refreshes one local reference table, chosen by typemaj, from the reference database at path
    ''' baseref into the database at path baseencours. captionaremplir shows which table is being
    ''' processed. Most cases empty the local table and reload it row by row. Cases 0, 7, 13, 17, 20
    ''' and 21 look rows up by key and merge instead. No transaction wraps the emptying and the
    ''' reload, so an error part way through leaves the local table partly filled.
    ''' </summary>
    Sub majbasereference(ByRef baseref As String, ByRef baseencours As String, ByRef captionaremplir As Control, ByRef typemaj As Object, ByVal specialite As Short)
        ' The specialty is put into specialitepspourmajbaseref before either database is opened.
        ' Only case 17 reads it back, to pick the mutuelles4 rows to replace and to stamp the rows
        ' it inserts; every other case ignores it. None of the ByRef parameters is reassigned
        ' anywhere in this method, so the caller's variables come back unchanged.
        specialitepspourmajbaseref = specialite

        ' bdempruntref is the reference database and bdencours the local one. Every recordset
        ' opened on bdempruntref is only read; all writes go to bdencours.
        Dim bdencours, bdempruntref As Database

        ' Every case reuses these two variables, and the merge cases reopen one of them once per
        ' reference row. Most cases follow the names, with recref reading the reference and
        ' recencours writing the local base, but case 14 reads and writes only the local base and
        ' case 17 swaps the roles, so check each case before assuming which database a variable
        ' points at.
        Dim recencours, recref As Recordset

        ' Used only by the table scan below that works out versref; no case reads it afterwards.
        Dim tdef As TableDef

        Dim versref As Short

        ' revoir pour bd restructurée***************
        Dim i As Short
        ' Running row number for the renumbered price tables prixprest and prixprestE.
        Dim MaxId As Integer

        ' The Try has a Finally but no Catch. A DAO error anywhere below, such as a missing table
        ' or column, still reaches the caller as an exception once both databases are closed, and
        ' rows already deleted or written by then stay as they are.
        Try
        ' The reference is opened first. If this open fails, bdencours is still Nothing and the
        ' Finally skips it; if the next open fails, only this reference database gets closed.
        bdempruntref = DAODBEngine_definst.OpenDatabase(baseref)
        ' Both databases stay open across the whole Select Case and are closed only in the
        ' Finally, which also runs when case 9 leaves early through Exit Sub.
        bdencours = DAODBEngine_definst.OpenDatabase(baseencours)


        ' versref is the structure level of the reference database, read from the tables it holds.
        ' It is 131 when neither marker table exists, 140 when PARAMETRES exists, and 160 when
        ' A0T2 exists, with or without PARAMETRES. It decides which optional columns are copied
        ' below.
        versref = 131 '  aucun changement de structure

        ' Each test only raises versref, so the order of TableDefs does not matter. Option Compare
        ' Text already makes the name test case-insensitive; UCase$ keeps it so without that
        ' option.
        For Each tdef In bdempruntref.TableDefs
            If UCase$(tdef.Name) = "PARAMETRES" Then
                If versref < 140 Then
                    versref = 140
                End If
            End If
            ' A0T2 alone is enough to reach 160. A reference that holds A0T2 but not PARAMETRES
            ' therefore counts as level 160 even though it has no parametres table for case 22 to
            ' read.
            If UCase$(tdef.Name) = "A0T2" Then
                If versref < 160 Then
                    versref = 160
                End If
            End If
        Next

        ' typemaj is an Object compared against integer constants, one value per table. Values
        ' with no Case of their own fall to Case Else.
        Select Case typemaj

            ' Case 0 merges orgadest on the regime, caisse and centre key, yet it still empties
            ' the local table first. The merge therefore only matters for keys that repeat inside
            ' the reference: the first copy is inserted and a later copy may overwrite it.
            Case 0
                ' Only Case Else sets the cursor back to normal; every other case leaves the wait
                ' cursor in place on return.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' captionaremplir is only written, never read, so any Control with a Text property
                ' works here, and its text is left as the last case set it when the method
                ' returns.
                captionaremplir.Text = "Mise à jour de la table 'Organismes destinataires' en cours..."
                ' Two DoEvents calls let the new label text paint before the long loops block the
                ' thread.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' The whole reference table is opened with no ORDER BY, so rows arrive in whatever
                ' order DAO returns them. When a key repeats in the reference, that order decides
                ' which copy the local row ends up holding.
                recref = bdempruntref.OpenRecordset("orgadest")
                ' BOF and EOF both true means the reference table has no rows. The local table is
                ' then kept as it is and only a warning is shown.
                If recref.EOF And recref.BOF Then
                    ' MsgBox is modal, so the update waits for the user. The case then ends with
                    ' nothing written, and the caller gets no return value or error telling it
                    ' this table was skipped.
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    ' The local table is emptied only after the reference is known to hold rows.
                    recencours = bdencours.OpenRecordset("select * from orgadest")
                    ' In DAO, Delete leaves the cursor on the deleted row, so MoveNext is needed
                    ' to reach the next one. The loop stops at EOF with every row gone.
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If
                    ' Yields to the message loop 100 times between the emptying and the reload so
                    ' the window keeps painting; no data changes here.
                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' Each pass runs a fresh filtered query against the local table, so this case
                    ' costs one query per reference row, far more than the plain reloads that add
                    ' rows through a single open recordset.
                    Do While Not recref.EOF
                        ' The table was emptied just above, so this lookup can only find a row
                        ' inserted earlier in this same loop. That happens when the reference
                        ' repeats a regime, caisse, centre key. Str puts a leading space before
                        ' non-negative numbers (Str(12) gives " 12"), hence the Trim. Quotes in
                        ' centre are doubled for the SQL literal, so d'x becomes d''x.
                        recencours = bdencours.OpenRecordset("select * from orgadest where regime=" & Trim(Str(zerosinull(recref.Fields("regime")))) & " and caisse=" & Trim(Str(zerosinull(recref.Fields("caisse")))) & " and centre='" & Replace(Trim(videsinull(recref.Fields("centre"))), "'", "''") & "'")
                        ' A freshly opened recordset with both EOF and BOF true holds no rows, so
                        ' the key is new to the local table and a whole row is added.
                        If (recencours.EOF And recencours.BOF) Then
                            recencours.AddNew()
                            ' The stored values are the raw reference values, not the trimmed and
                            ' defaulted forms used to build the lookup above.
                            recencours.Fields("regime").Value = recref.Fields("regime").Value
                            recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                            recencours.Fields("centre").Value = recref.Fields("centre").Value
                            recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                            recencours.Fields("destinataire").Value = recref.Fields("destinataire").Value
                            ' These six columns are copied at every structure level with no
                            ' versref test, so both the reference and the local orgadest must hold
                            ' each of them or the field lookup raises an error.
                            recencours.Fields("centreinfo").Value = recref.Fields("centreinfo").Value
                            ' These columns are read only from a level 160 reference. The local
                            ' orgadest must hold them too, or the field lookup raises an error.
                            If versref >= 160 Then
                                ' Below level 160 none of these address columns is touched, so
                                ' every row inserted from an older reference keeps the local table
                                ' defaults there.
                                recencours.Fields("libelleregime").Value = recref.Fields("libelleregime").Value
                                recencours.Fields("adresse1").Value = recref.Fields("adresse1").Value
                                recencours.Fields("adresse2").Value = recref.Fields("adresse2").Value
                                recencours.Fields("ville").Value = recref.Fields("ville").Value
                                recencours.Fields("codpost").Value = recref.Fields("codpost").Value
                                recencours.Fields("cedex").Value = recref.Fields("cedex").Value
                                recencours.Fields("telephone").Value = recref.Fields("telephone").Value
                                recencours.Fields("fax").Value = recref.Fields("fax").Value
                            End If
                            ' 1 is dbUpdateRegular, and False leaves Force off.
                            recencours.Update(1, False)
                        Else
                            ' A repeated key overwrites the first copy only when one of the six
                            ' base columns differs. Under Option Compare Text a difference in
                            ' letter case alone does not count. The level 160 address columns are
                            ' not compared, so a repeat that differs only there is skipped.
                            If (recencours.Fields("regime").Value <> recref.Fields("regime").Value Or recencours.Fields("caisse").Value <> recref.Fields("caisse").Value Or recencours.Fields("centre").Value <> recref.Fields("centre").Value Or recencours.Fields("libelle").Value <> recref.Fields("libelle").Value Or recencours.Fields("destinataire").Value <> recref.Fields("destinataire").Value Or recencours.Fields("centreinfo").Value <> recref.Fields("centreinfo").Value) Then
                                ' Edit has to come before any assignment, since DAO rejects field
                                ' changes on a row that is neither being added nor edited. The key
                                ' columns are assigned again with the others, so the row ends up
                                ' holding exactly the later copy's values.
                                recencours.Edit()
                                recencours.Fields("regime").Value = recref.Fields("regime").Value
                                recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                                recencours.Fields("centre").Value = recref.Fields("centre").Value
                                recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                                recencours.Fields("destinataire").Value = recref.Fields("destinataire").Value
                                recencours.Fields("centreinfo").Value = recref.Fields("centreinfo").Value
                                If versref >= 160 Then
                                    recencours.Fields("libelleregime").Value = recref.Fields("libelleregime").Value
                                    recencours.Fields("adresse1").Value = recref.Fields("adresse1").Value
                                    recencours.Fields("adresse2").Value = recref.Fields("adresse2").Value
                                    recencours.Fields("ville").Value = recref.Fields("ville").Value
                                    recencours.Fields("codpost").Value = recref.Fields("codpost").Value
                                    recencours.Fields("cedex").Value = recref.Fields("cedex").Value
                                    recencours.Fields("telephone").Value = recref.Fields("telephone").Value
                                    recencours.Fields("fax").Value = recref.Fields("fax").Value
                                End If
                                ' This Update sits inside the If, so it runs only when an Edit was
                                ' started; when nothing differed no edit is open and nothing needs
                                ' saving.
                                recencours.Update(1, False)
                            End If
                        End If
                        ' The per-row recordset is closed here because the next pass reopens
                        ' recencours on a new query.
                        recencours.Close()
                        ' DoEvents on every row keeps the window responsive during the merge, at
                        ' the cost of speed on large tables.
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop


                End If

            ' Case 1 shows the plain pattern most later cases repeat: warn and stop on an empty
            ' reference, otherwise empty the local table, then add one local row per reference row
            ' with the listed columns copied by name.
            Case 1
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Prestations' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' code and libelle are read at every level, so any reference, even level 131, must
                ' hold both columns.
                recref = bdempruntref.OpenRecordset("prestations")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    ' The same recordset first deletes every row and then receives the new ones.
                    ' After the delete loop it sits at EOF, and AddNew still works from there.
                    recencours = bdencours.OpenRecordset("select * from prestations")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' Rows are added in reference order. Local columns not assigned below are left
                    ' to their table defaults.
                    Do While Not recref.EOF
                        ' AddNew starts a blank row on each pass; the row only exists in the table
                        ' once the Update below runs.
                        recencours.AddNew()
                        recencours.Fields("code").Value = recref.Fields("code").Value
                        recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                        ' forcage exists from level 140 on, so it is copied for 140 and 160
                        ' references but not for 131.
                        If versref > 131 Then
                            ' A level 131 reference is not asked for forcage at all, so every
                            ' reloaded local row keeps the column's default.
                            recencours.Fields("forcage").Value = recref.Fields("forcage").Value
                        End If
                        ' These six columns exist only from level 160; an older reference is not
                        ' asked for them.
                        If versref >= 160 Then
                            recencours.Fields("nonsoumisemtm").Value = recref.Fields("nonsoumisemtm").Value
                            recencours.Fields("Type").Value = recref.Fields("Type").Value
                            recencours.Fields("typenomenclature").Value = recref.Fields("typenomenclature").Value
                            recencours.Fields("groupefonctgeneral").Value = recref.Fields("groupefonctgeneral").Value
                            recencours.Fields("groupefonctdetail").Value = recref.Fields("groupefonctdetail").Value
                            recencours.Fields("codageaffine").Value = recref.Fields("codageaffine").Value
                        End If
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' prestadiv is copied with all sixteen columns at every structure level. There is no
            ' versref test, so each column must exist in both databases.
            Case 2
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Compatibilités prestations' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' The reference is opened by table name and only read forward once; nothing in
                ' this case writes to it.
                recref = bdempruntref.OpenRecordset("prestadiv")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from prestadiv")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' Rows go in with no key check, so a code listed twice in the reference is
                    ' also listed twice in the local table after the reload. This holds for every
                    ' plain reload in this method.
                    Do While Not recref.EOF
                        recencours.AddNew()
                        recencours.Fields("codeprestation").Value = recref.Fields("codeprestation").Value
                        recencours.Fields("actnatass").Value = recref.Fields("actnatass").Value
                        recencours.Fields("actnatasat").Value = recref.Fields("actnatasat").Value
                        recencours.Fields("actnatasm").Value = recref.Fields("actnatasm").Value
                        recencours.Fields("prescription").Value = recref.Fields("prescription").Value
                        recencours.Fields("coefficient").Value = recref.Fields("coefficient").Value
                        recencours.Fields("coefmin").Value = recref.Fields("coefmin").Value
                        recencours.Fields("coefmax").Value = recref.Fields("coefmax").Value
                        recencours.Fields("inddepl").Value = recref.Fields("inddepl").Value
                        recencours.Fields("majnuit").Value = recref.Fields("majnuit").Value
                        recencours.Fields("trtheorRGA").Value = recref.Fields("trtheorRGA").Value
                        recencours.Fields("TRtheorAMPIN3").Value = recref.Fields("TRtheorAMPIN3").Value
                        recencours.Fields("TRtheorAMPI").Value = recref.Fields("TRtheorAMPI").Value
                        recencours.Fields("trtheorCRPCEN").Value = recref.Fields("trtheorCRPCEN").Value
                        recencours.Fields("SDSMG").Value = recref.Fields("SDSMG").Value
                        recencours.Fields("actnatassmg").Value = recref.Fields("actnatassmg").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' prestaqual copies fifteen columns at every level and adds the age columns and the d
            ' columns only from level 160.
            Case 3
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Comptabilité bénéficiaires prestations' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prestaqual")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from prestaqual")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        recencours.Fields("codeprestation").Value = recref.Fields("codeprestation").Value
                        recencours.Fields("assure").Value = recref.Fields("assure").Value
                        recencours.Fields("Conjoint").Value = recref.Fields("Conjoint").Value
                        recencours.Fields("concubin").Value = recref.Fields("concubin").Value
                        recencours.Fields("enfant").Value = recref.Fields("enfant").Value
                        recencours.Fields("autreayantdroit").Value = recref.Fields("autreayantdroit").Value
                        recencours.Fields("conjointdivorce").Value = recref.Fields("conjointdivorce").Value
                        recencours.Fields("conjointveuf").Value = recref.Fields("conjointveuf").Value
                        recencours.Fields("conjointsepare").Value = recref.Fields("conjointsepare").Value
                        recencours.Fields("actegratuit").Value = recref.Fields("actegratuit").Value
                        recencours.Fields("deplanp").Value = recref.Fields("deplanp").Value
                        recencours.Fields("exigence").Value = recref.Fields("exigence").Value
                        recencours.Fields("entente").Value = recref.Fields("entente").Value
                        recencours.Fields("nonremb").Value = recref.Fields("nonremb").Value
                        recencours.Fields("collateral").Value = recref.Fields("collateral").Value
                        ' Below level 160 the reference is not asked for the age columns, so every
                        ' reloaded local row leaves them at their defaults.
                        If versref >= 160 Then
                            recencours.Fields("ageminm").Value = recref.Fields("ageminm").Value
                            recencours.Fields("agemaxm").Value = recref.Fields("agemaxm").Value
                            recencours.Fields("agemina").Value = recref.Fields("agemina").Value
                            recencours.Fields("agemaxa").Value = recref.Fields("agemaxa").Value
                            recencours.Fields("da").Value = recref.Fields("da").Value
                            recencours.Fields("da").Value = recref.Fields("da").Value
                            recencours.Fields("dm").Value = recref.Fields("dm").Value
                            recencours.Fields("daed").Value = recref.Fields("daed").Value
                            recencours.Fields("dmde").Value = recref.Fields("dmde").Value
                        End If
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' entente is reloaded with its three columns, code, coefficient and specialty, exactly
            ' as the reference holds them.
            Case 4
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Entente' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("entente")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from entente")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        recencours.Fields("codeprestation").Value = recref.Fields("codeprestation").Value
                        recencours.Fields("coefficient").Value = recref.Fields("coefficient").Value
                        ' specialite is copied as stored, so after the reload a code appears once
                        ' per specialty exactly as often as it does in the reference.
                        recencours.Fields("specialite").Value = recref.Fields("specialite").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' tauremb1 keeps the reference numero as it is, unlike prixprest and prixprestE, which
            ' renumber their rows.
            Case 5
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Taux de remboursement' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("tauremb1")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from tauremb1")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' numero is taken straight from the reference, so local numbers match the
                        ' reference ones, repeats included.
                        recencours.Fields("numero").Value = recref.Fields("numero").Value
                        ' Validity dates are copied as stored date values, with no parsing. They
                        ' therefore do not depend on the current culture, unlike the CDate strings
                        ' in the yearly update procedures.
                        recencours.Fields("debutvalid").Value = recref.Fields("debutvalid").Value
                        recencours.Fields("finvalid").Value = recref.Fields("finvalid").Value
                        recencours.Fields("regimepat").Value = recref.Fields("regimepat").Value
                        recencours.Fields("typeps").Value = recref.Fields("typeps").Value
                        recencours.Fields("codecouverture").Value = recref.Fields("codecouverture").Value
                        recencours.Fields("ald").Value = recref.Fields("ald").Value
                        recencours.Fields("accident").Value = recref.Fields("accident").Value
                        recencours.Fields("prest").Value = recref.Fields("prest").Value
                        recencours.Fields("tauxremb").Value = recref.Fields("tauxremb").Value
                        recencours.Fields("justifexo").Value = recref.Fields("justifexo").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' Case 6 rebuilds prixprest. Its two branches both empty the local table, and only the
            ' Else branch reloads it.
            Case 6
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Tarifs S.S.' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prixprest")
                ' Unlike most cases, an empty reference prixprest still empties the local table,
                ' with no warning. A reference with no rows therefore clears the local prices.
                If recref.EOF And recref.BOF Then
                    ' This branch repeats the Else branch's emptying step without any reload, and
                    ' that is why an empty reference leaves the local price table empty.
                    recencours = bdencours.OpenRecordset("select * from prixprest")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If
                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                Else
                    recencours = bdencours.OpenRecordset("select * from prixprest")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i


                    ' numero is renumbered from 1 in reference order rather than copied from the
                    ' reference. Three reference rows get 1, 2 and 3, whatever numbers they held.
                    ' MaxId restarts at 0 on every run, so the numbers only stay distinct because
                    ' the table was emptied just above.
                    MaxId = 0
                    Do While Not recref.EOF
                        MaxId = MaxId + 1
                        recencours.AddNew()
                        recencours.Fields("numero").Value = MaxId

                        ' The other ten columns are copied untouched. Because numero is
                        ' regenerated, the local and reference numero of the same row can differ.
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Fields("Prestation").Value = recref.Fields("Prestation").Value
                        recencours.Fields("zonetarif").Value = recref.Fields("zonetarif").Value
                        recencours.Fields("prixconv").Value = recref.Fields("prixconv").Value
                        recencours.Fields("prixauto").Value = recref.Fields("prixauto").Value
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("majornuit").Value = recref.Fields("majornuit").Value
                        recencours.Fields("majordjf").Value = recref.Fields("majordjf").Value
                        recencours.Fields("debutvalid").Value = recref.Fields("debutvalid").Value
                        recencours.Fields("finvalid").Value = recref.Fields("finvalid").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop
                End If

            ' Case 7 is the first merge-only case. The local saisie_actes is never opened as a
            ' whole here, and no row is deleted.
            Case 7
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Tarifs personnels' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("saisie_actes")
                ' An empty reference saisie_actes is passed over silently, with no warning and no
                ' change.
                If recref.EOF And recref.BOF Then
                Else
                    ' Merge only: the local saisie_actes is never emptied. A row whose specialite
                    ' and acte_saisi already exist locally is left exactly as it is, so local
                    ' values on those rows survive. Only keys missing locally are added.
                    Do While Not recref.EOF

                        ' The key values are not trimmed before the match, unlike the orgadest
                        ' lookup; quotes are doubled for the SQL literal.
                        recencours = bdencours.OpenRecordset("select * from saisie_actes where specialite='" + Replace(videsinull(recref.Fields("specialite")), "'", "''") + "' and acte_saisi='" + Replace(videsinull(recref.Fields("acte_saisi")), "'", "''") + "'")
                        ' No local row matches this specialite and acte_saisi pair, so the pair is
                        ' new and all nine reference columns are copied.
                        If (recencours.EOF And recencours.BOF) Then
                            recencours.AddNew()
                            recencours.Fields("specialite").Value = recref.Fields("specialite").Value
                            recencours.Fields("acte_saisi").Value = recref.Fields("acte_saisi").Value
                            recencours.Fields("acte").Value = recref.Fields("acte").Value
                            recencours.Fields("coef_autorise").Value = recref.Fields("coef_autorise").Value
                            recencours.Fields("acte_equiv").Value = recref.Fields("acte_equiv").Value
                            recencours.Fields("prix_acte").Value = recref.Fields("prix_acte").Value
                            recencours.Fields("complement_prest").Value = recref.Fields("complement_prest").Value
                            recencours.Fields("qualif_depense").Value = recref.Fields("qualif_depense").Value
                            recencours.Fields("pasliste").Value = recref.Fields("pasliste").Value
                            recencours.Update(1, False)
                        Else ' modif 040903

                        End If
                        ' Closing here matters because recencours is reopened on a new query for
                        ' every reference row.
                        recencours.Close()
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' Libellevitale is a plain reload of its three columns, with the warning on an empty
            ' reference.
            Case 8
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Libellevitale' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("Libellevitale") ' rajouté ce 030903
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from Libellevitale")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' ident, libelle and couvertequiv are copied as stored, with no level test
                        ' and no key check.
                        recencours.Fields("ident").Value = recref.Fields("ident").Value
                        recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                        recencours.Fields("couvertequiv").Value = recref.Fields("couvertequiv").Value

                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop
                End If

            ' Returns at once; no table in either database is read or written.
            Case 9
                Exit Sub

            ' Case 10 mirrors case 6 for prixdep: both branches empty the local table, and only
            ' the Else branch reloads it.
            Case 10
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Prix déplacement' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prixdep")
                ' Same rule as prixprest: an empty reference prixdep empties the local table
                ' silently.
                If recref.EOF And recref.BOF Then
                    recencours = bdencours.OpenRecordset("select * from prixdep")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                Else
                    recencours = bdencours.OpenRecordset("select * from prixdep")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' Unlike prixprest, prixdep rows are not renumbered; no numero column is
                    ' written at all.
                    Do While Not recref.EOF
                        recencours.AddNew()
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("zonetarif").Value = recref.Fields("zonetarif").Value
                        recencours.Fields("indemid").Value = recref.Fields("indemid").Value
                        recencours.Fields("indemif").Value = recref.Fields("indemif").Value
                        recencours.Fields("indemifa").Value = recref.Fields("indemifa").Value
                        recencours.Fields("prixik").Value = recref.Fields("prixik").Value
                        recencours.Fields("prixikm").Value = recref.Fields("prixikm").Value
                        recencours.Fields("prixiks").Value = recref.Fields("prixiks").Value
                        recencours.Fields("debutvalid").Value = recref.Fields("debutvalid").Value
                        recencours.Fields("finvalid").Value = recref.Fields("finvalid").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            Case 11
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Prix déplacement en €' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prixdepE")
                ' Unlike prixdep, the euro table keeps its local rows and shows a warning when the
                ' reference is empty.
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from prixdepE")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If
                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' The same eleven columns as prixdep are copied; only the table name and the
                    ' empty-reference rule differ.
                    Do While Not recref.EOF
                        recencours.AddNew()
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("zonetarif").Value = recref.Fields("zonetarif").Value
                        recencours.Fields("indemid").Value = recref.Fields("indemid").Value
                        recencours.Fields("indemif").Value = recref.Fields("indemif").Value
                        recencours.Fields("indemifa").Value = recref.Fields("indemifa").Value
                        recencours.Fields("prixik").Value = recref.Fields("prixik").Value
                        recencours.Fields("prixikm").Value = recref.Fields("prixikm").Value
                        recencours.Fields("prixiks").Value = recref.Fields("prixiks").Value
                        recencours.Fields("debutvalid").Value = recref.Fields("debutvalid").Value
                        recencours.Fields("finvalid").Value = recref.Fields("finvalid").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' prixprestE differs from prixprest only in its empty-reference rule: here an empty
            ' reference shows a warning and the local rows are kept.
            Case 12
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Tarifs S.S. en €' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prixprestE")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from prixprestE")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    ' Same renumbering as prixprest: numero runs from 1 to the number of reference
                    ' rows.
                    MaxId = 0
                    Do While Not recref.EOF
                        MaxId = MaxId + 1
                        recencours.AddNew()
                        recencours.Fields("numero").Value = MaxId
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Fields("Prestation").Value = recref.Fields("Prestation").Value
                        recencours.Fields("zonetarif").Value = recref.Fields("zonetarif").Value
                        recencours.Fields("prixconv").Value = recref.Fields("prixconv").Value
                        recencours.Fields("prixauto").Value = recref.Fields("prixauto").Value
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("majornuit").Value = recref.Fields("majornuit").Value
                        recencours.Fields("majordjf").Value = recref.Fields("majordjf").Value
                        recencours.Fields("debutvalid").Value = recref.Fields("debutvalid").Value
                        recencours.Fields("finvalid").Value = recref.Fields("finvalid").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop
                End If

            Case 13
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Tarifs personnels en €' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("saisie_actesE")
                ' Same merge-only rule as saisie_actes, except that an empty reference raises a
                ' warning here, and the two old-price columns are copied as well.
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    Do While Not recref.EOF

                        ' The lookup uses the raw specialite and acte_saisi values with their
                        ' quotes doubled, the same way case 7 builds it.
                        recencours = bdencours.OpenRecordset("select * from saisie_actesE where specialite='" + Replace(videsinull(recref.Fields("specialite")), "'", "''") + "' and acte_saisi='" + Replace(videsinull(recref.Fields("acte_saisi")), "'", "''") + "'")
                        If (recencours.EOF And recencours.BOF) Then
                            recencours.AddNew()
                            recencours.Fields("specialite").Value = recref.Fields("specialite").Value
                            recencours.Fields("acte_saisi").Value = recref.Fields("acte_saisi").Value
                            recencours.Fields("acte").Value = recref.Fields("acte").Value
                            recencours.Fields("coef_autorise").Value = recref.Fields("coef_autorise").Value
                            recencours.Fields("acte_equiv").Value = recref.Fields("acte_equiv").Value
                            recencours.Fields("prix_acte").Value = recref.Fields("prix_acte").Value
                            recencours.Fields("complement_prest").Value = recref.Fields("complement_prest").Value
                            recencours.Fields("qualif_depense").Value = recref.Fields("qualif_depense").Value
                            recencours.Fields("pasliste").Value = recref.Fields("pasliste").Value
                            ' The two old-price columns are copied only when a row is inserted; a
                            ' row already present locally keeps its own old price and end date.
                            recencours.Fields("ancien_prix_acte").Value = recref.Fields("ancien_prix_acte").Value
                            recencours.Fields("ANCIEN_PRIX_DATE_FIN").Value = recref.Fields("ANCIEN_PRIX_DATE_FIN").Value
                            recencours.Update(1, False)
                        Else ' modif 040903

                        End If
                        recencours.Close()
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' Case 14 builds mutuellesE from the local mutuelles and then adds the forced default
            ' rows. The reference database is open during this case but is not read.
            Case 14
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Mutuelle en €' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' Both recordsets in this case come from the local database; the reference
                ' database is not read. recref is the target mutuellesE, recencours the source
                ' mutuelles.
                recref = bdencours.OpenRecordset("select * from mutuellesE")
                ' The conversion runs only while mutuellesE has no rows, so it happens once. Later
                ' runs go straight to the forced defaults below. On a freshly opened recordset,
                ' EOF alone already means no rows.
                If recref.EOF Then
                    ' on convertit la table ancienne nomenclature
                    recencours = bdencours.OpenRecordset("select * from mutuelles")
                    ' Every mutuelles row is copied in the order the local table returns it. The
                    ' source is only read and never changed, so the old table stays whole after
                    ' the conversion.
                    Do While Not recencours.EOF
                        recref.AddNew()
                        recref.Fields("numcontrat").Value = recencours.Fields("numcontrat").Value
                        recref.Fields("typecontrat").Value = recencours.Fields("typecontrat").Value
                        recref.Fields("convent").Value = recencours.Fields("convent").Value
                        recref.Fields("typeps").Value = recencours.Fields("typeps").Value
                        recref.Fields("typepresta").Value = recencours.Fields("typepresta").Value
                        recref.Fields("presta").Value = recencours.Fields("presta").Value
                        recref.Fields("stmalpres").Value = recencours.Fields("stmalpres").Value
                        recref.Fields("malpres").Value = recencours.Fields("malpres").Value
                        recref.Fields("stnrpres").Value = recencours.Fields("stnrpres").Value
                        recref.Fields("nrres").Value = recencours.Fields("nrres").Value
                        recref.Fields("ortpres").Value = recencours.Fields("ortpres").Value
                        recref.Fields("phres").Value = recencours.Fields("phres").Value
                        recref.Fields("stratlimit").Value = recencours.Fields("stratlimit").Value
                        recref.Fields("tauxlimit").Value = recencours.Fields("tauxlimit").Value
                        ' Only the four amount columns go through F2Euro. Every other column,
                        ' tauxlimit included, is copied as stored.
                        recref.Fields("limite1").Value = F2Euro(recencours.Fields("limite1"))
                        recref.Fields("limforfait").Value = F2Euro(recencours.Fields("limforfait"))
                        recref.Fields("franchise").Value = F2Euro(recencours.Fields("franchise"))
                        recref.Fields("seuil").Value = F2Euro(recencours.Fields("seuil"))
                        recref.Fields("typassure").Value = recencours.Fields("typassure").Value
                        recref.Fields("obsstrateg").Value = recencours.Fields("obsstrateg").Value
                        recref.Fields("obslimit").Value = recencours.Fields("obslimit").Value
                        ' Rows are saved one at a time. If a failure stops the loop, mutuellesE is
                        ' already non-empty, so the next run skips the conversion and goes
                        ' straight to the forced defaults.
                        recref.Update(1, False)
                        recencours.MoveNext()

                    Loop
                End If
                ' on force les valeurs par defaut
                majmutuelle(bdencours, "mutuellesE", "88888888", "D", "    ", 89, "")
                ' These calls run on every pass of this case, whether or not the conversion ran.
                ' The contract numbers are passed exactly as written: the space-padded "       R"
                ' and the bare "R" are separate calls, and so are "    " and "" in the fourth
                ' argument.
                majmutuelle(bdencours, "mutuellesE", "88888888", "M", "    ", 89, "")
                ' majmutuelle gets the open local database and a table name, so the same helper
                ' serves mutuellesE here and mutuelles4 in case 17. The calls run in the order
                ' written, each with its own arguments.
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "    ", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuellesE", "       R", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FDA", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FDC", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FDO", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FDR", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FPC", 89, "")
                majmutuelle(bdencours, "mutuellesE", "99999997", "D", "FPO", 89, "")
                ' These last four calls pass an empty fourth argument and 0 where the earlier
                ' calls pass 89.
                majmutuelle(bdencours, "mutuellesE", "M", "M", "", 0, "")
                majmutuelle(bdencours, "mutuellesE", "M", "D", "", 0, "")
                majmutuelle(bdencours, "mutuellesE", "R", "M", "", 0, "")
                majmutuelle(bdencours, "mutuellesE", "R", "D", "", 0, "")


            Case 15
                ' typedest
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Types de destinataires' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' There is no emptiness check here. A reference typedest with no rows still
                ' empties the local table, silently.
                recref = bdempruntref.OpenRecordset("typedest")
                ' The local table is opened and emptied straight after the reference is opened,
                ' before anything shows whether the reference holds any rows.
                recencours = bdencours.OpenRecordset("select * from typedest")
                If Not (recencours.BOF And recencours.EOF) Then
                    Do While Not recencours.EOF
                        recencours.Delete()
                        recencours.MoveNext()
                    Loop
                End If

                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i

                Do While Not recref.EOF
                    recencours.AddNew()
                    recencours.Fields("regime").Value = recref.Fields("regime").Value
                    recencours.Fields("typedestinataire").Value = recref.Fields("typedestinataire").Value
                    recencours.Update(1, False)
                    recref.MoveNext()
                Loop

            ' prestaass is reloaded with its three columns, so any local link that is not in the
            ' reference is lost on this pass.
            Case 16
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Prestations associées' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("prestaass")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from prestaass")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' Links are copied as presta, associe and specia rows with no key check,
                        ' so a link that repeats in the reference is kept twice.
                        recencours.Fields("presta").Value = recref.Fields("presta").Value
                        recencours.Fields("associe").Value = recref.Fields("associe").Value
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop
                End If

            ' Case 17 chooses its path by versref. Level 160 replaces the current specialty's
            ' rows. Lower levels either copy everything into an empty table or add only the
            ' identsignataire values that are missing. Every path ends with the same forced
            ' default rows.
            Case 17
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Mutuelle 1.40 en €' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' For level 160 references, the local rows of the current specialty are replaced;
                ' rows of other specialties stay.
                If versref >= 160 Then
                    ' A value of 0 selects the rows stored with no specialty. It is also the value
                    ' this branch writes into specialite when it is 0.
                    If specialitepspourmajbaseref <> 0 Then
                        ' The specialty goes into the query as a bare number, so specialty 12
                        ' gives the filter specialite=12, compared numerically with no quotes.
                        recref = bdencours.OpenRecordset("select * from mutuelles4 where specialite=" & Trim(Str(specialitepspourmajbaseref)))
                    Else
                        ' SQL = never matches null, hence the separate is null test.
                        recref = bdencours.OpenRecordset("select * from mutuelles4 where specialite is null or specialite=0")
                    End If
                    ' An empty filtered set means there is nothing of this specialty to remove.
                    ' recref stays open at EOF, and the inserts below still go through it.
                    If recref.EOF Then
                    Else
                        ' The local rows are deleted before the reference is opened, and the
                        ' reference is never checked for rows. An empty reference mutuelles4
                        ' therefore leaves this specialty with no rows at all.
                        Do While Not recref.EOF
                            ' Each delete removes only a row of the current specialty, because
                            ' recref was opened on the filtered query.
                            recref.Delete()
                            recref.MoveNext()
                        Loop
                    End If
                    ' versref never goes above 160, so inside this branch the test is always true
                    ' and mutcorresp is always emptied here. Only case 20 adds rows to mutcorresp,
                    ' so it stays empty until that case runs.
                    If versref = 160 Then
                        ' The specialty filter does not apply to mutcorresp: every one of its
                        ' local rows is removed, not only those tied to the current specialty.
                        recencours = bdencours.OpenRecordset("select * from mutcorresp")
                        If (recencours.BOF And recencours.EOF) Then
                        Else
                            Do While Not recencours.EOF
                                recencours.Delete()
                                recencours.MoveNext()
                            Loop
                        End If
                        For i = 1 To 100
                            System.Windows.Forms.Application.DoEvents()
                        Next i

                    End If

                    ' In this case the usual roles are swapped: recencours reads the reference
                    ' table and recref writes the local one.
                    recencours = bdempruntref.OpenRecordset("select * from mutuelles4")

                    ' Every row of the reference mutuelles4 is taken, whatever specialty it holds,
                    ' and each one is then stamped with the current specialty.
                    Do While Not recencours.EOF
                        ' recref is still the recordset filtered on the current specialty, but
                        ' AddNew on it still adds the row to the local mutuelles4.
                        recref.AddNew()
                        ' The twenty-one named columns are copied first, then the ordinal loop
                        ' below. A column reached both ways is simply assigned twice with the same
                        ' value.
                        recref.Fields("numcontrat").Value = recencours.Fields("numcontrat").Value
                        recref.Fields("typecontrat").Value = recencours.Fields("typecontrat").Value
                        recref.Fields("convent").Value = recencours.Fields("convent").Value
                        recref.Fields("typeps").Value = recencours.Fields("typeps").Value
                        recref.Fields("typepresta").Value = recencours.Fields("typepresta").Value
                        recref.Fields("presta").Value = recencours.Fields("presta").Value
                        recref.Fields("stmalpres").Value = recencours.Fields("stmalpres").Value
                        recref.Fields("malpres").Value = recencours.Fields("malpres").Value
                        recref.Fields("stnrpres").Value = recencours.Fields("stnrpres").Value
                        recref.Fields("nrres").Value = recencours.Fields("nrres").Value
                        recref.Fields("ortpres").Value = recencours.Fields("ortpres").Value
                        recref.Fields("phres").Value = recencours.Fields("phres").Value
                        recref.Fields("stratlimit").Value = recencours.Fields("stratlimit").Value
                        recref.Fields("tauxlimit").Value = recencours.Fields("tauxlimit").Value
                        ' Amounts are copied as stored here, with no F2Euro call, unlike the
                        ' conversion in case 14.
                        recref.Fields("limite1").Value = recencours.Fields("limite1").Value
                        recref.Fields("limforfait").Value = recencours.Fields("limforfait").Value
                        recref.Fields("franchise").Value = recencours.Fields("franchise").Value
                        recref.Fields("seuil").Value = recencours.Fields("seuil").Value
                        recref.Fields("typassure").Value = recencours.Fields("typassure").Value
                        recref.Fields("obsstrateg").Value = recencours.Fields("obsstrateg").Value
                        recref.Fields("obslimit").Value = recencours.Fields("obslimit").Value

                        ' Columns at ordinals 22 to 38 are copied under the reference's own names.
                        ' The reference therefore needs at least 39 columns, and each of those
                        ' names must also exist in the local mutuelles4. Ordinals outside 22 to 38
                        ' reach the local row only through the named assignments above.
                        For i = 22 To 38
                            recref.Fields(recencours.Fields(i).Name).Value = recencours.Fields(i).Value
                        Next i
                        ' Every inserted row is stamped with the current specialty. That is what
                        ' lets the delete above find exactly these rows on the next run, and leave
                        ' other specialties alone.
                        recref.Fields("specialite").Value = specialitepspourmajbaseref

                        ' Each row is saved before the reference moves on, so a failure part way
                        ' leaves this specialty with only the rows inserted so far.
                        recref.Update(1, False)
                        recencours.MoveNext()

                    Loop
                Else
                    ' For a reference below level 160 there is no specialty filter and nothing is
                    ' deleted.
                    recref = bdencours.OpenRecordset("select * from mutuelles4")
                    ' An empty local table gets a full copy, with specialite left unset.
                    If recref.EOF Then
                        recencours = bdempruntref.OpenRecordset("select * from mutuelles4")
                        ' This full copy runs only while the local mutuelles4 is empty. After it,
                        ' later runs against a pre-160 reference take the identsignataire merge
                        ' below.
                        Do While Not recencours.EOF
                            recref.AddNew()
                            recref.Fields("numcontrat").Value = recencours.Fields("numcontrat").Value
                            recref.Fields("typecontrat").Value = recencours.Fields("typecontrat").Value
                            recref.Fields("convent").Value = recencours.Fields("convent").Value
                            recref.Fields("typeps").Value = recencours.Fields("typeps").Value
                            recref.Fields("typepresta").Value = recencours.Fields("typepresta").Value
                            recref.Fields("presta").Value = recencours.Fields("presta").Value
                            recref.Fields("stmalpres").Value = recencours.Fields("stmalpres").Value
                            recref.Fields("malpres").Value = recencours.Fields("malpres").Value
                            recref.Fields("stnrpres").Value = recencours.Fields("stnrpres").Value
                            recref.Fields("nrres").Value = recencours.Fields("nrres").Value
                            recref.Fields("ortpres").Value = recencours.Fields("ortpres").Value
                            recref.Fields("phres").Value = recencours.Fields("phres").Value
                            recref.Fields("stratlimit").Value = recencours.Fields("stratlimit").Value
                            recref.Fields("tauxlimit").Value = recencours.Fields("tauxlimit").Value
                            recref.Fields("limite1").Value = recencours.Fields("limite1").Value
                            recref.Fields("limforfait").Value = recencours.Fields("limforfait").Value
                            recref.Fields("franchise").Value = recencours.Fields("franchise").Value
                            recref.Fields("seuil").Value = recencours.Fields("seuil").Value
                            recref.Fields("typassure").Value = recencours.Fields("typassure").Value
                            recref.Fields("obsstrateg").Value = recencours.Fields("obsstrateg").Value
                            recref.Fields("obslimit").Value = recencours.Fields("obslimit").Value
                            For i = 22 To 38
                                recref.Fields(recencours.Fields(i).Name).Value = recencours.Fields(i).Value
                            Next i
                            recref.Update(1, False)
                            recencours.MoveNext()

                        Loop
                    Else
                        ' When the local table is not empty, rows are merged on identsignataire.
                        ' Existing rows are never edited, and reference rows with an empty or null
                        ' identsignataire are skipped.
                        recencours = bdempruntref.OpenRecordset("select * from mutuelles4")
                        ' Reference rows are never compared with each other. When two of them
                        ' share an identsignataire, the first is inserted and the second finds it
                        ' and is skipped.
                        Do While Not recencours.EOF
                            If Not (videsinull(recencours.Fields("identsignataire")) = "") Then
                                ' identsignataire is matched untrimmed, with its quotes doubled
                                ' for the SQL literal.
                                recref = bdencours.OpenRecordset("select * from mutuelles4 where identsignataire='" & Replace(CStr(recencours.Fields("identsignataire").Value), "'", "''") & "'")
                                ' recref was just reopened on the identsignataire filter, so EOF
                                ' on it means no local row carries that identifier yet.
                                If recref.EOF Then
                                    recref.AddNew()
                                    ' Ordinals 0 to 38 are copied by name, so the same 39-column
                                    ' requirement applies.
                                    For i = 0 To 38
                                        recref.Fields(recencours.Fields(i).Name).Value = recencours.Fields(i).Value
                                    Next i
                                    recref.Update(1, False)

                                End If
                                ' recref is closed after each identifier, since the next reference
                                ' row reopens it on a new filter.
                                recref.Close()
                            End If
                            recencours.MoveNext()
                        Loop
                    End If
                End If
                ' on force les valeurs par defaut
                majmutuelle(bdencours, "mutuelles4", "88888888", "D", "    ", 89, "")
                ' Same forced defaults as for mutuellesE, plus "       M" and 75500017. They run
                ' on every branch of this case, whatever the reference level.
                majmutuelle(bdencours, "mutuelles4", "88888888", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "    ", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuelles4", "       R", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuelles4", "       M", "M", "    ", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FDA", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FDC", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FDO", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FDR", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FPC", 89, "")
                majmutuelle(bdencours, "mutuelles4", "99999997", "D", "FPO", 89, "")
                majmutuelle(bdencours, "mutuelles4", "M", "M", "", 0, "")
                majmutuelle(bdencours, "mutuelles4", "M", "D", "", 0, "")
                majmutuelle(bdencours, "mutuelles4", "R", "M", "", 0, "")
                majmutuelle(bdencours, "mutuelles4", "R", "D", "", 0, "")
                ' 75500017 appears only in these mutuelles4 defaults and not in the mutuellesE
                ' list of case 14.
                majmutuelle(bdencours, "mutuelles4", "75500017", "M", "", 0, "")
                majmutuelle(bdencours, "mutuelles4", "75500017", "D", "", 0, "")

            ' gestionaccident is a plain reload of its eight columns, with no level test.
            Case 18
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Gestion accidents' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("gestionaccident")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from gestionaccident")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i


                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' regime, caisse and centre are copied as stored, with no trimming or
                        ' defaulting, unlike the key built for the orgadest lookup in case 0.
                        recencours.Fields("regime").Value = recref.Fields("regime").Value
                        recencours.Fields("risqueat").Value = recref.Fields("risqueat").Value
                        recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                        recencours.Fields("centre").Value = recref.Fields("centre").Value
                        recencours.Fields("fseAT").Value = recref.Fields("fseAT").Value
                        recencours.Fields("fseatps").Value = recref.Fields("fseatps").Value
                        recencours.Fields("refusFSEAVP").Value = recref.Fields("refusFSEAVP").Value
                        recencours.Fields("fseatic").Value = recref.Fields("fseatic").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            ' A0T2 is one of the two marker tables that set versref. This case reloads it like any
            ' other table, so a reference without A0T2 makes the open raise an error that leaves
            ' through the Finally.
            Case 19
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table A0T2 en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("A0T2")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from A0T2")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' All eight A0T2 columns are copied with no key check, so rows that repeat
                        ' in the reference repeat locally.
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("coord").Value = recref.Fields("coord").Value
                        recencours.Fields("qd").Value = recref.Fields("qd").Value
                        recencours.Fields("declamt").Value = recref.Fields("declamt").Value
                        recencours.Fields("IPS").Value = recref.Fields("IPS").Value
                        recencours.Fields("CMUC").Value = recref.Fields("CMUC").Value
                        recencours.Fields("specialite").Value = recref.Fields("specialite").Value
                        recencours.Fields("nonspecialite").Value = recref.Fields("nonspecialite").Value
                        recencours.Update(1, False)
                        recref.MoveNext()
                    Loop

                End If

            Case 20
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Correspondances mutuelles' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' Below level 160 this case keeps the local rows and only updates or adds. At
                ' level 160 it rebuilds mutcorresp after emptying it.
                recref = bdempruntref.OpenRecordset("mutcorresp")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    ' The local table is emptied first only for level 160 references. Below that,
                    ' the loop merges into the existing rows and never removes any.
                    If versref = 160 Then
                        recencours = bdencours.OpenRecordset("select * from mutcorresp")
                        If (recencours.BOF And recencours.EOF) Then
                        Else
                            Do While Not recencours.EOF
                                recencours.Delete()
                                recencours.MoveNext()
                            Loop
                        End If
                        For i = 1 To 100
                            System.Windows.Forms.Application.DoEvents()
                        Next i
                    End If

                    Do While Not recref.EOF

                        ' The key is mutnum plus regcaicen, both trimmed. A match gets noamc and
                        ' libelle overwritten; a miss is inserted. After the emptying above, a
                        ' match can only come from a key repeated within the reference.
                        recencours = bdencours.OpenRecordset("select * from mutcorresp where mutnum = '" + Replace(Trim(videsinull(recref.Fields("mutnum"))), "'", "''") + "'and regcaicen = '" + Replace(Trim(videsinull(recref.Fields("regcaicen"))), "'", "''") + "'")
                        If (recencours.EOF And recencours.BOF) Then
                            recencours.AddNew()
                            recencours.Fields("mutnum").Value = recref.Fields("mutnum").Value
                            recencours.Fields("regcaicen").Value = recref.Fields("regcaicen").Value
                            recencours.Fields("noamc").Value = recref.Fields("noamc").Value
                            recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                            recencours.Update(1, False)
                        Else
                            ' On a match only noamc and libelle change; mutnum and regcaicen keep
                            ' the values already stored in the row.
                            recencours.Edit()
                            recencours.Fields("noamc").Value = recref.Fields("noamc").Value
                            recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                            recencours.Update(1, False)
                        End If
                        recencours.Close()
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' Case 21 merges mutregroup on four parts, critsec, typconv, orgsignataire and AMC,
            ' trimming every part for the lookup.
            Case 21
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table 'Regroupement mutuelles' en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("mutregroup")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    ' Merge only; no row is ever deleted from the local mutregroup.
                    Do While Not recref.EOF
                        ' An empty or null critsec in the reference matches local rows holding
                        ' either '' or null.
                        If videsinull(recref.Fields("critsec")) = "" Then
                            recencours = bdencours.OpenRecordset("select * from mutregroup where (critsec = '' or critsec  is null) and typconv = '" + Replace(Trim(videsinull(recref.Fields("typconv"))), "'", "''") + "' and orgsignataire = '" + Replace(Trim(videsinull(recref.Fields("orgsignataire"))), "'", "''") + "' and amc = '" + Replace(Trim(videsinull(recref.Fields("AMC"))), "'", "''") + "'")
                        Else
                            ' critsec reached this branch holding text, so its raw value is
                            ' trimmed and quoted directly. The other three key parts are defaulted
                            ' and trimmed the same way in both branches.
                            recencours = bdencours.OpenRecordset("select * from mutregroup where critsec = '" + Replace(Trim(recref.Fields("critsec").Value), "'", "''") + "' and typconv = '" + Replace(Trim(videsinull(recref.Fields("typconv"))), "'", "''") + "' and orgsignataire = '" + Replace(Trim(videsinull(recref.Fields("orgsignataire"))), "'", "''") + "' and amc = '" + Replace(Trim(videsinull(recref.Fields("AMC"))), "'", "''") + "'")
                        End If
                        If (recencours.EOF And recencours.BOF) Then
                            recencours.AddNew()
                            ' critsec is stored exactly as the reference holds it, null included,
                            ' and that is what lets the null-or-empty lookup above find the row
                            ' again on a later run.
                            recencours.Fields("critsec").Value = recref.Fields("critsec").Value
                            recencours.Fields("typconv").Value = recref.Fields("typconv").Value
                            recencours.Fields("AMC").Value = recref.Fields("AMC").Value
                            recencours.Fields("libelleOC").Value = recref.Fields("libelleOC").Value
                            recencours.Fields("Libelletyp").Value = recref.Fields("Libelletyp").Value
                            recencours.Fields("orgsignataire").Value = recref.Fields("orgsignataire").Value
                            recencours.Fields("libelleOS").Value = recref.Fields("libelleOS").Value
                            recencours.Update(1, False)
                        Else
                            ' A matched row keeps critsec, typconv and AMC, and gets both labels,
                            ' libelleOS and orgsignataire rewritten.
                            recencours.Edit()
                            recencours.Fields("libelleOC").Value = recref.Fields("libelleOC").Value
                            recencours.Fields("Libelletyp").Value = recref.Fields("Libelletyp").Value
                            recencours.Fields("orgsignataire").Value = recref.Fields("orgsignataire").Value
                            recencours.Fields("libelleOS").Value = recref.Fields("libelleOS").Value
                            recencours.Update(1, False)
                        End If
                        ' Closed on each row, as in the other merge cases, before recencours is
                        ' reopened for the next reference row.
                        recencours.Close()
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop ' le 030903

                End If

            ' Opening parametres raises an error when the reference has no such table, which is
            ' always so at level 131 and can be so at level 160. The error leaves through the
            ' Finally with both databases closed.
            Case 22
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table parametres en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' The local parametres is emptied only after the reference is known to hold rows,
                ' so an empty reference keeps the local settings.
                recref = bdempruntref.OpenRecordset("parametres")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from parametres")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    ' This reload yields on every row, unlike the earlier plain reloads.
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' Only nom and valeur are copied, so every parameter reloads as a plain
                        ' name and value pair.
                        recencours.Fields("nom").Value = recref.Fields("nom").Value
                        recencours.Fields("valeur").Value = recref.Fields("valeur").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' Case 23 does two jobs in order: it reloads regimes, then empties the local
            ' centreservice.
            Case 23
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table regimes en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("regimes")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from regimes")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i

                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' code and libelle are the only two columns copied for each regime.
                        recencours.Fields("code").Value = recref.Fields("code").Value
                        recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop
                End If
                ' This runs whether or not regimes was reloaded. The local centreservice is
                ' emptied every time, and nothing from the reference is copied into it.
                captionaremplir.Text = "Vidage de la table centreservice en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                ' Opening the reference centreservice raises an error when that table is missing.
                ' The error comes after regimes has already been rebuilt and before the local
                ' centreservice is emptied.
                recref = bdempruntref.OpenRecordset("centreservice")
                If recref.EOF And recref.BOF Then
                Else
                    '             modif 060903
                End If
                recencours = bdencours.OpenRecordset("select * from centreservice")
                If Not (recencours.BOF And recencours.EOF) Then
                    Do While Not recencours.EOF
                        recencours.Delete()
                        recencours.MoveNext()
                    Loop
                End If

                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i
            ' t05bis is reloaded with four columns, Prestation, complement, ccam and modCCAM,
            ' copied as stored.
            Case 24
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T05BIS en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("t05bis")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from t05bis")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' Each row goes in as its own new record, so a Prestation and complement
                        ' pair that repeats in the reference repeats locally too.
                        recencours.Fields("Prestation").Value = recref.Fields("Prestation").Value
                        recencours.Fields("complement").Value = recref.Fields("complement").Value
                        recencours.Fields("ccam").Value = recref.Fields("ccam").Value
                        recencours.Fields("modCCAM").Value = recref.Fields("modCCAM").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T14 is reloaded with eight columns; regime, caisse and Prestation are copied as
            ' stored, with no trimming.
            Case 25
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T14 en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T14")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T14")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' All eight columns come straight across, tauxhorsparcours included, with
                        ' no conversion of its value.
                        recencours.Fields("natureassu").Value = recref.Fields("natureassu").Value
                        recencours.Fields("regime").Value = recref.Fields("regime").Value
                        recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                        recencours.Fields("Prestation").Value = recref.Fields("Prestation").Value
                        recencours.Fields("justifexo").Value = recref.Fields("justifexo").Value
                        recencours.Fields("parcours").Value = recref.Fields("parcours").Value
                        recencours.Fields("topMT").Value = recref.Fields("topMT").Value
                        recencours.Fields("tauxhorsparcours").Value = recref.Fields("tauxhorsparcours").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T152 is reloaded with eight columns, including the agemina and agemaxa pair.
            Case 26
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T152 en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T152")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T152")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' NIR and the other columns are copied as stored. Nothing here formats or
                        ' checks them.
                        recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                        recencours.Fields("regime").Value = recref.Fields("regime").Value
                        recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                        recencours.Fields("centre").Value = recref.Fields("centre").Value
                        recencours.Fields("NIR").Value = recref.Fields("NIR").Value
                        recencours.Fields("mutuelle").Value = recref.Fields("mutuelle").Value
                        recencours.Fields("agemina").Value = recref.Fields("agemina").Value
                        recencours.Fields("agemaxa").Value = recref.Fields("agemaxa").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T153 is reloaded with four columns, Prestation, acteCCAM, justifexo and natureassu.
            Case 27
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T153 en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T153")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T153")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' Rows are copied in reference order, and no link is checked against
                        ' prestations or any other local table.
                        recencours.Fields("Prestation").Value = recref.Fields("Prestation").Value
                        recencours.Fields("acteCCAM").Value = recref.Fields("acteCCAM").Value
                        recencours.Fields("justifexo").Value = recref.Fields("justifexo").Value
                        recencours.Fields("natureassu").Value = recref.Fields("natureassu").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T17BIS is reloaded with six columns, convention, coord, acte, horscmu, encmu and
            ' parcours.
            Case 28
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T17BIS en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T17BIS")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T17BIS")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' convention and coord are copied as stored. Nothing checks them against
                        ' the A0T2 rows that carry the same column names.
                        recencours.Fields("convention").Value = recref.Fields("convention").Value
                        recencours.Fields("coord").Value = recref.Fields("coord").Value
                        recencours.Fields("acte").Value = recref.Fields("acte").Value
                        recencours.Fields("horscmu").Value = recref.Fields("horscmu").Value
                        recencours.Fields("encmu").Value = recref.Fields("encmu").Value
                        recencours.Fields("parcours").Value = recref.Fields("parcours").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop


                End If

            ' T18 is reloaded with three columns, contexte, specialite and durval.
            Case 29
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T18 en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T18")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T18")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' specialite is copied as stored, with no filter on the specialty passed
                        ' to this method.
                        recencours.Fields("contexte").Value = recref.Fields("contexte").Value
                        recencours.Fields("specialite").Value = recref.Fields("specialite").Value
                        recencours.Fields("durval").Value = recref.Fields("durval").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T20X is reloaded with its two columns, notable and specia.
            Case 30
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T20X en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T20X")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T20X")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' Every reference row is added, so a notable and specia pair that repeats
                        ' in the reference repeats locally.
                        recencours.Fields("notable").Value = recref.Fields("notable").Value
                        recencours.Fields("specia").Value = recref.Fields("specia").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' T21X is reloaded with its two columns, notable and presta.
            Case 31
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table T21X en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("T21X")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from T21X")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' presta is copied as stored, with no check that the code exists in the
                        ' local prestations table.
                        recencours.Fields("notable").Value = recref.Fields("notable").Value
                        recencours.Fields("presta").Value = recref.Fields("presta").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If

            ' specialites is reloaded with nine columns, including the two pairs of age bounds and
            ' excluparc.
            Case 32
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table specialites en cours..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("specialites")
                If recref.EOF And recref.BOF Then
                    Call MsgBox("La table de référence est vide !!!")
                Else
                    recencours = bdencours.OpenRecordset("select * from specialites")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' code is copied as stored. Rows keyed on specialty elsewhere in the local
                        ' base are left untouched by this reload.
                        recencours.Fields("code").Value = recref.Fields("code").Value
                        recencours.Fields("libelle").Value = recref.Fields("libelle").Value
                        recencours.Fields("ouvratp").Value = recref.Fields("ouvratp").Value
                        recencours.Fields("autorisessvitale").Value = recref.Fields("autorisessvitale").Value
                        recencours.Fields("adsagemin").Value = recref.Fields("adsagemin").Value
                        recencours.Fields("adsagemax").Value = recref.Fields("adsagemax").Value
                        recencours.Fields("hadsagemin").Value = recref.Fields("hadsagemin").Value
                        recencours.Fields("hadsagemax").Value = recref.Fields("hadsagemax").Value
                        recencours.Fields("excluparc").Value = recref.Fields("excluparc").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop
                End If
            ' Case 33 reloads annuaireCSV. Like cases 7 and 15, it has no warning on an empty
            ' reference.
            Case 33
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                captionaremplir.Text = "Mise à jour de la table correspondants en cours ..."
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                recref = bdempruntref.OpenRecordset("annuaireCSV")
                ' An empty reference leaves the local annuaireCSV unchanged and shows no warning.
                If recref.EOF And recref.BOF Then
                Else
                    recencours = bdencours.OpenRecordset("select * from annuaireCSV")
                    If Not (recencours.BOF And recencours.EOF) Then
                        Do While Not recencours.EOF
                            recencours.Delete()
                            recencours.MoveNext()
                        Loop
                    End If
                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Do While Not recref.EOF
                        recencours.AddNew()
                        ' All fourteen contact and address columns are copied as stored, with no
                        ' trimming and no key check.
                        recencours.Fields("civilite").Value = recref.Fields("civilite").Value
                        recencours.Fields("nom").Value = recref.Fields("nom").Value
                        recencours.Fields("prenom").Value = recref.Fields("prenom").Value
                        recencours.Fields("fonction").Value = recref.Fields("fonction").Value
                        recencours.Fields("service").Value = recref.Fields("service").Value
                        recencours.Fields("telephone").Value = recref.Fields("telephone").Value
                        recencours.Fields("fax").Value = recref.Fields("fax").Value
                        recencours.Fields("Email").Value = recref.Fields("Email").Value
                        recencours.Fields("caisse").Value = recref.Fields("caisse").Value
                        recencours.Fields("adresse1").Value = recref.Fields("adresse1").Value

                        recencours.Fields("adresse2").Value = recref.Fields("adresse2").Value
                        recencours.Fields("commune").Value = recref.Fields("commune").Value
                        recencours.Fields("codepostal").Value = recref.Fields("codepostal").Value
                        recencours.Fields("cedex").Value = recref.Fields("cedex").Value
                        recencours.Update(1, False)
                        System.Windows.Forms.Application.DoEvents()
                        recref.MoveNext()
                    Loop

                End If
            Case Else
                ' declare32.vbnormal puts the normal cursor back; no other branch does.
                System.Windows.Forms.Cursor.Current = declare32.vbnormal
        End Select

        Finally
            ' Each database is tested for Nothing first, so a failed open above does not make
            ' Close raise a second error that would hide the first.
            If bdencours IsNot Nothing Then
                bdencours.Close()
            End If
            ' Closing a DAO database also closes the recordsets still open on it, so recref and
            ' recencours need no separate close here.
            If bdempruntref IsNot Nothing Then
                bdempruntref.Close()
            End If
        End Try

    End Sub


End Module
