' Reads list-view column layouts from an INI section named after the form, builds and sizes the
' ListView headers, fills rows from a DAO recordset, and works out sort strings when a header is
' clicked. initliste must run first. It fills the shared colaff and champaff arrays, copying the
' section from TClistes.ini in the application folder through majpointinidepuismodele when the
' section is missing. remplirliste, resizeliste, inittri and the lookup helpers then read those
' arrays. Each configuration slot k has a display position, header text, width, alignment, field
' name, format and two sort keys. Option Compare Text makes every string comparison here
' case-insensitive, including field names and header texts.
Option Compare Text
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Module impfds
    Public nomimpfds As String
    Public prenomimpfds As String
    Public secuimpfds As String
    Public clesecuimpfds As String
    Public Rgimpfds As String
    Public PSimpfds As String
    Public psorienteur As String
    Public psprenomorienteur As String

    Public RCCimpfds As String
    Public triencourscomp As String = ""
    Public descencourscomp As String = ""
    Public triencours2comp As String = ""


    ''''''''''''Type'''''''''''''''''


    Public Structure colaff
        ''' <summary>
        ''' Number of slots currently loaded. initliste reloads the arrays only when this differs
        ''' from the INI count, so an edited section that keeps the same count is not re-read.
        ''' </summary>
        Dim nbcol As Short
        Dim majcons As Short
        Dim focus As Short
        ''' <summary>
        ''' Index 0 holds the column count. Entry k is the display position (1-based) of slot k, so
        ''' slot order and on-screen order can differ.
        ''' </summary>
        Dim colno() As Short
        Dim coltext() As String
        ''' <summary>
        ''' Width in thousandths of the ListView width, applied by resizeliste.
        ''' </summary>
        Dim colwidth() As Short
        Dim colalignment() As Short
        ''' <summary>
        ''' Primary sort key for the slot. When the INI gives none, initliste uses the slot's field
        ''' name.
        ''' </summary>
        Dim coltri1() As String
        Dim coltri2() As String
    End Structure
    Public Structure champaff
        ''' <summary>
        ''' Recordset field name per slot, indexed from 1 like the colaff arrays. The name
        ''' "numéroligne" in display position 1 shows the row number instead of a field.
        ''' </summary>
        Dim chnom() As String
        Dim chtype() As Short
        Dim chfmt() As String
    End Structure
    Public colaffcomp As colaff
    Public chcomp As champaff


    Public Champ() As String
    Public nochamp As Integer
    ''' <summary>
    ''' Last section name for which majpointinidepuismodele showed its missing-section message. It
    ''' stops the same message from repeating while that section stays absent.
    ''' </summary>
    Private af As String

    Public Function rechercheactes(ByRef jour As Object, ByRef moi As Object, ByRef an As Object) As Integer

    End Function

    Public Sub Bidon()

    End Sub


    'REM -----------------------------------------------------------------------------

    Public Function champdelacolonne(ByRef tableau As colaff, ByRef colonne As Object) As Short
        Dim i, j As Short
        ' Maps a display position back to its slot. It returns 0 when nothing is loaded and -1
        ' when no slot has that position. Example: colno = {3, 2, 3, 1} means position 1 is found
        ' at slot 3, so the result is 3.
        If tableau.nbcol = 0 Then Exit Function
        For i = 1 To tableau.colno(0)
            If tableau.colno(i) = colonne Then
                champdelacolonne = i
                Exit Function
            End If
        Next i
        champdelacolonne = -1
    End Function

    'REM ---------------------------------------------------------------------------
    Public Function contenulistview(ByRef liste As Object, ByRef selitem As Object, ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String) As String
        Dim colonneachercher As Integer
        colonneachercher = colonneduchamp(tableauc, tableau, champbase)
        ' Display position 1 is the item's own Text. Position n > 1 is SubItems(n - 1). Example: a
        ' field shown at position 3 is read from SubItems(2). An unknown field yields "".
        If colonneachercher < 0 Then
            contenulistview = ""
            Exit Function
        ElseIf colonneachercher = 1 Then
            contenulistview = liste.ListItems(selitem).Text
        Else
            contenulistview = liste.ListItems(selitem).SubItems(colonneachercher - 1)
        End If
    End Function
    'REM --------------------------------------------------------------------------
    Public Function colonneduchamp(ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String) As Short
        Dim i As Short
        Dim k As Integer
        ' Scans slots in order and returns the display position of the first slot whose field name
        ' matches. It returns -1 when nothing matches, including when no slots are loaded.
        For i = 1 To tableauc.nbcol
            If tableau.chnom(i) = champbase Then
                colonneduchamp = tableauc.colno(i)
                Exit Function
            End If
        Next

        colonneduchamp = -1
    End Function

    'REM ---------------------------------------------------------------------------
    Public Sub charge_ecran_liste(ByRef Champ As Object, ByRef tableauc As colaff, ByRef tableau As champaff, ByRef champbase As String, ByRef lstv As Object)
        Dim colonne As Integer
        colonne = colonneduchamp(tableauc, tableau, champbase)
        ' When the field is not shown in the list, Champ.Text is left unchanged.
        If colonne > 1 Then
            Champ.Text = lstv.SelectedItem.SubItems(colonne - 1)
        ElseIf colonne = 1 Then
            Champ.Text = lstv.SelectedItem.Text
        Else
        End If
    End Sub
    'REM ---------------------------------------------------------------------------
    Public Function initliste(ByRef colaffa As colaff, ByRef Ch As champaff, ByRef frm As Object, ByRef versqui As ListView) As Integer

        Dim entete() As System.Windows.Forms.ColumnHeader
        Dim nomliste, fich As String
        Dim i, kc, nbcol, col As Short
        Dim temp As New VB6.FixedLengthString(255)
        ' Items and headers are cleared before the section is read, so a failed load leaves an
        ' empty list with no columns.
        versqui.Items.Clear()

        versqui.Columns.Clear()

        versqui.Font = New System.Drawing.Font("Arial", 8)
        ' The section is "<form name>_liste" in the file named by tcecini.
        nomliste = frm.Name & "_liste"
        fich = tcecini
        nbcol = GetPrivateProfileint(nomliste, "colnb", 0, fich)
        ' A zero or missing count triggers a copy from the model file. On failure the function
        ' jumps to the end and returns -1. After a copy the count is read again with a default of
        ' 1.
        If nbcol = 0 Then
            ' On success majpointinidepuismodele returns 0, so initliste also ends with 0 on this
            ' path, as it does when no copy was needed.
            initliste = majpointinidepuismodele(nomliste, fich)
            If initliste < 0 Then GoTo initliste2
            nbcol = GetPrivateProfileint(nomliste, "colnb", 1, fich)
        End If

        ' The arrays are reallocated and reloaded only when the slot count changes, so forms
        ' sharing the same structures keep cached layouts.
        If colaffa.nbcol <> nbcol Then

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ReDim colaffa.colno(nbcol)
            ReDim colaffa.coltext(nbcol)
            ReDim colaffa.colwidth(nbcol)
            ReDim colaffa.colalignment(nbcol)
            ReDim colaffa.coltri1(nbcol)
            ReDim colaffa.coltri2(nbcol)
            ReDim Ch.chnom(nbcol)
            ReDim Ch.chfmt(nbcol)

            colaffa.colno(0) = nbcol
            colaffa.nbcol = nbcol
            For kc = 1 To nbcol
                ' Per-slot defaults: position = slot number, width 100, alignment 0, empty texts.
                colaffa.colno(kc) = GetPrivateProfileint(nomliste, "colaff" & Trim(Str(kc)), kc, fich)
                temp.Value = Space(255)
                col = GetPrivateProfileString(nomliste, "colt" & Trim(Str(kc)), "", temp.Value, 255, fich)
                ' GetPrivateProfileString returns the number of characters copied, and Left drops
                ' the space padding of the 255-character buffer.
                colaffa.coltext(kc) = Left(temp.Value, col)
                colaffa.colwidth(kc) = GetPrivateProfileint(nomliste, "colw" & Trim(Str(kc)), 100, fich)
                colaffa.colalignment(kc) = GetPrivateProfileint(nomliste, "cola" & Trim(Str(kc)), 0, fich)
                temp.Value = Space(255)
                col = GetPrivateProfileString(nomliste, "c" & Trim(Str(kc)), "", temp.Value, 255, fich)
                Ch.chnom(kc) = Left(temp.Value, col)
                temp.Value = Space(255)
                col = GetPrivateProfileString(nomliste, "cols" & Trim(Str(kc)) & "1", Ch.chnom(kc), temp.Value, 255, fich)
                colaffa.coltri1(kc) = Left(temp.Value, col)
                temp.Value = Space(255)
                col = GetPrivateProfileString(nomliste, "cols" & Trim(Str(kc)) & "2", "", temp.Value, 255, fich)
                colaffa.coltri2(kc) = Left(temp.Value, col)
                temp.Value = Space(255)
                col = GetPrivateProfileString(nomliste, "f" & Trim(Str(kc)), "", temp.Value, 255, fich)
                Ch.chfmt(kc) = Left(temp.Value, col)
            Next

        End If

        ' Headers are added in display order by looking up the slot for each position. A position
        ' with no slot gets no header, so the ListView can end up with fewer columns than nbcol.
        For kc = 0 To nbcol - 1
            ReDim Preserve entete(kc)
            entete(kc) = New System.Windows.Forms.ColumnHeader
            col = champdelacolonne(colaffa, kc + 1)
            If col > 0 Then
                entete(kc).Text = colaffa.coltext(col)
                entete(kc).TextAlign = colaffa.colalignment(col)
                versqui.Columns.Add(entete(kc))
            End If
        Next
        ' Widths are set only after the headers exist, because resizeliste indexes versqui.Columns
        ' by position.
        resizeliste(colaffa, Ch, frm, versqui)
        versqui.Refresh()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
