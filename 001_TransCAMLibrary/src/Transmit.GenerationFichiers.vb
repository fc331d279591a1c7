' Builds the outgoing BAL mailbox files from the pending lots in ENVOI_LOT, marks those lots and
' their stockage_DES rows as being sent, and can print a slip listing the degraded FSEs in those
' lots. TransGenerationFichiers is the main pass: it writes header, lot blocks and trailer through
' file handle 1 while editing both recordsets row by row. TransEcrireResultat stores the outcome
' of the last send in the ParamEnv section of the tcecini INI file.
' TransTraiterTousANRetService_BALerr walks the error subfolder of every BAL directory and passes
' each file to TransTraiterUnANRouService_BALerr. The functions return Short, where True becomes
' -1 and False becomes 0.
Imports System.Drawing
Imports System.Windows.Forms

Partial Module Transmit

    Public Function TransGenerationFichiers(bJeCause As Short) As Short

        Dim FichierBal, Balpath, BalFile As String
        Dim balnum As Integer
        Dim bfs As Boolean
        Dim regroup As String
        Dim bloc_en_cours As SSVBloc
        Dim sql As String
        Dim entetelot As String
        Dim blocsans As SSVBloc
        Dim rsFSE, rsFSESans As DAO.Recordset
        Dim blocenvoi As String
        Dim x As String
        Dim bRedal As Boolean
        Dim TypeFacture As String
        Dim fses As New List(Of Integer)  ' list des fses dégraées à rassembler dans le bordereau d'accompagnement
        Dim ArlNoDest As String
        Dim tabboolrastotal() As Boolean
        blocenvoi = ""
        FichierBal = ""
        Balpath = ""

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        On Error GoTo Err_handler

        ' Jet #...# date literals are read month first, so today is formatted as mm/dd/yyyy to
        ' keep lots dated up to today.
        x = Compatibility.VB6.Support.Format(Today, "mm/dd/yyyy")

        sql = " SELECT DISTINCTROW ENVOI_LOT.* " _
        & "From ENVOI_LOT " _
        & "Where (ENVOI_LOT.ENV_ETAT = 1 " _
        & "AND (ENVOI_LOT.ENV_DATE_LOT IS NULL OR ENVOI_LOT.ENV_DATE_LOT <= #" & x & "#)) " _
        & "ORDER BY ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_CODE;"

        ' The ORDER BY puts lots with the same ENV_REGROUP_FIC next to each other, so each group
        ' gets one output file that is opened once and closed once.
        rsFSE = base_envoi.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)

        regroup = ""
        entetelot = ""
        blocenvoi = ""
        ArlNoDest = ""
        bfs = False
        bRedal = False
        bfs = ssvfse.utiliserFichierUnique()
        Do While Not rsFSE.EOF

            TypeFacture = interface_entree_generale_librairie.NullDonneVide(rsFSE.Fields("ENV_TYPE_FACTURE"))
            ' And binds tighter than Or here. In per-group mode a new file starts each time
            ' ENV_REGROUP_FIC changes. In single-file mode (bfs) bRedal limits this to the first
            ' lot, so every lot goes into one file.
            If Not bfs And regroup <> UCase(rsFSE.Fields("ENV_REGROUP_FIC").Value) Or (bfs And Not bRedal) Then

                ' regroup is empty only before the first file is opened, so a previous file gets
                ' its trailer (blocenvoi) and is closed only when one exists.
                If Len(regroup) > 0 Then
                    Print(1, blocenvoi)
                    FileClose(1)
                    On Error GoTo Err_handler
                End If
                entetelot = ""
                blocenvoi = ""

                Balpath = TransGetBALPath(rsFSE.Fields("ENV_REGROUP_FIC").Value, balnum)
                balfile = GetBALFile(Balpath, balnum, Mid(rsFSE.Fields("ENV_REGROUP_FIC").Value, 19, 2))
                FichierBal = Balpath & BalFile

                ' generationEntetes fills entetelot, blocenvoi and ArlNoDest by reference. If it
                ' fails, the function returns 0 before any file is opened or any lot is changed in
                ' this group.
                If generationEntetes(TypeFacture, rsFSE, BalFile, ArlNoDest, entetelot, blocenvoi, bfs) Then
                    regroup = ""
                    FileOpen(1, FichierBal, OpenMode.Output)
                    Print(1, entetelot)
                Else
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    rsFSE.Close()
                    rsFSE = Nothing
                    TransGenerationFichiers = 0
                    Exit Function
                End If

                On Error GoTo Err_handler
                bRedal = True
            End If

            regroup = UCase(rsFSE.Fields("ENV_REGROUP_FIC").Value)
            bloc_en_cours = SSVBuffer2Bloc(rsFSE.Fields("ENV_IDENT_LOT").Value)
            ' The lot is put in edit mode here and saved only after its stockage_DES rows are
            ' handled, so ENV_FSE_MAJ is written in the same update.
            rsFSE.Edit()
            rsFSE.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ENVOIEC
            rsFSE.Fields("ENV_BAL").Value = Balpath
            rsFSE.Fields("ENV_FICHIER").Value = BalFile

            ' For type "2" lots the ARL destination fields are left unchanged. Other types keep
            ' ArlNoDest and field 3 of the lot block from the seventh character on.
            If TypeFacture = "2" Then   ' SPECIFIQUE FSE REJET '

            Else
                rsFSE.Fields("ENV_ARL_NO_DEST").Value = Mid(ArlNoDest, 7)
                rsFSE.Fields("ENV_ARL_NO_DEST_2").Value = Mid(bloc_en_cours.Fields(3), 7)

            End If
            sql = "SELECT DISTINCTROW stockage_DES.SDES_TRANSMISE, stockage_DES.SDES_CODE, stockage_DES.SDES_DATE_TRANS, stockage_DES.SDES_TYPE_FSE " _
            & "From stockage_DES " _
            & "WHERE (((stockage_DES.SDES_NO_LOT)=" & rsFSE.Fields("ENV_CODE").Value & "));"
            rsFSESans = base_envoi.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' Each FSE in the lot is marked transmitted and gets the lot's ENV_DATE_ENVOI. Types G
            ' and S are also collected in fses for the accompanying slip. ENV_FSE_MAJ is set only
            ' when the lot has at least one row.
            Do While Not rsFSESans.EOF
                If videsinull(rsFSESans.Fields("SDES_TYPE_FSE")) = "G" Or videsinull(rsFSESans.Fields("SDES_TYPE_FSE")) = "S" Then
                    fses.Add(rsFSESans.Fields("SDES_CODE").Value)
                End If
                rsFSE.Fields("ENV_FSE_MAJ").Value = True
                rsFSESans.Edit()
                rsFSESans.Fields("SDES_TRANSMISE").Value = True
                rsFSESans.Fields("SDES_DATE_TRANS").Value = rsFSE.Fields("ENV_DATE_ENVOI").Value
                rsFSESans.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rsFSESans.MoveNext()
            Loop
            rsFSESans.Close()
            rsFSESans = Nothing
            rsFSE.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            blocsans = SSVBuffer2Bloc(rsFSE.Fields("ENV_BLOC").Value)
            ' Only the first field of the stored ENV_BLOC is written to the open file, between the
            ' header and the trailer.
            Print(1, blocsans.Fields(0))
            rsFSE.MoveNext()

        Loop
        ' Closes the last group, because the loop writes a trailer only when a new group starts.
        If Len(regroup) > 0 Then
            Print(1, blocenvoi)
            FileClose(1)
            On Error GoTo Err_handler
        End If


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        rsFSE.Close()
        rsFSE = Nothing
        If fses.Count > 0 Then
            If MessageBox.Show("Il existe des FSE dégradées, dans les FSE en cours de transmission" & vbNewLine & "Voulez vous imprimer le bordereau d'accompagnement ?", "Bordereaux d'accompagnements", MessageBoxButtons.YesNo) = DialogResult.Yes Then

                Dim Grille As New Fisigrille.Fisigrille

                Grille.AllowUserToAddRows = False
                Grille.AllowUserToDeleteRows = False
                Grille.AllowUserToResizeRows = False
                Grille.BackgroundColor = SystemColors.ScrollBar
                Grille.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                Grille.Dock = DockStyle.Fill
                Grille.Location = New Point(4, 114)
                Grille.Margin = New Padding(0)
                Grille.MultiSelect = False
                Grille.Name = "Listefs"
                Grille.ReadOnly = True
                Grille.RowHeadersVisible = False
                Grille.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Grille.Size = New Size(663, 190)
                Grille.TabIndex = 17

                mGestionGrille.InitGridIris(Grille)

                ' Shrinks the twelve columns that InitGridIris sets up. With a 100-pixel starting
                ' width, column 0 becomes 25, column 1 becomes 33, columns 2, 4 and 10 become 67,
                ' and the others become 50.
                For i = 0 To 11
                    If i = 0 Then
                        Grille.Columns(i).Width = Grille.Columns(i).Width / 4
                    ElseIf i = 1 Then
                        Grille.Columns(i).Width = Grille.Columns(i).Width / 3
                    ElseIf i = 4 Or i = 2 Or i = 10 Then ' num fse origine
                        Grille.Columns(i).Width = Grille.Columns(i).Width / 1.5
                    Else
                        Grille.Columns(i).Width = Grille.Columns(i).Width / 2
                    End If
                Next i

                Dim print As New PrintDialog
                print.UseEXDialog = True

                ' Adds one grid row for each degraded FSE, loaded with its lot ARL numbers and
                ' practitioner name through chargerLigneGrilleDeFse. The rows come from bdd, not
                ' from base_envoi.
                For i = 0 To fses.Count - 1
                    Grille.Rows.Add()
                    sqlstr = "select stockage_DES.*," & _
         "ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps FROM (stockage_DES LEFT JOIN praticien On stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN ENVOI_LOT On stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE where sdes_code=" & fses.Item(i)
                    rsFSESans = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    Dim ligne = Grille.Rows(Grille.Rows.Count - 1)
                    Dim celLigne = mGestionGrille.chargerLigneGrilleDeFse(ligne, rsFSESans)
                    For col = 0 To celLigne.Count - 1
                        Grille.Rows(Grille.Rows.Count - 1).Cells(col).Value = celLigne(col).Value
                    Next
                    rsFSESans.Close()
                    rsFSESans = Nothing
                Next
                ' Because the grid does not allow user-added rows, RowCount equals fses.Count.
                ' ReDim gives indexes 0 through that count, and the loop below sets every one of
                ' them to True.
                ReDim Preserve tabboolrastotal(Grille.RowCount)
                For i = 0 To fses.Count
                    tabboolrastotal(i) = True
                Next
                forcerpaysage = True
                Interface_entree_librairie.imprimerbordereauiris(Grille, print, Nothing, 60, 60, "Arial", 10, tabboolrastotal)
            End If
        End If
        ' True is stored in the Short result as -1, the success value that callers such as
        ' TransTraiterTousANRetService_BALerr compare against.
        TransGenerationFichiers = True

        Exit Function

