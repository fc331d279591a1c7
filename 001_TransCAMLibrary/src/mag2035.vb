' Keeps the paths and state used to work on the ag2035 data files, and provides routines for them.
' majlienag2035 records an import link in the FoxPro table agfpar. delfseag2035 removes from the
' text file ag2035.ag the lines that hold one fse number. jusqua cuts a string at a separator.
' Other code sets the paths varag2035b and varag2035c before delfseag2035 runs, and delfseag2035
' may fill varag2035c itself, keeping that value for later calls.
Imports DAO.Database
Imports DAO.Recordset
Imports ADODB

Imports System.IO.Directory
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.net
Imports OpenPop
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Partial Module mag2035

    Public reportmontant2035 As Boolean '--- indicateur à activer en cas d'inversion de montants entre le CRDT et le DEBIT

    Public codbqe() As String

    ''' <summary>
    ''' Module-wide DAO recordset that majlienag2035 reassigns to the agfpar table, replacing
    ''' whatever it held before.
    ''' </summary>
    Public tb2035 As DAO.Recordset

    Public varag2035b As String 'chemin du fichier de recettes 
    Public varag2035c As String 'chemin du fichier AG2035

    Public qteact2035, qtepai2035 As Short
    Public ag_comptee2035, ag_tiers2035, ag_mut2035, ag_prf2035 As String

    Public traiterretours As Boolean '--- indicateur de traitement des mouvements de retour
    Public ag_optccam2035 As Short

    ''' <summary>
    ''' Makes sure agfpar has a row whose code equals nomimport, compared in upper case, and whose
    ''' libelle is the trimmed nomfichierlien. An identical row ends the routine quietly, a row with
    ''' another libelle is overwritten only if the user answers Yes, and with no match a new row is
    ''' added. An empty lienbanque does nothing, and a path ending in MDB only gives a warning when
    ''' the file is missing.
    ''' </summary>
    Public Sub majlienag2035(ByRef lienbanque, ByRef nomimport, ByRef nomfichierlien)
        '--- Modification du code appelant la page d'import Ag2035 -> Param import avec le name du lien créé
        Dim dbs As DAO.Database
        If lienbanque <> "" Then
            If Right(UCase(lienbanque), 3) = "MDB" Then
                If Dir(lienbanque) = "" Then
                    MsgBox("Impossible de trouver le fichier  " & lienbanque & vbCrLf & "Vérifiez s'il n'a pas été supprimé ou déplacé." & vbCrLf & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                    Cursor.Current = Cursors.Default
                End If
            Else
                If Dir(lienbanque) = "" Then
                    MsgBox("Impossible de trouver le fichier  " & lienbanque & "  vérifiez s'il n'a pas été supprimé ou déplacé." & Chr(10) & Chr(13) & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                    Cursor.Current = Cursors.Default
                Else
                    On Error GoTo tratlien
                    ' The FoxPro driver is opened on a folder, not a file, so the last 10
                    ' characters are cut: "C:\AG\abcdef.dbf" becomes "C:\AG\". From here on any
                    ' error jumps to tratlien.
                    dbs = UpgradeSupport.DAODBEngine_definst.OpenDatabase(Left(lienbanque, Len(lienbanque) - 10), False, False, "FoxPro 2.0;")
                    tb2035 = dbs.OpenRecordset("agfpar", DAO.RecordsetTypeEnum.dbOpenTable)
                    ' BOF and EOF both true means the table is empty, so the scan is skipped and a
                    ' row is added straight away.
                    If Not (tb2035.BOF And tb2035.EOF) Then
                        tb2035.MoveFirst()
                        Do While Not tb2035.EOF
                            Dim strcode As String
                            strcode = UCase(videsinull(tb2035.Fields("code")))
                            If strcode = UCase(nomimport) Then
                                If videsinull(tb2035.Fields("libelle")) = Trim(nomfichierlien) Then 'le lien existe déjà
                                    tb2035.Close()
                                    dbs.Close()
                                    Exit Sub
                                Else
                                    Dim ret As Integer
                                    ret = MsgBox("Voulez-vous remplacer le lien " & videsinull(tb2035.Fields("libelle")) + " par " & Trim(nomfichierlien), MsgBoxStyle.YesNo)
                                    If ret = MsgBoxResult.Yes Then
                                        tb2035.Edit()
                                        tb2035.Fields("libelle").Value = Trim(nomfichierlien)
                                        tb2035.Update()
                                    End If
                                    tb2035.Close()
                                    dbs.Close()
                                    Exit Sub
                                End If
                            End If
                            tb2035.MoveNext()
                        Loop
                    End If
                    'Champs code
                    tb2035.AddNew()
                    tb2035.Fields("code").Value = nomimport
                    'champs libelle
                    tb2035.Fields("libelle").Value = Trim(nomfichierlien)
                    ' Every row this routine creates gets mswin 2 and delirien 1, while a row
                    ' whose libelle is only replaced keeps its own values.
                    tb2035.Fields("mswin").Value = 2
                    tb2035.Fields("delirien").Value = 1
                    tb2035.Update()
                    tb2035.Close()
                    tb2035 = Nothing
                    dbs.Close()
                    dbs = Nothing
                    MsgBox("Pour terminer le paramétrage du lien, lancer une réindexation des tables dans Ag2035")

                    ' Leaves before the tratlien label so the success path never runs the error
                    ' handler.
                    Exit Sub
tratlien:
                    ' dbs is still Nothing when OpenDatabase itself failed, so no message is shown
                    ' then. Otherwise Err.Number picks the message: 3027 asks to declare the
                    ' receipts file in the import/export files menu, and 3051 asks to close the
                    ' open session.
                    If dbs IsNot Nothing Then
                        Select Case Err.Number
                            Case 3027
                                MsgBox("Le lien Ag2035 est en place dans TransCAM" & Chr(13) + Chr(10) & "Vous devez paramétrer le lien dans Ag2035 en ajoutant le fichier de recettes que vous venez d'indiquer " & Chr(13) + Chr(10) & "comme fichier dans le menu tables/fichiers d'import/export dans Ag2035", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                            Case 3051
                                MsgBox("Une session d'AG2035 est ouverte !" + Chr(13) + Chr(10) + "Fermer cette session pour paramétrer le lien.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                            Case Else
                                MsgBox(" Erreur n° " & Err.Number & ". Impossible de paramétrer le lien avec Ag2035. Vérifiez votre configuration.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                        End Select
                    End If
                    ' Cleanup ignores errors, so closing an object that is already closed or was
                    ' never opened does not raise again.
                    On Error Resume Next
                    If tb2035 IsNot Nothing Then tb2035.Close()
                    dbs.Close()
                    dbs = Nothing
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the trimmed text before the first character equal to lt, or the whole trimmed text
    ''' when lt is absent: jusqua(" ab;cd", ";") gives "ab". Characters are compared one at a time,
    ''' so an lt longer than one character never matches and the whole text comes back.
    ''' </summary>
    Public Function jusqua(ByRef txt As String, ByRef lt As String) As String
        Dim i As Short
        Dim txtsortie As String = ""
        '---- Renvois la chaine des caractères avant le caractère lt
        If txt = "" Then
            jusqua = ""
            Exit Function
        End If
        For i = 1 To Len(txt)
            If Mid(txt, i, 1) = lt Then
                Exit For
            Else
                txtsortie = txtsortie & Mid(txt, i, 1)
            End If
        Next
        jusqua = Trim(txtsortie)
    End Function
    ''' <summary>
    ''' Rewrites ag2035.ag without the lines holding the given fse number, writing them through
    ''' tempag.ag in the application folder and then copying that file over the original. It uses
    ''' file numbers 2 and 3, so these must not be open elsewhere. Nothing happens when varag2035b
    ''' is empty or the file is missing or empty, and no value is returned.
    ''' </summary>
    Public Function delfseag2035(ByVal fse As Integer)

        Dim tmp2035 As String = ""
        Dim tmp As New FixedLengthString(1)
        Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier : " & varag2035b & " ou " & varag2035c)
        If varag2035b <> "" Then 'répertoire de fichier AG2035 
            ' With no explicit file path, the path is built by cutting the last 10 characters of
            ' the receipts path and appending ag2035.ag. The result stays in the public field for
            ' later calls.
            If varag2035c = "" Then varag2035c = Left(varag2035b, Len(varag2035b) - 10) & "ag2035.ag"
            ' A path given as a folder ending in a backslash gets the file name appended.
            If Right(varag2035c, 1) = "\" Then varag2035c = varag2035c & "ag2035.ag"
            Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier déterminé : " & varag2035c)

            If varag2035c <> "" Then
                If Dir(varag2035c) <> "" Then
                    Log("Suppression fse ag2035 : " & Trim(Str(fse)) & " pour dossier trouvé : " & varag2035c)
                    FileOpen(3, varag2035c, OpenMode.Binary)
                    ' A zero-length file has no lines to remove, so it is closed and the temp file
                    ' is neither created nor copied.
                    If LOF(3) = 0 Then
                        FileClose(3)
                        Log("Suppression fse ag2035 : longueur nulle : sortie")
                        Return Nothing
                    End If
                    ' The temp file from an earlier call is still there after its copy. It is
                    ' deleted first because Append mode would otherwise add to its old content.
                    If Dir(My.Application.Info.DirectoryPath & "\tempag.ag") <> "" Then
                        Log("Suppression fse ag2035 : kill de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag")
                        Kill(My.Application.Info.DirectoryPath & "\tempag.ag")
                    End If
                    FileOpen(2, My.Application.Info.DirectoryPath & "\tempag.ag", OpenMode.Append)
                    Log("Suppression fse ag2035 : open de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag OK")
                    ' Boucle de lecture jusqu'à la fin du fichier
                    Do Until FileSystem.EOF(3)
                        ' Reads one byte at a time. LF ends a line, CR is dropped, and PrintLine
                        ' writes each kept line back with CRLF. Text after the last LF is
                        ' written after the loop.
                        FileGet(3, tmp.Value)
                        If Asc(tmp.Value) = 10 Then
                            ' Numbers above 100000 are matched as "F"+number, others as
                            ' "FSE"+number. Str(123) gives " 123", hence Trim, giving "FSE123".
                            ' Any line containing that text not followed by a digit is dropped.
                            If fse > 100000 Then
                                If Not contientfse(tmp2035, "F" & Trim(Str(fse))) Then
                                    PrintLine(2, tmp2035)
                                End If
                            Else
                                If Not contientfse(tmp2035, "FSE" & Trim(Str(fse))) Then
                                    PrintLine(2, tmp2035)
                                End If
                            End If
                            tmp2035 = ""
                        ElseIf Asc(tmp.Value) = 13 Then

                        Else
                            tmp2035 = tmp2035 & tmp.Value
                        End If
                    Loop
                    ' The key is built the same way as in the loop, so a last line without a
                    ' closing LF is filtered the same way. An empty remainder writes nothing, so
                    ' no blank line is added.
                    If tmp2035 <> "" AndAlso Not contientfse(tmp2035, If(fse > 100000, "F", "FSE") & Trim(Str(fse))) Then PrintLine(2, tmp2035)
                    Log("Suppression fse ag2035 : fin traitement de tempag : " & My.Application.Info.DirectoryPath & "\tempag.ag OK")
                    FileClose(2)
                    FileClose(3)
                    Log("Suppression fse ag2035 : copie de : " & My.Application.Info.DirectoryPath & "\tempag.ag vers " & varag2035c)
                    ' FileCopy overwrites varag2035c, which is why file 3 holding the original is
                    ' closed just before.
                    FileCopy(My.Application.Info.DirectoryPath & "\tempag.ag", varag2035c)
                    Log("Fin Suppression fse ag2035 : " & Trim(Str(fse)))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True when cle occurs in ligne with no digit right after it, so FSE12 matches
    ''' "FSE12;" or a line ending in FSE12 but not "FSE123". InStr gives a 1-based position p, and
    ''' the character after the match sits at 0-based index p + Len(cle) - 1. For "XFSE12A" and
    ''' "FSE12", p is 2 and index 6 holds "A", which is not a digit.
    ''' </summary>
    Private Function contientfse(ByVal ligne As String, ByVal cle As String) As Boolean
        Dim p As Integer = InStr(1, ligne, cle)
        Do While p > 0
            If p + Len(cle) > Len(ligne) OrElse Not Char.IsDigit(ligne.Chars(p + Len(cle) - 1)) Then Return True
            ' Searching again from p + 1 lets a later occurrence count when an earlier one was
            ' followed by a digit, as in "FSE123 FSE12".
            p = InStr(p + 1, ligne, cle)
        Loop
        Return False
    End Function

End Module