initliste2:
    End Function
    'REM ----------------------------------------------------------------------------------------
    Public Function resizeliste(ByRef colaff As colaff, ByRef Ch As champaff, ByRef frm As Form, ByRef versqui As ListView) As Integer

        Dim col As Integer
        Dim kc As Short
        Dim n As Integer
        ' Each header width is colwidth × list width / 1000. Example: colw = 250 on an 800-pixel
        ' list gives 200 pixels, and the result is rounded to an integer on assignment.
        For kc = 0 To colaff.colno(0) - 1
            col = champdelacolonne(colaff, kc + 1)

            versqui.Columns(kc).Width = colaff.colwidth(col) * versqui.Width / 1000 'erreur 9 sur allocation
        Next
    End Function
    'REM ----------------------------------------------------------------------------------------

    Public Function majpointinidepuismodele(ByRef nf As Object, ByRef pi As Object) As Integer
        Dim col As Integer
        Dim kc, n As Integer
        Dim nomliste, fichini, ret As String
        Dim temp As New VB6.FixedLengthString(255)
        nomliste = "TClistes"
        ' The model file is TClistes.ini in the application directory. A zero column count there
        ' means the section is absent.
        col = GetPrivateProfileint(nf, "colnb", 0, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
        If col = 0 Then
            ' The message is shown once per section name in a row, and the function returns -1
            ' whether or not it is shown.
            If af <> nf Then
                MsgBox("Affichage de la liste impossible : " & vbCrLf & "Section [" & nf & "] absente du fichier de définition " & vbCrLf & My.Application.Info.DirectoryPath & "\" & nomliste & ".ini" & vbCrLf & "Contactez le service technique")
                af = nf
            End If
            majpointinidepuismodele = -1
            Exit Function
        End If

        ' The count is written first. Each key is then copied only when it is non-empty in the
        ' model, so absent keys fall back to initliste's defaults. The function returns 0 on
        ' success.
        n = WritePrivateProfileString(nf, "colnb", Trim(Str(col)), pi)
        For kc = 1 To col
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "colaff" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "colaff" & Trim(Str(kc)), Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "colt" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "colt" & Trim(Str(kc)), Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "colw" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "colw" & Trim(Str(kc)), Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "cola" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "cola" & Trim(Str(kc)), Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "c" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "c" & Trim(Str(kc)), Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "cols" & Trim(Str(kc)) & "1", "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "cols" & Trim(Str(kc)) & "1", Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "cols" & Trim(Str(kc)) & "2", "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "cols" & Trim(Str(kc)) & "2", Left(temp.Value, n), pi)
            temp.Value = Space(255)
            n = GetPrivateProfileString(nf, "f" & Trim(Str(kc)), "", temp.Value, 255, My.Application.Info.DirectoryPath & "\" & nomliste & ".ini")
            If n > 0 Then n = WritePrivateProfileString(nf, "f" & Trim(Str(kc)), Left(temp.Value, n), pi)

        Next

    End Function
    'REM-----------------------------------------------------------------------------

    Public Function remplirliste(ByRef colaffa As colaff, ByRef Ch As champaff, ByRef frm As Object, ByRef versqui As ListView, ByRef rsa As DAO.Recordset) As Integer
        '' Affiche les données de rsa.fields() dans l'ordre déterminé par pointini
        Dim reply, jmax, j As Integer
        Dim ligvide(0) As Object
        Dim listitem As Object
        Dim essai, nomliste, fichini As String
        Dim ligne, e, k As Integer
        '' colaffa.coltext & colaffa.colno sont fixés par l'appel à la fonction initliste"
        ''
        versqui.Visible = False
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        While rsa.EOF = False
            jmax += 1
            ' Row numbers run from 1. jmax counts the records added and becomes the return value.
            ReDim Preserve ligvide(jmax)

            ' A new item starts with one subitem, its Text at index 0. Subitems added later
            ' therefore take indices 1, 2, … in display order.
            listitem = versqui.Items.Add("")
            nomliste = frm.Name & "_liste"
            fichini = tcecini

            ' The INI count is read again for every record, with the same model-copy fallback as
            ' initliste. It decides how many display positions are filled.
            j = GetPrivateProfileint(nomliste, "colnb", 0, fichini)

            If j = 0 Then
                majpointinidepuismodele(nomliste, fichini)
                j = GetPrivateProfileint(nomliste, "colnb", 1, fichini)
            End If
            For ligne = 1 To j
                ' e is the slot for this display position. Unmapped positions and slots without a
                ' field name skip the recordset.
                e = champdelacolonne(colaffa, ligne)
                If e > 0 AndAlso Ch.chnom(e) <> "" Then
                    If ligne = 1 Then
                        ' The row number is formatted with "##0" instead of the slot's format, so
                        ' row 7 shows as "7".
                        If Ch.chnom(e) = "numéroligne" Then
                            listitem.Text = VB6.Format(jmax, "##0")
                        ElseIf rsa.Fields(Ch.chnom(e)).Type = 0 Then
                            listitem.Text = VB6.Format(zerosinull(rsa.Fields(Ch.chnom(e))), Ch.chfmt(e))
                        ElseIf rsa.Fields(Ch.chnom(e)).Type = 8 Then
                            listitem.Text = VB6.Format(rsa.Fields(Ch.chnom(e)).Value, Ch.chfmt(e))
                        Else
                            listitem.Text = VB6.Format(videsinull(rsa.Fields(Ch.chnom(e))), Ch.chfmt(e))
                        End If
                    Else
                        ' The empty subitem is added before it is filled so that SubItems(ligne -
                        ' 1) exists. Example: at position 2 the count becomes 2, so index 1 is
                        ' valid.
                        listitem.subitems.add("")
                        If rsa.Fields(Ch.chnom(e)).Type = 0 Then
                            listitem.SubItems(ligne - 1) = VB6.Format(zerosinull(rsa.Fields(Ch.chnom(e))), Ch.chfmt(e))
                        ElseIf rsa.Fields(Ch.chnom(e)).Type = 8 Then
                            listitem.SubItems(ligne - 1).Text = VB6.Format(rsa.Fields(Ch.chnom(e)).Value, Ch.chfmt(e))
                        Else
                            listitem.SubItems(ligne - 1).text = VB6.Format(videsinull(rsa.Fields(Ch.chnom(e))), Ch.chfmt(e))
                        End If
                    End If
                ElseIf ligne > 1 Then
                    ' Unmapped positions after the first still get an empty subitem, which keeps
                    ' later columns aligned with their headers.
                    listitem.subitems.add("")
                End If
            Next
            rsa.MoveNext()
        End While
        versqui.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The recordset is left at EOF when the function returns.
        Return jmax
    End Function
    'REM ------------------------------------------------------------------------------
    Public Sub inittri(ByRef colh As Object, ByRef colaffa As colaff, ByRef triencoursa As Object, ByRef triencours2a As Object, ByRef descencoursa As Object)
        Dim k As Short
        Dim tmp As String
        ' The previous primary key is kept to tell a repeat click from a new column.
        tmp = triencoursa
        For k = 1 To colaffa.colno(0)
            ' The clicked header text is matched against each slot's header text. coltri2 is
            ' stored with a leading ", " so it can follow the primary key directly.
            If colh = colaffa.coltext(k) Then
                triencoursa = colaffa.coltri1(k)
                If colaffa.coltri2(k) = "" Then
                    triencours2a = ""
                Else
                    triencours2a = ", " & colaffa.coltri2(k)
                End If
                Exit For
            End If
        Next
        ' Same primary key (same column clicked again, or no header matched) toggles between ""
        ' and " desc". A different column resets to ascending. Example: clicking "Nom" twice gives
        ' "" and then " desc".
        If (tmp = triencoursa) Then
            If descencoursa = "" Then
                descencoursa = " desc"
            Else
                descencoursa = ""
            End If
        Else
            descencoursa = ""
        End If
    End Sub


End Module