Err_handler:
        erreur("Erreur dans la fonction TransGenerationFichiers")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Errors are ignored from here on so that closing handle 1 cannot fail again when no file
        ' was open.
        On Error Resume Next
        FileClose(1)
        TransGenerationFichiers = 0

    End Function


    ''' <summary>
    ''' Records the date and time of the last send, the trimmed result text and the trimmed success
    ''' value as three keys under ParamEnv in tcecini.
    ''' </summary>
    Public Sub TransEcrireResultat()

        Dim Resultat As String

        Resultat = Today & " " & TimeOfDay
        WritePrivateProfileString("ParamEnv", "dateheuredernierenvoi", Resultat, tcecini)

        Resultat = Trim(ResultatTransec)
        WritePrivateProfileString("ParamEnv", "resultatdernierenvoi", Resultat, tcecini)

        Resultat = Trim(ResultatTransecInt)
        WritePrivateProfileString("ParamEnv", "dernierenvoiok", Resultat, tcecini)

    End Sub

    ''' <summary>
    ''' Returns -1 only when every file in every BAL error folder was handled. It returns 0 at the
    ''' first file whose handler does not return -1, or on any runtime error.
    ''' </summary>
    Public Function TransTraiterTousANRetService_BALerr(ByVal AppelAvantEnvoi As Boolean) As Short

        On Error GoTo Err_handler

        Dim Bufferchar As New Compatibility.VB6.FixedLengthString(255)
        Dim FileName, DirName As String
        Dim Balpath, BalFile As String
        Dim GetSize As Integer
        Dim Dossier() As String
        Dim DOSSIERSIZE As Short
        Dim c As Short

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Balpath = "C:\TransCAM\BAL\"
        Bufferchar.Value = ""
        ' The hard-coded path is only the default when tcecini has no balpath key. GetSize is the
        ' number of characters actually copied into the 255-character buffer.
        GetSize = GetPrivateProfileString("general", "balpath", Balpath, Bufferchar.Value, 255, tcecini)
        Balpath = Trim(Left(Bufferchar.Value, GetSize))
        If Right(Balpath, 1) <> "\" Then
            Balpath = Balpath & "\"
        End If

        Bufferchar.Value = ""
        ' balerrpath is a relative subfolder name, used below inside each BAL directory, with
        ' "Err\" as the default.
        GetSize = GetPrivateProfileString("RSS", "balerrpath", "Err\", Bufferchar.Value, 255, tcecini)
        BalFile = Trim(Left(Bufferchar.Value, GetSize))
        If Right(BalFile, 1) <> "\" Then
            BalFile = BalFile & "\"
        End If


        DOSSIERSIZE = 0
        ' Dir keeps one shared enumeration, so all directory names are collected into the 1-based
        ' Dossier array before any other Dir call starts a new search. Entries beginning with "."
        ' are skipped.
        DirName = Dir(Balpath & "*.*", FileAttribute.Directory)

        While Len(DirName) > 0
            If Left(DirName, 1) <> "." Then
                DOSSIERSIZE = DOSSIERSIZE + 1
                ReDim Preserve Dossier(DOSSIERSIZE)
                Dossier(DOSSIERSIZE) = DirName
            End If
            DirName = Dir()
        End While

        ' Dir with the Directory attribute also returns plain files. Any entry without the error
        ' subfolder, whether a file or a directory, is blanked so the next loop skips it.
        For c = 1 To DOSSIERSIZE
            If Dir(Balpath & Dossier(c) & "\" & BalFile, FileAttribute.Directory) = "" Then
                Dossier(c) = ""
            End If
        Next c

        For c = 1 To DOSSIERSIZE
            If Len(Dossier(c)) > 0 Then
                FileName = Dir(Balpath & Dossier(c) & "\" & BalFile & "*.*", FileAttribute.Normal)

                While Len(FileName) > 0

                    ' The handler receives the file name, the BAL directory name and the full
                    ' path. Any result other than -1 stops the whole walk.
                    If TransTraiterUnANRouService_BALerr(FileName, Dossier(c), Balpath & Dossier(c) & "\" & BalFile & FileName) <> -1 Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        TransTraiterTousANRetService_BALerr = False
                        Exit Function
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' Dir() with no arguments continues the last Dir search. It gives the next
                    ' file only if the handler did not start a Dir search of its own.
                    FileName = Dir()
                End While

            End If
        Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        TransTraiterTousANRetService_BALerr = True
        Exit Function

Err_handler:
        ' The cursor is not reset here, so it stays a wait cursor after an error.
        TransTraiterTousANRetService_BALerr = False

    End Function


End Module
