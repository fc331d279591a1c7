' Prints a grid in two ways that share this module's state. The first path reads an old-style grid
' through Row, Col and Text and sends each row to one of three outputs chosen by mi_optapercu: -1
' fills the preview page mi_pageapercu and shows the preview form, 0 draws on the shared Printer
' mi_imprimante, and 1 writes bytes to export file number 1. impression_grille_simple and
' impression_grille_selection set the INI path, column widths and mode, then call entetedatepage,
' impression_ligne_grille_variable and imprimeligne, which all move the shared line counter
' mi_nlpage. The second path prints the DataGridView in fgr through a PrintDocument:
' imprimerbordereauiris computes column shares and lines per page and starts printing, and
' imprimerunepageiris draws one page per call from ligneencours on, adding lot subtotals. Lines
' per page, font, header lines, frame colour and the width coefficient come from the "impressions"
' section of the INI file named in mi_fichierini.
Option Compare Text
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mimpgrid
    'module de gestion de l'impression des grilles

    'declarations relatives a l'impression
    Public mi_abandon As Boolean
    ''' <summary>
    ''' Left margin added to every CurrentX on the Printer and used as the start of the running
    ''' column position; nothing here assigns it, so it keeps whatever callers set (0 by default).
    ''' </summary>
    Public mi_margegauche As Short
    ''' <summary>
    ''' Line number on the current page, 1-based: entetedatepage resets it to 1 and each
    ''' imprimeligne call adds one. On the Printer a line is placed at this number times the height
    ''' of "X"; in preview it is the index into mi_pageapercu.ligne.
    ''' </summary>
    Public mi_nlpage As Short
    ''' <summary>
    ''' Page-break threshold: a new page starts once mi_nlpage goes past it.
    ''' </summary>
    Public mi_maxlpage As Short
    Public mi_polimp As String
    Public mi_taillimp As Short
    ''' <summary>
    ''' Page counter raised by entetedatepage; from the second page on, that raise also calls eject.
    ''' </summary>
    Public mi_nopage As Integer
    Public mi_enchargement As Boolean
    ''' <summary>
    ''' eject loops on DoEvents until this becomes True, so in preview the next page only comes once
    ''' something on the UI side sets it.
    ''' </summary>
    Public mi_pagesuivante As Boolean
    Public mi_deuxiemepartie As Boolean
    Public mi_lignehaute As Short
    ''' <summary>
    ''' Output mode: -1 screen preview, 0 Printer, 1 export file. Tests written as "If mi_optapercu
    ''' Then" are true for both -1 and 1, so their empty branch covers preview and export alike.
    ''' </summary>
    Public mi_optapercu As Short
    Public mi_fichierini As String
    ''' <summary>
    ''' Column widths in characters, taken from the length of each header cell; a width of 0 hides
    ''' that column from the output and the frame lines. Indexes run from 0 to 50.
    ''' </summary>
    Public mi_largeurcolonne(50) As Short
    Public mi_nomfichierexport As String
    ''' <summary>
    ''' Last byte position written in the export file; FilePut positions are 1-based, so it is reset
    ''' to 0 and raised before each byte.
    ''' </summary>
    Public mi_deplafichier As Integer
    Public forcerpaysage As Boolean
    Public bordereauiris As Boolean
    ''' <summary>
    ''' Grid rows examined per page on the PrintDocument path, set by imprimerbordereauiris from the
    ''' orientation and title size.
    ''' </summary>
    Public linesPerPage As Integer = 72


    Private numeropage As Integer
    ''' <summary>
    ''' Current drawing point on the PrintDocument page; ypage moves down one "X" height per drawn
    ''' line.
    ''' </summary>
    Private xpage As Single
    Private ypage As Single
    Private wpen As System.Drawing.Pen
    Private wfont As System.Drawing.Font
    ''' <summary>
    ''' X where the current column starts; moved right by decalagecolonne after each column and
    ''' reset to the left margin for each row.
    ''' </summary>
    Private deplagauche As Single
    ''' <summary>
    ''' One preview page: after Initialize, ligne has indexes 0 to 90; the code uses 1 to 90,
    ''' indexed by mi_nlpage.
    ''' </summary>
    Public Structure strpage
        <VBFixedArray(90)> Public ligne() As String
        Public Sub Initialize()
            ReDim ligne(90)
        End Sub

    End Structure

    ''' <summary>
    ''' How imprimerunepageiris picks rows: all of them, rows flagged True in the tabsel array, or
    ''' rows whose first cell is "OUI" (compared without case under Option Compare Text).
    ''' </summary>
    Public Enum typeselectionexport As Integer
        exportertout = 1
        selectionsurtableau = 2
        selectionsurpremierecolonne = 3
    End Enum

    Public mi_pageapercu As strpage
    ''' <summary>
    ''' Index of the next DataGridView row to print; it carries over between page calls so each page
    ''' continues where the last one stopped.
    ''' </summary>
    Public ligneencours As Long
    'objets utilises pour faire Imprimer en mode gril
    Public fgr As Fisigrille.Fisigrille
    ''' <summary>
    ''' Running totals for the current lot: amounts summed from cells 7, 8 and 9, the row count, and
    ''' the lot value read through apresslash from cell 1. They are printed and cleared at each lot
    ''' change.
    ''' </summary>
    Private biris_monttotf As Double
    Private biris_monttotra As Double
    Private biris_monttotrc As Double
    Private biris_nbfac As Integer
    Private biris_anclot As Integer
    ''' <summary>
    ''' Per-row print flags for selectionsurtableau, indexed by DataGridView row from 0.
    ''' </summary>
    Private fgtabsel() As Boolean
    ''' <summary>
    ''' Each column's width as a whole percent of the summed grid widths; decalagecolonne and
    ''' tronquealalargeur turn it into a page width.
    ''' </summary>
    Private tabcol() As Integer

    Private totalpages As Integer
    ''' <summary>
    ''' The one Printer object used by every sub on the Printer path; each sub works through a local
    ''' alias of it.
    ''' </summary>
    Private mi_imprimante As New Printer
    ''' <summary>
    ''' fgtitre holds title lines with placeholders, and its second-to-last line may be overwritten
    ''' on each page. fgselection keeps the mode given to imprimerbordereauiris for the page
    ''' drawing.
    ''' </summary>
    Public fgtitre() As String : Private fgselection As typeselectionexport

    ''' <summary>
    ''' Y reached after the last row drawn, used as the lower end of the frame lines.
    ''' </summary>
    Public yfincadre As Integer

    'modules de gestion de l'impression sur grilles
    Public Sub impression_ligne_grille_variable(ByRef grille, ByRef noligne)

        ' Each visible column is padded into chainevariable, and on the Printer each cell is also
        ' drawn at its own X. notabulation starts at mi_margegauche and grows by the column width
        ' plus 100 for every column, hidden or not. Right-aligned cells and column 0 end at
        ' mi_margegauche + (notabulation + colwidth) × coefficient; others start at mi_margegauche
        ' + notabulation × coefficient. With margin 0 and coefficient 1, a column 0 of width 1000
        ' ends at 1000 and column 1 starts at 1100.
        Dim notabulation As Integer
        Dim nocol As Short
        Dim ftabulation As Integer
        Dim Printer As Printer = mi_imprimante
        Dim imp As String

        'contient une chaine permettant de modifier la largeur max d'une cellule
        Dim chainevariable As String = ""
        notabulation = mi_margegauche

        'Positionnement sur la ligne
        grille.Row = noligne

        If noligne >= grille.Rows - 1 Then
            nocol = 0
        End If
        '''''' colonnes 0 a dernier
        ftabulation = grille.Cols - 1
        ''''''
        For nocol = 0 To ftabulation
            grille.col = nocol
            If mi_largeurcolonne(nocol) > 0 Then
                ' Empty cells and the first column are padded on the right in the text form, but
                ' on the Printer they are drawn ending at the column's right edge.
                If grille.Text = "" Or nocol = 0 Then
                    chainevariable = chainevariable & imp_formats(grille.Text, mi_largeurcolonne(nocol)) & " "

                    If mi_optapercu Then
                    Else
                        Printer.CurrentY = mi_nlpage * Printer.TextHeight("X")
                        ' The text width is taken off the right edge so the text ends on it; the
                        ' coefficient defaults to 1 when the INI key is missing.
                        Printer.CurrentX = mi_margegauche + (notabulation + grille.colwidth(nocol)) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini) - Printer.TextWidth(grille.Text)
                        Printer.Print(grille.Text)
                    End If

                Else
                    ' Alignment 1 is treated as right-aligned: padded on the left by imp_formatsd
                    ' and drawn ending at the column edge.
                    If grille.colalignment(nocol) = 1 Then
                        chainevariable = chainevariable & imp_formatsd(grille.Text, mi_largeurcolonne(nocol)) & " "
                        If mi_optapercu Then
                        Else
                            Printer.CurrentY = mi_nlpage * Printer.TextHeight("X")
                            Printer.CurrentX = mi_margegauche + (notabulation + grille.colwidth(nocol)) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini) - Printer.TextWidth(grille.Text)
                            Printer.Print(grille.Text)
                        End If
                    Else
                        chainevariable = chainevariable & imp_formats(grille.Text, mi_largeurcolonne(nocol)) & " "
                        If mi_optapercu Then
                        Else
                            Printer.CurrentY = mi_nlpage * Printer.TextHeight("X")
                            Printer.CurrentX = mi_margegauche + notabulation * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)
                            ' Every column but the last is clipped to its width; the last one is
                            ' printed whole.
                            If nocol < grille.Cols - 1 Then
                                If Printer.TextWidth(Trim(grille.Text)) < (grille.colwidth(nocol) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)) Then
                                    Printer.Print(grille.Text)
                                Else
                                    imp = Trim(grille.Text)
                                    ' One character comes off the right at a time until the text
                                    ' fits colwidth × coefficient or nothing is left.
                                    While Printer.TextWidth(imp) > ((grille.colwidth(nocol) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini))) And Len(imp) > 0
                                        imp = Left(imp, Len(imp) - 1)
                                    End While

                                    Printer.Print(imp)
                                End If
                            Else
                                'derniere colonne : pas d'imprime sur deux lignes
                                Printer.Print(grille.Text)
                            End If


                        End If

                    End If
                End If
            End If
            ' Hidden columns still move the position, so the X values match
            ' impression_lignes_colonnes, which steps the same way.
            notabulation = notabulation + grille.colwidth(nocol) + 100
        Next


        ' Preview and export count the line inside imprimeligne; on the Printer the cells are
        ' already drawn, so the line is only counted here.
        If mi_optapercu Then
            imprimeligne(chainevariable)
        Else
            mi_nlpage = mi_nlpage + 1
        End If
    End Sub

    Public Sub aperculigne(ByRef Texte, ByRef ligne)

    End Sub
    Public Sub eject()
        Dim no As Short
        Dim imp As Printer = mi_imprimante

        Select Case mi_optapercu
            Case 0 'on imprime
                imp.NewPage()


            Case -1 'sur ecran

                mi_pagesuivante = False
                While mi_pagesuivante = False
                    System.Windows.Forms.Application.DoEvents()
                End While

                mi_pagesuivante = False
                If mi_abandon Then
                    Exit Sub
                End If

                For no = 1 To 90
                    mi_pageapercu.ligne(no) = ""
                Next

            Case 1 ' on exporte
                'export du fichier fermeture du fichier
        End Select

    End Sub


    ''' <summary>
    ''' Longer than longueur: only the last longueur characters are kept. Otherwise spaces go in
    ''' front while the length is at most longueur, giving longueur + 1 characters: 12.5 formats to
    ''' 5 characters and, with longueur 6, gets two leading spaces, 7 in all.
    ''' </summary>
    Public Function imp_formatn(ByRef entree As Double, ByRef longueur) As String

        Dim nom As String
        Dim traitlong As Boolean

        nom = VB6.Format(entree, "################.00")
        traitlong = Len(nom) > longueur
        If traitlong Then
            imp_formatn = Right(nom, longueur)
        Else

            While Len(nom) <= longueur
                nom = " " & nom
            End While
            imp_formatn = nom
        End If

    End Function

    ''' <summary>
    ''' Longer than longueur: cut to the first longueur characters. Otherwise padded on the right to
    ''' longueur + 1 characters: with 5, "abc" gets three spaces and "abcde" gets one, six
    ''' characters each.
    ''' </summary>
    Public Function imp_formats(ByRef entree As String, ByRef longueur) As String

        Dim str As String
        Dim traitlong As Boolean
        str = entree
        traitlong = Len(entree) > longueur
        If traitlong Then
            imp_formats = Left(str, longueur)
        Else
            While Len(str) <= longueur
                str = str & " "
            End While

            imp_formats = str
        End If

    End Function

    ''' <summary>
    ''' Longer than longueur: the last longueur characters are kept. Otherwise longueur − length + 1
    ''' spaces go in front: "42" with 5 gets four spaces, 6 characters, the same width imp_formats
    ''' gives.
    ''' </summary>
    Public Function imp_formatsd(ByRef entree As String, ByRef longueur) As String
        '' impression inversee
        'impression a droite

        Dim valinter As String
        Dim traitlong As Boolean
        valinter = ""

        traitlong = Len(entree) > longueur
        If traitlong Then
            imp_formatsd = Right(entree, longueur)
            Exit Function
        End If


        While Len(valinter) <= longueur - Len(entree)
            valinter = valinter & " "
        End While

        imp_formatsd = valinter & entree

    End Function

    ''' <summary>
    ''' Column widths come from the header row, then the output is opened, the page header and
    ''' header row written, and each data row printed, with a page break once mi_nlpage passes
    ''' mi_maxlpage. Frame lines are drawn per page when lignescolonnes is 1 in the INI.
    ''' </summary>
    Public Sub impression_grille_simple(ByRef ngrille, ByRef entete As String, ByRef nomgrille As String, ByRef dateedition, ByRef fichierini, ByRef apercu)
        'ngrille : la grille qui sera imprimee
        'entete : pourra etre remplace par un abjet exportable si necessaire

        Dim ivar As Short
        Dim imp As Printer = mi_imprimante

        ' Any error jumps to erreurimp, which restores the cursor, closes the export file and
        ' raises the error again. EndDoc and closing the preview are then skipped.
        On Error GoTo erreurimp

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        mi_fichierini = fichierini

        ' Lines per page for preview and export; the Printer branch replaces it by orientation.
        mi_maxlpage = GetPrivateProfileint("impressions", "nbligne1", 50, mi_fichierini)

        ' Row 0 is the header row; an empty header text gives width 0 and hides the column.
        ngrille.Row = 0
        ''''''' var contexte impr
        For ivar = 0 To ngrille.Cols - 1
            ngrille.col = ivar
            mi_largeurcolonne(ivar) = Len(ngrille.Text)
        Next
        ''''''''''''''' fin init var contexte

        For ivar = 1 To 90
            mi_pageapercu.ligne(ivar) = ""
        Next

        mi_optapercu = apercu
        ' The page counter starts at 0 so the first entetedatepage call makes it 1 without
        ' ejecting.
        mi_nopage = 0
        Select Case mi_optapercu
            Case -1 'apercu sur ecran
                frmapercu.Show()
                frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, "Fixedsys")
                frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, 12)
            Case 0
                ' A zero from modimp.choix_imprimante ends the print here with nothing printed and
                ' the cursor restored.
                If modimp.choix_imprimante = 0 Then
                    System.Windows.Forms.Cursor.Current = vbnormal
                    Exit Sub
                End If
                ' Orientation 1 reads nblignep (default 50); any other value reads nblignel
                ' (default 40).
                If imp.Orientation = 1 Then
                    mi_maxlpage = GetPrivateProfileint("impressions", "nblignep", 50, mi_fichierini)
                Else
                    mi_maxlpage = GetPrivateProfileint("impressions", "nblignel", 40, mi_fichierini)
                End If
                Dim polimp2 As String
                Dim longu As Integer
                ' GetPrivateProfileString fills the 255-space buffer and returns the count of
                ' characters copied; only that many are kept as the font name, default
                ' Lineprinter.
                polimp2 = Space(255)
                longu = GetPrivateProfileString("impressions", "polimp", "Lineprinter", polimp2, 250, mi_fichierini)
                imp.Font = VB6.FontChangeName(imp.Font, Left(polimp2, longu))
                imp.Font = VB6.FontChangeSize(imp.Font, 10)
            Case 1
                If mi_nomfichierexport = "" Then
                    System.Windows.Forms.Cursor.Current = vbnormal
                    Exit Sub
                End If
                ' An existing export file is deleted first because binary writes alone would leave
                ' old bytes past the new end.
                If Dir$(mi_nomfichierexport) <> "" Then
                    Kill(mi_nomfichierexport)
                End If
                FileOpen(1, mi_nomfichierexport, OpenMode.Binary)
                mi_deplafichier = 0

        End Select

        'remplissage de la page avec le from
        entetedatepage(entete, dateedition)

        Dim deb As Integer
        Dim fin As Integer
        Dim compteur As Integer

        deb = imp.CurrentX
        ' fin is the top of the frame: the Printer's Y after the page header.
        fin = imp.CurrentY
        Call impression_ligne_grille_variable(ngrille, 0)
        If mi_optapercu <> 1 Then
            imprimeligne("")
        End If

        For compteur = 1 To ngrille.Rows - 1
            Call impression_ligne_grille_variable(ngrille, compteur)
            ' Y after the latest row, kept as the bottom of the frame lines.
            yfincadre = CInt(imp.CurrentY)
            If mi_optapercu <> 1 Then
                ' Export is one stream with no page breaks, repeated headers or frame lines.
                If mi_nlpage > mi_maxlpage Then

                    ' Frame lines need lignescolonnes = 1; ligneslignes is consulted only then.
                    If GetPrivateProfileint("impressions", "lignescolonnes", 0, mi_fichierini) = 1 Then
                        impression_lignes_colonnes(ngrille, fin, yfincadre)

                        fin = yfincadre
                        impression_lignes_entete(ngrille, fin, yfincadre)

                        fin = yfincadre
                        If GetPrivateProfileint("impressions", "ligneslignes", 0, mi_fichierini) = 1 Then
                            impression_lignes_lignes(ngrille, fin, yfincadre)
                            fin = yfincadre
                        End If

                    End If
                    ' entetedatepage resets mi_nlpage to 1, raises mi_nopage and ejects; the
                    ' header row and a blank line then open the new page.
                    entetedatepage(entete, dateedition)
                    Call impression_ligne_grille_variable(ngrille, 0)
                    If mi_optapercu <> 1 Then
                        imprimeligne("")
                    End If
                    yfincadre = imp.CurrentY
                End If
            End If
        Next

        If GetPrivateProfileint("impressions", "lignescolonnes", 0, mi_fichierini) = 1 Then
            impression_lignes_colonnes(ngrille, fin, yfincadre)

            fin = yfincadre
            impression_lignes_entete(ngrille, fin, yfincadre)

            fin = yfincadre
            If GetPrivateProfileint("impressions", "ligneslignes", 0, mi_fichierini) = 1 Then
                impression_lignes_lignes(ngrille, fin, yfincadre)
                fin = yfincadre
            End If

        End If

        Select Case mi_optapercu
            Case -1 'apercu sur ecran
                ' In preview the last page stays on screen until the user moves on, then the form
                ' closes.
                eject()

                frmapercu.Close()

            Case 0
                imp.EndDoc()
            Case 1
                FileClose(1)
        End Select
