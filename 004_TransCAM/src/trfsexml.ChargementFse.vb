' Copies the data held in patientxml, facxml and saisiexml into the form Formsoin and into strfse,
' then runs the recalculations. First, when there are lines to load, the form is reset. Header
' flags and dates are copied next, and the prescriber identifier is looked up in the prescripteur
' table when only a name came in. Each line is then replayed through the same SP_Gotfocus and
' SP_LostFocus calls the grid uses, with Application.DoEvents loops between steps so queued form
' events run first. Later steps read state set by earlier ones (pfds positions, forclost, strfse
' lines, contract data), so call order matters. Option Compare Text makes every string comparison
' here case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility

Partial Module trfsexml

    Public Function chargerfsexml() As Integer
        ' The result starts at -1 and is set to 0 only as the last statement, once every step
        ' below has run.
        chargerfsexml = -1
        ' The form reset runs only when there are lines to load; with zero lines the header fields
        ' below are still copied, and the line loop at the bottom runs no iterations.
        If nblignesxml > 0 Then
            btversoclick()
            initnoufds()
            chdonfds()
            loadrecto()
            Formsoin.Montantregle.Text = ""
            Formsoin.mtpaye.Text = ""
            Formsoin.c(5).Text = VB6.Format(0, "0.00")

            Formsoin.datact(0).Focus()
            Formsoin.tableaucp(0).Focus()
            modifcomboprescripteur = False
            ' Pumps the Windows message queue so that events raised by the resets and focus
            ' changes above are handled before the fields are filled.
            For i As Short = 1 To 100
                System.Windows.Forms.Application.DoEvents()
            Next i
        End If
        ' Runs whether or not lines were present, so the header is always copied.
        Formsoin.t(2).Text = patientxml.nom
        Formsoin.t(3).Text = patientxml.prenom
        ' The date is stored in strfse and shown on the form in the same day/month/four-digit-year
        ' text.
        strfse.facfse.ident.datfse = VB6.Format(facxml.ident.DateFSE, "dd/mm/yyyy")
        Formsoin.datefds.Text = VB6.Format(facxml.ident.DateFSE, "dd/mm/yyyy")
        strfse.facfse.ident.aldfse = facxml.ident.aldfse
        ' Because of Option Compare Text, a value of "o" also ticks the box; any other value,
        ' including empty, clears it.
        If facxml.ident.aldfse = "O" Then
            Formsoin.Check2.CheckState = CheckState.Checked
        Else
            Formsoin.Check2.CheckState = CheckState.Unchecked
        End If
        strfse.facfse.ident.accfse = facxml.ident.accfse
        If facxml.ident.accfse = "O" Then
            Formsoin.Check1(0).CheckState = CheckState.Checked
            ' The accident, work-accident and maternity branches all write the same
            ' facxml.ident.dateaccmat into strfse.facfse.ident.dateaccmat, so when several flags
            ' are set the later writes store an identical value.
            strfse.facfse.ident.dateaccmat = VB6.Format(facxml.ident.dateaccmat, "dd/mm/yyyy")
            Formsoin.dateacc.Text = strfse.facfse.ident.dateaccmat
        Else
            Formsoin.Check1(0).CheckState = CheckState.Unchecked
        End If
        strfse.facfse.ident.acctfse = facxml.ident.acctfse
        If facxml.ident.acctfse = "O" Then
            Formsoin.Check1(1).CheckState = CheckState.Checked
            strfse.facfse.ident.dateaccmat = VB6.Format(facxml.ident.dateaccmat, "dd/mm/yyyy")
            Formsoin.dateacc.Text = strfse.facfse.ident.dateaccmat
        Else
            Formsoin.Check1(1).CheckState = CheckState.Unchecked
        End If
        strfse.facfse.ident.matfse = facxml.ident.matfse
        If facxml.ident.matfse = "O" Then
            Formsoin.mater.CheckState = CheckState.Checked
            strfse.facfse.ident.dateaccmat = VB6.Format(facxml.ident.dateaccmat, "dd/mm/yyyy")
            Formsoin.datmat.Text = strfse.facfse.ident.dateaccmat
        Else
            Formsoin.mater.CheckState = CheckState.Unchecked
        End If
        ' Only lieuexec 0 selects Option1; any other number, negative included, selects Option2.
        If facxml.ident.lieuexec = 0 Then
            Formsoin.Option1.Checked = True
        Else
            Formsoin.Option2.Checked = True
        End If
        If facxml.ident.actserie Then
            Formsoin.actserie.CheckState = CheckState.Checked
        Else
            Formsoin.actserie.CheckState = CheckState.Unchecked
        End If
        ' natpj is 1-based while the combo index is 0-based: natpj 3 selects index 2, and 0 or
        ' less leaves the combo untouched.
        If facxml.ident.natpj > 0 Then Formsoin.Combonpj.SelectedIndex = facxml.ident.natpj - 1
        If facxml.ident.datepj <> "" Then Formsoin.datepj.Text = facxml.ident.datepj
        If facxml.ident.origpj <> "" Then Formsoin.origpj.Text = facxml.ident.origpj
        ' An unparseable datpres leaves both strfse.facfse.ident.datpres and the form field as
        ' they were.
        If IsDate(facxml.ident.datpres) Then
            strfse.facfse.ident.datpres = VB6.Format(CDate(facxml.ident.datpres), "dd/mm/yyyy")
            Formsoin._saiprescripteur_0.Text = VB6.Format(CDate(facxml.ident.datpres), "dd/mm/yyyy")
        End If
        ' The table is searched only when a name arrived without an identifier; a supplied
        ' identifier is kept as is.
        If facxml.ident.idprescripteur = "" And facxml.ident.nomprescrip <> "" Then
            Dim mrs As DAO.Recordset
            Dim sqlcmd As String
            ' The name is passed through normalizenomprenom, and apostrophes are doubled to keep
            ' the SQL literal intact; both queries build the same condition, so the count matches
            ' the rows read later.
            sqlcmd = "select count(*) as nombre from prescripteur where nompresc like '" & Replace(normalizenomprenom(facxml.ident.nomprescrip), "'", "''") & "'"
            mrs = bdd.OpenRecordset(sqlcmd, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            ' With an empty recordset nothing is looked up and control goes straight to closing
            ' it.
            If mrs.EOF And mrs.BOF Then
            Else
                Dim nbpres As Object
                nbpres = mrs.Fields("nombre").Value
                ' With no match the user is asked for the identifier; it is kept only if both
                ' controlecle and controlepres return a non-negative value, and an empty answer is
                ' silently ignored.
                If nbpres = 0 Then
                    Dim presc As String
                    presc = InputBox("Le prescripteur n'a pas été identifié" & vbCrLf & _
                                     "Entrez son identification", _
                                     "Identifiant prescripteur")
                    If presc <> "" Then
                        If controlecle(presc) < 0 Then
                            MsgBox("La clé du prescripteur est invalide. Le numéro n'est pas pris en compte")
                        Else
                            If controlepres(presc) < 0 Then
                                MsgBox("Le numéro de prescripteur est invalide")
                            Else
                                facxml.ident.idprescripteur = presc
                                Formsoin._combosaiprescripteur_1.Text = facxml.ident.nomprescrip
                            End If
                        End If
                    End If
                Else
                    ' With one or more matches the first row returned is used; the warning is
                    ' shown only when more than one row matched.
                    If mrs.Fields("nombre").Value > 1 Then MsgBox("Le nom du prescripteur est ambigu : plusieurs noms correspondent. Le premier est pris.")
                    ' Closes the count recordset before the same variable is reopened on the full
                    ' rows; whichever recordset is open at the end is closed after the branches.
                    mrs.Close()
                    sqlcmd = "select * from prescripteur where nompresc like '" & Replace(normalizenomprenom(facxml.ident.nomprescrip), "'", "''") & "'"
                    mrs = bdd.OpenRecordset(sqlcmd, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    ' The identifier is padded to nine digits, so 12345 becomes "000012345".
                    facxml.ident.idprescripteur = VB6.Format(zerosinull(mrs.Fields("identpresc")), "000000000")
                    Formsoin._combosaiprescripteur_1.Text = videsinull(mrs.Fields("nompresc"))
                End If
            End If
            mrs.Close()
            mrs = Nothing
        End If
        ' Copies whatever identifier now stands, which may still be empty if no prescriber was
        ' found or accepted.
        strfse.facfse.ident.idprescripteur = facxml.ident.idprescripteur
        Formsoin._saiprescripteur_2.Text = strfse.facfse.ident.idprescripteur
        Dim libpath As String
        Dim nompat As String
        Dim prenpat As String
        libpath = ""
        nompat = ""
        prenpat = ""
        ' Row positions are reset to the first grid row, and forclost is set to -1 before
        ' SP_LostFocus is run on row 0 (index oligec - premlig = 0).
        forclost = -1
        pfds.premlig = 0
        pfds.oligec = 0
        With Formsoin
            SP_LostFocus(.tableaucp(pfds.oligec - pfds.premlig), strfse.saisiefse(pfds.oligec).prestasaisie, DecSP1, NDecSP1, pfds.oligec)
        End With
        For i As Short = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next i
        Dim k As Short
        ' saisiexml is 1-based and strfse.saisiefse is 0-based, so line k reads saisiexml(k + 1);
        ' a line with no ald of its own inherits the header aldfse.
        For k = 0 To nblignesxml - 1
            strfse.saisiefse(k).datesaisie = saisiexml(k + 1).datesaisie
            strfse.saisiefse(k).prestasaisie = saisiexml(k + 1).prestasaisie
            strfse.saisiefse(k).appasaisi = saisiexml(k + 1).appasaisi
            If saisiexml(k + 1).ald <> "" Then
                strfse.saisiefse(k).ald = saisiexml(k + 1).ald
            Else
                strfse.saisiefse(k).ald = facxml.ident.aldfse
            End If
            If (k >= pfds.premlig And k <= pfds.premlig + pfds.nbligs1 - 1) Then
                forclost = CShort(0)
                With Formsoin
                    SP_Gotfocus(.tableaucp(k - pfds.premlig), strfse.saisiefse(k).prestasaisie, k, True)
                End With
                ' pfds.oligec is set to the current line before SP_LostFocus and chgdetfds, which
                ' are called with it.
                pfds.oligec = k
                Formsoin.datact(k - pfds.premlig).Text = strfse.saisiefse(k).datesaisie
                For l As Short = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next l
                With Formsoin
                    SP_LostFocus(.tableaucp(pfds.oligec - pfds.premlig), strfse.saisiefse(pfds.oligec).prestasaisie, DecSP1, NDecSP1, pfds.oligec)
                End With
                chgdetfds(pfds.oligec)
                For l As Short = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next l
                chargeprixxml(k)
                ' Shrinks ssvfse.prestaentente to a single element before chargeententexml runs
                ' for this line.
                ReDim ssvfse.prestaentente(0)
                chargeententexml(k)
                If saisiexml(k + 1).nuit Then ajoutenuitxml(k)
                If saisiexml(k + 1).ferie Then
                    ajoutenuitferie(k, 0)
                End If
                ' attention ! passage de détail à priori interdit
                chargedetailxml(k)
            Else
                ' In this branch there is no SP_Gotfocus, chargeprixxml or array reset, and
                ' chargedetailxml runs only for lines flagged ferie.
                forclost = -1
                With Formsoin
                    SP_LostFocus(.tableaucp(k - pfds.premlig), strfse.saisiefse(k).prestasaisie, DecSP1, NDecSP1, k)
                End With
                For l As Short = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next l
                chgdetfds(k)
                chargeententexml(k)
                If saisiexml(k + 1).nuit Then
                    ajoutenuitxml(k)
                End If
                If saisiexml(k + 1).ferie Then
                    ajoutenuitferie(k, 0)
                    chargedetailxml(k)
                End If
            End If
        Next
        Dim j As Short
        ' Second pass over the grid rows in order, stopping at the first empty act code. With
        ' three lines loaded, rows 0 to 2 are refocused and the loop exits at row 3 if that row is
        ' empty.
        For j = 0 To pfds.nbligs1 - 1
            If strfse.saisiefse(j).prestasaisie = "" Then Exit For
            forclost = CShort(0)
            With Formsoin
                SP_Gotfocus(.tableaucp(j), strfse.saisiefse(j).prestasaisie, j, True)
            End With
            For l As Short = 1 To 20
                System.Windows.Forms.Application.DoEvents()
            Next l
            forclost = CShort(0)
            With Formsoin
                SP_LostFocus(.tableaucp(j), strfse.saisiefse(j).prestasaisie, DecSP1, NDecSP1, j)
            End With
            For l As Short = 1 To 20
                System.Windows.Forms.Application.DoEvents()
            Next l
        Next
        For i As Short = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next i
        ' Makes enregreg the form's default button, so pressing Enter triggers it.
        VB6.SetDefault(Formsoin.enregreg, True)

        If facxml.ident.tpamo = "O" Then
            Formsoin.tpamo.CheckState = CheckState.Checked
        Else
            Formsoin.tpamo.CheckState = CheckState.Unchecked
        End If
        ' The complementary contract is cleared before it is reloaded; modegestion becomes 2 when
        ' DRE or dressfse is set, otherwise 1.
        If facxml.ident.tpcomp = "O" Then
            razcontratcomp()
            If facxml.ident.DRE Or facxml.ident.dressfse Then
                strfse.facfse.ident.cc.modegestion = 2
            Else
                strfse.facfse.ident.cc.modegestion = 1
            End If
            forcecontratcompxml(benec, facxml.ident.contratcomp, facxml.ident.DateFSE)
            chargecontratcompxml()
            ' When attcmu is set the tpcomp box is left as it was; the CMU box is ticked near the
            ' end instead.
            If Not facxml.ident.attcmu Then
                Formsoin.tpcomp.CheckState = CheckState.Checked
            End If
        Else
            Formsoin.tpcomp.CheckState = CheckState.Unchecked
        End If
        ' Only the value "2" overrides piecejustif; any other value leaves it unchanged.
        If facxml.ident.forcermode = "2" Then
            strfse.facfse.ident.cc.piecejustif = "2"
        End If

        For i As Short = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next i
        If facxml.ident.DRE Then
            ' recherche de la mutuelle principale
            Dim ok_part As Boolean
            Dim datstr As Date
            Dim numoc As Short
            ' When rech_date_AMO does not return 1, datstr is replaced by date_de_reference_AMC;
            ' otherwise datstr is used as it stands after the call.
            If Not (Tauremb.rech_date_AMO(date_de_reference_AMO, _
                                  strfse.facfse.ident.datpres, _
                                  strfse.facfse.ident.datfse, _
                                  typps, _
                                  situcps(situec).Fields(13), _
                                  ok_part, _
                                  date_de_reference_AMO, _
                                  datstr, _
                                  VITALE.assure.Fields(VITALE_CODE_REGIME)) = 1) Then
                datstr = date_de_reference_AMC
            Else
            End If
            ' The DRE box is ticked only when recherche_OC returns True; libpath, nompat and
            ' prenpat start empty before the call.
            If Not Mutuelles.recherche_OC(benec, _
                                             datstr, _
                                             RTrim(facxml.ident.contratcomp), _
                                             VITALE.assure.Fields(VITALE_CODE_REGIME), _
                                             VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), _
                                             VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), _
                                             facxml.ident.routagecomp, _
                                             libpath, _
                                             nompat, _
                                             prenpat, _
                                             widentct, _
                                             numoc) Then
            Else
                Formsoin.DRE.CheckState = CheckState.Checked
            End If
        End If
        If psconcerneparcours Then
            ' Each of these flags can only tick its box; a false flag leaves the box as it was.
            If facxml.ident.JEMT Then
                Formsoin.Checkjemt.CheckState = CheckState.Checked
            End If
            If facxml.ident.AUTMT Then
                Formsoin.Checkdeclmt.CheckState = CheckState.Checked
            End If
            If facxml.ident.PASMT Then
                Formsoin.Checkpasmt.CheckState = CheckState.Checked
            End If
            If facxml.ident.nomoriente <> "" Then Formsoin.nomoriente.Text = ucasejc(facxml.ident.nomoriente)
            If facxml.ident.prenomoriente <> "" Then Formsoin.prenomoriente.Text = ucasejc(facxml.ident.prenomoriente)
            For i As Short = 1 To 10
                System.Windows.Forms.Application.DoEvents()
            Next i
            ' j is reused here. The item whose last character equals IPS is selected, and if
            ' several match, the last one in the list stays selected.
            For j = 0 To CShort(Formsoin.listmt.Items.Count - 1)
                If Right(VB6.GetItemString(Formsoin.listmt, j), 1) = UCase(facxml.ident.IPS) Then
                    Formsoin.listmt.SelectedIndex = j
                End If
            Next
        End If
        ' Both recalculations run only after every line, flag and contract value above has been
        ' loaded, so they see the final state.
        calculbasetauxremb()
        calcultotfds()
        ' attcmu sets both topcmu in strfse and the CMU box; a false value leaves both untouched.
        If facxml.ident.attcmu Then
            strfse.facfse.ident.topcmu = True
            Formsoin.CMU.CheckState = CheckState.Checked
        End If
        chargerfsexml = 0
    End Function


End Module
