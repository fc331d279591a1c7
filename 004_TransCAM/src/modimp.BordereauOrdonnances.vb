' Prints a slip of the rows selected in a grid, grouped first by the two-character code at
' positions 2–3 of column 10 and then by the lot number after the slash in column 1.
' impression_bordereau_ORDONNANCES walks the rows and writes a total line each time the group or
' lot changes. It calls entetedatepage_ordonnances to start each page with its header lines.
' Output goes through the shared mimpgrid state to a preview form (-1), a printer (0) or an export
' file (1), and the same mode decides how the job is closed. imprimer_zone_de_texte_new draws one
' text zone at a position read from a profile file.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Module modimp


    ''' <summary>
    ''' Only rows whose tableauselection entry is true are printed. Each lot ends with a line giving
    ''' the lot number, its row count (biris_nbfac) and the number of those rows with an empty
    ''' column 6. Column 7 of every printed row is added to biris_monttotf, which is never reset
    ''' here.
    ''' </summary>
    Sub impression_bordereau_ORDONNANCES(ByRef ngrille As Object, ByRef entete As String, ByRef dateedition As Object, ByRef nbligneetat As Object, ByRef apercu As Object, ByRef tableauselection As Object)

        ' These counters belong to the group being printed and are set back to zero each time its
        ' total line is written.
        Dim cpt_lot, cpt_ord As Integer
        Dim letat As New Printer
        Dim i As Short
        Dim ligne As Integer

        Dim retourges As Object

        Dim tempachat As Double
        Dim param_en_cours As String

        Dim w_regimeencours As String

        Dim cptorc As String = ""
        ' Stays true until the first selected row has printed the opening page header, so grids
        ' with no selected row print only the final total line.
        Dim premlot As Boolean

        premlot = True

        cpt_lot = 0
        cpt_ord = 0

        biris_nbfac = 0

        ngrille.Row = 0
        mimpgrid.mi_margegauche = GetPrivateProfileint("impressions", "margeg", 50, mimpgrid.mi_fichierini)

        ' Row 0 holds the column titles, and their text lengths become the column widths used by
        ' the line printer.
        For i = 0 To ngrille.Cols - 1
            ngrille.col = i
            mimpgrid.mi_largeurcolonne(i) = Len(ngrille.Text)
        Next i

        ' Clears the 90 lines of the preview page buffer so nothing from an earlier preview shows
        ' through.
        For i = 1 To 90
            mimpgrid.mi_pageapercu.ligne(i) = ""
        Next i

        mimpgrid.mi_optapercu = apercu
        mimpgrid.mi_maxlpage = nbligneetat ' migration 2.8
        mimpgrid.mi_nopage = 0

        Select Case mimpgrid.mi_optapercu

            Case -1

                frmapercu.Show()
                frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, "Fixedsys")
                frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, 12)

            Case 0

                ' A zero from choix_imprimante ends the job before anything is printed.
                If choix_imprimante() = 0 Then Exit Sub

                ' Orientation 1 reads the nblignep lines-per-page setting, default 50; any other
                ' orientation reads nblignel, default 40. Either value replaces the nbligneetat
                ' argument.
                If letat.Orientation = 1 Then
                    nbligneetat = GetPrivateProfileint("impressions", "nblignep", 50, mimpgrid.mi_fichierini)
                    mimpgrid.mi_maxlpage = nbligneetat
                Else
                    nbligneetat = GetPrivateProfileint("impressions", "nblignel", 40, mimpgrid.mi_fichierini)
                    mimpgrid.mi_maxlpage = nbligneetat
                End If

                Dim valretour As String = Space(255)
                Dim rtrai As Integer

                ' GetPrivateProfileString returns the number of characters copied, so Left keeps
                ' only the font name and drops the padding spaces of the buffer.
                rtrai = GetPrivateProfileString("impressions", "polimp", "Lineprinter", valretour, 250, mimpgrid.mi_fichierini)
                letat.Font = VB6.FontChangeName(letat.Font, Microsoft.VisualBasic.Left(valretour, rtrai))
                letat.Font = VB6.FontChangeSize(letat.Font, 10)

            Case 1

                If mimpgrid.mi_nomfichierexport = "" Then Exit Sub

                ' An existing export file is deleted first, because opening in Binary mode would
                ' leave any longer old content past the new end.
                If Dir(mimpgrid.mi_nomfichierexport) <> "" Then Kill(mimpgrid.mi_nomfichierexport)

                FileOpen(1, mimpgrid.mi_nomfichierexport, OpenMode.Binary)
                mimpgrid.mi_deplafichier = 0

        End Select

        ' Starts at 1 because row 0 is the title row.
        For ligne = 1 To ngrille.Rows - 1

            ' si trouve au-moins une une ligne sélectionnée mi_tableauselection(ligne) = true
            If tableauselection(ligne) Then

                ngrille.col = 1

                If premlot = True Then

                    ngrille.Row = ligne

                    ' The lot number is the numeric value of the text after the slash in column 1.
                    cpt_lot = Val(apresslash(ngrille.Text)) ' modif 05/09/06

                    ngrille.col = 10
                    cptorc = Mid(ngrille.Text, 2, 2)

                    ngrille.col = 1
                    entetedatepage_ordonnances(entete, dateedition, cptorc)

                    ngrille.col = 10
                    w_regimeencours = libelledestinataire(Left(ngrille.Text, 2), Mid(ngrille.Text, 4, 3), Right(ngrille.Text, 3), False)

                    retourges = w_regimeencours

                    imprimeligne(retourges)

                    w_regimeencours = retourges

                    retourges = 0

                    ' Row index 0 is passed, so the column titles print under the destination
                    ' label.
                    impression_ligne_grille_variable(ngrille, retourges)

                    If mimpgrid.mi_optapercu <> 1 Then

                        retourges = ""
                        imprimeligne(retourges)

                    End If

                    ngrille.col = 1
                    premlot = False

                End If

                ngrille.Row = ligne
                ngrille.col = 10
                param_en_cours = Mid(ngrille.Text, 2, 2)
                ngrille.col = 1

                ' When the column 10 code differs from the current group, the old group's totals
                ' are printed, a new page is started, and the lot and counters are reset. The lot
                ' test below then compares the new lot with itself and writes no second total
                ' line.
                If cptorc <> param_en_cours Then

                    retourges = ""
                    imprimeligne(retourges)
                    retourges = "Lot : " & VB6.Format(cpt_lot, "####0") & " Nombre de factures : " & VB6.Format(biris_nbfac, "##0") & " Nombre ordonnances : " & VB6.Format(cpt_ord, "####0")
                    imprimeligne(retourges)


                    retourges = ""
                    imprimeligne(retourges)

                    entetedatepage_ordonnances(entete, dateedition, param_en_cours)
                    ' The page header can set mi_abandon, and the printer document or export file
                    ' is then closed before leaving.
                    If mimpgrid.mi_abandon Then
                        If mimpgrid.mi_optapercu = 0 Then letat.EndDoc()
                        If mimpgrid.mi_optapercu = 1 Then FileClose(1)
                        Exit Sub
                    End If

                    ngrille.col = 10
                    w_regimeencours = libelledestinataire(Left(ngrille.Text, 2), Mid(ngrille.Text, 4, 3), Right(ngrille.Text, 3), False)

                    retourges = w_regimeencours
                    imprimeligne(retourges)
                    w_regimeencours = retourges
                    retourges = 0
                    impression_ligne_grille_variable(ngrille, retourges)

                    If mimpgrid.mi_optapercu <> 1 Then

                        retourges = ""
                        imprimeligne(retourges)

                    End If

                    ngrille.col = 10
                    cptorc = Mid(ngrille.Text, 2, 2)

                    ngrille.col = 1
                    ngrille.Row = ligne

                    cpt_lot = Val(apresslash(ngrille.Text))

                    biris_nbfac = 0
                    cpt_ord = 0
                End If

                ''''''''modif 05/09/06

                tempachat = cpt_lot

                ' Example: rows in lots 12, 12, 13 with the same code print two rows, then a total
                ' line "Lot : 12" with 2 invoices, then the lot-13 row with its counters starting
                ' again from zero.
                If tempachat <> Val(apresslash(ngrille.Text)) Then

                    retourges = ""
                    imprimeligne(retourges)
                    retourges = "Lot : " & VB6.Format(cpt_lot, "####0") & " Nombre de factures : " & VB6.Format(biris_nbfac, "##0") & " Nombre ordonnances : " & VB6.Format(cpt_ord, "####0")
                    imprimeligne(retourges)

                    retourges = ""
                    imprimeligne(retourges)

                    If mimpgrid.mi_optapercu <> 1 Then

                        retourges = ""
                        imprimeligne(retourges)

                    End If

                    ngrille.col = 1
                    ngrille.Row = ligne

                    cpt_lot = Val(apresslash(ngrille.Text))

                    biris_nbfac = 0
                    cpt_ord = 0

                End If

                impression_ligne_grille_variable(ngrille, ligne)

                biris_nbfac = biris_nbfac + 1
                ngrille.col = 6

                ' A blank column 6 counts the row as an ordonnance.
                If Trim(ngrille.Text) = "" Then cpt_ord += 1

                ngrille.col = 7
                ' CDbl raises an error on empty or non-numeric text, so column 7 must hold a
                ' number on every selected row.
                biris_monttotf += CDbl(ngrille.Text)

            End If

        Next ligne

        ' The last group never meets a change of lot, so its total line is written after the loop.
        retourges = ""
        imprimeligne(retourges)
        retourges = "Lot : " & VB6.Format(cpt_lot, "####0") & " Nombre de factures : " & VB6.Format(biris_nbfac, "##0") & " Nombre ordonnances : " & VB6.Format(cpt_ord, "####0")
        imprimeligne(retourges)

        ' Each output mode is closed in its own way: preview ejects the last page and closes the
        ' form, printer ends the document, and export closes file 1.
        Select Case mimpgrid.mi_optapercu

            Case -1

                eject()
                frmapercu.Close()

            Case 0

                letat.EndDoc()

            Case 1

                FileClose(1)

        End Select

        Exit Sub

    End Sub

    ''' <summary>
    ''' Each call starts a new page and resets the line counter to 1, ejecting the previous page
    ''' from the second page onward. In preview and printer modes it then prints either custom
    ''' header lines from the profile or one default destination line.
    ''' </summary>
    Sub entetedatepage_ordonnances(ByRef Texte As String, ByRef dateetat As Object, ByRef regime As String)

        Dim dest As String
        Dim i As Short
        Dim rtrai, lgret As Integer
        Dim retourges As Object
        Dim libelledest As String

        mimpgrid.mi_nlpage = 1
        mimpgrid.mi_nopage = mimpgrid.mi_nopage + 1

        ' Returns before printing when mi_abandon is set. The caller checks the same flag after
        ' this call.
        If mimpgrid.mi_nopage > 1 Then eject()

        If mimpgrid.mi_abandon Then Exit Sub

        If IsDate(dateetat) = True Then

            ' With a date, the title is padded to 60 characters and followed by the group code.
            ' Without a date, the code is left out and the title gets 90 characters.
            retourges = VB6.Format(dateetat, "dd/mm/yyyy") & "        " & imp_formats(Texte, 60) & regime & "     Page : " & VB6.Format(mimpgrid.mi_nopage, "####0")
            imprimeligne(retourges)

        Else

            retourges = "                  " & imp_formats(Texte, 90) & "     Page : " & VB6.Format(mimpgrid.mi_nopage, "####0")
            imprimeligne(retourges)

        End If

        ' Export files get only the title line.
        If mimpgrid.mi_optapercu <> 1 Then

            ' migration dans la clé de profil de l'unité de facturation

            If GetPrivateProfileint(vbcartecps.situcps(vbcartecps.situec).Fields(8) & "bordereau_ordo", "entete", 0, mimpgrid.mi_fichierini) = 1 Then

                dest = Space(255)

                ' The section name joins field 8 of the current situation with "bordereau_ordo",
                ' so each billing unit can have its own header lines.
                lgret = GetPrivateProfileString(vbcartecps.situcps(vbcartecps.situec).Fields(8) & "bordereau_ordo", "entetel1", "", dest, 250, mimpgrid.mi_fichierini)
                imprimeligne(Left(dest, lgret))
                dest = Space(255)


                lgret = GetPrivateProfileString(vbcartecps.situcps(vbcartecps.situec).Fields(8) & "bordereau_ordo", "entetel2", "", dest, 250, mimpgrid.mi_fichierini)
                imprimeligne(Left(dest, lgret))

                dest = Space(255)


                lgret = GetPrivateProfileString(vbcartecps.situcps(vbcartecps.situec).Fields(8) & "bordereau_ordo", "entetel3", "", dest, 250, mimpgrid.mi_fichierini)
                imprimeligne(Left(dest, lgret))

                dest = Space(255)

                For i = 4 To 9

                    rtrai = GetPrivateProfileString(vbcartecps.situcps(vbcartecps.situec).Fields(8) & "bordereau_ordo", "entetel" & VB6.Format(i, "0"), "", dest, 250, mimpgrid.mi_fichierini)

                    If rtrai > 0 Then imprimeligne(Left(dest, rtrai))


                Next

            Else

                ' When no custom header is enabled, the default line is built from the card fields
                ' and libspe. It is also used as the default value of entetel2 in the impressions
                ' section, so that key, if present, replaces it.
                detlibspe()
                libelledest = vbcartecps.bloc1cps.Fields(5) & " " & vbcartecps.bloc1cps.Fields(6) & "    " & libspe & "  (" & vbcartecps.situcps(vbcartecps.situec).Fields(8) & " " & vbcartecps.situcps(vbcartecps.situec).Fields(9) & ")"
                dest = Space(255)


                lgret = GetPrivateProfileString("impressions", "entetel2", libelledest, dest, 250, mimpgrid.mi_fichierini)
                imprimeligne(Left(dest, lgret))

            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws the text only when it is not empty, the key for this zone gives a non-empty value, and
    ''' the apercu setting of tcecini is not 1.
    ''' </summary>
    Sub imprimer_zone_de_texte_new(ByRef numero As Object, ByRef Texte As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim retourtexte As String
        Dim lgret, iposclef As Integer
        Dim cle, deflt As String

        If Texte <> "" Then

            retourtexte = Space(255)
            cle = "r" & numero
            deflt = "0,0 "
            ' The default "0,0 " means a missing key still yields text. Only a key present with an
            ' empty value returns nothing and stops the drawing below.
            lgret = GetPrivateProfileString(wsrecto, cle, deflt, retourtexte, 250, fisisoinini)

            retourtexte = Left(retourtexte, lgret)
            iposclef = InStr(retourtexte, ",")

            ' test suivant ajout
            If retourtexte = "" Then Exit Sub

            If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                Exit Sub
            Else

                ' The x and y coordinates come from printer_X and printer_Y, using the same "r"
                ' key as the profile lookup.
                e.Graphics.DrawString(Texte, wfont, wpen.Brush, printer_X("r" & numero, 0), printer_Y("r" & numero, 0))

            End If

        End If

    End Sub

End Module
