' Prints IRIS billing slips and care-sheet (FSE) pages. impression_bordereau_IRIS walks the
' selected rows of a grid, groups them by lot number and sends each line through ImprimeLigne to a
' preview form, a printer or a binary export file, according to mi_optapercu. It calls
' entetedatepage_iris at the start of each lot's page and prints a totals line, built from the
' biris_* fields, whenever the lot changes and once at the end. print_actes_fse is a PrintPage
' handler that prints the saisiefse acts one sheet per call and keeps its place in impactefse_i
' between calls. imprimer_croix draws an "X" at a position read from an ini file. Text comparison
' makes string tests here case-insensitive.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modimp

#Region "Déclarations variables"

    ''' <summary>
    ''' Number of acts printed per FSE sheet; print_actes_fse stops filling a sheet at this count.
    ''' </summary>
    Public nblignesfseimp As Short
    Public interlignesfseimp As Short
    Public abandonchoiximprimante As Boolean
    Public wpen As System.Drawing.Pen = Nothing
    Public wfont As System.Drawing.Font = Nothing
    Public pd As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Text handed to imprimer_radia_ion_new after each sheet's acts.
    ''' </summary>
    Public radia_ion As String
    Public numpagefse As Short
    Public impnofse As Integer
    Public impald As Short
    Public ecart_ald As Integer
    ''' <summary>
    ''' Divisor applied to ini coordinates in imprimer_croix before drawing.
    ''' </summary>
    Public rapportimpression As Single
    ''' <summary>
    ''' When non-zero, the user is asked to insert a new form before every FSE sheet after the
    ''' first.
    ''' </summary>
    Public msg_page As Short
    ''' <summary>
    ''' Running totals and invoice count for the lot being printed; they are reset on each lot
    ''' change.
    ''' </summary>
    Public biris_monttotf As Double
    Public biris_monttotra As Double
    Public biris_monttotrc As Double
    Public biris_nbfac As Short
    Public impnfimp_i As Short
    ''' <summary>
    ''' Index of the next saisiefse act to print, kept across PrintPage calls and reset to 0 after
    ''' the last sheet.
    ''' </summary>
    Private impactefse_i As Short

#End Region

#Region "Déclarations constantes"

#End Region

#Region "Procedures / fonctions"

    ''' <summary>
    ''' apercu selects the output: -1 preview form, 0 printer, 1 binary export file.
    ''' tableauselection is indexed by grid row and says which rows to print.
    ''' </summary>
    Public Sub impression_bordereau_IRIS(ByRef ngrille As Object, ByRef entete As String, ByRef dateedition As Object, ByRef nbligneetat As Object, ByRef apercu As Object, ByRef tableauselection As Object)
        Dim pPrinter As Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer = New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        Dim wnolot As Integer
        Dim wsttcol As Short
        Dim wok As Boolean
        Dim wcol As Short
        Dim wligne As Integer
        Dim wpresta As String

        wok = True
        wnolot = 0
        biris_monttotf = 0
        biris_monttotra = 0
        biris_monttotrc = 0
        biris_nbfac = 0

        Dim nomprinter As String
        Dim lgret As Integer

        ' Row 0 holds the column headings; each column width is taken as the length of its heading
        ' text.
        ngrille.Row = 0
        mi_margegauche = GetPrivateProfileint("impressions", "margeg", 50, mi_fichierini) ' marge gauche par défaut = 5mm
        For wcol = 0 To ngrille.Cols - 1
            ngrille.col = wcol
            mi_largeurcolonne(wcol) = Len(ngrille.Text)
        Next

        ' Empties the 90 preview line buffers so that no text from an earlier run remains.
        For wsttcol = 1 To 90
            mi_pageapercu.ligne(wsttcol) = ""
        Next

        mi_optapercu = apercu
        mi_maxlpage = nbligneetat
        mi_nopage = 0

        Select Case mi_optapercu

            Case -1

                frmapercu.Show()
                frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, "Fixedsys")
                'Positionne la propriété FontSize à 12 Points
                frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, 12)

            Case 0

                'imprimante
                If choix_imprimante() = 0 Then
                    ' choix_imprimante returns 0 on cancel or error, so nothing is printed.
                    Exit Sub
                End If
                ' The ini file sets the page length by orientation (default 50 lines portrait, 40
                ' landscape), replacing the value the caller passed.
                If pPrinter.Orientation = 1 Then
                    nbligneetat = GetPrivateProfileint("impressions", "nblignep", 50, mi_fichierini) 'portrait
                    mi_maxlpage = nbligneetat
                Else
                    nbligneetat = GetPrivateProfileint("impressions", "nblignel", 40, mi_fichierini) 'paysage
                    mi_maxlpage = nbligneetat
                End If
                ' The buffer holds 255 spaces and at most 250 characters are read; Left with the
                ' returned length keeps only the value.
                nomprinter = Space(255)
                lgret = GetPrivateProfileString("impressions", "polimp", "Lineprinter", nomprinter, 250, mi_fichierini)
                pPrinter.Font = VB6.FontChangeName(pPrinter.Font, Left(nomprinter, lgret))
                'Positionne la propriété FontSize à 10 Points
                pPrinter.Font = VB6.FontChangeSize(pPrinter.Font, 10)

            Case 1

                ' Without an export file name, export mode does nothing.
                If mi_nomfichierexport = "" Then
                    Exit Sub
                End If
                ' The old file is deleted because opening in Binary mode does not truncate it, so
                ' a shorter export would keep old bytes at its end.
                If Dir(mi_nomfichierexport) <> "" Then
                    Kill(mi_nomfichierexport)
                End If
                ' File number 1 stays open until the end and is closed in the file branch below,
                ' or when a row fails.
                FileOpen(1, mi_nomfichierexport, OpenMode.Binary)
                mi_deplafichier = 0

        End Select

        ' Header of the first page; each later lot gets its own header, and with it a new page.
        entetedatepage_iris(entete, dateedition)

        Try
        For wligne = 1 To ngrille.Rows - 1
            ' Unselected rows are skipped and count toward no lot.
            If tableauselection(wligne) Then
                ngrille.col = 1
                ' Runs only for the first selected row: sets the current lot, then prints the
                ' payer label and the column headings once.
                If wok Then
                    ngrille.Row = wligne
                    wnolot = CInt(Val(apresslash(ngrille.Text)))

                    ngrille.col = 10
                    ' Column 10 is cut into characters 1-2, 4-6 and the last three, e.g.
                    ' "12-345-678" gives "12", "345", "678".
                    wpresta = libelledestinataire(Left(ngrille.Text, 2), Mid(ngrille.Text, 4, 3), Right(ngrille.Text, 3), False)
                    ImprimeLigne(wpresta)
                    impression_ligne_grille_variable(ngrille, 0)
                    If Not (mi_optapercu = 1) Then
                        ImprimeLigne("")
                    End If
                    ngrille.col = 1

                    wok = False
                End If

                ngrille.Row = wligne
                ' The lot number is the text after the slash in column 1. For lots 5, 5, 7, the
                ' third row prints "Lot : 5 Nombre de factures : 2 ..." before the totals are
                ' reset for lot 7.
                If wnolot <> Val(apresslash(ngrille.Text)) Then
                    ImprimeLigne("")
                    ImprimeLigne("Lot : " & VB6.Format(wnolot, "####0") & " Nombre de factures : " & VB6.Format(biris_nbfac, "##0") & " Total facturation : " & VB6.Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & VB6.Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & VB6.Format(biris_monttotrc, "####0.00"))
                    ImprimeLigne("")
                    entetedatepage_iris(entete, dateedition)

                    ngrille.col = 10
                    wpresta = libelledestinataire(Left(ngrille.Text, 2), Mid(ngrille.Text, 4, 3), Right(ngrille.Text, 3), False)
                    ImprimeLigne(wpresta)
                    impression_ligne_grille_variable(ngrille, 0)
                    If Not (mi_optapercu = 1) Then
                        ImprimeLigne("")
                    End If
                    ngrille.col = 1
                    ngrille.Row = wligne
                    wnolot = CInt(Val(apresslash(ngrille.Text)))
                    biris_monttotf = 0
                    biris_monttotra = 0
                    biris_monttotrc = 0
                    biris_nbfac = 0
                End If
                ' Columns 7, 8 and 9 are added to the lot totals; an empty or non-numeric cell
                ' makes CDbl throw.
                impression_ligne_grille_variable(ngrille, wligne)
                biris_nbfac += 1
                ngrille.col = 7
                biris_monttotf += CDbl(ngrille.Text) ' facturation
                ngrille.col = 8
                biris_monttotra += CDbl(ngrille.Text) ' regle AMO
                ngrille.col = 9
                biris_monttotrc += CDbl(ngrille.Text) ' regle COMP

            End If
        Next wligne
        Catch ex As Exception When mi_optapercu = 1
            FileClose(1)
            Throw
        End Try
        ' Totals of the last lot. With no selected row this prints lot 0 with zero invoices and
        ' amounts.
        ImprimeLigne("")
        ImprimeLigne("Lot : " & VB6.Format(wnolot, "####0") & " Nombre de factures : " & VB6.Format(biris_nbfac, "##0") & " Total facturation : " & VB6.Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & VB6.Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & VB6.Format(biris_monttotrc, "####0.00"))

        Select Case mi_optapercu

            Case -1

                ' The last preview page is ejected before the form closes.
                eject()
                frmapercu.Close()

            Case 0

                pPrinter.EndDoc()

            Case 1

                FileClose(1)

        End Select

    End Sub

    Public Sub entetedatepage_iris(ByRef Texte As String, ByRef dateetat As Object)
        Dim wpresta As String
        Dim Wstr As String
        Dim longval As Integer
        Dim wcode As Short
        Dim lgret As Integer
        Dim libellepraticien As String


        ' Resets the line count and advances the page number; impression_bordereau_IRIS sets the
        ' page number to 0, so only its first header skips the eject.
        mi_nlpage = 1
        mi_nopage = mi_nopage + 1

        If mi_nopage > 1 Then
            eject()
        End If

        ' When dateetat is a date, it heads the line and the title is given width 70; otherwise 18
        ' spaces replace it and the width is 90.
        If IsDate(dateetat) Then
            wpresta = VB6.Format(dateetat, "dd/mm/yyyy") & "        " & imp_formats(Texte, 70) & "     Page : " & VB6.Format(mi_nopage, "####0")
            ImprimeLigne(wpresta)
        Else
            wpresta = "                  " & imp_formats(Texte, 90) & "     Page : " & VB6.Format(mi_nopage, "####0")
            ImprimeLigne(wpresta)
        End If

        ' Export output gets only the title line, not the practitioner lines.
        If Not (mi_optapercu = 1) Then
            ' The custom header section is named from field 8 of the current situation plus
            ' "bordereau_iris"; entete=1 there switches to its lines.
            If GetPrivateProfileint(vbcartecps.situcps(situec).Fields(8) & "bordereau_iris", "entete", 0, mi_fichierini) = 1 Then
                Wstr = Space(255)
                longval = GetPrivateProfileString(vbcartecps.situcps(situec).Fields(8) & "bordereau_iris", "entetel1", "", Wstr, 250, mi_fichierini)
                wpresta = Left(Wstr, longval)
                ImprimeLigne(wpresta)
                Wstr = Space(255)
                longval = GetPrivateProfileString(vbcartecps.situcps(situec).Fields(8) & "bordereau_iris", "entetel2", "", Wstr, 250, mi_fichierini)
                wpresta = Left(Wstr, longval)
                ImprimeLigne(wpresta)
                Wstr = Space(255)
                longval = GetPrivateProfileString(vbcartecps.situcps(situec).Fields(8) & "bordereau_iris", "entetel3", "", Wstr, 250, mi_fichierini)
                wpresta = Left(Wstr, longval)
                ImprimeLigne(wpresta)
                Wstr = Space(255)
                For wcode = 4 To 9
                    longval = GetPrivateProfileString(vbcartecps.situcps(situec).Fields(8) & "bordereau_iris", "entetel" & VB6.Format(wcode, "0"), "", Wstr, 250, mi_fichierini)
                    If longval > 0 Then
                        wpresta = Left(Wstr, longval)
                        ImprimeLigne(wpresta)
                    End If
                Next
            Else
                ' The default header is built from the card fields and specialty; the ini key
                ' entetel2 under "impressions" replaces it when present, because the built label
                ' is only the default value.
                detlibspe()
                libellepraticien = vbcartecps.bloc1cps.Fields(5) & " " & vbcartecps.bloc1cps.Fields(6) & "    " & libspe & "  (" & vbcartecps.situcps(situec).Fields(8) & " " & vbcartecps.situcps(situec).Fields(9) & ")"

                Wstr = Space(255)
                lgret = GetPrivateProfileString("impressions", "entetel2", libellepraticien, Wstr, 250, mi_fichierini)

                wpresta = Left(Wstr, lgret)
                ImprimeLigne(wpresta)
                libellepraticien = wpresta
                wpresta = "REGLEMENT : AU PRATICIEN"
                ImprimeLigne(wpresta)

            End If

        End If

    End Sub

    Public Function choix_imprimante() As Short
        On Error GoTo erreurx

        abandonchoiximprimante = False

        ' The normal cursor is shown while the dialog is open, then the wait cursor while printing
        ' runs.
        Windows.Forms.Cursor.Current = Cursors.Default

        Dim result As DialogResult = frmMain.PrintDialog1.ShowDialog()

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If result = Windows.Forms.DialogResult.Cancel Then
            Return 0
        End If

        ' True becomes -1 in a Short function, so callers get -1 for OK and 0 for cancel or error.
        Return True

erreurx:
        Return 0

    End Function

    Public Sub print_actes_fse(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim i, k As Short
        Dim ligne As String


        i = impactefse_i
        ' The loop body runs at most once because of Exit Do, so each PrintPage call prints one
        ' sheet, resuming at impactefse_i.
        Do While i < 201 And Not (saisiefse(i).prestasaisie = "")
            ' Index 0 is the first act, so the prompt appears before every sheet except the first.
            If Not (i = 0) Then
                If Not (msg_page = 0) Then
                    MsgBox("Inserer la feuille de soins suivante.", MsgBoxStyle.OkOnly, "Impression FSE")
                End If
            End If
            imprimer_entete_fse_new(ev)
            k = 0
            ' With 4 lines per sheet and 6 acts, the first call prints acts 0-3 and asks for
            ' another page. The second prints 4-5 and stops at the empty entry 6, so totals get k
            ' = 2.
            Do While k < nblignesfseimp And Not (saisiefse(i).prestasaisie = "")
                imprimeruneligne_fse_new(i, k, "1", ev)
                k = k + 1
                i = i + 1
            Loop
            imprimer_radia_ion_new(radia_ion, ev)
            ev.HasMorePages = i < 201 And Not (saisiefse(i).prestasaisie = "")
            Exit Do
        Loop
        impactefse_i = i
        ' HasMorePages stays set while acts remain, so totals are printed only on the last sheet.
        If Not ev.HasMorePages Then
            ' Resetting to 0 lets the next print job start from the first act.
            impactefse_i = 0
            imprimertotalfse_new(k, nblignesfseimp, ev)
            Windows.Forms.Cursor.Current = Cursors.Default
        End If

    End Sub

    Public Sub imprimer_croix(ByRef num As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim wsoinordx, wsoinordy, longval, wdeb As Object
        Dim Wstr, wsoinord As String

        Wstr = Space(255)
        ' Key "s" plus num in section wsrecto gives the position of the mark; the default is "0,0
        ' ".
        longval = GetPrivateProfileString(wsrecto, "s" & num, "0,0 ", Wstr, 250, fisisoinini)
        ' genere l'ordonnee de saisie des actes en haut 
        wsoinord = Trim(Wstr)
        wsoinord = Left(wsoinord, Len(wsoinord) - 1)
        ' Position of the comma that splits x from y; a value with no comma gives 0, and Left with
        ' length -1 then throws.
        wdeb = InStr(wsoinord, ",")
        If Not (Trim(wsoinord) = "") Then
            ' Value is "x,y" plus margins, drawn on the page; for example "120,45" with vmargeg
            ' 10 gives x 130, divided by rapportimpression like printer_X.
            e.Graphics.DrawString("X", wfont, wpen.Brush, (CDbl(Left(wsoinord, wdeb - 1)) + vmargeg) / rapportimpression, (CDbl(Right(wsoinord, Len(wsoinord) - wdeb)) + vmargeh) / rapportimpression)
        End If

    End Sub

#End Region

End Module
