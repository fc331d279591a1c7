' Shared helpers for the billing screens: removing spaces and checking dates, a modulo-97 key on
' 13-character identifiers, loading a practitioner's card data from the open snappass record into
' global structures, and filling RTF receipt templates. The three edit routines follow one path.
' They read the practitioner's billing identifier from praticien by identtableprat and pick a
' template named with that identifier, copied from the generic template when it is absent. They
' pass it to replace_rtf, which rewrites %TOKEN markers from global invoice, card and patient
' state and calls editionactesfacture for table rows. They then open the result and wait, print
' it, or leave it on disk.
Imports DAO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Module gmanuelle
    
    Public Const maxrowsel As Short = 25000

    Public enchargementdetail As Boolean

    Public modpatient As Short, noupatient As Short, suppatient As Short, typrpat As Short
    Public cpsmanuelle As Short
    Public ccpsmanuelle As Short
    Public pratinouveau As Boolean


    ''' <summary>
    ''' ANSI shell32 lookup of the program associated with a file. It writes the program path into a
    ''' caller-allocated buffer, which is why findexename passes 255 spaces, and it returns a value
    ''' above 32 on success.
    ''' </summary>
    Public Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

    ''' <summary>
    ''' Builds a new string from every character that is not a space, so "A B C" gives "ABC"; tabs
    ''' and other whitespace are kept. The argument is left unchanged even though it is passed
    ''' ByRef.
    ''' </summary>
    Public Function EnleveBlancs(ByRef str_Renamed As String) As String
        Dim i As Short
        Dim trec As String = ""

        For i = 1 To Len(str_Renamed)
            If Mid(str_Renamed, i, 1) <> " " Then trec = trec & Mid(str_Renamed, i, 1)
        Next i

        EnleveBlancs = trec
    End Function

    ''' <summary>
    ''' Accepts only the dd/mm/yyyy shape: at least 10 characters, digits at positions 1-2, 4-5 and
    ''' 7-10, and "/" at 3 and 6. Day and month ranges are not checked, and characters beyond
    ''' position 10 are ignored.
    ''' </summary>
    Public Function controle_date_lunaire(ByRef entree As String) As Boolean
        Dim reponse As Boolean

        reponse = True

        If Len(entree) < 10 Then
            reponse = False
        Else

            If Not IsNumeric(Mid(entree, 7, 4)) Then reponse = False
            If Not IsNumeric(Mid(entree, 4, 2)) Then reponse = False
            If Not IsNumeric(Mid(entree, 1, 2)) Then reponse = False

            If Mid(entree, 3, 1) <> "/" Then reponse = False
            If Mid(entree, 6, 1) <> "/" Then reponse = False

        End If
        controle_date_lunaire = reponse
    End Function

    ''' <summary>
    ''' Reorders a dd/mm/yyyy string into yyyymmdd by taking year, month and day slices. It assumes
    ''' the layout that controle_date_lunaire checks and does no validation itself.
    ''' </summary>
    Public Function mef_date_lunaire(ByVal entree As String) As String

        mef_date_lunaire = Mid(entree, 7, 4) & Mid(entree, 4, 2) & Left(entree, 2)

    End Function

    ''' <summary>
    ''' Returns 0 when cle equals 97 minus the 13-digit value modulo 97, otherwise returns -1 and
    ''' writes the computed key back into cle through ByRef. It also returns -1 for short or
    ''' unsupported input, and in that case cle is left unchanged.
    ''' </summary>
    Public Function controlecleassure(ByVal matricule As String, ByRef cle As Short) As Short
        Dim retour As Short
        Dim chaine As String
        Dim dt As Short

        ' Only the length is checked here, so a longer string goes through whole to the arithmetic
        ' below.
        If Len(matricule) < 13 Then
            retour = -1
            GoTo controlecle
        End If

        ' A non-numeric value is accepted only when "2A" or "2B" starts at position 6; that pair
        ' is replaced by the digits "19" or "18" so that CDbl can parse the rest. Any other
        ' letters give -1.
        If Not IsNumeric(matricule) Then
            If InStr(1, matricule, "2A", vbBinaryCompare) = 6 Then
                chaine = Left(matricule, 5) & "19" & Right(matricule, 6)
            ElseIf InStr(1, matricule, "2B", vbBinaryCompare) = 6 Then
                chaine = Left(matricule, 5) & "18" & Right(matricule, 6)
            Else
                retour = -1
                GoTo controlecle
            End If
        Else
            chaine = matricule
        End If

        Dim sdivv As String
        Dim divv As Double
        ' Subtracting 0.5 and formatting with no decimals rounds the quotient down to a whole
        ' number, so the next line leaves the remainder modulo 97. For a value of 100: 100/97 -
        ' 0.5 = 0.53, formatted as "1", so divv = 100 - 97 = 3 and dt = 94.
        sdivv = Format(CDbl(chaine) / 97 - 0.5, "############")


        divv = CDbl(chaine) - CDbl(sdivv) * 97
        ' A remainder of 0 also gives dt = 97 through the Else branch, so the key is always
        ' between 1 and 97.
        If divv = 97 Then
            dt = 97
        Else
            dt = 97 - divv
        End If


        If cle = dt Then
            retour = 0
        Else
            retour = -1
            cle = dt
        End If

