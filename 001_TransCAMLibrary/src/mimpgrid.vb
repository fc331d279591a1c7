' Prints the rows of a grid in two separate ways. The older path drives one shared VB6-compatible
' Printer line by line. impression_grille_selection stores the output mode and ini file in module
' fields and reads page length and font. entetedatepage then starts each page,
' impression_ligne_grille_variable lays out one row, and imprimeligne sends each line to the
' printer, the preview buffer or file number 1, with mi_nlpage as the shared line counter. The
' newer path stores a DataGridView-based grid, column shares and batch totals in module fields.
' PrintDocument.Print then raises PrintPage once per page, resuming at ligneencours and printing a
' subtotal whenever the batch value changes.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Module mimpgrid
    Public mi_fichierini As String ' fichier de lancement
    ''' <summary>
    ''' Read by every legacy routine: 0 prints directly, -1 fills mi_pageapercu for the preview and
    ''' waits in eject, and 1 writes bytes to file number 1.
    ''' </summary>
    Public mi_optapercu As Short ' option apercu 0 direct sur imprimante 1 apercu
    Public mi_margegauche As Short ' marge gauche pour apercu et valid
    ''' <summary>
    ''' entetedatepage resets it to 1 and imprimeligne adds 1 per line; in direct mode it is
    ''' multiplied by the text height to get the Y position.
    ''' </summary>
    Public mi_nlpage As Short 'position dans la page
    Public mi_maxlpage As Short ' nombre de ligne maxi par page
    Public mi_polimp As String 'police
    Public mi_taillimp As Short
    Public mi_nopage As Integer ' no de page pour le nimp
    Public mi_enchargement As Boolean 'pour immediatement le faire apparaitre dans le formulaire appelant
    ''' <summary>
    ''' Filled from the length of each header text in impression_grille_selection; a column whose
    ''' width is 0 is left out when rows are laid out. Indexes run from 0 to 50, so 51 columns at
    ''' most.
    ''' </summary>
    Public mi_largeurcolonne(50) As Short 'largeur des colonnes pour impression Cf imp_grid
    ''' <summary>
    ''' Holds the lines of the page being previewed, indexed by mi_nlpage.
    ''' </summary>
    Public mi_pageapercu As strpage
    Public mi_deuxiemepartie As Boolean
    Public mi_nomfichierexport As String
    ''' <summary>
    ''' Position of the last byte written to file number 1; imprimeligne advances it before each
    ''' FilePut, and nothing in this module resets it.
    ''' </summary>
    Public mi_deplafichier As Integer  ' deplacement dans le fichier de sortie
    '-----------------------------gestion variable de taille
    Public forcerpaysage As Boolean ' force l'impression paysage 
    ''' <summary>
    ''' Set by imprimerbordereauiris; when true the page routine keeps batch totals.
    ''' </summary>
    Public bordereauiris As Boolean
    ''' <summary>
    ''' Index of the next grid row on the PrintDocument path; each PrintPage call resumes from it.
    ''' </summary>
    Public ligneencours As Long ' contient le numero de la ligne d'impression en cours
    Public yfincadre As Integer
    'cpt variables pour le bordereaux de facturation
    Private numeropage As Integer ' contient le numero d'impression
    ''' <summary>
    ''' Current drawing point, reset to the top-left margin at each page and moved down one text
    ''' height per printed line.
    ''' </summary>
    Private xpage As Single 'contient le point d'impression en X
    Private ypage As Single 'contient le point d'impression en Y
    Private wpen As Pen
    Private wfont As Font
    ''' <summary>
    ''' Left edge of the current column; reset to the left margin for each row and advanced by
    ''' decalagecolonne.
    ''' </summary>
    Private deplagauche As Single
    ''' <summary>
    ''' Running totals of columns 7, 8 and 9, and the row count, for the current batch; all are
    ''' reset whenever a subtotal line is printed.
    ''' </summary>
    Private biris_monttotf As Double
    Private biris_monttotra As Double
    Private biris_monttotrc As Double
    Private biris_nbfac As Integer
    ''' <summary>
    ''' Batch value of the rows being totalled, compared with each printed row to detect a batch
    ''' change.
    ''' </summary>
    Private biris_anclot As Integer
    'fin bordereau iris
    Private fgtabsel() As Boolean ' SI l on passe le tableau ou il y a que les lignes selectionnees
    ''' <summary>
    ''' Percentage of the screen grid width taken by each column, used to share out the printable
    ''' page width.
    ''' </summary>
    Private tabcol() As Integer
    ''' <summary>
    ''' Read only for the %totalpages placeholder.
    ''' </summary>
    Private totalpages As Integer
    Private fgselection As typeselectionexport ' SI l on passe le tableau ou il y a que les lignes selectionnees
    Public fgr As Fisigrille.Fisigrille
    Private zoneTexteImpression As String
    ''' <summary>
    ''' Data rows per page on the PrintDocument path, recomputed by imprimerbordereauiris from
    ''' orientation and title count.
    ''' </summary>
    Public linesPerPage As Integer = 72
    ''' <summary>
    ''' Title lines drawn at the top of each page; this is the caller's own array, and
    ''' imprimerunepageiris overwrites one entry in it.
    ''' </summary>
    Public fgtitre() As String
    ''' <summary>
    ''' Each call to Print raises PrintPage, handled below, until HasMorePages is false.
    ''' </summary>
    Private WithEvents PrintDocumentfisigrille As New PrintDocument
    ''' <summary>
    ''' Created once by imprimantecommune and reused, so every legacy routine draws into the same
    ''' print job until EndDoc.
    ''' </summary>
    Private mi_imprimante As Printer ' imprimante commune pour l'impression directe
    ''' <summary>
    ''' The document whose printer settings the printing of other files (the SCOR attachments) uses and
    ''' keeps from one file to the next.
    ''' </summary>
    Public PrintDocumentGeneral As New PrintDocument
    ''' <summary>
    ''' Chooses which rows the PrintDocument path prints: all rows, those flagged in the boolean
    ''' array, or those whose first cell is exactly "OUI".
    ''' </summary>
    Public Enum typeselectionexport
        exportertout = 1
        selectionsurtableau = 2
        selectionsurpremierecolonne = 3
    End Enum
    Structure strpage
        <VBFixedArray(90)> Dim ligne() As String
        ''' <summary>
        ''' Must be called before ligne is used, since the array field starts as Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim ligne(90)
        End Sub
    End Structure
    'dupliquer impgrid
    Public Sub impression_ligne_grille_variable(ByRef grille As Object, ByRef noligne As Object)
        ' 1 - 12 - 1998 version character largeur variable
        ' impression de la grille larguer variable en debut de chaque zone de saisie
        Dim n1 As Short
        Dim imp As Printer

        Dim milignei As String
        Dim lungi As Integer
        Dim texte As String
        Dim texte1 As String
        Dim lung As Short
        Dim lung1 As Short

        imp = imprimantecommune()
        ' on se positionne sur la ligne ad hoc
        milignei = ""

        ' lungi is the running left offset of the current column in grid units; it starts at the
        ' margin and grows by each column width plus 100.
        lungi = mi_margegauche
        ' Selecting the row and then each column makes grille.Text return the current cell.
        grille.Row() = noligne
        If noligne >= grille.Rows - 1 Then
            n1 = 0
        End If
        n1 = 0
        Dim n = grille.Cols - 1
        Dim largeurencours As Decimal
        For n1 = 0 To n
            grille.col() = n1
            ' Columns whose header was empty have width 0 and are left out of both the text line
            ' and the printout.
            If mi_largeurcolonne(n1) > 0 Then
                ' Empty cells and the first column are padded on the right in the text line, while
                ' on the printer the text is drawn so that it ends at the column's right edge.
                If grille.Text = "" Or n1 = 0 Then

                    milignei = milignei & imp_formats(grille.Text, mi_largeurcolonne(n1)) & " "
                    If mi_optapercu = 0 Then
                        imp.CurrentY = mi_nlpage * imp.TextHeight("X")
                        ' The grid offset is scaled to printer units by the ini coefficient
                        ' (default 1); subtracting the text width right-aligns the cell.
                        imp.CurrentX = mi_margegauche + (lungi + grille.colwidth(n1)) * declare32.GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini) - imp.TextWidth(grille.Text)
                        imp.Print(grille.Text)
                    End If
                Else

                    ' colalignment 1 is treated as right alignment, so the text is padded on the
                    ' left in the text line.
                    If grille.colalignment(n1) = 1 Then
                        milignei = milignei & imp_formatsd(grille.Text, mi_largeurcolonne(n1)) & " "
                        If mi_optapercu = 0 Then
                            imp.CurrentY = mi_nlpage * imp.TextHeight("X")
                            imp.CurrentX = mi_margegauche + (lungi + grille.colwidth(n1)) * declare32.GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini) - imp.TextWidth(grille.Text)
                            imp.Print(grille.Text)
                        End If
                    Else
                        milignei = milignei & imp_formats(grille.Text, mi_largeurcolonne(n1)) & " "
                        If mi_optapercu = 0 Then
                            imp.CurrentY = mi_nlpage * imp.TextHeight("X")
                            ' Left-aligned text starts at the column's left offset.
                            imp.CurrentX = mi_margegauche + lungi * declare32.GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)
                            ' The last column may run past its width; every other column is cut to
                            ' fit.
                            If n1 < grille.Cols - 1 Then
                                If imp.TextWidth(Trim(grille.Text)) < grille.colwidth(n1) * declare32.GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini) Then
                                    imp.Print(grille.Text)

                                Else
                                    texte = Trim(grille.Text)
                                    texte1 = ""
                                    ' Characters are removed from the end one at a time until the
                                    ' trimmed text is narrower than the scaled column width, or
                                    ' nothing is left.
                                    Do While (imp.TextWidth(texte) > grille.colwidth(n1) * declare32.GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)) And Len(texte) > 0
                                        texte = Microsoft.VisualBasic.Left(texte, Len(texte) - 1)

                                    Loop
                                    imp.Print(texte)
                                End If
                            Else
                                imp.Print(grille.Text)
                            End If
                        End If
                    End If
                End If
            End If
            ' The 100 leaves a gap between columns, in the same units as colwidth.
            lungi = lungi + grille.colwidth(n1) + 100
        Next
        ' In direct mode each cell is already printed, so only the line counter moves; in the
        ' other modes the padded text line goes through imprimeligne, which advances the counter
        ' itself.
        If mi_optapercu <> 0 Then
            imprimeligne(milignei)
        Else
            mi_nlpage = mi_nlpage + 1
        End If

    End Sub
    ''' <summary>
    ''' Creates the shared Printer on first use.
    ''' </summary>
    Private Function imprimantecommune() As Printer
        If mi_imprimante Is Nothing Then mi_imprimante = New Printer
        Return mi_imprimante
    End Function
    Public Sub aperculigne(ByRef Texte As Object, ByRef ligne As Object)

    End Sub
    ''' <summary>
    ''' Ends the current page. In direct mode this is a printer page break, and in file mode nothing
    ''' happens. In preview mode it clears mi_pagesuivante and pumps window messages until the
    ''' preview sets it again, then empties slots 1 to 90 unless the user abandoned.
    ''' </summary>
    Public Sub eject()
        Dim i As Short
        Dim imp As Printer
        imp = imprimantecommune()
        Select Case mi_optapercu
            Case 0
                imp.NewPage()
            Case -1
                structures_publiques_librairie.mi_pagesuivante = False
                Do While structures_publiques_librairie.mi_pagesuivante = False
                    Application.DoEvents()
                Loop
                structures_publiques_librairie.mi_pagesuivante = False
                If structures_publiques_librairie.mi_abandon = False Then
                    For i = 1 To 90
                        mi_pageapercu.ligne(i) = ""
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Formats with two decimals and right-justifies. Text longer than longueur keeps only its last
    ''' longueur characters, dropping leading digits. Otherwise spaces go in front until the length
    ''' is longueur + 1: 1234.5 with longueur 10 gives "1234.50" preceded by four spaces.
    ''' </summary>
    Public Function imp_formatn(ByRef entree As Double, ByRef longueur As Object) As String
        Dim sortie As String
        Dim milgi As String
        sortie = VB6.Format(entree, "################.00")
        If Len(sortie) > longueur Then
            imp_formatn = Microsoft.VisualBasic.Right(sortie, longueur)
            Exit Function
        End If
        Do While Len(sortie) <= (longueur)
            sortie = " " & sortie
        Loop
        imp_formatn = sortie
    End Function
    ''' <summary>
    ''' Pads on the right while the length is at most longueur, so "AB" with longueur 4 becomes "AB"
    ''' plus three spaces (5 characters). Longer text is cut to its first longueur characters.
    ''' </summary>
    Public Function imp_formats(ByRef entree As String, ByRef longueur As Object) As String
        Dim sortie As String
        Dim n As Short
        sortie = entree
        n = 0
        If Len(entree) > longueur Then
            imp_formats = Microsoft.VisualBasic.Left(sortie, longueur)
            Exit Function
        End If
        Do While Len(sortie) <= longueur
            sortie = sortie & " "
        Loop
        imp_formats = sortie
    End Function
    ''' <summary>
    ''' Right-justified counterpart: "AB" with longueur 4 gives three spaces then "AB", and longer
    ''' text keeps its last longueur characters.
    ''' </summary>
    Public Function imp_formatsd(ByRef entree As String, ByRef longueur As Object) As String
        Dim sortie As String
        Dim n As Short
        sortie = ""
        n = 0
        If Len(entree) > longueur Then
            imp_formatsd = Microsoft.VisualBasic.Right(entree, longueur)
            Exit Function
        End If
        Do While Len(sortie) <= longueur - Len(entree)
            sortie = sortie & " "
        Loop
        imp_formatsd = sortie & entree
    End Function
    ''' <summary>
    ''' Prints the header row and every selected row of a legacy grid; tableauselection is read for
    ''' rows 1 to Rows - 1. The mode and ini path go into module fields here, before any line is
    ''' printed, because all the legacy routines read them.
    ''' </summary>
    Public Sub impression_grille_selection(ByRef ngrille As Object, ByRef entete As String, ByRef dateedition As Object, ByRef fichierini As Object, ByRef apercu As Object, ByRef tableauselection As Object)
        Dim i As Short
        Dim imp As Printer
        Dim texte As String
        Dim lgheader As Integer
        Dim n As Short
        Dim nligne As Integer

        imp = imprimantecommune()
        ' Row 0 is taken as the header row; each column's print width is its header length, so a
        ' column with an empty header is skipped later.
        ngrille.Row() = 0
        For i = 0 To ngrille.Cols - 1
            ngrille.col() = i
            mi_largeurcolonne(i) = Len(ngrille.Text)
        Next i
        ' The page's lines, which the preview and the page breaks read.
        mi_pageapercu.Initialize()
        For n = 1 To 90
            mi_pageapercu.ligne(n) = ""
        Next
        mi_optapercu = apercu
        mi_fichierini = fichierini
        ' Default page length; direct mode replaces it with the portrait or landscape key, and
        ' file mode never breaks pages.
        mi_maxlpage = declare32.GetPrivateProfileint("impressions", "nbligne1", 50, mi_fichierini)
        mi_nopage = 0
        Select Case mi_optapercu
            Case 0
                ' If the printer choice returns 0, the job is abandoned before anything is
                ' printed.
                If structures_publiques_librairie.interface_librairie.choix_imprimante() = 0 Then
                    System.Windows.Forms.Cursor.Current = declare32.vbnormal
                    Exit Sub
                End If
                ' Orientation 1 is portrait for the VB6 Printer object.
                If imp.Orientation = 1 Then
                    mi_maxlpage = declare32.GetPrivateProfileint("impressions", "nblignep", 50, mi_fichierini)


                Else
                    mi_maxlpage = declare32.GetPrivateProfileint("impressions", "nblignel", 40, mi_fichierini)
                End If
                ' The buffer is filled in advance for the API to write into; the returned count is
                ' used to cut the font name out of it.
                texte = Space(254)

                lgheader = declare32.GetPrivateProfileString("impressions", "polimp", "Lineprinter", texte, 250, mi_fichierini)
                imp.Font = VB6.FontChangeName(imp.Font, Microsoft.VisualBasic.Left(texte, lgheader))
                imp.Font = VB6.FontChangeSize(imp.Font, 10)
            Case -1
                structures_publiques_librairie.interface_librairie.montrerApercu()
        End Select
        ' The first header also sets mi_nlpage to 1 and the page number to 1.
        entetedatepage(entete, dateedition)
        impression_ligne_grille_variable(ngrille, 0)
        ' Blank line after the column headers, except in file mode.
        If mi_optapercu <> 1 Then imprimeligne("")
        For nligne = 1 To ngrille.Rows - 1
            If tableauselection(nligne) Then
                If mi_optapercu <> 1 And mi_nlpage >= mi_maxlpage Then entetedatepage(entete, dateedition)
                impression_ligne_grille_variable(ngrille, nligne)
            End If
        Next
        ' Direct mode sends the job, preview mode waits for the user on the last page and then
        ' closes the preview, and file mode closes file number 1.
        Select Case mi_optapercu
            Case 0
                imp.EndDoc()
            Case -1
                eject()
                structures_publiques_librairie.interface_librairie.fermerApercu()
            Case 1
                FileClose(1)
        End Select
    End Sub
    Public Sub imprimeligne(ByRef Texte As Object)
        Dim ncar As Integer
        Dim imp As Printer
        Dim lignei As Object
        imp = imprimantecommune()
        Dim c As New VB6.FixedLengthString(1)
        Select Case mi_optapercu
            Case -1
                ' mi_nlpage must stay within 0 to 90 here.
                mi_pageapercu.ligne(mi_nlpage) = Texte
            Case 0
                ' The Y position is the line number times the height of one text line in the
                ' current font.
                imp.CurrentY = mi_nlpage * imp.TextHeight("X")
                imp.CurrentX = mi_margegauche
                imp.Print(Texte)
            Case 1
                ' Each character is written as one byte at the next position, followed by CR and
                ' LF, so the file holds plain text lines.
                For ncar = 1 To Len(Texte)
                    mi_deplafichier = mi_deplafichier + 1
                    c.Value = Mid(Texte, ncar, 1)
                    FilePut(1, c.Value, mi_deplafichier, False)
                Next ncar
                mi_deplafichier = mi_deplafichier + 1
                c.Value = Chr(13)
                FilePut(1, c.Value, mi_deplafichier, False)
                mi_deplafichier = mi_deplafichier + 1
                c.Value = Chr(10)
                FilePut(1, c.Value, mi_deplafichier, False)
        End Select
        ' Every mode advances the line counter.
        mi_nlpage = mi_nlpage + 1
    End Sub
    ''' <summary>
    ''' Starts a page: resets the line counter to 1, numbers the page, and breaks the previous page
    ''' for every page after the first.
    ''' </summary>
    Public Sub entetedatepage(ByRef Texte As String, ByRef dateetat As Object)
        Dim chaine As String
        Dim lgchaine As Integer
        Dim i As Short
        Dim chaine3 As Object
        mi_nlpage = 1
        mi_nopage = mi_nopage + 1
        If mi_nopage > 1 Then
            eject()
        End If
        ' The date takes 10 characters plus 8 spaces; without a date, 18 spaces keep the title at
        ' the same place.
        If IsDate(dateetat) Then
            chaine3 = VB6.Format(dateetat, "dd/mm/yyyy") & "        " & imp_formats(Texte, 70) & "     Page : " & VB6.Format(mi_nopage, "####0")
            imprimeligne(chaine3)
        Else
            chaine3 = "                  " & imp_formats(Texte, 70) & "     Page : " & VB6.Format(mi_nopage, "####0")
            imprimeligne(chaine3)
        End If
        ' In file mode only the title line is written. Otherwise entetel1 to entetel3 are always
        ' printed, even when empty, and entetel4 to entetel9 only when present, so the header
        ' takes 4 to 10 lines.
        If mi_optapercu <> 1 Then
            chaine = Space(254)
            lgchaine = declare32.GetPrivateProfileString("impressions", "entetel1", "", chaine, 250, mi_fichierini)
            chaine3 = Microsoft.VisualBasic.Left(chaine, lgchaine)
            imprimeligne(chaine3)
            chaine = Space(254)
            lgchaine = declare32.GetPrivateProfileString("impressions", "entetel2", "", chaine, 250, mi_fichierini)
            chaine3 = Microsoft.VisualBasic.Left(chaine, lgchaine)
            imprimeligne(chaine3)
            chaine = Space(254)
            lgchaine = declare32.GetPrivateProfileString("impressions", "entetel3", "", chaine, 250, mi_fichierini)
            chaine3 = Microsoft.VisualBasic.Left(chaine, lgchaine)
            imprimeligne(chaine3)
            chaine = Space(254)
            For i = 4 To 9
                lgchaine = declare32.GetPrivateProfileString("impressions", "entetel" & VB6.Format(i, "0"), "", chaine, 250, mi_fichierini)
                If lgchaine > 0 Then
                    chaine3 = Microsoft.VisualBasic.Left(chaine, lgchaine)
                    imprimeligne(chaine3)
                End If

            Next
        End If
    End Sub
    'bordereau iris
    'imprimerpage
    Public Function imprimerbordereauiris(ByRef Listefs As Fisigrille.Fisigrille, ByVal pdi As PrintDialog, Optional ByVal titre() As String = Nothing,
                                  Optional ByVal lignesParPage As Integer = 60, Optional ByVal lignesParPagepaysage As Integer = 45,
                                  Optional ByVal police As String = "Arial", Optional taille As Single = 10,
                                  Optional ByVal selection As typeselectionexport = typeselectionexport.exportertout,
                                  Optional tabsel() As Boolean = Nothing) As Integer

        'gestion erreur
        imprimerbordereauiris = 0
        '---------------
        'calculer coeff pour correspondances grille ecran avec taille papier
        Dim cpt As Integer
        Dim largeurecran As Integer
        ' Sets up the module state read by the PrintPage handler, then starts the job after the
        ' print dialog. Returns 0, also when the dialog is cancelled, or -2 when a selection table
        ' is required but is absent or not sized to RowCount.
        bordereauiris = True
        fgr = Listefs
        ligneencours = 0
        ' One slot per column, plus one.
        ReDim tabcol(fgr.Columns.Count)
        largeurecran = 0
        If bordereauiris = True Then
            biris_anclot = 0
            biris_monttotf = 0
            biris_monttotra = 0
            biris_monttotrc = 0
            biris_nbfac = 0
        End If
        ' Each column counts its width plus 1. The total is capped at the grid control's width, so
        ' when columns extend past it the percentages can add up to more than 100.
        For cpt = 0 To fgr.Columns.Count - 1
            largeurecran = largeurecran + fgr.Columns(cpt).Width + 1 ' 1 pour passer dans une longueur colonne
        Next cpt
        If largeurecran > fgr.Width Then largeurecran = fgr.Width  ' on tronque à la largeur du cadre

        For cpt = 0 To fgr.Columns.Count - 1

            ' Example: widths 100, 200 and 100 give a total of 403; the shares 100 × 100 / 403 ≈
            ' 24.8 and 200 × 100 / 403 ≈ 49.6 are stored as 25 and 50.
            tabcol(cpt) = fgr.Columns(cpt).Width * 100 / largeurecran
        Next
        ' Mode and array are stored before they are checked, so a -2 return still leaves them set.
        fgselection = selection : fgtabsel = tabsel
        If selection = typeselectionexport.selectionsurtableau And tabsel Is Nothing Then imprimerbordereauiris = -2 : Exit Function
        If selection = typeselectionexport.selectionsurtableau Then
            ' tabsel is indexed by row from 0, so it needs RowCount + 1 elements.
            If UBound(tabsel) <> fgr.RowCount Then
                imprimerbordereauiris = -2 : Exit Function
            End If
        End If

        ligneencours = 0 : numeropage = 0 : fgtitre = titre

        ' The previous font is released before a new one is made for this job.
        If wfont IsNot Nothing Then wfont.Dispose()
        wfont = New Font(police, taille)

        wpen = Pens.Black
        cpt = 0
        ' forcerpaysage is a one-time request: it presets landscape in the dialog and is cleared
        ' at once.
        If forcerpaysage = True Then pdi.PrinterSettings.DefaultPageSettings.Landscape = True : forcerpaysage = False
        If pdi.ShowDialog() <> DialogResult.Cancel Then
            PrintDocumentfisigrille.PrinterSettings = pdi.PrinterSettings
            PrintDocumentfisigrille.DefaultPageSettings.Landscape = pdi.PrinterSettings.DefaultPageSettings.Landscape
            ' determination si largeur portrait ou paysage
            If pdi.PrinterSettings.DefaultPageSettings.Landscape = False Then
                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPage
                Else
                    ' The title count is removed here only. With 60 lines and four title entries
                    ' (UBound 3), linesPerPage is 57 and each page holds 57 data rows.
                    linesPerPage = lignesParPage - UBound(fgtitre)
                End If
            Else
                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPagepaysage
                Else
                    linesPerPage = lignesParPagepaysage - UBound(fgtitre)
                End If
            End If
            ' The page total is the quotient rounded up. For example, 130 rows at 57 lines per
            ' page gives 3, 114 rows give 2. Pages cut short by a batch change are not counted.
            totalpages = Math.Max(1, -Int(-fgr.RowCount / linesPerPage))
            ' Print runs the whole job synchronously, calling the PrintPage handler once per page.
            PrintDocumentfisigrille.Print()
        End If

    End Function
    ''' <summary>
    ''' Draws the title lines and then the column headers, moving ypage down one text line per title
    ''' line and once for the header row.
    ''' </summary>
    Private Sub imprimerentete(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal titre() As String)

        If Not (titre Is Nothing) Then
            Dim ligne As Integer
            ' This local string hides the module's row counter of the same name inside this
            ' method.
            Dim ligneencours As String
            For ligne = 0 To UBound(titre)
                If Not (titre(ligne) Is Nothing) Then
                    ' %datell is replaced before %datel and %date because %date begins both; in
                    ' the other order "%datell" would become the date followed by "ll".
                    ligneencours = Replace(titre(ligne), "%page", Format(numeropage, "#####"))
                    ligneencours = Replace(ligneencours, "%datell", Format(Now, "dddd d MMMM yyyy"))
                    ligneencours = Replace(ligneencours, "%datel", Format(Now, "dd MMMM yyyy"))
                    ligneencours = Replace(ligneencours, "%date", Format(Now, "dd/MM/yyyy"))
                    ligneencours = Replace(ligneencours, "%totalpages", Format(totalpages, "#####"))
                    e.Graphics.DrawString(ligneencours, wfont, wpen.Brush, xpage, ypage)
                    ypage = ypage + e.Graphics.MeasureString("X", wfont).Height
                End If

            Next
        End If

        ' Each header starts at its column's left edge and is truncated to the column's share of
        ' the page width.
        If fgr.ColumnHeadersVisible Then
            deplagauche = e.MarginBounds.Left
            Dim intColumn As Integer
            For intColumn = 0 To fgr.ColumnCount - 1
                xpage = deplagauche
                e.Graphics.DrawString(tronquealalargeur(fgr.Columns.Item(intColumn).HeaderText, intColumn, e), wfont, wpen.Brush, xpage, ypage)
                deplagauche = deplagauche + decalagecolonne(intColumn, e)
            Next

            ypage = ypage + e.Graphics.MeasureString("X", wfont).Height

        End If

    End Sub

    ''' <summary>
    ''' Prints one page of the batch report, resuming at ligneencours. A page ends after
    ''' linesPerPage selected rows, at the end of the grid, or when a selected row belongs to a new
    ''' batch. In that last case the finished batch's subtotal is printed and the row waits for the
    ''' next page, so each batch starts a page.
    ''' </summary>
    Public Sub imprimerunepageiris(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        ' on imprime une page libre, on ne traite pas ligneencours (c'est sur que l'on prend en compte les lignes de titre) si c'est le premier tour
        Dim wligneencours As Integer = 0
        Dim wokalimp As Boolean
        Dim ancvallot As String = ""
        Dim libdest As String = ""
        xpage = e.MarginBounds.Left
        ypage = e.MarginBounds.Top
        numeropage = numeropage + 1
        ' gestion pour recuperer le titre du destinataire pour un changement de laboratoire
        If ligneencours < fgr.Rows.Count Then
            ancvallot = fgr.Rows(ligneencours).Cells(10).Value
            libdest = donnpatient.libelledestinataire(Microsoft.VisualBasic.Left(ancvallot, 2), Mid(ancvallot, 4, 3), Microsoft.VisualBasic.Right(ancvallot, 3), False)
            If libdest <> "" AndAlso fgtitre IsNot Nothing Then
                fgtitre(UBound(fgtitre) - 1) = libdest
            End If
        End If
        ' impression du titre de la page 
        If fgtitre IsNot Nothing Then
            imprimerentete(e, fgtitre)

        End If

        deplagauche = e.MarginBounds.Left
        ' Only selected rows count against linesPerPage; skipped rows still advance ligneencours.
        Do While wligneencours < linesPerPage And ligneencours < fgr.Rows.Count
            wokalimp = True 'on considere que l'on imprime
            If fgselection = typeselectionexport.selectionsurtableau Then
                ' on tient compte du tableau de selection (pour selection sur plusieurs ecrans par exemple
                If fgtabsel(ligneencours) = False Then
                    wokalimp = False
                End If
            ElseIf fgselection = typeselectionexport.selectionsurpremierecolonne Then
                'on tient compte du premiere colonne, on selection uniquement s'il y a OUI
                If Not fgr.Rows(ligneencours).Cells(0).Value = "OUI" Then
                    wokalimp = False
                End If
            End If
            If bordereauiris = True Then
                ' On the first row of the job the current batch is taken from column 1, so that
                ' row does not trigger a subtotal.
                If numeropage = 1 And ligneencours = 0 Then
                    Dim alotdeb = apresslash(fgr.Rows(ligneencours).Cells(1).Value)
                    biris_anclot = CInt(Val(alotdeb))
                End If
            End If
            ' gestion test pour iris
            If wokalimp = True Then
                ' A batch change is detected only on printed rows, so unselected rows never close
                ' a batch.
                If biris_anclot <> Val(apresslash(fgr.Rows(ligneencours).Cells(1).Value)) Then
                    imprimeligne("", e)
                    imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
                    imprimeligne("", e)
                    biris_anclot = CInt(Val(apresslash(fgr.Rows(ligneencours).Cells(1).Value)))
                    biris_monttotf = 0
                    biris_monttotra = 0
                    biris_monttotrc = 0
                    biris_nbfac = 0
                    ' Leaving here keeps ligneencours on the new batch's row, and the handler then
                    ' requests another page. With 57 lines per page, batches of 60 and 10 rows
                    ' print 57 rows, then 3 rows and a subtotal, then 10 rows and the final
                    ' subtotal: three pages.
                    Exit Sub
                Else
                    Dim intColumn As Int16
                    For intColumn = 0 To fgr.ColumnCount - 1
                        ' DBNull cells are not drawn, but their column width is still added.
                        If Not IsDBNull(fgr.Rows(ligneencours).Cells(intColumn).Value) Then
                            If estaligneadroite(ligneencours, intColumn) Then
                                ' Right-aligned cells end 10 units short of the column's right
                                ' edge.
                                xpage = deplagauche + decalagecolonne(intColumn, e) - e.Graphics.MeasureString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(intColumn).Value), intColumn, e), wfont).Width - 10
                                e.Graphics.DrawString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(intColumn).Value), intColumn, e), wfont, wpen.Brush, xpage, ypage)
                            Else
                                xpage = deplagauche
                                e.Graphics.DrawString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(intColumn).Value), intColumn, e), wfont, wpen.Brush, xpage, ypage)
                            End If
                        End If
                        deplagauche = deplagauche + decalagecolonne(intColumn, e)
                    Next
                    biris_nbfac = biris_nbfac + 1
                    ' Cell values are added to the batch totals by implicit conversion.
                    biris_monttotf = biris_monttotf + fgr.Rows(ligneencours).Cells(7).Value
                    biris_monttotra = biris_monttotra + fgr.Rows(ligneencours).Cells(8).Value
                    biris_monttotrc = biris_monttotrc + fgr.Rows(ligneencours).Cells(9).Value
                    ypage = ypage + e.Graphics.MeasureString("X", wfont).Height

                End If

            End If
            ligneencours = ligneencours + 1
            deplagauche = e.MarginBounds.Left
            If wokalimp = True Then wligneencours = wligneencours + 1
        Loop
        ' After the last row, the final batch's subtotal goes below the rows, outside the
        ' linesPerPage count.
        If ligneencours = fgr.RowCount Then
            imprimeligne("", e)
            imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
            imprimeligne("", e)
        End If

    End Sub
    ''' <summary>
    ''' Draws one line at the current column start and moves down one text line; the subtotal lines
    ''' use it.
    ''' </summary>
    Private Sub imprimeligne(ByVal texte As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        xpage = deplagauche
        e.Graphics.DrawString(texte, wfont, wpen.Brush, xpage, ypage)
        ypage = ypage + e.Graphics.MeasureString("X", wfont).Height

    End Sub
    ''' <summary>
    ''' Copies the text one character at a time, measuring before each addition; empty text gives an
    ''' empty string. With a page 850 wide, a left margin of 100 and a 25% column, the limit is (850
    ''' − 200) × 25 / 100 = 162.5.
    ''' </summary>
    Private Function tronquealalargeur(ByVal texteentree As String, ByVal colonne As Int16, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As String
        tronquealalargeur = ""
        Dim cpt As Int16
        Dim largeur As Single
        For cpt = 1 To Len(texteentree)
            ' A column's printable width is (page width - 2 × left margin) × its percentage /
            ' 100. Once the text plus 10 reaches that width, ".." is appended and copying stops,
            ' so the result can still be slightly wider than the column.
            If e.Graphics.MeasureString(tronquealalargeur, wfont).Width + 10 >= ((e.PageBounds.Width - 2 * e.MarginBounds.Left) * tabcol(colonne) / 100) Then
                tronquealalargeur = tronquealalargeur & ".."
                Exit For ' Don't add more text
            End If
            tronquealalargeur = tronquealalargeur & Mid(texteentree, cpt, 1)
        Next
        largeur = e.Graphics.MeasureString(tronquealalargeur, wfont).Width

    End Function
    ''' <summary>
    ''' Uses the inherited style, so alignment set on the column or on the grid default counts as
    ''' well as alignment set on the cell.
    ''' </summary>
    Private Function estaligneadroite(ByVal ligne As Integer, ByVal colonne As Integer) As Boolean
        estaligneadroite = False
        If (fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.MiddleRight _
                            Or fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.TopRight _
                            Or fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.BottomRight) Then
            estaligneadroite = True
        End If

    End Function
    ''' <summary>
    ''' Same share of printable width as tronquealalargeur, converted to Integer; 162.5 becomes 162
    ''' because the conversion rounds halves to the even value.
    ''' </summary>
    Private Function decalagecolonne(ByVal colonne As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
        decalagecolonne = (e.PageBounds.Width - 2 * e.MarginBounds.Left) * tabcol(colonne) / 100

    End Function
    ''' <summary>
    ''' Requests another page while any row remains.
    ''' </summary>
    Private Sub PrintDocumentfisigrille_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocumentfisigrille.PrintPage

        imprimerunepageiris(e)
        If ligneencours >= fgr.RowCount Then
            e.HasMorePages = False
        Else
            e.HasMorePages = True
        End If

    End Sub
    ''' <summary>
    ''' The text is kept in a module field because the handler only receives the event arguments;
    ''' each call makes a new document that prints with default settings and no dialog.
    ''' </summary>
    Public Sub imprimerZoneTexte(ByVal texte As String)
        zoneTexteImpression = texte
        Dim pdument As New PrintDocument
        AddHandler pdument.PrintPage, AddressOf imprimer_zone_texte
        pdument.Print()
    End Sub
    Public Sub imprimer_zone_texte(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim tetefont As New Font("Arial", 10)

        ' mi_margegauche and mi_nlpage are used as raw coordinates plus 10, and only one page is
        ' printed because HasMorePages is never set.
        e.Graphics.DrawString(zoneTexteImpression, tetefont, Brushes.Black, mi_margegauche + 10, mi_nlpage + 10)

    End Sub
    ' Transform pixel measurement to twip
    Public Function _PixelsToTwipsX(ByVal x As Double) As Double
        ' These four wrappers forward to the VB6 compatibility conversions between pixels and
        ' twips.
        Return VB6.PixelsToTwipsX(x)
    End Function

    ' Transform pixel measurement to twip
    Public Function _PixelsToTwipsY(ByVal y As Double) As Double
        Return VB6.PixelsToTwipsY(y)
    End Function
    ' Transform twip measurement to pixel
    Public Function _TwipsToPixelsX(ByVal x As Double) As Double
        Return VB6.TwipsToPixelsX(x)
    End Function

    ' Transform twip measurement to pixel
    Public Function _TwipsToPixelsY(ByVal y As Double) As Double
        Return VB6.TwipsToPixelsY(y)
    End Function

End Module
