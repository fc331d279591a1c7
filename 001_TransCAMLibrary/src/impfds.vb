Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module impfds
    Public nomimpfds As String
    Public prenomimpfds As String
    Public secuimpfds As String
    Public clesecuimpfds As String
    Public Rgimpfds, PSimpfds As String
    Public psorienteur As String
    Public psprenomorienteur As String
    Public RCCimpfds As String

    Public Structure colaff
        Dim nbcol As Short ' Nombre de colonnes de la liste des actes
        Dim majcons As Short
        Dim focus As Short
        Dim colno() As Short ' Numéro de colonne de la liste des actes
        Dim coltext() As String ' Libellé de la colonne
        Dim colwidth() As Short ' largeur de la colonne >> dans le modèle de la liste de l'imp fds
        Dim colalignment() As Short ' alignement de la colonne >> dans le modèle de la liste de l'imp fds
        Dim coltri1() As String ' 1er champ de tri de la colonne
        Dim coltri2() As String ' 2e champ de tri de la colonne

    End Structure
    Public colaffcomp As colaff
    Public Structure champaff ' lie le champ au libelle utilise pour la colonne
        Dim chnom() As String
        Dim chtype() As Short
        Dim chfmt() As String
    End Structure
    Public chcomp As champaff
    Public Champ() As String
    Public nochamp As Integer
    ''' <summary>
    ''' The sort state used by recherchecomp is held module-wide, so every caller of the contract
    ''' search shares the same order.
    ''' </summary>
    Public triencourscomp As String = ""
    Public descencourscomp As String = ""
    Public triencours2comp As String = ""
    '_____________________________________________________________________________________
    ' Procedure Bidon
    ' pour preparer les appels des procedures de recherche installées depuis la procédure exporte()
    '_____________________________________________________________________________________


    Function rechercheactes(ByRef jour As Object, ByRef moi As Object, ByRef an As Object) As Integer

    End Function

    Sub Bidon()

    End Sub

    '_____________________________________________________________________________________
    ' Fonction champdelacolonne
    ' Recherche le 1er champ de la ligne dans le tableau des colonnes de la liste
    ' utilise pour la recherche de colonnes du tri et 1er champ de la base a utiliser
    '_____________________________________________________________________________________


    Function champdelacolonne(ByRef tableau As colaff, ByRef colonne As Object) As Short
        Dim ii As Short

        champdelacolonne = 0
        If tableau.nbcol = 0 Then Exit Function
        ' colno(0) holds the column count written by initliste, so the search runs over entries 1
        ' to count and slot 0 is never compared.
        For ii = 1 To tableau.colno(0)
            If tableau.colno(ii) = colonne Then
                champdelacolonne = ii
                Exit Function
            End If
        Next ii
        ' Returns 0 when no columns are loaded and -1 when no entry shows the requested position.
        ' Callers treat only values above 0 as found.
        champdelacolonne = -1
    End Function

    '_____________________________________________________________________________________
    ' Fonction contenulistview
    ' Recherche le contenu du champ de la ligne selectionnee
    ' utilise pour charger dans les structures ad hoc les champs disponibles hors base
    '_____________________________________________________________________________________


    Function contenulistview(ByRef liste As Object, ByRef selitem As Object, ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String) As String
        Dim jj As Integer

        jj = colonneduchamp(tableauc, tableau, champbase)
        If jj < 0 Then
            contenulistview = ""
            Exit Function
        End If
        ' Display column 1 is the item's Text, and column n above 1 is SubItems(n - 1).
        If jj = 1 Then contenulistview = liste.ListItems(selitem).Text Else contenulistview = liste.ListItems(selitem).SubItems(jj - 1)

    End Function


    '_____________________________________________________________________________________
    ' Fonction colonneduchamp
    ' Recherche le 1er champ de la ligne dans le tableau des colonnes de la liste
    ' utilise pour la recherche de colonnes du tri et 1er champ de la base a utiliser
    '_____________________________________________________________________________________


    Function colonneduchamp(ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String) As Short
        Dim ii As Short

        For ii = 1 To tableauc.nbcol
            If tableau.chnom(ii) = champbase Then
                ' Returns the display position of the field, not its index in the arrays.
                colonneduchamp = tableauc.colno(ii)
                Exit Function
            End If
        Next ii
        colonneduchamp = -1
    End Function

    '_____________________________________________________________________________________
    ' Procedure charge_ecran_liste
    ' Charge le libelle du champ dans l'ecran d'identification qui ne peut pas etre cree
    ' par l'impdemo, sauf nombre
    '_____________________________________________________________________________________


    Sub charge_ecran_liste(ByRef Champ As Object, ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String, ByRef lstv As Object)
        Dim cdc As Integer

        cdc = colonneduchamp(tableauc, tableau, champbase)

        ' A result of -1 means the field is not displayed, and Champ is left unchanged.
        If cdc > 1 Then
            Champ.Text = lstv.SelectedItem.SubItems(cdc - 1)
            Exit Sub
        End If
        If cdc = 1 Then Champ.Text = lstv.SelectedItem.Text
    End Sub

    '_____________________________________________________________________________________
    ' Fonction initliste
    ' Lit dans le fichier de la mutuelle servant a memoriser les colonnes
    ' et cree les colonnes dans le tableau et leur libelle dans la listview
    ' Directement versable quelle que soit le logiciel, mais exige que le fichier
    ' tcliste.ini soit en doublon pour chaque client
    '_____________________________________________________________________________________


    Function initliste(ByRef colaffa As colaff, ByRef Ch As champaff, ByVal titre As String, ByRef versqui As ListView) As Integer

        Dim ll, kk As Short
        Dim actl, actlt As String
        Dim colh() As ColumnHeader
        Dim jj As Integer

        versqui.Items.Clear() ' On efface la liste
        versqui.Columns.Clear() ' On efface les colonnes
        versqui.Font = New System.Drawing.Font("Arial", 8) ' 11-08-18 demande v17 (mail du 06-08-18 dans forfait FactureS)

        Dim act As New VB6.FixedLengthString(255)

        initliste = 0
        actlt = titre & "_liste"
        actl = tcecini
        kk = GetPrivateProfileint(actlt, "colnb", 0, actl)
        ' A zero count means the section is absent from the application ini, so it is copied from
        ' the TClistes.ini template before reading again.
        If kk = 0 Then ' On controle si la section existe dans le fichier tcliste.ini
            ' en principe non, sauf installation en doublon d'un client
            initliste = majpointinidepuismodele(actlt, actl)
            ' A negative result means the template also lacks the section, and the list is left
            ' empty.
            If initliste < 0 Then Exit Function
            ' After the copy, the default of 1 keeps at least one column if colnb still cannot be
            ' read.
            kk = GetPrivateProfileint(actlt, "colnb", 1, actl)
        End If
        ' On controle que l'on a bien chargé les variables repetitives dans le tableau
        If colaffa.nbcol <> kk Then
            Cursor.Current = Cursors.WaitCursor
            ReDim colaffa.colno(kk), colaffa.coltext(kk), colaffa.colwidth(kk), colaffa.colalignment(kk), colaffa.coltri1(kk), colaffa.coltri2(kk)
            ReDim Ch.chnom(kk), Ch.chfmt(kk)
            ' Slot 0 of colno stores the count that champdelacolonne, resizeliste and inittri use
            ' as their loop bound.
            colaffa.colno(0) = kk
            colaffa.nbcol = kk
            For ll = 1 To kk
                ' Defaults to ll, so an entry without a colaff key is shown at its own position.
                colaffa.colno(ll) = GetPrivateProfileint(actlt, "colaff" & Trim(Str(ll)), ll, actl)
                act.Value = Space(255)
                jj = GetPrivateProfileString(actlt, "colt" & Trim(Str(ll)), "", act.Value, 255, actl)
                ' GetPrivateProfileString returns the number of characters copied, and Left drops
                ' the space padding left in the fixed buffer.
                colaffa.coltext(ll) = Left(act.Value, jj)
                colaffa.colwidth(ll) = GetPrivateProfileint(actlt, "colw" & Trim(Str(ll)), 100, actl)
                colaffa.colalignment(ll) = GetPrivateProfileint(actlt, "cola" & Trim(Str(ll)), 0, actl)
                act.Value = Space(255)
                jj = GetPrivateProfileString(actlt, "c" & Trim(Str(ll)), "", act.Value, 255, actl)
                Ch.chnom(ll) = Left(act.Value, jj)
                act.Value = Space(255)
                ' When no cols<n>1 key exists, the first sort key falls back to the field name
                ' read from c<n>.
                jj = GetPrivateProfileString(actlt, "cols" & Trim(Str(ll)) & "1", Ch.chnom(ll), act.Value, 255, actl)
                colaffa.coltri1(ll) = Left(act.Value, jj)
                act.Value = Space(255)
                jj = GetPrivateProfileString(actlt, "cols" & Trim(Str(ll)) & "2", "", act.Value, 255, actl)
                colaffa.coltri2(ll) = Left(act.Value, jj)
                act.Value = Space(255)
                jj = GetPrivateProfileString(actlt, "f" & Trim(Str(ll)), "", act.Value, 255, actl)
                Ch.chfmt(ll) = Left(act.Value, jj)
            Next ll
        End If
        ' On poursuit avec l'affichage des col de la liste

        For ll = 0 To kk - 1
            ReDim Preserve colh(ll)
            colh(ll) = New ColumnHeader
            ' kk is reused here as an index, but a VB For loop reads its end value once at the
            ' start, so the loop still runs over the column count read from the file.
            kk = champdelacolonne(colaffa, ll + 1)
            ' Positions that no entry claims are skipped, so the ListView can end up with fewer
            ' columns than colnb.
            If kk > 0 Then
                colh(ll).Text = colaffa.coltext(kk)
                colh(ll).TextAlign = colaffa.colalignment(kk)
                versqui.Columns.Add(colh(ll))
            End If
        Next ll
        resizeliste(colaffa, Ch, versqui)
        versqui.Refresh()
        Cursor.Current = Cursors.Default
    End Function


    '_____________________________________________________________________________________
    ' Fonction resizeliste
    ' Redefinit les largeurs de colonnes de la liste Sert au resizing
    '_____________________________________________________________________________________


    Function resizeliste(ByRef colaff As colaff, ByRef Ch As champaff, ByRef versqui As ListView) As Integer
        Dim ll As Short, kk As Integer, nn As Integer

        For ll = 0 To colaff.colno(0) - 1
            kk = champdelacolonne(colaff, ll + 1)
            ' colw is in thousandths of the list width. For example, colw 250 on an 800-pixel list
            ' gives 200 pixels, and the default of 100 gives a tenth of the width.
            If kk > 0 Then
                versqui.Columns.Item(nn).Width = colaff.colwidth(kk) * versqui.Width / 1000
                nn = nn + 1
            End If
        Next ll
    End Function


    '_____________________________________________________________________________________
    ' Fonction majpointinidepuismodele
    ' Recopie la section de la liste depuis le fichier modele TClistes.ini
    ' vers le fichier ini de l'application
    '_____________________________________________________________________________________


    Function majpointinidepuismodele(ByRef nf As Object, ByRef pi As Object) As Integer
        ' Keeps the last section reported, so the message appears once while the same missing
        ' section is requested repeatedly. Another missing section shows it again.
        Static sectionsignalee As String
        Dim kk, ll, jj As Integer
        Dim act As New VB6.FixedLengthString(255)
        Dim nomfic As String = "TClistes"

        kk = GetPrivateProfileint(nf, "colnb", 0, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
        If kk = 0 Then
            If sectionsignalee <> nf Then
                MsgBox("Affichage de la liste impossible : " & vbCrLf & "Section [" & nf & "] absente du fichier de définition " & vbCrLf & My.Application.Info.DirectoryPath & "\" & nomfic & ".ini" & vbCrLf & "Contactez le service technique", MsgBoxStyle.OkOnly)
                sectionsignalee = nf
            End If
            majpointinidepuismodele = -1
        Else
            ' colnb is written first, so a section whose key copies stop partway still has a count
            ' for initliste.
            jj = WritePrivateProfileString(nf, "colnb", Trim(Str(kk)), pi)
            For ll = 1 To kk
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "colaff" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                ' Only keys that have a value in the template are written. Absent keys stay absent
                ' and initliste applies its own defaults.
                If jj > 0 Then jj = WritePrivateProfileString(nf, "colaff" & Trim(Str(ll)), Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "colt" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "colt" & Trim(Str(ll)), Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "colw" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "colw" & Trim(Str(ll)), Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "cola" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "cola" & Trim(Str(ll)), Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "c" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "c" & Trim(Str(ll)), Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "cols" & Trim(Str(ll)) & "1", "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "cols" & Trim(Str(ll)) & "1", Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "cols" & Trim(Str(ll)) & "2", "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "cols" & Trim(Str(ll)) & "2", Left(act.Value, jj), pi)
                act.Value = Space(254)
                jj = GetPrivateProfileString(nf, "f" & Trim(Str(ll)), "", act.Value, 250, My.Application.Info.DirectoryPath & "\" & nomfic & ".ini")
                If jj > 0 Then jj = WritePrivateProfileString(nf, "f" & Trim(Str(ll)), Left(act.Value, jj), pi)
            Next ll
            majpointinidepuismodele = 0
        End If
    End Function


    '_____________________________________________________________________________________
    ' Fonction remplirliste
    ' Remplit la liste avec le contenu du recordset
    '_____________________________________________________________________________________


    Function remplirliste(ByRef colaffa As colaff, ByRef Ch As champaff, ByVal titre As String, ByRef versqui As ListView, ByRef rsa As DAO.Recordset) As Integer

        Dim ll, kk As Integer
        Dim lli As Object
        Dim act_liste As String
        Dim aff(0) As Object

        ' Hiding the list while it fills avoids a redraw for each added row.
        versqui.Visible = False ' plus fiable que lock et moins long
        Cursor.Current = Cursors.WaitCursor
        While Not rsa.EOF
            kk = kk + 1
            ReDim Preserve aff(kk)
            lli = versqui.Items.Add("")
            Dim act_liste2 As String
            act_liste = titre & "_liste"
            act_liste2 = tcecini
            ' The column count is read from the ini for every record, and a missing section is
            ' copied from the template here too.
            ll = GetPrivateProfileint(act_liste, "colnb", 0, act_liste2)
            If ll = 0 Then ' On controle si la section existe dans le fichier tcliste.ini
                majpointinidepuismodele(act_liste, act_liste2)
                ll = GetPrivateProfileint(act_liste, "colnb", 1, act_liste2)
            End If
            Dim gg As Integer
            For gg = 1 To ll
                Dim iCol As Integer
                iCol = champdelacolonne(colaffa, gg)
                If iCol > 0 AndAlso Ch.chnom(iCol) <> "" Then
                    If gg = 1 Then
                        ' numéroligne is not read from the recordset. It shows the running record
                        ' number, starting at 1.
                        If Ch.chnom(iCol) = "numéroligne" Then
                            lli.Text = VB6.Format(kk, "##0")
                        ElseIf rsa.Fields(Ch.chnom(iCol)).Type = 0 Then
                            lli.Text = VB6.Format(zerosinull(rsa.Fields(Ch.chnom(iCol))), Ch.chfmt(iCol))
                        ElseIf rsa.Fields(Ch.chnom(iCol)).Type = 8 Then
                            lli.Text = VB6.Format(rsa.Fields(Ch.chnom(iCol)).Value, Ch.chfmt(iCol))
                        Else
                            lli.Text = VB6.Format(videsinull(rsa.Fields(Ch.chnom(iCol))), Ch.chfmt(iCol))
                        End If
                    Else
                        ' The subitem is added before it is assigned so that SubItems(gg - 1)
                        ' exists for this row.
                        lli.subitems.add("")
                        If rsa.Fields(Ch.chnom(iCol)).Type = 0 Then
                            lli.SubItems(gg - 1).Text = VB6.Format(zerosinull(rsa.Fields(Ch.chnom(iCol))), Ch.chfmt(iCol))
                        ElseIf rsa.Fields(Ch.chnom(iCol)).Type = 8 Then
                            lli.SubItems(gg - 1).Text = VB6.Format(rsa.Fields(Ch.chnom(iCol)).Value, Ch.chfmt(iCol))
                        Else
                            lli.SubItems(gg - 1).text = VB6.Format(videsinull(rsa.Fields(Ch.chnom(iCol))), Ch.chfmt(iCol))
                        End If
                    End If
                ElseIf gg > 1 Then
                    lli.subitems.add("")
                End If
            Next gg
            rsa.MoveNext()
        End While
        versqui.Visible = True
        Cursor.Current = Cursors.Default
        ' Returns the number of records added, which is 0 for an empty recordset.
        remplirliste = kk
    End Function


    '_____________________________________________________________________________________
    ' Fonction inittri
    ' Initialise le tri suivant les données contenues dans colaff sur triencours
    ' Change éventuellement le sens du tri
    '_____________________________________________________________________________________


    Public Sub inittri(ByRef colh As Object, ByRef colaffa As colaff, ByRef triencoursa As Object, ByRef triencours2a As Object, ByRef descencoursa As Object)

        Dim ll As Short
        Dim tmptri As String

        ' The previous sort field is kept to detect a second click on the same column.
        tmptri = triencoursa
        For ll = 1 To colaffa.colno(0)
            ' Columns are matched by header text, so two columns with the same label resolve to
            ' the first one.
            If colh = colaffa.coltext(ll) Then
                triencoursa = colaffa.coltri1(ll)
                If colaffa.coltri2(ll) = "" Then
                    triencours2a = ""
                Else : triencours2a = ", " & colaffa.coltri2(ll)
                End If
                Exit For
            End If
        Next ll
        ' Clicking the same column again toggles between ascending and " desc". A new column
        ' always starts ascending. When no header matches, the field stays the same, so the
        ' direction toggles.
        If tmptri = triencoursa Then
            If descencoursa = "" Then
                descencoursa = " desc"
            Else : descencoursa = ""
            End If
        Else : descencoursa = ""
        End If
    End Sub


    '_____________________________________________________________________________________


    Function recherchecomp(ByRef rsa As DAO.Recordset, ByVal critere As String) As Integer

        Dim sqlstr As String
        sqlstr = ""
        ' Doubling single quotes keeps the criterion inside its SQL string literal.
        critere = Replace(critere, "'", "''")
        If triencours2comp = "" Then
            If triencourscomp = "" And descencourscomp = "" Then
                ' The trailing * is the Access LIKE wildcard, so each field matches values that
                ' start with the criterion.
                sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and (numcontrat like '" & critere & "*' or criteresecondaire like '" & critere & "*' or identsignataire like '" & critere & "*' or libellesignataire like '" & critere & "*' or libelleorganisme like '" & critere & "*')"
            Else : sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and (numcontrat like '" & critere & "*' or criteresecondaire like '" & critere & "*' or identsignataire like '" & critere & "*' or libellesignataire like '" & critere & "*' or libelleorganisme like '" & critere & "*') order by " & triencourscomp & descencourscomp
            End If
        Else
            If triencourscomp = "" And descencourscomp = "" Then
                sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and (numcontrat like '" & critere & "*' or criteresecondaire like '" & critere & "*' or identsignataire like '" & critere & "*' or libellesignataire like '" & critere & "*' or libelleorganisme like '" & critere & "*') order by " & triencours2comp
            Else : sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and (numcontrat like '" & critere & "*' or criteresecondaire like '" & critere & "*' or identsignataire like '" & critere & "*' or libellesignataire like '" & critere & "*' or libelleorganisme like '" & critere & "*') order by " & triencourscomp & descencourscomp & ", " & triencours2comp
            End If
        End If
        rsa = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rsa.EOF And rsa.EOF Then
            recherchecomp = 0
        Else
            ' A DAO dynaset counts only the records visited so far, so MoveLast is needed for a
            ' full RecordCount. MoveFirst then returns the caller to the first record.
            rsa.MoveLast()
            recherchecomp = rsa.RecordCount
            rsa.MoveFirst()
        End If
    End Function


End Module