controlecle:

        controlecleassure = retour
    End Function

    ''' <summary>
    ''' Same conversion and modulo-97 arithmetic as controlecleassure, but it returns the computed
    ''' key itself (1 to 97), or -1 for input shorter than 13 characters or with unsupported
    ''' letters.
    ''' </summary>
    Public Function clenir(ByRef matricule As String) As Short
        Dim retour As Short
        Dim chaine As String

        If Len(matricule) < 13 Then
            retour = -1
            GoTo controlecle
        End If

        If Not IsNumeric(matricule) Then
            If InStr(1, matricule, "2A", vbBinaryCompare) = 6 Then
                chaine = Left(matricule, 5) & "19" & Right(matricule, 6)
            ElseIf InStr(1, matricule, "2B", vbBinaryCompare) = 6 Then
                chaine = Left(matricule, 5) & "18" & Right(matricule, 6)
            Else
                retour = -1
                GoTo controlecle
            End If
        Else
            chaine = matricule
        End If

        Dim sdivv As String
        Dim divv As Double
        sdivv = Format(CDbl(chaine) / 97 - 0.5, "############")

        divv = CDbl(chaine) - CDbl(sdivv) * 97
        If divv = 97 Then
            retour = 97
        Else
            retour = 97 - divv
        End If

controlecle:

        clenir = retour
    End Function

    ''' <summary>
    ''' Prepares the practitioner's receipt template. With EditerModele it opens the template for
    ''' editing and returns. Otherwise it fills nomfichier through replace_rtf, optionally copies it
    ''' to a backup folder, opens it in an editor and blocks until the polling loop no longer finds
    ''' its name.
    ''' </summary>
    Public Sub edit_rtf(ByRef EditerModele As Boolean, ByRef nommodele As String, ByRef nomfichier As String)
        Dim callretour As Object, res As Object
        Dim repertoiredest As String
        Dim nametitre As String
        Dim idn As FixedLengthString
        Dim r_donnees As Recordset
        Dim pc As Object
        Dim nopc As String
        Dim reptravh As String
        Dim cheminsauvegarderecu As String
        Dim bougewin As Integer

        ' Buffer of 30000 characters that fisuti32_ListeFenetres fills in the wait loop at the
        ' end; the same size is passed to that call.
        idn = New FixedLengthString(30000)

        On Error GoTo err_edit_rtf
        ' Only the row of the current practitioner (identtableprat) with both billing identifier
        ' parts set is used; the two columns are concatenated into the file-name prefix.
        r_donnees = bdd.OpenRecordset("select * from praticien " & _
                                     "where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null", )
        If Not r_donnees.EOF Then
            nopc = r_donnees("noidentfac").Value & r_donnees("cleidentfac").Value
        Else
            nopc = ""
        End If
        r_donnees.Close()
        r_donnees = Nothing

        ' A prefix shorter than 9 characters is dropped, so the generic template name in the
        ' application folder is used directly.
        If Len(nopc) < 9 Then nopc = ""

        repertoiredest = My.Application.Info.DirectoryPath & "\"
        repertoiredest = repertoiredest & nopc & nommodele

        ' When the per-practitioner template is missing it is created by copying the generic one.
        ' If neither exists the user is told and nothing is produced.
        If Dir(repertoiredest) = "" Then
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) <> "" Then
                FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, repertoiredest)
            Else
                MsgBox("Impossible de trouver le modèle de reçu")
                Exit Sub
            End If
        End If

        If EditerModele Then

            ' Option utittx = 1 in the ini file tcecini opens the file with whatever program
            ' Windows associates with it; otherwise fisipad.exe is used. If findexename finds no
            ' program, nothing is launched.
            If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then
                nametitre = findexename(repertoiredest)
                If Dir(nametitre) <> "" Then
                    pc = Shell(Chr(34) & nametitre & Chr(34) & " " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            Else
                ' fisipad.exe is taken from the application folder when present, else from the
                ' fixed c:\Transcam path.
                If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                    pc = Shell("c:\Transcam\fisipad.exe " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                Else
                    pc = Shell(Chr(34) & My.Application.Info.DirectoryPath & "\fisipad.exe" & Chr(34) & " " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            End If
            Exit Sub
        End If

        ' The filled copy is written to nomfichier; the template itself is only read.
        replace_rtf(repertoiredest, nomfichier, "")

        ' Backup is enabled by option sauvegarderecu = 1; the folder defaults to a "factures"
        ' subfolder of the application folder and gets a trailing backslash if it lacks one.
        If GetPrivateProfileint("options", "sauvegarderecu", 0, tcecini) = 1 Then
            reptravh = Space(255)
            ' The API returns the number of characters it copied, and Left cuts the 255-space
            ' buffer to that length.
            res = GetPrivateProfileString("options", "cheminsauvegarderecu", My.Application.Info.DirectoryPath & "\factures\", reptravh, 250, tcecini)
            cheminsauvegarderecu = Left(reptravh, res)

            If Right(cheminsauvegarderecu, 1) <> "\" Then cheminsauvegarderecu = cheminsauvegarderecu & "\"

            If Dir(nomfichier) <> "" And Dir(cheminsauvegarderecu, FileAttribute.Directory) <> "" Then
                ' The copy is named "fse" plus the current FSE number padded to six digits, so
                ' number 42 gives fse000042.rtf. It is skipped when either the filled file or the
                ' backup folder is missing.
                FileCopy(nomfichier, cheminsauvegarderecu & "fse" & Format(facfse.ident.nofse(ssvfse.indicefse), "000000") & ".rtf")
            End If
        End If

        If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then
            nametitre = findexename(nomfichier)
            If Dir(nametitre) <> "" Then
                pc = Shell(Chr(34) & nametitre & Chr(34) & " " & Chr(34) & nomfichier & Chr(34), AppWinStyle.MaximizedFocus)
            End If
        Else
            If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                pc = Shell("c:\Transcam\fisipad.exe " & Chr(34) & nomfichier & Chr(34), AppWinStyle.MaximizedFocus)
            Else
                pc = Shell(Chr(34) & My.Application.Info.DirectoryPath & "\fisipad.exe" & Chr(34) & " " & Chr(34) & nomfichier & Chr(34), AppWinStyle.MaximizedFocus)
            End If
        End If

        ' Lets the launched program start before the first poll.
        For bougewin = 1 To 10
            Application.DoEvents()
        Next bougewin

        ' Repeats until the text that fisuti32_ListeFenetres writes into idn, cut to the length it
        ' returns, no longer contains nomfichier. The DoEvents calls keep this application's
        ' window responsive while it waits.
        Do
            For bougewin = 1 To 1000
                Application.DoEvents()
            Next
            callretour = fisuti32_ListeFenetres(idn.Value, 30000, 0, 0)
            callretour = InStr(Trim(Left(idn.Value, callretour)), nomfichier)
        Loop While callretour <> 0
        Exit Sub
err_edit_rtf:
        MsgBox("Erreur lors de l'édition du reçu : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Same template lookup and EditerModele branch as edit_rtf, but after filling it prints
    ''' nomfichier through the shell PrintTo verb instead of opening it, and it does not wait.
    ''' </summary>
    Public Sub edit_rtf_direct(ByRef EditerModele As Boolean, ByRef nommodele As String, ByRef nomfichier As String)
        Dim repertoiredest As String
        Dim nametitre As String
        Dim printer As String
        Dim reponse As Object
        Dim r_donnees As Recordset
        Dim pc As Object
        Dim nopc As String
        Dim filelast As String
        Dim i As Integer
        Dim imprimante As String

        Dim idn As New FixedLengthString(30000)


        On Error GoTo err_open


        r_donnees = bdd.OpenRecordset("select * from praticien " & _
                         "where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null",  )
        If Not r_donnees.EOF Then
            nopc = r_donnees("noidentfac").Value & r_donnees("cleidentfac").Value
        Else
            nopc = ""
        End If

        If Len(nopc) < 9 Then nopc = ""

        r_donnees.Close()
        r_donnees = Nothing

        repertoiredest = My.Application.Info.DirectoryPath & "\"
        repertoiredest = repertoiredest & nopc & nommodele

        If Dir(repertoiredest) = "" Then
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) <> "" Then
                FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, repertoiredest)
            Else
                MsgBox("Impossible de trouver le modèle de reçu")
                Exit Sub
            End If
        End If

        If EditerModele Then

            If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then

                nametitre = findexename(repertoiredest)
                If Dir(nametitre) <> "" Then
                    pc = Shell(Chr(34) & nametitre & Chr(34) & " " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            Else
                If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                    pc = Shell("c:\Transcam\fisipad.exe " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                Else
                    pc = Shell(Chr(34) & My.Application.Info.DirectoryPath & "\fisipad.exe" & Chr(34) & " " & Chr(34) & repertoiredest & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            End If
            Exit Sub
        End If

        replace_rtf(repertoiredest, nomfichier, "")


        printer = Space(255)
        ' The printer name comes from option printerrecu; an empty or unknown name is handled by
        ' the loop below.
        reponse = GetPrivateProfileString("options", "printerrecu", "", printer, 250, tcecini)
        filelast = Left(printer, reponse)
        Dim pinfo As New System.Diagnostics.ProcessStartInfo(nomfichier)

        pinfo.UseShellExecute = True
        ' The name is passed, quoted, only when it exactly matches an installed printer. With no
        ' match no argument is given to PrintTo.
        For i = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            imprimante = Drawing.Printing.PrinterSettings.InstalledPrinters.Item(i)
            If filelast = imprimante Then
                pinfo.Arguments = """" & filelast & """"
                Exit For
            End If
        Next
        ' With UseShellExecute the printing is done by the program registered for the file type's
        ' PrintTo verb; if none is registered Process.Start raises, and the handler shows the
        ' message.
        pinfo.Verb = "PrintTo"
        System.Diagnostics.Process.Start(pinfo)


        Exit Sub
err_open:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Silent variant: it builds the template path and fills nomfichier without opening, printing
    ''' or prompting.
    ''' </summary>
    Public Sub non_edit_rtf(ByRef nommodele As String, ByRef nomfichier As String)
        Dim repertoiredest As String
        Dim dr As Recordset
        Dim nopc As String
        Dim tamponrtf As FixedLengthString

        tamponrtf = New FixedLengthString(2000)

        On Error GoTo err_non_edit_rtf

        dr = bdd.OpenRecordset("Select * from praticien " & _
                    "where idps = " & identtableprat & " And noidentfac is not null And cleidentfac is not null",  )
        If Not dr.EOF Then
            nopc = dr("noidentfac").Value & dr("cleidentfac").Value
        Else
            nopc = ""
        End If
        dr.Close()
        dr = Nothing

        If Len(nopc) < 9 Then nopc = ""


        repertoiredest = My.Application.Info.DirectoryPath & "\"
        repertoiredest = repertoiredest & nopc & nommodele

        If Dir(repertoiredest) = "" Then
            ' Unlike the other two routines, a missing generic template ends the routine without
            ' any message and no file is written.
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) = "" Then Exit Sub
            FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, repertoiredest)
        End If

        replace_rtf(repertoiredest, nomfichier, "")

        Exit Sub
err_non_edit_rtf:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Copies the RTF template namefichier into namefichierd one character at a time, replacing
    ''' %TOKEN markers with invoice, card, beneficiary and patient data held in globals. nametitre
    ''' is not used.
    ''' </summary>
    Public Sub replace_rtf(ByRef namefichier As String, ByRef namefichierd As String, ByRef nametitre As String)
        Dim lechar, suivant, car As String
        Dim scel As Short
        Dim a As Double
        Dim ii As Short
        Dim nameactes As String = ""
        Dim basebase As String
        Dim dtex1t As String
        Cursor.Current = Cursors.WaitCursor
        ' The handler is armed before the files are opened, so a failure to open either file
        ' closes both and restores the cursor.
        On Error GoTo erregister
        ' The fixed file numbers 1 and 2 must not already be open elsewhere, or FileOpen raises
        ' and the handler runs.
        FileOpen(1, namefichier, OpenMode.Input, , , 255)
        FileOpen(2, namefichierd, OpenMode.Output)
        Dim lacha As String = ""

        basebase = ""
        While Not EOF(1)
            ' Reading one character at a time lets a token be detected at any position without
            ' parsing the RTF.
            lechar = InputString(1, 1)
            Select Case lechar
                ' Carriage returns are dropped; each line feed flushes the buffered line with
                ' PrintLine, which writes its own line ending.
                Case Chr(13)
                Case Chr(10)
                    PrintLine(2, lacha)
                    lacha = ""
                Case Else
                    If lechar = "%" Then

                        ' Reads the token name up to the first space, comma, period, slash, line
                        ' break, ")", "{", "}" or "\". The delimiter ends up as the last character
                        ' of car.
                        car = ""
                        Do While lechar <> " " And lechar <> "," And lechar <> "." And lechar <> "/" And
                            lechar <> Chr(10) And lechar <> Chr(13) And lechar <> ")" And lechar <> "{" _
                            And lechar <> "}" And lechar <> "\"
                            lechar = InputString(1, 1)
                            car = car & lechar
                        Loop
                        ' The delimiter is kept aside and written back after the replacement, so
                        ' "%NOM}" keeps its closing brace.
                        dtex1t = Right(car, 1)

                        ' Token matching is case-insensitive: "%nom " and "%NOM " both give NOM.
                        car = UCase(Trim(Left(car, Len(car) - 1)))
                        ' ACTESFACTURE plus two digits asks for one table row: "%ACTESFACTURE03 "
                        ' gets row 3 from editionactesfacture, and scel receives how many \cell
                        ' markers that row holds.
                        If Len(car) = 14 And Left(car, 12) = "ACTESFACTURE" Then
                            editionactesfacture(Val(Right(car, 2)), car, scel)
                            ' When the row number is past the last row, car comes back empty and
                            ' the template's own cells are left in place.
                            If car <> "" Then
                                If Not EOF(1) And scel > 0 Then
                                    ' Drops template text up to a brace, counting a "\cell" marker
                                    ' only when nothing but spaces came before it since the last
                                    ' count, until scel markers have been consumed. The generated
                                    ' row replaces them.
                                    Do
                                        suivant = InputString(1, 1)
                                        If suivant = "}" Or suivant = "{" Then
                                            Exit Do
                                        End If
                                        basebase = basebase & suivant
                                        If Trim(basebase) = "\cell" Or Trim(basebase) = "cell" Then
                                            scel = scel - 1
                                            basebase = ""
                                        End If
                                    Loop While scel <> 0
                                    ' After the skipped cells one more character is discarded, and
                                    ' the next one too if it is a space. When a brace stopped the
                                    ' loop nothing more is discarded, but the brace is not written.
                                    If suivant <> "'" And suivant <> "}" And suivant <> "{" Then
                                        suivant = InputString(1, 1)
                                        If suivant = " " Then
                                            suivant = InputString(1, 1)
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            ' Computed for every non-table token, including those that do not use
                            ' it.
                            a = getBaseRembTotale()
                            Select Case car
                                ' When situcps was loaded by charger_cps_manuelle, fields 8, 1,
                                ' 12, 14 and 15 hold the billing number, mode of practice,
                                ' convention code and the two zones. The number is split into 2, 1
                                ' and 5+1 digit groups and each zone is padded to two digits.
                                Case "IDPS" : car = Mid(situcps(situec).Fields(8), 1, 2) & " " & Mid(situcps(situec).Fields(8), 3, 1) & " " & _
                                    Mid(situcps(situec).Fields(8), 4, 5) & Mid(situcps(situec).Fields(8), 9, 1) & " " & _
                                    situcps(situec).Fields(1) & " " & situcps(situec).Fields(12) & " " & _
                                    Format(situcps(situec).Fields(14), "00") & "  " & Format(situcps(situec).Fields(15), "00")
                                ' Str puts a leading space before a positive number.
                                Case "NUMERO" : car = Str(facfse.ident.nofse(1))
                                Case "PRESCRIPTEUR" : car = facfse.ident.nomprescrip
                                Case "NUMPRESCRIPTEUR" : car = facfse.ident.idprescripteur
                                ' Joins up to 201 entered acts with RTF paragraph breaks and stops
                                ' at the first empty entry. An act's date is prefixed only when it
                                ' differs from the FSE date.
                                Case "ACTES"
                                    car = ""
                                    For ii = 0 To 200
                                        If saisiefse(ii).prestasaisie = "" Then Exit For
                                        If ii > 0 Then
                                            car = car & "\par "
                                        Else
                                            car = ""
                                        End If
                                        If saisiefse(ii).datesaisie <> Format(facfse.ident.datfse, "dd/mm/yyyy") Then
                                            car = car & saisiefse(ii).datesaisie & "  "
                                        End If
                                        car = car & Trim(saisiefse(ii).prestasaisie)
                                    Next
                                Case "BASEREMB" : car = Format(a, "#######0.00")
                                Case "DEPASSEMENT" : car = Format(facfse.ident.mttotal - a, "#######0.00")
                                Case "MTRECU" : car = Format(facfse.ident.montanttotalregle, "#######0.00")
                                Case "SECU" : car = Trim(VITALE.assure.Fields(VITALE_NUMERO_IMMAT))


                                ' A stored FSE date equal to "00:00:00" falls back to today with a
                                ' two-digit year; otherwise the year has four digits.
                                Case "DATE"
                                    If Stockage.sto_fse.datfse = "00:00:00" Then
                                        car = Format(Now, "dd/mm/yy")
                                    Else
                                        car = Format(Stockage.sto_fse.datfse, "dd/mm/yyyy")
                                    End If
                                Case "DATJOUR" : car = Format(Now, "dd mmm yyyy")
                                Case "RGEM" : car = Format(VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE), "0")

                                ' With benec 0 or less the token is replaced by nothing.
                                Case "NOIMMAT" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
                                Case "NUMSECU" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
                                Case "CLEIMMAT" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
                                Case "CLESECU" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
                                Case "REGIME" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_CODE_REGIME)
                                Case "CAISSE" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                                Case "CENTRE" : If benec <= 0 Then car = "" : Exit Select
                                    car = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
                                Case "NOM" : If benec <= 0 Then car = "" : Exit Select
                                    car = Trim(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))
                                Case "NOMPS" : car = bloc1cps.Fields(5)
                                Case "PRENOMPS" : car = bloc1cps.Fields(6)
                                Case "ADRESSEPS" : car = ""
                                Case "TITRE" : car = ""
                                Case "NOMPATIENT" : If benec <= 0 Then car = "" : Exit Select
                                    car = Trim(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))

                                Case "PRENOM" : If benec <= 0 Then car = "" : Exit Select
                                    car = Trim(VITALE.benef(benec).Fields(VITALE_PRENOM))
                                Case "PRENOMPATIENT" : If benec <= 0 Then car = "" : Exit Select
                                    car = Trim(VITALE.benef(benec).Fields(VITALE_PRENOM))

                                Case "DATNAIS" : If benec <= 0 Then car = "" : Exit Select
                                    ' The stored date is read as yyyymmdd and rewritten as
                                    ' dd/mm/yyyy.
                                    car = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                                    Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)
                                Case "DATE_DE_NAISSANCE" : If benec <= 0 Then car = "" : Exit Select
                                    car = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                                    Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)
                                Case "SOINSACCIDENT1" : If facfse.ident.accfse = "O" Then
                                        car = "Soins en rapport avec un accident"
                                    Else
                                        car = ""
                                    End If
                                Case "SOINSALD" : If facfse.ident.aldfse = "O" Then
                                        car = "Soins en rapport avec l'ALD du patient"
                                    Else
                                        car = ""
                                    End If
                                Case "SOINSPREVENTION" : If facfse.ident.actionprevention = True Then
                                        car = "Soins en rapport avec un acte de prévention"
                                    Else
                                        car = ""
                                    End If
                                Case "SOINSNOUVEAUNE" : If facfse.ident.actenouveaune = True Then
                                        car = "Soins destiné à un nouveau-né"
                                    Else
                                        car = ""
                                    End If
                                Case "DATEACCIDENT" : If facfse.ident.accfse = "O" Or facfse.ident.en_accident_de_travail Then
                                        car = "Du : " & facfse.ident.dateaccmat
                                    Else
                                        car = ""
                                    End If
                                Case "SOINSACCIDENT2" : If facfse.ident.accfse = "O" Then
                                        car = "OUI"
                                    Else
                                        car = "NON"
                                    End If
                                Case "NATUREASSURANCE"
                                    If facfse.ident.matfse = "O" Then
                                        car = nameactes
                                    Else
                                        If facfse.ident.en_accident_de_travail Then
                                            car = "Accident du Travail"
                                        Else
                                            car = "Maladie"
                                        End If
                                    End If
                                Case "CODECOUVERTURE"
                                    ' Concatenates the ALD text and the situation text for the
                                    ' beneficiary, both evaluated at date_de_reference_AMO.
                                    car = Trim(interface_entree_vitale.voirald(benec, date_de_reference_AMO, date_de_reference_AMO)) & _
                                                Trim(vbcartevitale.voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), _
                                                date_de_reference_AMO, date_de_reference_AMO))

                                Case "NOMASSURE", "NOMASSU" : car = patient(indpat).nomass

                                Case "PRENOMASSURE", "PRENOMASSU" : car = patient(indpat).prenomass

                                Case "CONTRATMUTUELLE" : car = facfse.ident.cc.contrat
                                Case "AMCCONTRAT" : car = facfse.ident.cc.contrat
                                Case "AMCAIGUILLAGE" : car = facfse.ident.cc.aiguillage
                                Case "AMCROUTAGE" : car = facfse.ident.cc.Routage
                                Case "AMCHOTE" : car = facfse.ident.cc.hote
                                Case "AMCDOMAINE" : car = facfse.ident.cc.domaine
                                Case "AMCINDICTRT" : car = facfse.ident.cc.indictrt
                                Case "AMCTYPECONV" : car = facfse.ident.cc.typeconvention
                                Case "AMCADHERENT" : car = facfse.ident.cc.noadherent
                                Case "TOTALFAC" : car = Format(ssvfse.montantf1910, "#######0.00")
                                Case "TOTALAMO" : car = Format(ssvfse.montantr1910, "#######0.00")
                                Case "TOTALASS" : car = Format(ssvfse.montanta1910, "#######0.00")
                                Case "TOTALAMC1" : car = Format(ssvfse.montantc1910, "#######0.00")
                                Case "TOTALAMC2" : car = Format(ssvfse.montantc1910, "#######0.00")
                                ' Other tokens are looked up in the patient data; a known one with
                                ' no patient data gives nothing. Unresolved ones get their "%" back
                                ' and pass through, now in upper case.
                                Case Else
                                    Dim info As String = ""
                                    If interface_librairie.getInfoRtfDeBasePatient(car, info) Then
                                        car = info
                                    Else
                                        car = "%" & car
                                    End If


                            End Select
                        End If
                        ' The replacement is followed by the saved delimiter and appended to the
                        ' current line like an ordinary character.
                        lechar = car & dtex1t
                    End If
                    lacha = lacha & lechar
            End Select

        End While
        ' Writes the last line even when the file does not end with a line feed.
        PrintLine(2, lacha)

        FileClose(1)
        FileClose(2)

        Cursor.Current = Cursors.Default
        Exit Sub
