' Loads bank and payment-type lists from an AG2035 data source into the Formsoin combo boxes, and
' removes lines that mention an FSE number from the ag2035.ag text file. The module-level path
' varag2035b picks the route: a path ending in MDB is read through ADO via OuvrirBaseAg7, and any
' other path is read as a FoxPro folder through DAO. The shared recordset tb2035 is used by the
' DAO loaders and is released by fermerdao when they fail. The bank loader fills the global codbqe
' array in step with the combo items, so a combo index can be used to look up the matching bank
' code.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.ServiceModel

Partial Module mag2035

    ''' <summary>
    ''' Returns the trimmed text before the first character equal to lt, or the whole trimmed text
    ''' if there is none; for example, jusqua(" AB;CD", ";") gives "AB". Because Option Compare Text
    ''' is set, the match ignores case.
    ''' </summary>
    Function jusqua(ByRef txt As String, ByRef lt As String) As String
        Dim i As Short, l As Short, ch As String
        If txt = "" Then jusqua = ""
        ch = ""
        ' Each step compares one character, so an lt longer than one character never matches and
        ' the whole text is returned.
        For i = 1 To Len(txt)
            If Mid(txt, i, 1) <> lt Then ch = ch & Mid(txt, i, 1) Else Exit For
        Next
        jusqua = Trim(ch)
    End Function
    ''' <summary>
    ''' Errors are ignored so this can run from an error handler even when the recordset or database
    ''' is half open; db is ByRef so the caller's variable ends up as Nothing.
    ''' </summary>
    Private Sub fermerdao(ByRef db As DAO.Database)
        On Error Resume Next
        If db Is Nothing Then Exit Sub
        If Not tb2035 Is Nothing Then tb2035.Close()
        tb2035 = Nothing
        db.Close()
        db = Nothing
    End Sub
    ''' <summary>
    ''' True only when cle occurs in ligne, ignoring case, and is not followed by a digit; for
    ''' example, with cle "FSE12", the line "FSE123" gives False and "FSE12;" gives True.
    ''' </summary>
    Private Function contientfse(ByVal ligne As String, ByVal cle As String) As Boolean
        Dim p As Integer
        p = InStr(1, ligne, cle, CompareMethod.Text)
        Do While p > 0
            ' A space is appended so that a match at the very end of the line counts as not
            ' followed by a digit.
            If Not Char.IsDigit(Mid(ligne & " ", p + Len(cle), 1), 0) Then Return True
            p = InStr(p + 1, ligne, cle, CompareMethod.Text)
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Clears Combobanque and codbqe, then adds one combo item and one code for each BQE row of
    ''' agfsys, sorted by libelle.
    ''' </summary>
    Sub loadbanqueag2035()
        Dim ch As String
        ch = ""
        Dim i As Short, lch As Short
        Dim db As DAO.Database
        Dim myconn2035 As New ADODB.Connection
        Dim myrs2035 As New ADODB.Recordset
        If varag2035b = "" Then Exit Sub

        ' MDB paths skip the Dir existence check; a failed open is reported below instead.
        If Right(UCase(varag2035b), 3) = "MDB" Then
        Else
            If _
              Dir(varag2035b, FileAttribute.Normal) = "" Then
                MsgBox("Impossible de trouver le fichier  " & varag2035b & "  vérifiez s'il n'a pas été supprimé ou déplacé." & vbLf & vbCr & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical, "Attention")
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If

        If Right(UCase(varag2035b), 3) = "MDB" Then
            myconn2035 = OuvrirBaseAg7(varag2035b)
            If myconn2035 Is Nothing Then
                MsgBox("Impossible d'ouvrir le fichier  " & _
                  varag2035b & vbCrLf + _
                  "Vérifiez s'il n'a pas été supprimé ou déplacé." & vbCrLf + _
                "Les banques émettrices ne correspondront pas à celles de votre comptabilité.", MsgBoxStyle.Critical, "Attention")
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Else
                On Error GoTo traiterr_
                lch = 0
                Formsoin.Combobanque.Items.Clear()
                myrs2035.Open("select * from agfsys where cle = 'BQE' order by libelle", myconn2035)
                Do Until myrs2035.EOF
                    If Not IsDBNull(myrs2035.Fields("libelle").Value) Then
                        ch = Trim(myrs2035.Fields("libelle").Value)
                    Else
                        ' A null label becomes spaces as long as the previous label, or an empty
                        ' string on the first row, so the combo still gets an item and stays
                        ' aligned with codbqe.
                        ch = LSet("", Len(ch))
                    End If
                    Formsoin.Combobanque.Items.Add(ch)
                    ' The array is kept one slot larger than needed; codbqe(lch) always holds the
                    ' code for combo index lch.
                    ReDim Preserve codbqe(lch + 1)
                    codbqe(lch) = videsinull(myrs2035.Fields("code"))
                    lch = lch + 1
                    System.Windows.Forms.Application.DoEvents()
                    myrs2035.MoveNext()
                Loop
                myrs2035.Close()
                myconn2035.Close()
                myconn2035 = Nothing
            End If

        Else
            On Error GoTo traite_
            lch = 0
            Formsoin.Combobanque.Items.Clear()
            ' The last ten characters of the path are cut off, and the remaining folder is opened
            ' as a FoxPro database.
            db = DAODBEngine_definst.OpenDatabase(Left(varag2035b, Len(varag2035b) - 10), False, False, "FoxPro 2.0;")
            tb2035 = db.OpenRecordset("select * from agfsys order by libelle", DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (tb2035.BOF And tb2035.EOF) Then
                tb2035.MoveFirst()
                Do While Not tb2035.EOF
                    ' On this route the BQE filter is applied while looping, not in the SQL, so
                    ' every agfsys row is read.
                    If tb2035.Fields("cle").Value = "BQE" Then
                        If Not IsDBNull(tb2035.Fields("libelle").Value) Then
                            ch = Trim(tb2035.Fields("libelle").Value)
                        Else
                            ch = LSet("", Len(ch))
                        End If
                        Formsoin.Combobanque.Items.Add(ch)
                        ReDim Preserve codbqe(lch + 1)
                        codbqe(lch) = videsinull(tb2035.Fields("code"))
                        lch = lch + 1
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    tb2035.MoveNext()
                Loop
            End If
            tb2035.Close()
            tb2035 = Nothing
            db.Close()
            db = Nothing
        End If
        Exit Sub
' Handler for the ADO route only: it closes whichever of the recordset and connection are still
' open.
traiterr_:
        MsgBox(" Erreur n° " & Err.Number & ". Impossible de charger les banques depuis Ag2035!", MsgBoxStyle.Critical, "Attention")
        If (myrs2035.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then myrs2035.Close()
        If Not myconn2035 Is Nothing AndAlso (myconn2035.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then myconn2035.Close()
        ' Resume clears the pending error before leaving through fin_.
        Resume fin_
traite_:
        Select Case Err.Number
            ' Error 3051 is reported to the user as an AG2035 session still being open.
            Case 3051
                MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf + "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
            Case Else
                MsgBox(" Erreur n° " & Err.Number & ". Impossible de charger les banques depuis Ag2035.", MsgBoxStyle.Critical, "Attention")
        End Select
        fermerdao(db)
        Resume fin_
fin_:
    End Sub
    ''' <summary>
    ''' Fills Comboreglement with "Patient" followed by the label of each TIE row whose code is not
    ''' GRAP, in the table's own record order, then selects the default from the ini file.
    ''' </summary>
    Sub loadtypeapaieag2035()
        Dim ch As String
        ch = ""
        Dim db As DAO.Database
        Dim lch As Short
        If _
          Dir(varag2035b, FileAttribute.Normal) = "" _
        Then
            MsgBox("Impossible de trouver le fichier  " & _
                  varag2035b & "  vérifiez s'il n'a pas été supprimé ou déplacé." & _
                  "Les type de réglement  ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical, "Attention")
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
        On Error GoTo traiterr_
        Formsoin.Comboreglement.Items.Clear()
        db = DAODBEngine_definst.OpenDatabase(Left(varag2035b, Len(varag2035b) - 10), False, False, "FoxPro 2.0;")
        ' The table name is the six characters that start ten characters from the end of the path,
        ' opened directly as a table.
        tb2035 = db.OpenRecordset(Mid(varag2035b, Len(varag2035b) - 9, 6), DAO.RecordsetTypeEnum.dbOpenTable)
        If Not (tb2035.BOF And tb2035.EOF) Then
            tb2035.MoveFirst()
            ' "Patient" is added only when the table has rows, and it always sits at index 0.
            Formsoin.Comboreglement.Items.Add("Patient")
            Do While Not tb2035.EOF
                If tb2035.Fields("cle").Value = "TIE" Then
                    If tb2035.Fields("code").Value <> "GRAP" Then
                        If Not IsDBNull(tb2035.Fields("libelle").Value) Then
                            ch = Trim(tb2035.Fields("libelle").Value)
                        Else
                            ch = LSet("", Len(ch))
                        End If
                        Formsoin.Comboreglement.Items.Add(ch)
                    End If
                End If
                tb2035.MoveNext()
            Loop
            ' The ini value options/defautreglement counts "Patient" as index 0; it defaults to 0
            ' when the key is absent.
            Formsoin.Comboreglement.SelectedIndex = GetPrivateProfileint("options", "defautreglement", 0, tcecini)
        End If
        tb2035.Close()
        tb2035 = Nothing
        db.Close()
        db = Nothing
        Exit Sub
traiterr_:
        Select Case Err.Number
            Case 3051
                MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf + "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
            Case Else
                MsgBox(" Erreur n° " & Err.Number & ". impossible de charger les modes de règlement!", MsgBoxStyle.Critical, "Attention")
        End Select
        fermerdao(db)
        Resume fin_
fin_:
    End Sub
    ''' <summary>
    ''' Rewrites the ag2035.ag file without the lines that mention the given FSE number, using
    ''' tempag.ag in the application folder as a scratch copy.
    ''' </summary>
    Function delfseag2035(ByVal fse As Integer)
        Dim idxemploi As Integer
        Dim nbli As String
        nbli = ""
        Dim cara As New VB6.FixedLengthString(1)
        Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier : " & varag2035b & " ou " & varag2035c)
        If varag2035b = "" Then
            Exit Function
        End If
        ' varag2035c is resolved in place and stays changed for later calls: if empty it becomes
        ' the varag2035b folder plus ag2035.ag, if it ends in a backslash ag2035.ag is appended,
        ' and otherwise it is used as it is.
        If varag2035c = "" Then
            varag2035c = Left(varag2035b, Len(varag2035b) - 10) & "ag2035.ag"
        Else
            If Right(varag2035c, 1) = "\" Then
                varag2035c = varag2035c & "ag2035.ag"
            End If
        End If
        Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier déterminé : " & varag2035c)
        If varag2035c = "" Then
            Exit Function
        End If
        If _
         Dir(varag2035c, FileAttribute.Normal) = "" Then
            Exit Function
        End If
        Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier trouvé : " & varag2035c)
        ' File number 3 is the source, read byte by byte; file number 2 is the temporary output.
        FileOpen(3, varag2035c, OpenMode.Binary)
        Dim sec As Integer
        sec = LOF(3)
        If sec = 0 Then
            'merde annule vide !
            FileClose(3)
            Log("Suppression fse ag2035 : longueur nulle : sortie")
            Exit Function
        End If
        ' The output is opened in Append mode, so any old tempag.ag must be deleted first or its
        ' lines would be kept.
        If _
         Dir(My.Application.Info.DirectoryPath & "\tempag.ag", FileAttribute.Normal) _
         <> "" Then
            Log("Suppression fse ag2035 : kill de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag")
            Kill(My.Application.Info.DirectoryPath & "\tempag.ag")
        End If
        FileOpen(2, My.Application.Info.DirectoryPath & "\tempag.ag", OpenMode.Append)
        Log("Suppression fse ag2035 : open de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag OK")
        ' Lines are built up one character at a time and end at each LF; each finished line is
        ' written out with PrintLine unless it mentions the FSE.
        While Not EOF(3)
            FileGet(3, cara.Value)
            If Asc(cara.Value) = 10 Then
                ' Str puts a leading space before positive numbers, and Trim removes it; fse 42
                ' searches for "FSE42", while fse 123456 searches for "F123456".
                If fse > 100000 Then
                    If Not contientfse(nbli, "F" & Trim(Str(fse))) Then PrintLine(2, nbli)
                Else
                    If Not contientfse(nbli, "FSE" & Trim(Str(fse))) Then PrintLine(2, nbli)
                End If
                nbli = ""
            Else
                ' CR characters are dropped, so both CRLF and LF line endings are handled.
                If Asc(cara.Value) <> 13 Then nbli = nbli & cara.Value
            End If
        End While

        Log("Suppression fse ag2035 : fin traitement de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag OK")
        FileClose(2)
        FileClose(3)
        Log("Suppression fse ag2035 : copie de : " & My.Application.Info.DirectoryPath & "\tempag.ag vers " & varag2035c)
        ' The filtered copy overwrites the original ag2035.ag.
        FileCopy(My.Application.Info.DirectoryPath & "\tempag.ag", varag2035c)
        Log("Fin Suppression fse ag2035 : " & Trim(Str(fse)))
    End Function

End Module
