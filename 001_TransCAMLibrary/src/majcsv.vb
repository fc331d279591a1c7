' Imports semicolon-separated files of conventions and of convention groupings into the DAO tables
' mutuelles4 and mutregroup, in two phases. First importtablecomplementairesGIE or
' importtableregroupementGIE reads the file, decodes it and splits it into lines. It then fills
' the module array wrecord or wrecordc from index 1 and drops lines whose category or specialty
' does not fit the practitioner, or that would delete a row that does not exist. Then
' traiteMAJconventionsGIE or traitemajregroupementsGIE walks the user's selection, whose numLigne
' values index those arrays, and adds, edits or deletes at most one table row per selected line.
' The import and the update share the arrays, nblignesw and the public counters, so the matching
' import must run before its update.
Imports TransCAM_Library.interface_entree_generale_librairie
Imports System.IO
Imports System.Windows.Forms
Imports DAO
Imports Microsoft.VisualBasic.Compatibility.VB6
Public Module majcsv
    ''' <summary>
    ''' Convention lines from the last importtablecomplementairesGIE run, indexed 1 to nblignesw;
    ''' element 0 is never filled, and a slot above nblignesw may still hold a line that was
    ''' rejected.
    ''' </summary>
    Public wrecord() As frecord
    ''' <summary>
    ''' Grouping lines from importtableregroupementGIE, indexed the same way as wrecord.
    ''' </summary>
    Public wrecordc() As frecordc
    ''' <summary>
    ''' Index of the last kept line in wrecord or wrecordc during an import; a rejected line is
    ''' taken back by decrementing it, so the next line reuses that slot.
    ''' </summary>
    Public nblignesw As Integer
    ''' <summary>
    ''' Totals of the update passes: lines looked up (nblignes), then rows added (a), deleted (s),
    ''' modified (m) and lines ignored (i). Only nblignes is set to 0 in this module, by each
    ''' import; the others are only incremented.
    ''' </summary>
    Public nblignes As Integer
    Public nblignesa As Integer
    Public nbligness As Integer
    Public nblignesm As Integer
    Public nblignesi As Integer
    ''' <summary>
    ''' Shared SQL text, overwritten by each update sub before it opens a recordset.
    ''' </summary>
    Public sqlstr As String
    ''' <summary>
    ''' Answer to the last yes/no prompt, compared with vbYes.
    ''' </summary>
    Public rep As Integer

    ''' <summary>
    ''' Reads a conventions file into wrecord and returns True, or False when no file is chosen or
    ''' the path does not exist. When wfichier is empty, a dialog asks for a file and the chosen
    ''' path is written back through the ByRef argument. At the end, the number of dropped lines is
    ''' shown, counting header and empty lines.
    ''' </summary>
    Function importtablecomplementairesGIE(ByRef dlgCommonDialog As OpenFileDialog, ByRef bdd As Database, ByRef wfichier As String) As Boolean
        Dim m As String
        Dim j As Integer
        Dim k As Integer
        Dim valide As Boolean
        Dim nblignesignorees As Integer
        Dim specialiteprat As String = RecupererSpecialitePratEC()
        Dim categprat As String = RecupererCategoriePratEC()

        nblignes = 0
        ' From here on, any runtime error is passed over and execution goes on at the next
        ' statement, so the function does not stop on a bad line or file.
        On Error Resume Next

        'traitement de l'ouverture du fichier
        'traitement fichier non télécharge
        If wfichier = "" Then
            With dlgCommonDialog
                .FileName = "c*.*"
                .Filter = "Fichiers csv|*.csv|Fichiers InterAmc|*.*"
                If .ShowDialog() <> DialogResult.OK Then Return False
                wfichier = .FileName
            End With
            If Err.Number = 32755 Then
                Return False
            End If
            If Len(dlgCommonDialog.FileName) = 0 Then
                Return False
            End If
            If Dir(dlgCommonDialog.FileName) = "" Then
                Return False
            End If
            wfichier = dlgCommonDialog.FileName
        End If
        If Dir(wfichier) = "" Then
            Return False
        End If
        ' The whole file is read into memory and the stream is closed before decoding.
        Dim fs As FileStream = File.Open(wfichier, FileMode.Open)
        If fs Is Nothing Then
            Return False
        End If
        Dim bytes As Byte() = StreamUtil.getBytesFromStream(fs)
        fs.Close()
        Dim chaineImportee As String
        ' A leading 239 187 191 is the UTF-8 byte order mark; it is skipped. Without it the bytes
        ' are read as Windows-1252, the ANSI code page of these files.
        If bytes(0) = 239 And bytes(1) = 187 And bytes(2) = 191 Then
            chaineImportee = System.Text.Encoding.UTF8.GetString(bytes, 3, bytes.Count - 3)
        Else
            chaineImportee = System.Text.Encoding.GetEncoding(1252).GetString(bytes)
        End If
        ' A file ending in a line feed yields a final empty element, counted below as an ignored
        ' line.
        Dim lines As String() = chaineImportee.Split(vbLf)
        ' Resets the array to the unused element 0 only, so kept lines start at index 1.
        ReDim wrecord(0)
        nblignesw = 0
        Cursor.Current = Cursors.WaitCursor
        Dim L As String
        Dim nb As Integer
        Dim n As Integer
        Dim bonneligne As Boolean = True
        ' form stays 0 until the prompt below is answered, then holds 1 for yes and 2 for no.
        Dim form As Integer
        n = 0
        nblignesignorees = 0
        Dim ligneprise As Boolean
        Do
            bonneligne = True
            ligneprise = False
            ' lines(n) is read before n moves on, so the loop stops right after the last element.
            L = lines(n)
            If L.Length > 0 Then
                ' Splitting on line feed alone leaves the carriage return of CRLF endings; it is
                ' removed here.
                If L(L.Length - 1) = Chr(13) Then
                    L = L.Remove(L.Length - 1, 1)
                End If
            End If
            n += 1
            If Len(L) > 0 Then

                ' A data line whose first character, past an opening quote, is a digit, or is not
                ' one of I, C, M or S, is taken to lack the leading action columns. The user is
                ' asked once per import; the answer in form is reused for every later such line.
                Dim c1 As String = Left(L, 1)
                ' A leading quote is skipped so that a quoted first field is tested on its real
                ' first character.
                If c1 = Chr(34) Then c1 = Mid(L, 2, 1)
                If Left(L, 4) <> Chr(34) & "cod" And ([IsNumeric](c1) Or (c1 <> "I" And c1 <> "C" And c1 <> "M" And c1 <> "S")) Then
                    If form = 0 Then
                        rep = MsgBox("La table des conventions semble une base d'agrément ... est-ce le cas ?", MsgBoxStyle.YesNo)
                        If rep = vbYes Then
                            form = 1
                            ' Action C and four empty columns are prepended, so the line's own
                            ' first field lands in column 6, the signatory identifier.
                            L = "C;;;;;" + L
                        Else
                            form = 2
                        End If
                    ElseIf form = 1 Then
                        L = "C;;;;;" + L
                    End If
                End If


                ' A line starting with a quoted cod is the header row; it is counted as ignored
                ' and not stored.
                If Left(L, 4) = Chr(34) & "cod" Then
                    bonneligne = False
                Else
                    ' The array grows by one slot for each non-header line before its columns are
                    ' checked; a rejected line gives the slot back further down.
                    nblignesw = nblignesw + 1
                    ReDim Preserve wrecord(nblignesw)
                    ligneprise = True
                    nb = 0
                    k = 1
                    'colonne 1 ACTION
                    wrecord(nblignesw).wmutnumcorresp = ""
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).waction = enlevequotes(Mid(L, k, nb - k))
                        If nblignes = 0 Then
                            If wrecord(nblignesw).waction = "" Then
                            End If
                        End If
                        k = nb + 1
                    End If
                    'colonne 2 CATEGORIE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wcategories = enlevequotes(Mid(L, k, nb - k))
                        If wrecord(nblignesw).wcategories <> "" Then
                            ' The category test is a substring search over the whole column, so
                            ' categprat may appear anywhere in it; an empty column accepts every
                            ' category.
                            If InStr(1, wrecord(nblignesw).wcategories, categprat) = 0 Then
                                bonneligne = False
                            End If
                        End If
                        k = nb + 1
                    End If
                    'colonne 3 SPECIALITE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wspecialites = enlevequotes(Mid(L, k, nb - k))
                        If wrecord(nblignesw).wspecialites <> "" Then
                            ' A specialty column that contains the practitioner's specialty is
                            ' replaced by that single value, so the stored line names only it.
                            If InStr(wrecord(nblignesw).wspecialites, specialiteprat) = 0 Then
                                bonneligne = False
                            Else
                                wrecord(nblignesw).wspecialites = specialiteprat
                            End If
                        End If
                        k = nb + 1
                    End If
                    'colonne 4 REFERENCE CONVENTION
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wreferenceconvention = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 5 MESSAGE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wmessage = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 6 IDENTIFIAN SIGNATAIRE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).widentsignataire = enlevequotes(Mid(L, k, nb - k))
                        'cas particulier des identsignataire incomplet
                        If wrecord(nblignesw).widentsignataire = "50510000" Then
                            wrecord(nblignesw).widentsignataire = "050510000"
                        End If
                        k = nb + 1
                    Else
                        ' This is the only column whose semicolon is required: a line ending
                        ' before it is rejected.
                        bonneligne = False
                    End If
                    'colonne 7 LIBELLE SIGNATAIRE 
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wlibellesignataire = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 8 CONVENTION GROUPEE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wconventiongroupee = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 9 TYPE CONVENTION
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wtypeconvention = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 10 CRITERE SECONDAIRE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        ' For RO conventions the secondary criterion is left-padded with zeros to
                        ' 9 characters, so 12345 becomes 000012345.
                        If wrecord(nblignesw).wtypeconvention = "RO" Then
                            wrecord(nblignesw).wcriteresecondaire = padazerogauche(enlevequotes(Mid(L, k, nb - k)), 9)
                        Else
                            wrecord(nblignesw).wcriteresecondaire = enlevequotes(Mid(L, k, nb - k))
                        End If
                        k = nb + 1
                    End If
                    'colonne 11 TYPE ACCORD
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wtypeaccord = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 12 NUM DE CONTRAT
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wnumcontrat = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 13 LIBELLE ORGANISME
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wlibelleorganisme = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 14 DESACTIVATION STS
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wdesactivationsts = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 15 AIGUILLAGE STS
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).waiguillageSTS = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 16 ATTESTATIONS PAPIER
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wattestationpapier = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 17 DRE ANNUL
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wDREannul = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 18 DRE MODIF
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wDREmodif = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 19 OPER
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).woper = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If

                    'colonne 20 ROUTAGE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).wroutage = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If

                    'colonne 21 HOTE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecord(nblignesw).whote = enlevequotes(Mid(L, k, nb - k))
                        ' A numeric host is formatted to three digits, so 7 becomes 007; other
                        ' text is kept as read.
                        If [IsNumeric](wrecord(nblignesw).whote) Then
                            wrecord(nblignesw).whote = Support.Format(wrecord(nblignesw).whote, "000")
                        End If
                        k = nb + 1
                    End If

                    'colonne 22 DOMAINE
                    nb = InStr(k, L, ";")
                    ' The last column needs no closing semicolon; without one, the field runs to
                    ' the end of the line.
                    If nb = 0 Then
                        nb = Len(L) + 1
                    End If
                    If nb > 0 Then
                        wrecord(nblignesw).wdomaine = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If

                End If
            Else
                bonneligne = False
            End If
            ' A delete line (action S) is kept only when CSVconventionExiste finds a row it could
            ' remove.
            If nblignesw >= 0 Then
                If wrecord(nblignesw).waction = "S" Then
                    If Not CSVconventionExiste(nblignesw) Then
                        bonneligne = False
                    End If
                End If
            End If
            ' A rejected line that took a slot gives it back; every rejected line is counted,
            ' header and empty ones included.
            If Not bonneligne Then
                If ligneprise Then
                    nblignesw = nblignesw - 1
                End If
                nblignesignorees += 1
            End If
        Loop Until n = lines.Count
        FileClose(1)
        Cursor.Current = Cursors.Default
        ' Dropped lines are only reported; the function still returns True.
        If nblignesignorees > 0 Then
            MsgBox("Importation des tables complémentaires GIE" & vbNewLine &
             nblignesignorees & " enregistrements ne seront pas importés")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Applies each selected convention line to mutuelles4. A line with no matching row is added
    ''' unless its action is S, in which case it is counted as ignored. A matching row is
    ''' overwritten, or deleted for action S. The match uses signatory and specialty plus exact
    ''' values of grouped convention, type, secondary criterion, agreement type and contract number,
    ''' so empty fields match only empty text (or null, for the contract). Each selected line adds
    ''' one to nblignes and one to nblignesa, nblignesm, nbligness or nblignesi.
    ''' </summary>
    Sub traiteMAJconventionsGIE(listSelectionnes As List(Of ligneSelectionnesCSV))
        Dim rs As Recordset = Nothing
        Dim i As Integer
        i = 0
        'recherche des infos identsignataire, conventiongroupeee, typeconvention, criteresecondaire, numerocontrat en cas de spec
        'pour amc149 on considère les conventions avec code spe null ou missing, s'il y en a !!!!
        Dim c As Integer
        ' Without a card, an empty table is first seeded with default rows through majmutuelle.
        ' Any specialty stored as 0 is then set to null, the value the no-card lookups filter on.
        If Not cpspresente Then
            sqlstr = "select * from mutuelles4"
            rs = bdd.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
            If rs.EOF And rs.BOF Then
                majmutuelle(bdd, "mutuelles4", "88888888", "D", "    ", 89, "")
                majmutuelle(bdd, "mutuelles4", "88888888", "M", "    ", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "    ", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "M", "    ", 89, "")


                majmutuelle(bdd, "mutuelles4", "       R", "M", "    ", 89, "")
                majmutuelle(bdd, "mutuelles4", "       M", "M", "    ", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDA", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDC", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDO", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FDR", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FPC", 89, "")
                majmutuelle(bdd, "mutuelles4", "99999997", "D", "FPO", 89, "")
                majmutuelle(bdd, "mutuelles4", "M", "M", "", 0, "")
                majmutuelle(bdd, "mutuelles4", "M", "D", "", 0, "")
                majmutuelle(bdd, "mutuelles4", "R", "M", "", 0, "")
                majmutuelle(bdd, "mutuelles4", "R", "D", "", 0, "")
                majmutuelle(bdd, "mutuelles4", "75500017", "M", "", 0, "")
                majmutuelle(bdd, "mutuelles4", "75500017", "D", "", 0, "")

                bdd.Execute("update mutuelles4 set specialite=null where specialite=0")
            End If
            rs.Close()
            rs = Nothing
        End If
        ' The body runs before the test, so the list must hold at least one entry; i counts from 1
        ' and entry i - 1 is read.
        Do
            i += 1
            If listSelectionnes(i - 1).estSelectionnee = True Then
                c = listSelectionnes(i - 1).numLigne
                sqlstr = RequeteConventionsDuSignataire(c)

                sqlstr = sqlstr & " and " &
                "conventiongroupee='" & Replace(wrecord(c).wconventiongroupee, "'", "''") & "'"

                sqlstr = sqlstr & " and " &
                "typeconvention='" & Replace(Trim(wrecord(c).wtypeconvention), "'", "''") & "'"

                sqlstr = sqlstr & " and " &
                    "criteresecondaire='" & Replace(wrecord(c).wcriteresecondaire, "'", "''") & "'"

                sqlstr = sqlstr & " and " &
                "typeaccord='" & Replace(wrecord(c).wtypeaccord, "'", "''") & "'"

                'j'ai mis and numcontrat="" && And IsNull(((mutuelles4.numcontrat)))
                If wrecord(c).wnumcontrat <> "" Then
                    sqlstr = sqlstr & " and " &
                            "Numcontrat='" & Replace(wrecord(c).wnumcontrat, "'", "''") & "'"
                Else
                    ' An empty contract number matches rows whose contract is empty text or null.
                    sqlstr = sqlstr & " and (Numcontrat='' or numcontrat is null)"
                End If

                ' The recordset of the previous selected line is closed before the next one is
                ' opened.
                If rs IsNot Nothing Then
                    rs.Close()
                    rs = Nothing
                End If
                rs = bdd.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
                ' EOF and BOF both true means the query found no row.
                If rs.EOF And rs.BOF Then
                    If wrecord(c).waction <> "S" Then
                        'ajout AMC 59
                        rs.AddNew()
                        rs.Fields("identsignataire").Value = wrecord(c).widentsignataire
                        ' Signatory labels longer than 30 characters are cut to their first 30.
                        If Len(wrecord(c).wlibellesignataire) < 31 Then
                            rs.Fields("libellesignataire").Value = wrecord(c).wlibellesignataire
                        Else
                            rs.Fields("libellesignataire").Value = Mid(wrecord(c).wlibellesignataire, 1, 30)
                        End If
                        rs.Fields("conventiongroupee").Value = wrecord(c).wconventiongroupee
                        rs.Fields("typeconvention").Value = Trim(wrecord(c).wtypeconvention)
                        rs.Fields("criteresecondaire").Value = wrecord(c).wcriteresecondaire
                        rs.Fields("typeaccord").Value = wrecord(c).wtypeaccord
                        rs.Fields("numcontrat").Value = wrecord(c).wnumcontrat
                        rs.Fields("libelleorganisme").Value = wrecord(c).wlibelleorganisme
                        ' A deactivation flag of 1 or O stores activationsts N; any other value,
                        ' empty included, stores O.
                        If wrecord(c).wdesactivationsts = "1" Or wrecord(c).wdesactivationsts = "O" Then
                            rs.Fields("activationsts").Value = "N"
                        Else
                            rs.Fields("activationsts").Value = "O"
                        End If
                        ' The routing flag is written only when it is exactly one character;
                        ' otherwise the column is not set.
                        If Len(wrecord(c).waiguillageSTS) = 1 Then
                            rs.Fields("aiguillageSTS").Value = wrecord(c).waiguillageSTS
                        End If
                        ' Only the value 1 stores 1; everything else stores 0.
                        If wrecord(c).wattestationpapier <> "1" Then
                            rs.Fields("attestationpapier").Value = "0"
                        Else
                            rs.Fields("attestationpapier").Value = "1"
                        End If

                        rs.Fields("dreannul").Value = wrecord(c).wDREannul
                        rs.Fields("dremodif").Value = wrecord(c).wDREmodif

                        rs.Fields("Routage").Value = wrecord(c).wroutage
                        rs.Fields("hote").Value = wrecord(c).whote
                        rs.Fields("domaine").Value = wrecord(c).wdomaine
                        rs.Fields("mutnumcorresp").Value = wrecord(c).wmutnumcorresp
                        rs.Fields("oper").Value = wrecord(c).woper
                        ' With a card, the specialty is field 13 of the current card record, the
                        ' same value the lookup filtered on; without a card it is null.
                        If cpspresente <> False Then
                            rs.Fields("specialite").Value = situcps(situec).Fields(13) '06/02/17 pour ajouter des spécialités
                        Else
                            rs.Fields("specialite").Value = DBNull.Value

                        End If
                        ' New rows always get contract type 0.
                        rs.Fields("typecontrat").Value = 0

                        rs.Update()
                        nblignesa += 1

                    Else
                        nblignesi += 1
                    End If
                    nblignes += 1
                Else
                    ' Only the first matching row of the dynaset is edited or deleted.
                    If wrecord(c).waction <> "S" Then
                        rs.Edit()
                        rs.Fields("identsignataire").Value = wrecord(c).widentsignataire
                        If Len(wrecord(c).wlibellesignataire) < 31 Then
                            rs.Fields("libellesignataire").Value = wrecord(c).wlibellesignataire
                        Else
                            rs.Fields("libellesignataire").Value = Mid(wrecord(c).wlibellesignataire, 1, 30)
                        End If
                        rs.Fields("conventiongroupee").Value = wrecord(c).wconventiongroupee
                        rs.Fields("typeconvention").Value = Trim(wrecord(c).wtypeconvention)
                        rs.Fields("criteresecondaire").Value = wrecord(c).wcriteresecondaire
                        rs.Fields("typeaccord").Value = wrecord(c).wtypeaccord
                        rs.Fields("numcontrat").Value = wrecord(c).wnumcontrat
                        rs.Fields("libelleorganisme").Value = wrecord(c).wlibelleorganisme
                        If wrecord(c).wdesactivationsts = "1" Or wrecord(c).wdesactivationsts = "O" Then
                            rs.Fields("activationsts").Value = "N"
                        Else
                            rs.Fields("activationsts").Value = "O"
                        End If
                        If Len(wrecord(c).waiguillageSTS) = 1 Then
                            rs.Fields("aiguillageSTS").Value = wrecord(c).waiguillageSTS
                        End If
                        If wrecord(c).wattestationpapier <> "1" Then
                            rs.Fields("attestationpapier").Value = "0"
                        Else
                            rs.Fields("attestationpapier").Value = "1"
                        End If

                        rs.Fields("dreannul").Value = wrecord(c).wDREannul
                        rs.Fields("dremodif").Value = wrecord(c).wDREmodif
                        rs.Fields("Routage").Value = wrecord(c).wroutage
                        rs.Fields("hote").Value = wrecord(c).whote
                        rs.Fields("domaine").Value = wrecord(c).wdomaine

                        rs.Fields("mutnumcorresp").Value = wrecord(c).wmutnumcorresp
                        rs.Fields("oper").Value = wrecord(c).woper
                        ' The contract type is set to 0 only when the stored value is not numeric,
                        ' so an existing numeric type is kept.
                        If Not [IsNumeric](videsinull(rs.Fields("typecontrat"))) Then '06/02/2017 pour ajiter des spécialités
                            rs.Fields("typecontrat").Value = 0

                        End If

                        rs.Update()
                        nblignesm += 1
                    ElseIf wrecord(c).waction = "S" Then
                        nbligness += 1
                        rs.Delete()
                    Else
                        nblignesi += 1
                    End If
                    nblignes += 1
                End If
            End If
        Loop Until i >= listSelectionnes.Count
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads a grouping file into wrecordc the same way importtablecomplementairesGIE reads
    ''' conventions, and returns False when no file is chosen or it does not exist. Here the
    ''' category and specialty columns are comma-separated lists, and one item must equal the
    ''' practitioner's value exactly. Dropped lines are neither counted nor reported.
    ''' </summary>
    Function importtableregroupementGIE(ByRef dlgCommonDialog As OpenFileDialog, ByRef bdd As Database, ByRef wfichier As String) As Boolean
        Dim m As String
        Dim j As Integer
        Dim k As Integer
        Dim i As Integer
        Dim valide As Boolean
        nblignes = 0
        Dim specialiteprat As String = RecupererSpecialitePratEC()
        Dim categprat As String = RecupererCategoriePratEC()

        On Error Resume Next

        'traitement de l'ouverture du fichier
        'traitement fichier non télécharge
        If wfichier = "" Then
            With dlgCommonDialog
                .FileName = "reg*.*"
                .Filter = "Fichiers csv|*.csv|Fichiers InterAmc|*.*"
                If .ShowDialog() <> DialogResult.OK Then Return False
                wfichier = .FileName
            End With
            If Err.Number = 32755 Then
                Return False
            End If
            If Len(dlgCommonDialog.FileName) = 0 Then
                Return False
            End If
            If Dir(dlgCommonDialog.FileName) = "" Then
                Return False
            End If
            wfichier = dlgCommonDialog.FileName
        End If
        If Dir(wfichier) = "" Then
            Return False
        End If
        Dim fs As FileStream = File.Open(wfichier, FileMode.Open)
        Dim bytes As Byte() = StreamUtil.getBytesFromStream(fs)
        fs.Close()
        Dim chaineImportee As String
        If bytes(0) = 239 And bytes(1) = 187 And bytes(2) = 191 Then
            chaineImportee = System.Text.Encoding.UTF8.GetString(bytes, 3, bytes.Count - 3)
        Else
            chaineImportee = System.Text.Encoding.GetEncoding(1252).GetString(bytes)
        End If
        Dim lines As String() = chaineImportee.Split(vbLf)
        ReDim wrecordc(0)
        nblignesw = 0
        Cursor.Current = Cursors.WaitCursor
        Dim L As String
        Dim nb As Integer
        Dim n As Integer
        Dim bonneligne As Boolean = True
        Dim form As Integer
        Dim w As Integer
        Dim trouve As Boolean
        Dim v As Integer
        Dim ligneprisec As Boolean
        n = 0
        Do
            bonneligne = True
            ligneprisec = False
            L = lines(n)
            If L.Length > 0 Then
                If L(L.Length - 1) = Chr(13) Then
                    L = L.Remove(L.Length - 1, 1)
                End If
            End If
            If Len(L) > 0 Then
                ' Only a line whose very first character is a digit triggers the prompt; a quoted
                ' line does not.
                If [IsNumeric](Left(L, 1)) Then
                    If form = 0 Then
                        rep = MsgBox("La table des regroupements semble une base d'agrément ... est-ce le cas ?", MsgBoxStyle.YesNo)
                        If rep = vbYes Then
                            form = 1
                            ' Action C and two empty columns are prepended, so the line's first
                            ' field becomes column 4, the AMC.
                            L = "C;;;" + L
                        Else
                            form = 2
                        End If
                    ElseIf form = 1 Then
                        L = "C;;;" + L
                    End If
                End If
                ' The quoted cod header row is skipped and not stored.
                If Left(L, 4) = Chr(34) & "cod" Then
                    bonneligne = False
                Else
                    nblignesw = nblignesw + 1
                    ReDim Preserve wrecordc(nblignesw)
                    ligneprisec = True
                    nb = 0
                    k = 1
                    'colonne 1 ACTION
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).waction = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 2 CATEGORIE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wcategories = enlevequotes(Mid(L, k, nb - k))

                        ' The column is walked item by item between commas, and trouve is set when
                        ' one item equals categprat. Example with A,B,C and categprat B: w=1 finds
                        ' the comma at 2 and tests A, w=3 finds 4 and tests B (a match), w=5 finds
                        ' none and tests the rest, C, which ends the loop.
                        If wrecordc(nblignesw).wcategories <> "" Then
                            v = 0
                            trouve = False
                            w = 1
                            Do
                                v = InStr(w, wrecordc(nblignesw).wcategories, ",")
                                If v = 0 Then
                                    If Mid(wrecordc(nblignesw).wcategories, w, Len(wrecordc(nblignesw).wcategories) - w + 1) = categprat Then
                                        trouve = True
                                    End If
                                Else
                                    If Mid(wrecordc(nblignesw).wcategories, w, v - w) = categprat Then
                                        trouve = True
                                    End If
                                    w = v + 1
                                End If

                            Loop Until v = 0
                            If trouve = False Then
                                bonneligne = False
                            End If

                        End If
                        k = nb + 1
                    End If
                    'colonne 3 SPECIALITE
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wspecialites = enlevequotes(Mid(L, k, nb - k))
                        ' Specialties are matched the same way, but unlike in the conventions
                        ' import the column keeps its full list.
                        If wrecordc(nblignesw).wspecialites <> "" Then
                            w = 1
                            v = 0
                            trouve = False
                            Do
                                v = InStr(w, wrecordc(nblignesw).wspecialites, ",")
                                If v = 0 Then
                                    If Mid(wrecordc(nblignesw).wspecialites, w, Len(wrecordc(nblignesw).wspecialites) - w + 1) = specialiteprat Then
                                        trouve = True
                                    End If
                                Else
                                    If Mid(wrecordc(nblignesw).wspecialites, w, v - w) = specialiteprat Then
                                        trouve = True
                                    End If
                                    w = v + 1
                                End If
                            Loop Until v = 0
                            If trouve = False Then
                                bonneligne = False
                            End If
                        End If

                        k = nb + 1
                    End If
                    'colonne 4 AMC
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wAMC = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 5 libelle OC
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wlibelleOC = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 6 type conv
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wtypconv = Trim(enlevequotes(Mid(L, k, nb - k)))

                        k = nb + 1
                    End If
                    'colonne 7 libelle type
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).wlibelletyp = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 8 CRITSEC
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        ' As for conventions, RO secondary criteria are padded with zeros to 9
                        ' characters.
                        If wrecordc(nblignesw).wtypconv = "RO" Then
                            wrecordc(nblignesw).wcritsec = padazerogauche(enlevequotes(Mid(L, k, nb - k)), 9)
                        Else
                            wrecordc(nblignesw).wcritsec = enlevequotes(Mid(L, k, nb - k))
                        End If
                        k = nb + 1
                    End If
                    'colonne 9 organisme signataire
                    nb = InStr(k, L, ";")
                    If nb > 0 Then
                        wrecordc(nblignesw).worgsignataire = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                    'colonne 10 libellé oS
                    nb = InStr(k, L, ";")
                    ' The last column runs to the end of the line when it has no closing
                    ' semicolon.
                    If nb = 0 Then
                        nb = Len(L) + 1
                    End If
                    If nb > 0 Then
                        wrecordc(nblignesw).wlibelleOS = enlevequotes(Mid(L, k, nb - k))
                        k = nb + 1
                    End If
                End If
            Else
                bonneligne = False
            End If
            ' A delete line is kept only when CSVregroupementExiste finds a row with its AMC and
            ' secondary criterion.
            If nblignesw >= 0 Then
                If wrecordc(nblignesw).waction = "S" Then
                    If Not CSVregroupementExiste(nblignesw) Then
                        bonneligne = False
                    End If
                End If
            End If
            ' A rejected stored line frees its slot; n advances only after the test, so each
            ' element of lines is read once.
            If Not bonneligne And ligneprisec Then
                nblignesw = nblignesw - 1
            End If
            n += 1
        Loop Until n = lines.Count
        FileClose(1)
        Cursor.Current = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' Applies the selected grouping lines to mutregroup, keyed on AMC, secondary criterion and
    ''' signatory organisation. The key is rebuilt before the loop, so at most one row can match a
    ''' lookup. Selected lines with no row are added unless their action is S, matches are
    ''' overwritten or deleted for S, and unselected lines are counted as ignored, unlike in
    ''' traiteMAJconventionsGIE.
    ''' </summary>
    Sub traitemajregroupementsGIE(listSelectionnes As List(Of ligneSelectionnesCSV))
        Dim rs As Recordset
        sqlstr = "select * from mutregroup"
        rs = bdd.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
        ' Every null critsec becomes empty text, so that the lookups below, which compare critsec
        ' with text, find those rows, and so the column can join the primary key, which may not
        ' hold nulls.
        If Not (rs.EOF And rs.BOF) Then
            While Not rs.EOF
                If IsDBNull(rs.Fields("critsec").Value) Then
                    rs.Edit()
                    rs.Fields("critsec").Value = ""
                    rs.Update()
                End If
                rs.MoveNext()
            End While
        End If
        rs.Close()
        rs = Nothing

        ' Dropping the key fails when no constraint named primarykey exists; that error is ignored
        ' so the key can be added afresh.
        Try
            sqlstr = "alter table mutregroup DROP CONSTRAINT primarykey"
            bdd.Execute(sqlstr)
        Catch ex As Exception
        End Try
        ' This runs outside the Try, so a failure, for example rows already sharing the three
        ' values, is raised to the caller.
        sqlstr = "alter table mutregroup ADD CONSTRAINT primarykey PRIMARY KEY (AMC, critsec, orgsignataire)"
        bdd.Execute(sqlstr)
        Dim i As Integer
        Dim k As Integer
        i = 0
        ' As in the conventions update, the list must hold at least one entry, because entry 0 is
        ' read before the test.
        Do
            i += 1
            If listSelectionnes(i - 1).estSelectionnee Then
                k = listSelectionnes(i - 1).numLigne
                If UCase(wrecordc(k).wlibelleOC) <> "VERSION DE LA TABLE" Then
                End If
                sqlstr = "select * from mutregroup where " &
                 "AMC='" & Replace(wrecordc(k).wAMC, "'", "''") & "'" &
                 " and critsec='" & Replace(wrecordc(k).wcritsec, "'", "''") & "'" &
                 " and orgsignataire='" & Replace(wrecordc(k).worgsignataire, "'", "''") & "'"
                rs = bdd.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then
                    If wrecordc(k).waction <> "S" Then
                        ' A line whose three key fields are all empty is not added and counts as
                        ' ignored.
                        If wrecordc(k).wAMC = "" And
                            wrecordc(k).wcritsec = "" And
                            wrecordc(k).worgsignataire = "" Then
                            nblignesi = nblignesi + 1
                        Else
                            rs.AddNew()
                            rs.Fields("AMC").Value = wrecordc(k).wAMC
                            ' Organisation and type labels over 30 characters are cut to their
                            ' first 30.
                            If Len(wrecordc(k).wlibelleOC) <= 30 Then
                                rs.Fields("libelleOC").Value = wrecordc(k).wlibelleOC
                            Else
                                rs.Fields("libelleOC").Value = Left(wrecordc(k).wlibelleOC, 30)
                            End If
                            rs.Fields("typconv").Value = Trim(wrecordc(k).wtypconv)
                            If Len(wrecordc(k).wlibelletyp) <= 30 Then
                                rs.Fields("Libelletyp").Value = wrecordc(k).wlibelletyp
                            Else
                                rs.Fields("Libelletyp").Value = Left(wrecordc(k).wlibelletyp, 30)
                            End If
                            rs.Fields("critsec").Value = wrecordc(k).wcritsec
                            rs.Fields("orgsignataire").Value = wrecordc(k).worgsignataire
                            rs.Fields("libelleOS").Value = wrecordc(k).wlibelleOS
                            rs.Update()
                            nblignesa += 1
                        End If
                    Else
                        nblignesi = nblignesi + 1
                    End If
                    nblignes += 1
                Else
                    ' A found row is deleted for action S; otherwise it is overwritten with the
                    ' line's values, key columns included.
                    If wrecordc(k).waction = "S" Then
                        rs.Delete()
                        nbligness += 1
                    Else
                        rs.Edit()

                        rs.Fields("AMC").Value = wrecordc(k).wAMC
                        If Len(wrecordc(k).wlibelleOC) <= 30 Then
                            rs.Fields("libelleOC").Value = wrecordc(k).wlibelleOC
                        Else
                            rs.Fields("libelleOC").Value = Left(wrecordc(k).wlibelleOC, 30)
                        End If
                        rs.Fields("typconv").Value = Trim(wrecordc(k).wtypconv)
                        If Len(wrecordc(k).wlibelletyp) <= 30 Then
                            rs.Fields("Libelletyp").Value = wrecordc(k).wlibelletyp
                        Else
                            rs.Fields("Libelletyp").Value = Left(wrecordc(k).wlibelletyp, 30)
                        End If
                        rs.Fields("critsec").Value = wrecordc(k).wcritsec
                        rs.Fields("orgsignataire").Value = wrecordc(k).worgsignataire
                        rs.Fields("libelleOS").Value = wrecordc(k).wlibelleOS
                        rs.Update()
                        nblignesm += 1
                    End If
                End If
                ' Each selected line opens and closes its own recordset.
                rs.Close()
                rs = Nothing
            Else
                ' Unselected lines are counted as ignored.
                nblignesi = nblignesi + 1
            End If
        Loop Until i = listSelectionnes.Count
    End Sub

    ''' <summary>
    ''' The start of a mutuelles4 lookup for a convention line: the card's specialty (field 13), or
    ''' a null specialty when no card is present, and the line's signatory.
    ''' </summary>
    Private Function RequeteConventionsDuSignataire(ByVal ligne As Integer) As String
        ' The card's specialty is joined into the SQL without quotes, as a literal value, while
        ' the signatory is quoted with its single quotes doubled.
        If cpspresente <> False Then
            Return "select * from mutuelles4 where " &
                "specialite=" & situcps(situec).Fields(13) &
                " and identsignataire='" & Replace(wrecord(ligne).widentsignataire, "'", "''") & "'"
        End If
        Return "select * from mutuelles4 where " &
            "specialite is null and identsignataire='" & Replace(wrecord(ligne).widentsignataire, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Tells whether mutuelles4 already holds a convention for this line. It filters on the card's
    ''' specialty, or on a null specialty when no card is present; every other criterion applies
    ''' only when its field is non-empty, so empty fields widen the match.
    ''' </summary>
    Private Function CSVconventionExiste(ByRef ligne As Integer) As Boolean
        Dim rsc As Recordset


        Dim sqlcumul As String

        ' The query starts from the signatory and specialty filter shared with
        ' traiteMAJconventionsGIE.
        sqlcumul = RequeteConventionsDuSignataire(ligne)

        If wrecord(ligne).wconventiongroupee <> "" Then
            sqlcumul = sqlcumul & " and " &
                "conventiongroupee='" & Replace(wrecord(ligne).wconventiongroupee, "'", "''") & "'"
        End If
        If Trim(wrecord(ligne).wtypeconvention) <> "" Then
            sqlcumul = sqlcumul & " and " &
            "typeconvention='" & Replace(Trim(wrecord(ligne).wtypeconvention), "'", "''") & "'"
        End If
        If wrecord(ligne).wcriteresecondaire <> "" Then
            sqlcumul = sqlcumul & " and " &
            "criteresecondaire='" & Replace(wrecord(ligne).wcriteresecondaire, "'", "''") & "'"
        End If
        If wrecord(ligne).wtypeaccord <> "" Then
            sqlcumul = sqlcumul & " and " &
            "typeaccord='" & Replace(wrecord(ligne).wtypeaccord, "'", "''") & "'"
        End If

        ' An empty contract number adds no filter here, whereas traiteMAJconventionsGIE requires
        ' the contract to be empty or null.
        If wrecord(ligne).wnumcontrat <> "" Then
            sqlcumul = sqlcumul & " and " &
                    "Numcontrat='" & Replace(wrecord(ligne).wnumcontrat, "'", "''") & "'"
        End If


        ' Existence is judged by whether the dynaset has any row; the recordset is closed before
        ' returning.
        rsc = bdd.OpenRecordset(sqlcumul, dao.RecordsetTypeEnum.dbOpenDynaset)
        If rsc.EOF And rsc.BOF Then
            CSVconventionExiste = False
        Else
            CSVconventionExiste = True
        End If
        rsc.Close()
        rsc = Nothing
    End Function

    ''' <summary>
    ''' Tells whether mutregroup has a row with the line's AMC and secondary criterion, whatever its
    ''' signatory organisation; empty values match only empty text.
    ''' </summary>
    Private Function CSVregroupementExiste(ByRef ligne As Integer) As Boolean
        Dim rsc As Recordset
        Dim sqlcumul As String


        sqlcumul = "select * from mutregroup where " &
             "AMC='" & Replace(wrecordc(ligne).wAMC, "'", "''") & "'" &
             " and critsec='" & Replace(wrecordc(ligne).wcritsec, "'", "''") & "'"

        rsc = bdd.OpenRecordset(sqlcumul, dao.RecordsetTypeEnum.dbOpenDynaset)
        If rsc.EOF And rsc.BOF Then
            CSVregroupementExiste = False
        Else
            CSVregroupementExiste = True
        End If
        rsc.Close()
        rsc = Nothing
    End Function

    ''' <summary>
    ''' Left-pads entree with zeros up to longueur characters; a value already that long or longer
    ''' comes back unchanged. Example: 12345 with 9 gives four zeros followed by 12345, that is
    ''' 000012345.
    ''' </summary>
    Function padazerogauche(entree, longueur) As String
        If Len(entree) < longueur Then
            padazerogauche = ""
            For i As Integer = 1 To longueur - Len(entree)
                padazerogauche = padazerogauche & "0"
            Next
            padazerogauche = padazerogauche & entree
        Else
            padazerogauche = entree
        End If
    End Function

End Module