' Shows only the error number, then closes both files and restores the cursor, so a partial output
' file may remain.
erregister:
        MsgBox(Str(Err.Number))
        FileClose(1)
        FileClose(2)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the full path of the program associated with filesource, cut at the first NUL the
    ''' API left in the buffer. It returns an empty string when FindExecutable returns 32 or less,
    ''' or when no NUL is found.
    ''' </summary>
    Public Function findexename(ByRef filesource As String) As String
        Dim i
        Dim b As String
        Dim lestring As String
        Dim c As Short

        findexename = ""
        Dim fullyname As String = Space(255)
        Dim x As String = Trim(filesource)
        Dim y As Object = ""
        If FindExecutable(x, y, fullyname) > 32 Then
            lestring = Trim(fullyname)
            c = Len(lestring)
            ' Trim removes the spaces after the terminator but not the NUL itself, which is why
            ' the loop scans for it; setting i to c ends the loop at the first match.
            For i = 1 To c
                b = Mid(lestring, i, 1)

                If Asc(b) = 0 Or b = "" Then
                    findexename = Left(lestring, i - 1)
                    i = c
                End If
            Next

        Else
            findexename = ""
        End If


    End Function

    ''' <summary>
    ''' Keeps ASCII letters in either case, digits, "é", "è", "*" and "?", and turns every other
    ''' character into "?", so "O'Neil 2" becomes "O?Neil?2". The length never changes.
    ''' </summary>
    Public Function epuresql(ByVal entree As String) As String
        Dim retour As String = ""
        Dim i
        For i = 1 To Len(entree)
            If (Asc(UCase(Mid(entree, i, 1))) > 64 And Asc(UCase(Mid(entree, i, 1))) < 91) Or _
            (Asc(UCase(Mid(entree, i, 1))) > 47 And Asc(UCase(Mid(entree, i, 1))) < 58) Or _
            (Mid(entree, i, 1) = "é") Or (Mid(entree, i, 1) = "è") Or (Mid(entree, i, 1) = "*") Or (Mid(entree, i, 1) = "?") Then
                retour = retour & Mid(entree, i, 1)
            Else
                retour = retour & "?"
            End If
        Next
        epuresql = retour
    End Function

    ''' <summary>
    ''' Sets saisiedetaillee and opens the extra database for specialty codes 50, 37 and 38 to 40.
    ''' saisiedetaillee is reset first, so any other code leaves it False and opens nothing.
    ''' </summary>
    Public Sub voirbaseselonspecialite(ByRef specialite)

        'Permet de gérer suivant la civilité la saisie détaillée + l'ouverture du référentiel dans préparation Facture Detaillée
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
        End Select
    End Sub
    ''' <summary>
    ''' Copies the accounting export settings from the current snappass record into globals, so
    ''' snappass must still be open and positioned. charger_cps_manuelle calls it before closing the
    ''' recordset.
    ''' </summary>
    Public Sub chargerOptionsAg2035()
        varag2035b = videsinull(snappass!chelien)
        varag2035c = videsinull(snappass!cherecettes)
        varag2035n = videsinull(snappass!chenoemie)
        ag_comptee2035 = videsinull(snappass!cpterecettese)
        ag_tiers2035 = videsinull(snappass!cptetiersamo)
        ag_mut2035 = videsinull(snappass!cptetiersmut)
        ag_prf2035 = videsinull(snappass!prefixe)
        ag_optccam2035 = zerosinull(snappass!agoptccam)
    End Sub
    ''' <summary>
    ''' Fills bloc1cps and situcps(indfsem) from the current snappass record, then loads options and
    ''' flags, closes snappass and opens the specialty databases. Callers must have snappass on the
    ''' practitioner's row and must not use it afterwards, since it is set to Nothing here.
    ''' </summary>
    Public Sub charger_cps_manuelle(ByRef indfsem As Integer)

        ' ReDim without Preserve clears both field arrays, so values from a previous card or
        ' practitioner do not remain.
        ReDim bloc1cps.Fields(6)
        ReDim situcps(indfsem).Fields(20)
        ' Sets the practitioner key that the edit routines use in their praticien queries.
        identtableprat = snappass!IdPS.Value
        bloc1cps.Fields(5) = videsinull(snappass!nomps)
        bloc1cps.Fields(4) = videsinull(snappass!codecivilite)
        bloc1cps.Fields(2) = videsinull(snappass!noidentnat)
        bloc1cps.Fields(1) = videsinull(snappass!typidentnat)
        bloc1cps.Fields(6) = videsinull(snappass!prenomps)
        bloc1cps.Fields(0) = videsinull(snappass!typcarteps)
        bloc1cps.Fields(3) = videsinull(snappass!cleidentnat)
        situcps(indfsem).Fields(1) = videsinull(snappass!modeexercice)
        situcps(indfsem).Fields(3) = videsinull(snappass!secteuractivite)
        ' The situation number is stored as the character with that code. Null or 0 gives Chr(1).
        If NullDonneZero(snappass!numerosituation) <> 0 Then
            situcps(indfsem).Fields(0) = Chr(snappass!numerosituation.Value)
        Else
            situcps(indfsem).Fields(0) = Chr(1)
        End If
        situcps(indfsem).Fields(2) = videsinull(snappass!statutexercice)
        situcps(indfsem).Fields(4) = videsinull(snappass!typidentstruc)
        situcps(indfsem).Fields(5) = videsinull(snappass!noidentstruc)
        situcps(indfsem).Fields(6) = videsinull(snappass!cleidentstruc)
        situcps(indfsem).Fields(7) = videsinull(snappass!raisonsocstruc)
        situcps(indfsem).Fields(8) = videsinull(snappass!noidentfac)
        situcps(indfsem).Fields(9) = videsinull(snappass!cleidentfac)
        situcps(indfsem).Fields(10) = videsinull(snappass!noidentremplace)
        situcps(indfsem).Fields(11) = videsinull(snappass!cleidentremplace)
        situcps(indfsem).Fields(12) = videsinull(snappass!codconventionnel)
        situcps(indfsem).Fields(13) = videsinull(snappass!specialite)

        situcps(indfsem).Fields(14) = videsinull(snappass!zonetarifaire)
        situcps(indfsem).Fields(15) = videsinull(snappass!zoneik)
        situcps(indfsem).Fields(16) = videsinull(snappass!agrement1)
        situcps(indfsem).Fields(17) = videsinull(snappass!agrement2)
        situcps(indfsem).Fields(18) = videsinull(snappass!agrement3)
        situcps(indfsem).Fields(19) = videsinull(snappass!habfse)
        situcps(indfsem).Fields(20) = videsinull(snappass!hablot)
        ' Must run before the Close below, because it reads the same record.
        chargerOptionsAg2035()
        medecinavecdepassementpourCMU = CBool(snappass!depcmu.Value)
        medecinreferent = CBool(snappass!referent.Value)

        'charger l'option correspondante à la coordination pour la FSE
        If videsinull(snappass!optioncoordination) = "O" Then
            optioncoordination.Value = "O"
        Else
            optioncoordination.Value = "N"
        End If

        ' After this snappass is Nothing, so any later access to it fails until it is opened
        ' again.
        snappass.Close()
        snappass = Nothing

        ' Field 13 holds the specialty copied from snappass a few lines above.
        voirbaseselonspecialite(situcps(indfsem).Fields(13))
    End Sub
    ''' <summary>
    ''' Clears the complementary-coverage and CMU state and resets the counters of the first
    ''' beneficiary slot before a new patient is handled.
    ''' </summary>
    Public Sub razdonnesspatient()
        vbcartevitale.razcontratcomp()
        vbcartevitale.cetaitunecmu = False
        vbcartevitale.cetaitcmusortant = False
        facfse.ident.cc.numeroAMC = ""
        widentct = 0
        facfse.ident.cc.typecontrat = ""
        Dim auu As Boolean = False
        contratcarte = ""
        Mutuelles.enrmut.nocontrat = ""
        facfse.ident.topcmu = False

        ' Only index 1 is reset, and only when the cbenef array exists.
        If VITALE.cbenef IsNot Nothing Then
            VITALE.cbenef(1).nbperdamo = 0
            VITALE.cbenef(1).nbpercc = 0
            VITALE.cbenef(1).nbmutuelle = 0
            VITALE.cbenef(1).nbpermutuelle = 0
            VITALE.cbenef(1).nbdonneescomp = 0
            VITALE.cbenef(1).nbrufcomp = 0
            VITALE.benef(1).FieldsCount = 0
        End If
        ' auu is local and still False at this test, so forced AMO/AMC data are reset whenever
        ' either forcing count is positive.
        If Not auu Then
            If facfse.ident.nbforcageFACAMO > 0 Or facfse.ident.nbforcageFACAMC > 0 Then
                vbcartevitale.RAZforcageAMO()
                vbcartevitale.RAZforcageAMC()
            End If
        End If
        auu = False
    End Sub
    ''' <summary>
    ''' Builds table row number noligne into S, rows being counted in order: each billed act of each
    ''' entry, a sub-total after each entry, then one grand total. Entry 0 with two acts and entry 1
    ''' with one act give rows 1-2 acts, 3 sub-total, 4 act, 5 sub-total, 6 total. nbcell returns 6
    ''' when a row is built, else 0.
    ''' </summary>
    Public Sub editionactesfacture(ByRef noligne As Short, ByRef S As String, ByRef nbcell As Short)
        Dim k, m As Short
        Dim cellule As String = "\cell"
        Dim cpt As Short = 0
        Dim totchps, totscc As Double
        Dim gtotchps As Double = 0
        Dim gtotscc As Double = 0
        nbcell = 0

        ' Scans at most 201 entries; S is cleared at the first entry so the token text passed in
        ' does not remain in the row.
        For k = 0 To 200

            ' The first entry with an empty act ends the list; inner loops likewise stop at the
            ' first empty presta_Renamed.
            If Not Strfse.saisiefse(k).prestasaisie <> "" Then Exit For
            If k <= 0 Then S = ""
            totchps = 0
            totscc = 0
            For m = 0 To 100
                If Not facfse.prest(saisiefse(k).prestfac(m)).presta_Renamed <> "" Then Exit For
                cpt += 1
                ' Once past the requested row, nothing later can change S, so the routine returns
                ' early.
                If cpt > noligne Then Exit Sub
                If cpt = noligne Then
                    S = S & " " & Strfse.saisiefse(k).datesaisie & cellule
                    S = S & " " & facfse.prest(saisiefse(k).prestfac(m)).detaildent & cellule
                    S = S & " " & facfse.prest(saisiefse(k).prestfac(m)).presta_Renamed & cellule
                    S = S & " " & Format(facfse.prest(saisiefse(k).prestfac(m)).coefficient, "###0.0") & cellule
                    S = S & " " & Format(facfse.prest(saisiefse(k).prestfac(m)).prixunitaire, "######0.00") & cellule
                    S = S & " " & Format(facfse.prest(saisiefse(k).prestfac(m)).montantpaye, "######0.00") & cellule

                    ' The last column is the rounded amount paid when tpamo is not "O"; otherwise
                    ' it is that amount minus the rounded baseremb times tauxremb/100. A payment
                    ' of 30 with a base of 25 at 70 gives 30 minus the rounded 17.5.
                    If facfse.ident.tpamo <> "O" Then
                        S = S & " " & Format(donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).montantpaye), "######0.00")
                    Else
                        S = S & " " & Format(donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).montantpaye) - donfds.arrondi1(donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).baseremb) * facfse.prest(saisiefse(k).prestfac(m)).tauxremb / 100), "######0.00")
                    End If

                    ' Seven values separated by six \cell markers; replace_rtf then skips six
                    ' template cells.
                    nbcell = 6
                    'gestion des sous totaux et total
                End If
                ' Sub-totals and grand totals always use the amount-minus-reimbursement form,
                ' whatever tpamo holds.
                totchps = totchps + facfse.prest(saisiefse(k).prestfac(m)).montantpaye
                totscc = totscc + donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).montantpaye) - donfds.arrondi1(donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).baseremb) * facfse.prest(saisiefse(k).prestfac(m)).tauxremb / 100)

                gtotchps += facfse.prest(saisiefse(k).prestfac(m)).montantpaye
                gtotscc += donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).montantpaye) - donfds.arrondi1(donfds.arrondi1(facfse.prest(saisiefse(k).prestfac(m)).baseremb) * facfse.prest(saisiefse(k).prestfac(m)).tauxremb / 100)

            Next

            ' The sub-total row holds a label, four empty cells, the paid total and the remaining
            ' total, again six markers.
            cpt += 1
            If cpt = noligne Then
                S = S & " Sous-total :" & cellule & cellule & cellule & cellule & cellule
                S = S & " " & Format(totchps, "######0.00") & cellule & " " & Format(totscc, "######0.00")
                nbcell = 6
            End If

        Next
        ' The grand total is counted after the last entry, so it is the highest row number.
        cpt += 1
        If cpt = noligne Then
            S = S & " Total" & cellule & cellule & cellule & cellule & cellule
            S = S & " " & Format(gtotchps, "######0.00") & cellule & " " & Format(gtotscc, "######0.00")
            nbcell = 6
        End If
    End Sub
End Module
