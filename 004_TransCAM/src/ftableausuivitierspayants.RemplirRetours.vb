' Fills the form's grids from the database through DAO and updates return statuses.
' remplirnonrapproches and rempliroperationsponctuelles read retourpaiements rows for the scheme
' taken from the selected row of a list grid, and total amounts per lot (identrsp) and per invoice
' (fsecreation). remplirrejets and remplirRapportDeReclamation list the rejects and claim reports
' of one invoice number, and each switches TabControl1, so the later call decides the visible
' page. The two update methods rewrite retourtraite, the status the fill queries filter on, so a
' row moved out of N drops out of remplirnonrapproches unless its fsecreation is 0. Option Compare
' Text makes the = and Select Case string tests here case-insensitive.
Option Compare Text

Imports DAO

Partial Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one Nonaffectes row per run of returns sharing the same lot and invoice pair, with
    ''' its amounts totalled over every row of that pair.
    ''' </summary>
    Private Sub remplirnonrapproches(ByVal nir As String)
        Dim i, chargefaitcomp, isenreg As Boolean
        Dim fsecreation As Long
        Dim rdotraites As DAO.Recordset

        Dim vx As Single
        Dim ligne As Integer = 0
        Dim mt3, montantacteperenc, montantacteperenctot As Double
        Dim mt1, mt2, mt4, locmt5 As Double
        Dim idlot As Long
        Dim locidsurlot, locfsecreation, locimmatass, loctraitement As String
        Dim idencaissement As Long
        Dim rdo3 As DAO.Recordset
        Dim locIDENT As Long
        Dim locretourtraite
        Dim locPeriode As String


        ' Clearing first lets ligne, counting from zero, match the index of each row added
        ' afterwards.
        Nonaffectes.Rows.Clear()
        Nonaffectes.ClearSelection()

        ' Keeps status N or invoice 0, the scheme equal to the first two characters of column 5 of
        ' the current Listefs row, and type 01 or 02, or type 04 only with invoice 0 because SQL
        ' binds AND before OR. Listefs must have a current cell. Quotes are doubled so the value
        ' cannot close the SQL literal.
        rdotraites = bdd.OpenRecordset("select * from retourpaiements where ((retourtraite='N' or fsecreation=0)  and regimeemetteur='" & Replace(Mid(Listefs.Rows(Listefs.CurrentCell.RowIndex).Cells(5).Value, 1, 2), "'", "''") & "' and (typeretour='01' or typeretour='02' or typeretour='04' and fsecreation=0)) order by ident", )
        locfsecreation = ""
        locimmatass = ""
        idlot = 0
        fsecreation = 0

        ' EOF and BOF both true means no row matched, and the grid stays empty.
        If (rdotraites.EOF And rdotraites.BOF) = True Then
            'envoi_OPT_Session_BW_TIG_LeLister_Afficher_les_actes_rejetes?
        Else
            While rdotraites.EOF = False 'envoi_OPT_Session_BW_TIG_LeLister_Afficher_les_actes_rejetes
                ' A row is skipped when its lot and invoice equal those of the last group shown.
                ' Only the previous group is compared, so a pair that comes back after another
                ' pair in ident order gets a second grid row.
                If idlot = rdotraites.Fields("identrsp").Value And fsecreation = rdotraites.Fields("fsecreation").Value Then
                    'aller à l enregistrement suivant
                Else
                    idlot = rdotraites.Fields("identrsp").Value
                    fsecreation = rdotraites.Fields("fsecreation").Value

                    Nonaffectes.Rows.Add()
                    ' Cells 0 to 4 hold the accounting date, invoice number, patient name, insured
                    ' id and payer.
                    Nonaffectes.Rows(ligne).Cells(0).Value = Format(rdotraites.Fields("datecomptable").Value, "dd/MM/yyyy")


                    ' Without a payer name, the paying body is shown as its scheme, caisse and
                    ' centre codes joined by slashes.
                    If videsinull(rdotraites.Fields("payeur")) = "" Then
                        Nonaffectes.Rows(ligne).Cells(4).Value = videsinull(rdotraites.Fields("regimeemetteur")) & "/" & videsinull(rdotraites.Fields("caisseemetteur")) & "/" & videsinull(rdotraites.Fields("centreemetteur"))
                    Else
                        Nonaffectes.Rows(ligne).Cells(4).Value = videsinull(rdotraites.Fields("payeur"))
                    End If


                    Nonaffectes.Rows(ligne).Cells(3).Value = videsinull(rdotraites.Fields("immatass"))

                    Nonaffectes.Rows(ligne).Cells(1).Value = rdotraites.Fields("fsecreation").Value
                    Nonaffectes.Rows(ligne).Cells(2).Value = videsinull(rdotraites.Fields("nompatient")) & " " & videsinull(rdotraites.Fields("prenompatient"))
                    ' The label falls back to archivage when libellevir1 is empty.
                    If videsinull(rdotraites.Fields("libellevir1")) = "" Then
                        Nonaffectes.Rows(ligne).Cells(9).Value = videsinull(rdotraites.Fields("archivage"))
                    Else
                        Nonaffectes.Rows(ligne).Cells(9).Value = videsinull(rdotraites.Fields("libellevir1"))
                    End If
                    Nonaffectes.Rows(ligne).Cells(10).Value = videsinull(rdotraites.Fields("libellevir2"))


                    ' Per-group accumulators: vx is the grand total, mt1 act, mt2 supplement, mt3
                    ' complementary and mt4 alsace amounts.
                    vx = 0
                    mt2 = 0
                    mt3 = 0
                    mt4 = 0
                    mt1 = 0
                    chargefaitcomp = False

                    'Somme des lignes de fonctionnement par fsecreation
                    rdo3 = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rdotraites.Fields("identrsp").Value & " and fsecreation=" & rdotraites.Fields("fsecreation").Value & " order by ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    ' The inner query takes every row of the lot and invoice, whatever its status
                    ' or type, so the totals also include rows that the outer filter left out. A
                    ' read-only snapshot is enough for summing.
                    If (rdo3.EOF And rdo3.BOF) = True Then
                    Else
                        'Par Fsecreation lire toutes les lignes si une est facturée on affiche F/S
                        While rdo3.EOF = False
                            ' A row with act 20, supplement 1.5, complementary 5 and alsace 2 adds
                            ' 28.5 to vx.
                            vx = vx + rdo3.Fields("montantact").Value + rdo3.Fields("montantsup").Value + rdo3.Fields("mtcomp").Value + rdo3.Fields("mtalsace").Value
                            mt1 = mt1 + rdo3.Fields("montantact").Value

                            ' The flag is set once any row has a positive act amount with status
                            ' P; with Option Compare Text a lowercase p matches as well.
                            If rdo3.Fields("montantact").Value > 0 And rdo3.Fields("retourtraite").Value = "P" Then
                                chargefaitcomp = True
                            End If

                            mt3 = mt3 + rdo3.Fields("mtcomp").Value

                            If rdo3.Fields("mtcomp").Value > 0 And rdo3.Fields("retourtraite").Value = "P" Then
                                isenreg = True
                            End If
                            mt2 = mt2 + rdo3.Fields("montantsup").Value
                            mt4 = mt4 + rdo3.Fields("mtalsace").Value
                            rdo3.MoveNext()
                        End While
                    End If

                    rdo3.Close()
                    rdo3 = Nothing
                    ' Cell 5 shows act plus alsace, for example 20 + 2 gives "22.00". The format
                    ' keeps at least one integer digit and two decimals, and a zero sum leaves the
                    ' cell blank. Green marks a group where a positive act line already has status
                    ' P.
                    If mt1 + mt4 <> 0 Then
                        Nonaffectes.Rows(ligne).Cells(5).Value = Format(mt1 + mt4, "#####0.00")
                        If chargefaitcomp = True Then
                            Nonaffectes.Rows(ligne).Cells(5).Style.BackColor = colorlightgreen
                        End If
                    End If

                    If mt3 <> 0 Then
                        Nonaffectes.Rows(ligne).Cells(6).Value = Format(mt3, "#####0.00")
                        ' Cell 6 is coloured by the same act-based flag, not by the state of the
                        ' mtcomp lines.
                        If chargefaitcomp = True Then
                            Nonaffectes.Rows(ligne).Cells(6).Style.BackColor = colorlightgreen
                        End If
                    End If


                    If mt2 <> 0 Then
                        Nonaffectes.Rows(ligne).Cells(7).Value = Format(mt2, "#####0.00")
                    End If

                    ' Cell 8 always holds the grand total, even "0.00", unlike cells 5 to 7. With
                    ' the example row it reads "28.50".
                    Nonaffectes.Rows(ligne).Cells(8).Value = Format(vx, "#####0.00")
                    locIDENT = rdotraites.Fields("ident").Value
                    locretourtraite = rdotraites.Fields("retourtraite").Value
                    ' Cell 12 keeps the lot id. ligne advances only for groups that are shown, so
                    ' it stays equal to the next row index.
                    Nonaffectes.Rows(ligne).Cells(12).Value = rdotraites.Fields("identrsp").Value
                    ligne = ligne + 1
                End If
                ' MoveNext also runs for skipped rows, so the loop always reaches EOF.
                rdotraites.MoveNext()
            End While
        End If
        Nonaffectes.ClearSelection()
        rdotraites.Close()
        rdotraites = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the part before the first hyphen and forces it to 15 characters: shorter values are
    ''' left-padded with zeros, and longer ones are cut to their first 15. For example, "12345-02"
    ''' gives InStr 6, keeps "12345", pads to 20 characters and takes characters 6 to 20, giving
    ''' "000000000012345".
    ''' </summary>
    Private Function idsur15(ByVal id As String) As String
        Dim idde15 As String
        idsur15 = ""
        Dim i As Integer
        i = InStr(id, "-")
        If i <> 0 Then
            idde15 = Mid(id, 1, i - 1)
        Else
            idde15 = id
        End If
        If Len(idde15) < 15 Then
            Dim chaine As String
            chaine = "000000000000000" & idde15
            idsur15 = Mid(chaine, Len(chaine) - 14, 15)
        Else
            If Len(idde15) > 15 Then
                idsur15 = Mid(idde15, 1, 15)
            Else
                idsur15 = idde15
            End If
        End If

    End Function

    ''' <summary>
    ''' Lists in oponstuelles the one-off operations addressed to idps for the scheme of the current
    ''' listfs row. Type 03 rows are always listed. Type 05 rows are listed only when no other row
    ''' carries the same insured id and detail label.
    ''' </summary>
    Private Sub rempliroperationsponctuelles(ByVal nir As String, ByVal listfs As Fisigrille.Fisigrille, ByVal idps As String)
        Dim deperiode As String
        Dim enrspPS As String
        Dim ligne As Integer = 0

        Dim vx As Single
        Dim chargefaitcomp As Boolean
        chargefaitcomp = False
        oponstuelles.Rows.Clear()

        Dim rdotraites, rdo3, rdoautre, rdo1 As DAO.Recordset

        'date periode début fin libelle montant (mtact+montantsup+retenuecompl+mt alsace) repercompetent deja enregistré
        'type d'opération souhaitée



        rdotraites = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite<>'T') and regimeemetteur='" & Replace(Mid(listfs.Rows(listfs.CurrentCell.RowIndex).Cells(5).Value, 1, 2), "'", "''") & "' and destinataire = '" & Replace(idsur15(idps), "'", "''") & "' and ((typeretour='03') or (typeretour='05' and detlibelle<>'' and fsecreation=0)) order by ident", )
        deperiode = ""
        enrspPS = ""


        ' The query keeps rows whose status is null or anything but T, with the null test written
        ' out because <>'T' is not true for NULL in SQL. destinataire must equal idps after
        ' normalisation by idsur15. An empty result leaves the grid empty.
        If (rdotraites.EOF And rdotraites.BOF) = True Then
        Else
            'envoi_OPT_Session_BW_TIG_LeLister_Afficher_les_op_ponctuelles
            While rdotraites.EOF = False
                ' Reset for each row. Here the flag means a matching counterpart exists, and the
                ' row is then hidden.
                chargefaitcomp = False
                If videsinull(rdotraites.Fields("typeretour")) = "05" Then
                    ' Any other row with the same insured id and detail label counts as a match,
                    ' whatever its type or status. The row itself is excluded through its ident.
                    rdoautre = bdd.OpenRecordset("select * from retourpaiements where ident<>" & rdotraites.Fields("ident").Value & " and immatass='" & Replace(videsinull(rdotraites.Fields("immatass")), "'", "''") & "' and detlibelle='" & Replace(videsinull(rdotraites.Fields("detlibelle")), "'", "''") & "' order by ident", )

                    If (rdoautre.EOF And rdoautre.BOF) = True Then
                        'operposnonrapproche_LeLister_Opérations_ponctuelles_non_rapprochées
                    Else
                        chargefaitcomp = True
                    End If
                    rdoautre.Close()
                    rdoautre = Nothing
                End If

                If chargefaitcomp = False Then
                    oponstuelles.Rows.Add()
                    oponstuelles.Rows(ligne).Cells(0).Value = Format(rdotraites.Fields("datecomptable").Value, "dd/MM/yyyy")
                    If videsinull(rdotraites.Fields("payeur")) = "" Then
                        oponstuelles.Rows(ligne).Cells(1).Value = videsinull(rdotraites.Fields("regimeemetteur")) & "/" & videsinull(rdotraites.Fields("caisseemetteur")) & "/" & videsinull(rdotraites.Fields("centreemetteur"))
                    Else
                        oponstuelles.Rows(ligne).Cells(1).Value = videsinull(rdotraites.Fields("payeur"))
                    End If
                    oponstuelles.Rows(ligne).Cells(2).Value = videsinull(rdotraites.Fields("immatass"))

                    ' Cell 3 is this row's own four-amount total, while cell 7 below sums the
                    ' whole lot.
                    oponstuelles.Rows(ligne).Cells(3).Value = Format(rdotraites.Fields("montantact").Value + rdotraites.Fields("montantsup").Value + rdotraites.Fields("mtcomp").Value + rdotraites.Fields("mtalsace").Value, "#####0.00")
                    oponstuelles.Rows(ligne).Cells(4).Value = videsinull(rdotraites.Fields("typeretour"))
                    If videsinull(rdotraites.Fields("libellevir1")) = "" Then
                        oponstuelles.Rows(ligne).Cells(5).Value = videsinull(rdotraites.Fields("archivage"))
                    Else
                        oponstuelles.Rows(ligne).Cells(5).Value = videsinull(rdotraites.Fields("libellevir1"))
                    End If
                    oponstuelles.Rows(ligne).Cells(6).Value = videsinull(rdotraites.Fields("libellevir2"))

                    vx = 0
                    ' Totals every row of the lot across all invoices and statuses. Cell 7 stays
                    ' blank only if this query returns nothing.
                    rdo3 = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & rdotraites.Fields("identrsp").Value & " order by ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If (rdo3.EOF And rdo3.BOF) = True Then
                    Else
                        While rdo3.EOF = False
                            vx = vx + rdo3.Fields("montantact").Value + rdo3.Fields("montantsup").Value + rdo3.Fields("mtcomp").Value + rdo3.Fields("mtalsace").Value
                            rdo3.MoveNext()
                        End While
                        oponstuelles.Rows(ligne).Cells(7).Value = Format(vx, "#####0.00")
                    End If
                    rdo3.Close()
                    rdo3 = Nothing

                    Dim locIDENT As Long
                    Dim locretourtraite
                    locIDENT = rdotraites.Fields("ident").Value
                    locretourtraite = rdotraites.Fields("retourtraite").Value
                    ' Cells 8 to 11 carry the period, start, end and detail label.
                    oponstuelles.Rows(ligne).Cells(8).Value = videsinull(rdotraites.Fields("detperiode"))
                    oponstuelles.Rows(ligne).Cells(9).Value = videsinull(rdotraites.Fields("detdeb"))
                    oponstuelles.Rows(ligne).Cells(10).Value = videsinull(rdotraites.Fields("detfin"))

                    oponstuelles.Rows(ligne).Cells(11).Value = videsinull(rdotraites.Fields("detlibelle"))
                    ' ligne advances only for added rows, keeping it equal to the grid row index.
                    ligne = ligne + 1
                End If
                rdotraites.MoveNext()
            End While
        End If
        oponstuelles.ClearSelection()
        rdotraites.Close()
        rdotraites = Nothing

    End Sub

    ''' <summary>
    ''' Lists the rejection errors stored for invoice nofact. Each label is split on #, and the
    ''' first letter of the third field gives the level (F invoice, L service line, A refined code),
    ''' which also decides which fields form the displayed text.
    ''' </summary>
    Public Sub remplirrejets(ByVal nofact As Integer)
        Dim tab() As String
        Dim ref As Integer
        Dim rejet, presrefus As String
        rejet = ""
        presrefus = ""
        Listerejets.Rows.Clear()
        ref = 0

        Dim rdo As DAO.Recordset
        rdo = bdd.OpenRecordset("select * from erreurs_rsp where ersp_no_fse = " & nofact & " order by ersp_ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If (rdo.EOF And rdo.BOF) = True Then
        Else
            'envoi_ERR_Session_LeLister
            While rdo.EOF = False
                tab = Split(videsinull(rdo.Fields("ersp_libelle")), "#")
                ' With fewer than three fields, the raw label is shown and the level is left
                ' blank.
                If UBound(tab) < 2 Then
                    rejet = videsinull(rdo.Fields("ersp_libelle"))
                    presrefus = ""
                Else
                    ' For example, "E12#Motif#L#3#x" splits into five fields, and the L branch
                    ' produces "E12/Motif/3 x".
                    presrefus = Mid(tab(2), 1, 1)
                    Select Case presrefus
                        Case "F"
                            presrefus = "Facture"
                            rejet = tab(0) & "/" & tab(1)
                            If UBound(tab) > 2 Then
                                rejet = rejet & " " & tab(3)
                            End If
                        Case "L"
                            presrefus = "Ligne de prestation"
                            rejet = tab(0) & "/" & tab(1)
                            If UBound(tab) > 2 Then
                                rejet = rejet & "/" & tab(3)
                            End If
                            If UBound(tab) > 3 Then
                                rejet = rejet & " " & tab(4)
                            End If
                            If UBound(tab) > 4 Then
                                rejet = rejet & " " & tab(5)
                            End If
                        ' For A the first two fields are joined by a space, the fourth field is
                        ' never shown, and fields five to eight are appended when present.
                        Case "A"
                            presrefus = "Code affiné"
                            rejet = tab(0) & " " & tab(1)
                            If UBound(tab) > 3 Then
                                rejet = rejet & "/" & tab(4)
                            End If
                            If UBound(tab) > 4 Then
                                rejet = rejet & " " & tab(5)
                            End If
                            If UBound(tab) > 5 Then
                                rejet = rejet & " " & tab(6)
                            End If
                            If UBound(tab) > 6 Then
                                rejet = rejet & " " & tab(7)
                            End If
                        ' An unknown letter shows the raw label but keeps that letter as the level
                        ' text.
                        Case Else
                            rejet = videsinull(rdo.Fields("ersp_libelle"))

                    End Select
                End If

                Listerejets.Rows.Add()
                Listerejets.Rows(ref).Cells(0).Value = Format(rdo.Fields("ERSP_DATE_RSP").Value, "dd/MM/yyyy")
                Listerejets.Rows(ref).Cells(1).Value = rejet
                Listerejets.Rows(ref).Cells(2).Value = presrefus
                ' ersp_corrigee is tested as a Boolean, and a true value shows X in cell 4. Cell 3
                ' is never filled here.
                If rdo.Fields("ersp_corrigee").Value Then
                    Listerejets.Rows(ref).Cells(4).Value = "X"
                Else
                    Listerejets.Rows(ref).Cells(4).Value = ""
                End If
                Listerejets.Rows(ref).Cells(5).Value = videsinull(rdo.Fields("ersp_remarques"))
                ref = ref + 1
                rdo.MoveNext()
            End While
        End If
        ' With no reject rows the second tab page is selected; otherwise the first is.
        If ref = 0 Then
            TabControl1.SelectedIndex = 1
        Else
            TabControl1.SelectedIndex = 0
        End If

        rdo.Close()
        rdo = Nothing
    End Sub

    ''' <summary>
    ''' Lists the claim reports sent for invoice nofact. The query has no ORDER BY, so rows come in
    ''' whatever order the recordset returns.
    ''' </summary>
    Public Sub remplirRapportDeReclamation(ByVal nofact As Integer)
        Dim ref As Integer
        RapportsDeReclamation.Rows.Clear()
        ref = 0

        Dim rdo As DAO.Recordset
        rdo = bdd.OpenRecordset("select * from ENVOI_RR where env_no_fse = " & nofact, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If (rdo.EOF And rdo.BOF) = True Then
        Else
            'envoi_ERR_Session_LeLister
            While rdo.EOF = False
                RapportsDeReclamation.Rows.Add()

                RapportsDeReclamation.Rows(ref).Cells(0).Value = Mmain.NullDonneVide(rdo.Fields("ENV_DATE_ENVOI"))
                RapportsDeReclamation.Rows(ref).Cells(1).Value = videsinull(rdo.Fields("ENV_RSS_SUJET"))
                ' States 3, 4 and 5 map to sent, accepted and refused. Any other value leaves cell
                ' 2 empty.
                If rdo.Fields("ENV_ETAT").Value = 3 Then
                    RapportsDeReclamation.Rows(ref).Cells(2).Value = "Envoyé"
                ElseIf rdo.Fields("ENV_ETAT").Value = 4 Then
                    RapportsDeReclamation.Rows(ref).Cells(2).Value = "Accepté"
                ElseIf rdo.Fields("ENV_ETAT").Value = 5 Then
                    RapportsDeReclamation.Rows(ref).Cells(2).Value = "Refusé"
                End If
                RapportsDeReclamation.Rows(ref).Cells(3).Value = Mmain.NullDonneVide(rdo.Fields("ENV_DATE_ARL"))
                RapportsDeReclamation.Rows(ref).Cells(4).Value = videsinull(rdo.Fields("ENV_ACCEPTE"))
                ' Cell 5 gets the error code, followed by " : " and the text only when a code
                ' exists. A text without a code is not shown.
                If videsinull(rdo.Fields("ENV_CODE_ERREUR")).Length > 0 Then
                    RapportsDeReclamation.Rows(ref).Cells(5).Value = videsinull(rdo.Fields("ENV_CODE_ERREUR"))

                    If videsinull(rdo.Fields("ENV_TEXTE_ERREUR")).Length > 0 Then
                        RapportsDeReclamation.Rows(ref).Cells(5).Value = RapportsDeReclamation.Rows(ref).Cells(5).Value & " : " & videsinull(rdo.Fields("ENV_TEXTE_ERREUR"))
                    End If
                End If

                ref = ref + 1
                rdo.MoveNext()
            End While
        End If
        ' Same tab rule as remplirrejets. When both methods run, the last call decides the
        ' selected page.
        If ref = 0 Then
            TabControl1.SelectedIndex = 1
        Else
            TabControl1.SelectedIndex = 0
        End If

        rdo.Close()
        rdo = Nothing
    End Sub

    ''' <summary>
    ''' Sets retourtraite to codetraite on the returns of one invoice within one lot whose status is
    ''' null, N, D or R; rows with any other status keep it. A dynaset is opened because a snapshot
    ''' cannot be edited, and Edit must come before each field change, with Update writing it.
    ''' </summary>
    Public Sub updateretoursunrspunefse(ByVal nofse As Integer, ByVal nolot As Integer, ByVal codetraite As String)
        Dim rdo As DAO.Recordset
        rdo = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and fsecreation = " & nofse & " and identrsp = " & nolot & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If (rdo.EOF And rdo.BOF) = True Then
        Else
            'Dans le ADO c'était la facture de la fse qui était traitée sinon un lot avec plusieurs fse on boucle et on repasse à N
            'envoi_ERR_Traitement_Facture
            While rdo.EOF = False
                rdo.Edit()
                rdo.Fields("retourtraite").Value = codetraite
                rdo.Update()
                rdo.MoveNext()
            End While
        End If
        rdo.Close()
        rdo = Nothing

    End Sub
    ''' <summary>
    ''' Same update, applied across every lot of the invoice. For example, an invoice present in
    ''' lots 7 and 9 has the matching rows of both lots changed.
    ''' </summary>
    Public Sub updateretoursunefse(ByVal nofse As Integer, ByVal codetraite As String)
        Dim rdo As DAO.Recordset
        rdo = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and fsecreation = " & nofse & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If (rdo.EOF And rdo.BOF) = True Then
        Else
            'Dans le ADO c'était la facture de la fse qui était traitée sinon un lot avec plusieurs fse on boucle et on repasse à N
            'envoi_ERR_Traitement_Facture
            While rdo.EOF = False
                rdo.Edit()
                rdo.Fields("retourtraite").Value = codetraite
                rdo.Update()
                rdo.MoveNext()
            End While
        End If
        rdo.Close()
        rdo = Nothing

    End Sub

End Class