' Normal completion also falls through here with Err.Number 0, so only the cursor is restored.
erreurimp:
        System.Windows.Forms.Cursor.Current = vbnormal
        If Err.Number <> 0 Then
            Dim errnum As Integer = Err.Number
            Dim errsrc As String = Err.Source
            Dim errdesc As String = Err.Description
            If mi_optapercu = 1 Then FileClose(1)
            Err.Raise(errnum, errsrc, errdesc)
        End If

    End Sub
    ''' <summary>
    ''' Same flow as impression_grille_simple, but only rows flagged True in tableauselection are
    ''' printed, no frame lines are drawn and no wait cursor is set.
    ''' </summary>
    Public Sub impression_grille_selection(ByRef ngrille, ByRef entete As String, ByRef dateedition, ByRef fichierini, ByRef apercu, ByRef tableauselection)
        'ngrille : la grille qui sera imprimee
        'entete : pourra etre remplace par un abjet exportable si necessaire

        Dim ivar As Short
        Dim imp As Printer = mi_imprimante


        ngrille.Row = 0
        ''''''' var contexte impr
        For ivar = 0 To ngrille.Cols - 1
            ngrille.col = ivar
            mi_largeurcolonne(ivar) = Len(ngrille.Text)
        Next
        ''''''''''''''' fin init var contexte
        For ivar = 1 To 90
            mi_pageapercu.ligne(ivar) = ""
        Next


        mi_optapercu = apercu

        mi_fichierini = fichierini

        mi_maxlpage = GetPrivateProfileint("impressions", "nbligne1", 50, mi_fichierini)
        mi_maxlpage = GetPrivateProfileint("impressions", "nbligne1", 50, mi_fichierini)

        mi_nopage = 0
        Select Case mi_optapercu
            Case -1 'apercu sur ecran
                frmapercu.Show()
                frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, "Fixedsys")
                frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, 12)
            Case 0
                If modimp.choix_imprimante = 0 Then
                    System.Windows.Forms.Cursor.Current = vbnormal
                    Exit Sub
                End If
                If imp.Orientation = 1 Then
                    mi_maxlpage = GetPrivateProfileint("impressions", "nblignep", 50, mi_fichierini)
                Else
                    mi_maxlpage = GetPrivateProfileint("impressions", "nblignel", 40, mi_fichierini)
                End If
                Dim polimp2 As String
                Dim longu As Integer
                polimp2 = Space(255)
                longu = GetPrivateProfileString("impressions", "polimp", "Lineprinter", polimp2, 250, mi_fichierini)
                imp.Font = VB6.FontChangeName(imp.Font, Left(polimp2, longu))
                imp.Font = VB6.FontChangeSize(imp.Font, 10)
            Case 1
                If mi_nomfichierexport = "" Then
                    Exit Sub
                End If
                If Dir$(mi_nomfichierexport) <> "" Then
                    Kill(mi_nomfichierexport)
                End If
                FileOpen(1, mi_nomfichierexport, OpenMode.Binary)
                mi_deplafichier = 0
        End Select

        'remplissage de la page avec le from
        entetedatepage(entete, dateedition)

        Dim compteur As Integer

        Call impression_ligne_grille_variable(ngrille, 0)
        If mi_optapercu <> 1 Then
            imprimeligne("")
        End If
        For compteur = 1 To ngrille.Rows - 1

            ' tableauselection is read by grid row number, from 1 to Rows - 1. Printing and
            ' preview break pages as in impression_grille_simple.
            If tableauselection(compteur) Then
                Call impression_ligne_grille_variable(ngrille, compteur)
                ' After a break the header row and a blank line open the new page; export never
                ' breaks.
                If mi_optapercu <> 1 And mi_nlpage > mi_maxlpage Then
                    entetedatepage(entete, dateedition)
                    Call impression_ligne_grille_variable(ngrille, 0)
                    imprimeligne("")
                End If
            End If
        Next

        Select Case mi_optapercu
            Case -1 'apercu sur ecran
                eject()

                frmapercu.Close()

            Case 0
                imp.EndDoc()
            Case 1
                FileClose(1)
        End Select

    End Sub


    ''' <summary>
    ''' One line goes at mi_margegauche + 20, then one 20 units right of each visible column's right
    ''' edge, using the edge formula of impression_ligne_grille_variable. With margin 0, coefficient
    ''' 1 and widths 1000 and 500, lines fall at 20, 1020 and 1620. Colour comes from couleurcadre,
    ''' default 0.
    ''' </summary>
    Public Sub impression_lignes_colonnes(ByRef grille, ByRef ydeb, ByRef yfin)
        'Cette procedure trace les lignes verticales entre les colonnes
        Dim ifintabulation As Integer
        Dim notabulation As Integer
        Dim ftabulation As Integer
        Dim imp As Printer = mi_imprimante

        imp.Line(False, mi_margegauche + 20, ydeb, False, mi_margegauche + 20, yfin, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)

        notabulation = mi_margegauche

        For ftabulation = 0 To grille.Cols - 1
            grille.col = ftabulation
            If mi_largeurcolonne(ftabulation) > 0 Then
                ifintabulation = mi_margegauche + (notabulation + grille.colwidth(ftabulation)) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)
                imp.Line(False, ifintabulation + 20, ydeb, False, ifintabulation + 20, yfin, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)
            End If
            notabulation = notabulation + grille.colwidth(ftabulation) + 100

        Next

    End Sub

    ''' <summary>
    ''' Finds the right edge of the last visible column, then draws three lines from mi_margegauche
    ''' to it: at ydeb, one "X" height plus 100 below ydeb, and at yfin. With no visible column the
    ''' lines end at X 0.
    ''' </summary>
    Public Sub impression_lignes_entete(ByRef grille, ByRef ydeb, ByRef yfin)
        'Cette procedure trace les lignes horizontales au dessus des noms de colonnes
        Dim ifintabulation As Integer
        Dim notabulation As Integer
        Dim ftabulation As Integer
        Dim imp As Printer = mi_imprimante

        notabulation = mi_margegauche
        For ftabulation = 0 To grille.Cols - 1
            grille.col = ftabulation
            If mi_largeurcolonne(ftabulation) > 0 Then
                ifintabulation = mi_margegauche + (notabulation + grille.colwidth(ftabulation)) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)
            End If
            notabulation = notabulation + grille.colwidth(ftabulation) + 100
        Next
        imp.Line(False, mi_margegauche, ydeb, False, ifintabulation, ydeb, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)
        imp.Line(False, mi_margegauche, ydeb + imp.TextHeight("X") + 100, False, ifintabulation, ydeb + imp.TextHeight("X") + 100, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)
        imp.Line(False, mi_margegauche, yfin, False, ifintabulation, yfin, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)

    End Sub

    ''' <summary>
    ''' Unlike impression_lignes_colonnes, no line goes at the left margin and there is no 20-unit
    ''' offset: one line sits exactly on each visible column's right edge.
    ''' </summary>
    Public Sub impression_lignes_lignes(ByRef grille, ByRef ydeb, ByRef yfin)
        'Cette procedure trace les lignes verticales entre les colonnes
        Dim ifintabulation As Integer
        Dim notabulation As Integer
        Dim ftabulation As Integer
        Dim imp As Printer = mi_imprimante

        notabulation = mi_margegauche
        For ftabulation = 0 To grille.Cols - 1
            grille.col = ftabulation
            If mi_largeurcolonne(ftabulation) > 0 Then
                ifintabulation = mi_margegauche + (notabulation + grille.colwidth(ftabulation)) * GetPrivateProfileint("impressions", "coefficient", 1, mi_fichierini)
                imp.Line(False, ifintabulation, ydeb, False, ifintabulation, yfin, GetPrivateProfileint("impressions", "couleurcadre", 0, mi_fichierini), False, False)
            End If
            notabulation = notabulation + grille.colwidth(ftabulation) + 100
        Next

    End Sub


    ''' <summary>
    ''' mi_nlpage moves on in every mode. Preview stores the text as line mi_nlpage of the page; the
    ''' Printer prints it at the left margin on that line.
    ''' </summary>
    Public Sub imprimeligne(ByRef Texte)
        Dim tamponchaine As VB6.FixedLengthString
        Dim ivar As Integer
        Dim imp As Printer = mi_imprimante
        tamponchaine = New VB6.FixedLengthString(1)

        Select Case mi_optapercu
            Case -1 'sur ecran
                mi_pageapercu.ligne(mi_nlpage) = CStr(Texte)
            Case 0 'on imprime
                imp.CurrentY = mi_nlpage * imp.TextHeight("X")
                imp.CurrentX = mi_margegauche
                imp.Print(Texte)
            Case 1 'export
                ' One character at a time at consecutive 1-based byte positions, then CR and LF:
                ' "AB" from position 0 fills bytes 1 and 2, CR at 3 and LF at 4, leaving the
                ' position at 4.
                For ivar = 1 To Len(Texte)

                    mi_deplafichier = mi_deplafichier + 1
                    tamponchaine.Value = Mid$(Texte, ivar, 1)
                    FilePut(1, tamponchaine.Value, mi_deplafichier)
                Next ivar
                mi_deplafichier = mi_deplafichier + 1
                tamponchaine.Value = Chr(13)
                FilePut(1, tamponchaine.Value, mi_deplafichier)
                mi_deplafichier = mi_deplafichier + 1
                tamponchaine.Value = Chr(10)
                FilePut(1, tamponchaine.Value, mi_deplafichier)

        End Select
        mi_nlpage = mi_nlpage + 1
    End Sub


    ''' <summary>
    ''' Page 2 onward ejects first. The first line holds the date (or 18 spaces when dateetat is not
    ''' a date), the text cut to 70 or padded to 71 characters by imp_formats, and the page number.
    ''' Outside export, INI lines entetel1 to entetel3 always follow, even empty, and entetel4 to
    ''' entetel9 only when set, so mi_nlpage ends at 5 plus the optional lines, or at 2 in export.
    ''' </summary>
    Public Sub entetedatepage(ByRef Texte As String, ByRef dateetat)
        Dim compt As Short
        Dim entetetxt As String
        Dim iret As Integer
        mi_nlpage = 1
        mi_nopage = mi_nopage + 1
        If mi_nopage > 1 Then eject()
        If IsDate(dateetat) Then
            imprimeligne(VB6.Format(dateetat, "dd/mm/yyyy") & "        " & imp_formats(Texte, 70) & "     Page : " & _
                    VB6.Format(mi_nopage, "####0"))
        Else
            imprimeligne("                  " & imp_formats(Texte, 70) & "     Page : " & _
            VB6.Format(mi_nopage, "####0"))
        End If

        If mi_optapercu <> 1 Then
            'chaine de caractere contenant le commentaire qui sera imprime
            entetetxt = Space(255)
            iret = GetPrivateProfileString("impressions", "entetel1", "", entetetxt, 250, mi_fichierini)
            imprimeligne(Left(entetetxt, iret))

            entetetxt = Space(255)
            iret = GetPrivateProfileString("impressions", "entetel2", "", entetetxt, 250, mi_fichierini)
            imprimeligne(Left(entetetxt, iret))

            entetetxt = Space(255)
            iret = GetPrivateProfileString("impressions", "entetel3", "", entetetxt, 250, mi_fichierini)
            imprimeligne(Left(entetetxt, iret))


            ' The buffer is filled once for the loop; only the first iret characters, the ones
            ' just copied, are printed, so leftovers do no harm.
            entetetxt = Space(255)
            For compt = 4 To 9
                iret = GetPrivateProfileString("impressions", "entetel" & _
                VB6.Format(compt, "0"), "", entetetxt, 250, mi_fichierini)
                If iret > 0 Then
                    imprimeligne(Left(entetetxt, iret))
                End If
            Next compt


        End If

    End Sub
    ''' <summary>
    ''' Builds a row only as text and always sends it through imprimeligne. Outside export visible
    ''' columns are padded; in export every column, even width 0, is written raw and followed by a
    ''' tab, so the line ends with a tab.
    ''' </summary>
    Public Sub impression_ligne_grille(ByRef grille, ByRef noligne)

        Dim nocol As Short

        'contient une chaine permettant de modifier la largeur max d'une cellule
        Dim chainevariable As String

        'Positionnement sur la ligne
        grille.Row = noligne

        chainevariable = ""
        If noligne >= grille.Rows - 1 Then
            nocol = 0
        End If
        For nocol = 0 To grille.Cols - 1
            grille.col = nocol
            If mi_optapercu <> 1 Then
                If mi_largeurcolonne(nocol) > 0 Then
                    If grille.Text = "" Or nocol = 0 Then
                        chainevariable = chainevariable & imp_formats(grille.Text, mi_largeurcolonne(nocol)) & " "
                    Else
                        If grille.colalignment(nocol) = 1 Then
                            chainevariable = chainevariable & imp_formatsd(grille.Text, mi_largeurcolonne(nocol)) & " "
                        Else
                            chainevariable = chainevariable & imp_formats(grille.Text, mi_largeurcolonne(nocol)) & " "
                        End If
                    End If
                End If
            Else
                chainevariable = chainevariable & grille.Text & Chr(9)
            End If

        Next
        imprimeligne(chainevariable)

    End Sub

#Region "impression des grilles avec Imprimerinis"
    ''' <summary>
    ''' Column shares: each width plus 1 is summed, the sum capped at fgr.Width, and each width ×
    ''' 100 divided by it and rounded. Widths 100 and 300 give a sum of 402 and shares 25 and 75;
    ''' two widths of 400 in a grid 500 wide give 80 each. Returns -2 when the tabsel check fails;
    ''' other paths leave 0.
    ''' </summary>
    Public Function imprimerbordereauiris(ByVal pdi As PrintDialog, ByVal pdo As System.Drawing.Printing.PrintDocument, Optional ByVal titre() As String = Nothing, Optional ByVal lignesParPage As Integer = 60, Optional ByVal lignesParPagepaysage As Integer = 45, Optional ByVal police As String = "Arial", Optional ByVal taille As Single = 10, Optional ByVal selection As typeselectionexport = typeselectionexport.exportertout, Optional ByVal tabsel() As Boolean = Nothing) As Integer
        ligneencours = 0

        ReDim tabcol(fgr.Columns.Count)
        Dim reponse As System.Windows.Forms.DialogResult
        Dim larget As Integer = 0
        ' Lot totals start from zero only in bordereau mode.
        If bordereauiris Then
            biris_anclot = 0
            biris_monttotf = 0
            biris_monttotra = 0
            biris_monttotrc = 0
            biris_nbfac = 0
        End If
        For i As Long = 0 To fgr.Columns.Count - 1
            larget = larget + fgr.Columns(i).Width + 1
        Next
        If larget > fgr.Width Then larget = fgr.Width
        For i As Long = 0 To fgr.Columns.Count - 1
            tabcol(i) = (fgr.Columns(i).Width * 100) / larget
        Next

        fgselection = selection
        fgtabsel = tabsel

        If selection = typeselectionexport.selectionsurtableau Then
            If tabsel Is Nothing Then
                imprimerbordereauiris = -2

                Exit Function
            End If
            ' The flag array must have upper bound RowCount: 10 rows need indexes 0 to 10.
            If UBound(tabsel) <> fgr.RowCount Then

                imprimerbordereauiris = -2
                Exit Function
            End If

        End If


        ligneencours = 0
        numeropage = 0
        fgtitre = titre

        wfont = New Font(police, taille, FontStyle.Regular)
        wpen = Pens.Black

        ' Landscape is forced once: the flag clears itself, so the next call uses the dialog's own
        ' setting.
        If forcerpaysage Then
            pdi.PrinterSettings.DefaultPageSettings.Landscape = True
            forcerpaysage = False
        End If

        reponse = pdi.ShowDialog
        ' Cancel prints nothing and returns 0.
        If reponse <> Windows.Forms.DialogResult.Cancel Then

            pdo.PrinterSettings = pdi.PrinterSettings
            pdo.DefaultPageSettings.Landscape = pdi.PrinterSettings.DefaultPageSettings.Landscape
            ' Titles take off UBound of the title array, one less than their count: 60 lines with
            ' four titles leave 57.
            If pdi.PrinterSettings.DefaultPageSettings.Landscape = False Then
                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPage
                Else
                    linesPerPage = lignesParPage - UBound(fgtitre)
                End If
            Else
                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPagepaysage
                Else
                    linesPerPage = lignesParPagepaysage - UBound(fgtitre)
                End If
            End If
            ' With 57 lines a page, 120 rows give 3 pages and 114 rows give 2. This value is only
            ' shown through %totalpages.
            totalpages = Math.Max(1, -Int(-fgr.RowCount / linesPerPage))
            ' Print raises the document's PrintPage events; nothing is drawn here.
            pdo.Print()

        End If

    End Function
    ''' <summary>
    ''' Placeholders are replaced without regard to case. %datell must go before %datel, and both
    ''' before %date, because %date begins the other two and would otherwise take their place.
    ''' Nothing entries take no line. Each column header is cut to its page share and drawn at its
    ''' column start.
    ''' </summary>
    Private Sub imprimerentete(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal titre() As String)
        Dim i As Integer
        Dim ligneimprimer As String

        If titre IsNot Nothing Then
            For i = 0 To UBound(titre)
                If Not titre(i) Is Nothing Then
                    ligneimprimer = Replace(titre(i), "%page", Format(numeropage, "#####"), , , CompareMethod.Text)
                    ligneimprimer = Replace(ligneimprimer, "%datell", Format(Now, "dddd d MMMM yyyy"), , , CompareMethod.Text)
                    ligneimprimer = Replace(ligneimprimer, "%datel", Format(Now, "dd MMMM yyyy"), , , CompareMethod.Text)
                    ligneimprimer = Replace(ligneimprimer, "%date", Format(Now, "dd/MM/yyyy"), , , CompareMethod.Text)
                    ligneimprimer = Replace(ligneimprimer, "%totalpages", Format(totalpages, "#####"), , , CompareMethod.Text)
                    e.Graphics.DrawString(ligneimprimer, wfont, wpen.Brush, xpage, ypage)
                    ypage = ypage + e.Graphics.MeasureString("X", wfont).Height
                End If
            Next
        End If

        If fgr.ColumnHeadersVisible() Then
            deplagauche = (((e.MarginBounds())).Left)


            For i = 0 To fgr.ColumnCount - 1
                xpage = deplagauche
                e.Graphics.DrawString(tronquealalargeur(fgr.Columns(i).HeaderText, i, e), wfont, wpen.Brush, xpage, ypage)
                deplagauche = deplagauche + decalagecolonne(i, e)
            Next
            ypage = ypage + e.Graphics.MeasureString("X", wfont).Height
        End If

    End Sub
    ''' <summary>
    ''' Starts from ligneencours. The first row of the page may rename the second-to-last title line
    ''' through libelledestinataire, using characters 1–2, 4–6 and the last three of cell 10. Up to
    ''' linesPerPage rows are examined; rows left out by the selection still count toward that
    ''' number but take no space. A lot change ends the page early.
    ''' </summary>
    Public Sub imprimerunepageiris(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim compteur As Integer = 0
        Dim col As Short
        Dim imprimer As Boolean
        Dim txt As String = ""
        Dim titre As String = ""
        Dim num_etabl As String = ""
        xpage = ((e.MarginBounds.Left))
        ypage = ((e.MarginBounds.Top))
        numeropage = numeropage + 1
        If ligneencours < fgr.Rows.Count Then
            num_etabl = CStr(fgr.Rows(ligneencours).Cells(10).Value)
            titre = libelledestinataire(Microsoft.VisualBasic.Left(num_etabl, 2), Mid(num_etabl, 4, 3), Microsoft.VisualBasic.Right(num_etabl, 3), False)
            If titre <> "" AndAlso fgtitre IsNot Nothing Then
                fgtitre(UBound(fgtitre) - 1) = titre
            End If
        End If
        If fgtitre IsNot Nothing Then
            imprimerentete(e, fgtitre)
            ' The title lines are already taken off linesPerPage when printing starts.
        End If
        deplagauche = ((e.MarginBounds.Left))
        While compteur < linesPerPage And ligneencours < fgr.Rows.Count

            imprimer = True

            'verif si la ligne est impimee

            If fgselection = typeselectionexport.selectionsurtableau Then
                If fgtabsel(ligneencours) = False Then
                    imprimer = False
                End If

            Else
                If fgselection = typeselectionexport.selectionsurpremierecolonne Then
                    ' Under Option Compare Text, "oui" or "Oui" pass as well.
                    If Not fgr.Rows(ligneencours).Cells(0).Value = "OUI" Then
                        imprimer = False
                    End If
                End If
            End If
            If bordereauiris Then
                ' On the very first row the lot value is read from cell 1 beforehand, so that row
                ' is not a lot change.
                If (numeropage = 1 And ligneencours = 0) Then
                    biris_anclot = Val(apresslash(fgr.Rows(ligneencours).Cells(1).Value))

                End If
            End If
            'impression de la ligne
            If imprimer Then
                ' This check runs for every printed row, whether bordereauiris is set or not. On a
                ' change the old lot's totals are printed and reset, and the sub returns without
                ' moving ligneencours, so the row that changed the lot opens the next page.
                If (biris_anclot <> Val(apresslash(fgr.Rows(ligneencours).Cells(1).Value))) Then
                    imprimeligne("", e)
                    imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
                    imprimeligne("", e)
                    biris_anclot = Val(apresslash(fgr.Rows(ligneencours).Cells(1).Value))
                    biris_monttotf = 0
                    biris_monttotra = 0
                    biris_monttotrc = 0
                    biris_nbfac = 0
                    Exit Sub
                End If
                For col = 0 To fgr.ColumnCount - 1
                    If Not IsDBNull(fgr.Rows(ligneencours).Cells(col).Value) Then
                        ' Right-aligned cells end 10 units left of the next column's start, others
                        ' start at their column's start; DBNull cells are skipped but still move
                        ' the column start.
                        If estaligneadroite(ligneencours, col) Then
                            xpage = deplagauche + decalagecolonne(col, e)
                            Dim sizecell As System.Drawing.SizeF = e.Graphics.MeasureString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(col).Value), col, e), wfont)
                            xpage -= sizecell.Width + 10
                            e.Graphics.DrawString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(col).Value), col, e), wfont, wpen.Brush, xpage, ypage)
                        Else
                            xpage = deplagauche
                            e.Graphics.DrawString(tronquealalargeur(Trim(fgr.Rows(ligneencours).Cells(col).Value), col, e), wfont, wpen.Brush, xpage, ypage)
                        End If

                    End If
                    deplagauche = deplagauche + decalagecolonne(col, e)
                Next


                biris_nbfac = biris_nbfac + 1
                biris_monttotf = biris_monttotf + CDbl(fgr.Rows(ligneencours).Cells(7).Value)
                biris_monttotra = biris_monttotra + CDbl(fgr.Rows(ligneencours).Cells(8).Value)
                biris_monttotrc = biris_monttotrc + CDbl(fgr.Rows(ligneencours).Cells(9).Value)

                ' Only printed rows move down a line.
                ypage = ypage + e.Graphics.MeasureString("X", wfont).Height
            End If

            ligneencours += 1
            deplagauche = ((e.MarginBounds.Left))
            compteur += 1
        End While
        ' After the last row, the final lot's totals close the page.
        If ligneencours = fgr.RowCount Then
            imprimeligne("", e)
            imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
            imprimeligne("", e)
        End If
    End Sub
    ''' <summary>
    ''' Callers reach this with deplagauche back at the left margin, so the line starts there.
    ''' </summary>
    Private Sub imprimeligne(ByVal texte As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        xpage = deplagauche
        e.Graphics.DrawString(texte, wfont, wpen.Brush, xpage, ypage)
        ypage = ypage + e.Graphics.MeasureString("X", wfont).Height
    End Sub
    ''' <summary>
    ''' Characters are added one at a time; before each one the text so far is measured, and once
    ''' its width plus 10 reaches the column's page share ".." is added and the rest dropped. With a
    ''' share of 162.5 and text measuring 155, 165 ≥ 162.5, so ".." is added. Empty input returns
    ''' "".
    ''' </summary>
    Private Function tronquealalargeur(ByVal texteentree As String, ByVal colonne As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As String
        Dim compteur As Short
        Dim w As Single
        Dim str As String
        str = ""
        w = 0
        For compteur = 1 To Len(texteentree)
            w = e.Graphics.MeasureString(str, wfont).Width
            If w + 10 >= ((e.PageBounds.Width() - (2 * e.MarginBounds.Left))) * tabcol(colonne) / 100 Then
                str += ".."
                Exit For
            End If
            str += Mid(texteentree, compteur, 1)
        Next
        w = e.Graphics.MeasureString(str, wfont).Width
        tronquealalargeur = str
    End Function



    ''' <summary>
    ''' Any of the three right alignments of the inherited style counts, so column and grid defaults
    ''' apply too.
    ''' </summary>
    Private Function estaligneadroite(ByVal ligne As Integer, ByVal colonne As Integer) As Boolean
        estaligneadroite = False
        If (fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.MiddleRight) Or (fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.TopRight) Or (fgr.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.BottomRight) Then
            estaligneadroite = True
        End If
    End Function
    ''' <summary>
    ''' This is the step deplagauche takes per column, and the same page share bounds
    ''' tronquealalargeur.
    ''' </summary>
    Private Function decalagecolonne(ByVal colonne As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer
        ' Page width minus 2 × left margin, times the column percent. Width 850, left margin
        ' 100, share 25: (850 - 200) × 25 / 100 = 162.5, stored as 162.
        decalagecolonne = (((e.PageBounds.Width() - (2 * e.MarginBounds.Left)) * tabcol(colonne)) / 100)
    End Function

#End Region

End Module
