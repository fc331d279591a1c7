' Both subs fill a receipt template in RTF, using a copy kept for each practitioner. They read the
' practitioner's billing identifier from the `praticien` table through `bdd` and `identtableprat`,
' and prefix it to the template name. If that copy does not exist yet, it is seeded from the
' generic template. `edit_rtf_direct` then either opens the template in an editor or fills it into
' `nomfichier` with `replace_rtf` and prints that file. `non_edit_rtf` only does the fill.
Option Compare Text
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module gmanuelle
    Public Sub edit_rtf_direct(ByRef EditerModele As Boolean, ByRef nommodele As String, ByRef nomfichier As String)
        Dim messageerr As New FixedLengthString(30000)
        Dim nomimprimante As String
        Dim instimp As String
        Dim l As Object
        Dim p As String

        ' Any error, including a database or file failure, ends the sub with its message.
        On Error GoTo L0
        Dim inifile As String
        Dim NomFichierMofid As String
        Dim rsprat As DAO.Recordset
        Dim noidentfac As String
        ' Only rows where both identifier parts are set come back, and the two parts joined
        ' together become the file name prefix.
        rsprat = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
        If rsprat.EOF = False Then
            noidentfac = rsprat.Fields("noidentfac").Value & rsprat.Fields("cleidentfac").Value
        Else
            noidentfac = ""
        End If
        ' A joined identifier under 9 characters is dropped, so the generic template name is used
        ' without a prefix.
        If Len(noidentfac) < 9 Then
            noidentfac = ""
        End If
        rsprat.Close()
        rsprat = Nothing
        inifile = My.Application.Info.DirectoryPath & "\"
        inifile = inifile & noidentfac & nommodele
        ' The practitioner copy is seeded from the generic template, so later edits change only
        ' that copy. With an empty prefix both paths are the same file, so a missing file ends up
        ' at the message.
        If Dir(inifile) = "" Then
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) <> "" Then

                FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, inifile)
            Else
                MsgBox("Impossible de trouver le modèle de reçu")
                Exit Sub
            End If
        End If
        If EditerModele Then
            ' When the `utittx` option is 1, the editor is found from the output file name by
            ' `findexename`. Otherwise `fisipad.exe` is run from the application folder if present
            ' there, and from c:\Transcam if not.
            If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then
                NomFichierMofid = findexename(nomfichier)
                If Dir(NomFichierMofid) <> "" Then
                    l = Shell(Chr(34) & NomFichierMofid & Chr(34) & " " & Chr(34) & inifile & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            Else
                If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                    l = Shell("c:\Transcam\fisipad.exe " & Chr(34) & inifile & Chr(34), AppWinStyle.MaximizedFocus)
                Else
                    l = Shell(Chr(34) & My.Application.Info.DirectoryPath & "\fisipad.exe" & Chr(34) & " " & Chr(34) & inifile & Chr(34), AppWinStyle.MaximizedFocus)
                End If
            End If
        Else
            ' The filled output file, not the template, is what gets printed.
            replace_rtf(inifile, nomfichier, "")

            nomimprimante = Space(255)
            ' The API returns the number of characters copied, so `Left` trims the padded buffer
            ' down to the configured printer name.
            l = GetPrivateProfileString("options", "printerrecu", "", nomimprimante, 250, tcecini)
            instimp = Left(nomimprimante, l)

            Dim start_info As New System.Diagnostics.ProcessStartInfo(nomfichier)
            start_info.UseShellExecute = True

            Dim i As Integer
            ' The printer name is passed as the `PrintTo` argument only if it matches an installed
            ' printer; otherwise the arguments stay empty.
            For i = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                p = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Item(i)
                If instimp = p Then
                    start_info.Arguments = Chr(34) & instimp & Chr(34)
                    Exit For
                End If
            Next
            start_info.Verb = "PrintTo"
            Dim p2 As Process = Process.Start(start_info)
        End If
L0:
        ' Normal completion also falls through to here, but `Err.Number` is then 0, so a message
        ' shows only on failure.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same template resolution as `edit_rtf_direct`, but a missing generic template exits
    ''' silently with no message.
    ''' </summary>
    Public Sub non_edit_rtf(ByRef nommodele As String, ByRef nomfichier As String)
        Dim inifile As String
        Dim messageerr As New FixedLengthString(2000)
        Dim rsprat As DAO.Recordset
        Dim noidentfac As String
        On Error GoTo L0
        rsprat = bdd.OpenRecordset("Select * from praticien where idps = " & identtableprat & " And noidentfac is not null And cleidentfac is not null")
        If rsprat.EOF = False Then
            noidentfac = rsprat.Fields("noidentfac").Value & rsprat.Fields("cleidentfac").Value
        Else
            noidentfac = ""
        End If
        If Len(noidentfac) < 9 Then
            noidentfac = ""
        End If
        rsprat.Close()
        rsprat = Nothing
        inifile = My.Application.Info.DirectoryPath & "\"
        inifile = inifile & noidentfac & nommodele
        If Dir(inifile) = "" Then
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) <> "" Then

                FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, inifile)
            Else
                Exit Sub
            End If
        End If
        replace_rtf(inifile, nomfichier, "")
L0:
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
        End If
    End Sub

End Module
