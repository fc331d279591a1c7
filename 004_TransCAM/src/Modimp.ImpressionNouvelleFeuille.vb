' Prints a French care sheet (FSE) on paper through a .NET PrintDocument, using zone positions and
' margins read from the fisisoinini settings file. impression_nouvelle_feuille optionally asks for
' a printer, resets the module-level slot counter impnfimp_i and starts printing. imp_nou_feuille
' then runs once per page, resuming from impnfimp_i. It fills the header zones from the vitale and
' facfse data and the Formsoin checkboxes, then prints up to nblignesfseimp service lines per
' page. Option Compare Text makes every "=" and "<>" string test below case-insensitive, so a flag
' of "o" matches "O".
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing
Partial Friend Module modimp
	'*********************************************************************
    Public Sub impression_nouvelle_feuille()
        ' When xmlimprimauto is 1 in tcecini, the printer dialog is skipped. Otherwise a zero
        ' return from choix_imprimante cancels the whole print.
        If GetPrivateProfileint("options", "xmlimprimauto", 0, tcecini) = 1 Then
        Else
            If choix_imprimante() = 0 Then
                Exit Sub
            End If
        End If


        ' imp_nou_feuille resumes each page from impnfimp_i, so it must be zero before Print
        ' starts.
        impnfimp_i = 0
        pd = New Printing.PrintDocument

        ' The handler is raised once per page until it leaves e.HasMorePages False.
        AddHandler pd.PrintPage, AddressOf imp_nou_feuille
        pd.Print()
    End Sub

    Public Sub imp_nou_feuille(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        charger_sup_assure()
        ' Both recto and verso sections point to wsnouf, and every settings lookup below uses
        ' wsrecto as its section.
        wsrecto = wsnouf
        wsverso = wsnouf
        rechparam_actes_fse(pd, wpen, wfont)

        Dim result, result1 As Object
        Dim nommedecin As String
        Dim numslot As Short
        Dim wsnum, wsnumero As Short
        Dim wsnomprescrip As String
        Dim wsidprescrip As String
        Dim wsdatpres As String
        Dim wsideexec As Object
        Dim wsnumexec As String
        Dim wsnopage As Short
        Dim wermsgbox As String
        Dim wsmargeh, wsmargeg As Short
        Dim wspolice, wstaille As String
        Dim wscodrad As String
        Dim wsliblibre, wspos_libre As String
        Dim impgauche As Short
        Dim rs_bdd As DAO.Recordset
        Dim nbpagessortie As Short

        Dim wsprov As String
        Dim wsws As Short
        Dim wsw As Short


        'recherche des valeur issues du transcam.ini
        rapportimpression = GetPrivateProfileint("impressions", "rapportx", 1440, fisisoinini) / 100

        Cursor.Current = Cursors.WaitCursor

        'recherche du paramétre de la marge
        wsprov = Space(255)
        result1 = GetPrivateProfileString(wsrecto, "margeh", "0 ", wsprov, 250, fisisoinini)
        wsprov = Trim(wsprov)

        ' The margin comes from the trimmed buffer minus its last character, formatted and
        ' multiplied by 56.7, the number of twips per millimetre. For example "5" gives 283.5.
        vmargeh = Val(CStr(VB6.Format(Left(wsprov, Len(wsprov) - 1), "###0.##") * 56.7))

        'recherche du paramétre de la marge
        wsprov = Space(255)
        result1 = GetPrivateProfileString(wsrecto, "margeg", "0 ", wsprov, 250, fisisoinini)
        wsprov = Trim(wsprov)

        vmargeg = Val(CStr(VB6.Format(Left(wsprov, Len(wsprov) - 1), "###0.##") * 56.7))

        'recherche le nom de la police
        wsprov = Space(255)
        result1 = GetPrivateProfileString(wsrecto, "police", "Courier New ", wsprov, 250, fisisoinini)
        wsprov = Trim(wsprov)
        'recherche la taille de la taille de la police
        wsprov = Space(255)

        result1 = GetPrivateProfileString(wsrecto, "taille", "9 ", wsprov, 250, fisisoinini)
        wsprov = Trim(wsprov)

        wpen = Pens.Black

        ' Zone 34 receives the sheet date. Each imprimer_zone_de_texte_new call takes a zone
        ' number, a text and the page event.
        imprimer_zone_de_texte_new(34, VB6.Format(facfse.ident.datfse, "dd/mm/yyyy"), e)

        imprimer_zone_de_texte_new(0, vitale.assure.Fields(VITALE_NUMERO_IMMAT), e)
        imprimer_zone_de_texte_new(1, vitale.assure.Fields(VITALE_CLE_MATRICULE), e)

        ' When a usual name exists, it follows the birth name and first name in parentheses, e.g.
        ' "A B (C)".
        If vitale.benef(benec).Fields(VITALE_NOM_USUEL) <> "" Then
            imprimer_zone_de_texte_new(10, vitale.benef(benec).Fields(VITALE_NOM_PATRO) & " " & vitale.benef(benec).Fields(VITALE_PRENOM) & " (" & vitale.benef(benec).Fields(VITALE_NOM_USUEL) & ")", e)
        Else
            imprimer_zone_de_texte_new(10, vitale.benef(benec).Fields(VITALE_NOM_PATRO) & " " & vitale.benef(benec).Fields(VITALE_PRENOM), e)
        End If


        ' Zone 2 is printed only when the beneficiary quality is not "00", and its text comes from
        ' Formsoin.r(2).
        If vitale.benef(benec).Fields(VITALE_QUALITE) <> "00" Then
            imprimer_zone_de_texte_new(2, Formsoin.r(2).Text, e)
        End If

        imprimer_zone_de_texte_new(14, vitale.assure.Fields(VITALE_CODE_REGIME) & " " & vitale.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & " " & vitale.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), e)

        'Date des soins
        If Trim(facfse.prest(saisiefse(0).prestfac(0)).datep) <> "" Then
            ' The care date is taken from the first entered service line, through
            ' saisiefse(0).prestfac(0).
            imprimer_zone_de_texte_new(15, VB6.Format(facfse.prest(saisiefse(0).prestfac(0)).datep, "dd/mm/yyyy"), e)
        End If
        'fin date des soins

        'Accident -maternité -affecltion longue durée 
        If facfse.ident.acctfse <> "O" And facfse.ident.matfse <> "O" Then
            ' This branch runs when neither acctfse nor matfse is "O". Zone 26 is always crossed
            ' here, then accfse chooses between zones 19/20 (with dateaccmat) and zone 21.
            imprimer_zone_de_texte_new(26, "X", e)
            If facfse.ident.accfse = "O" Then
                imprimer_zone_de_texte_new(19, "X", e)
                imprimer_zone_de_texte_new(20, VB6.Format(facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
            Else
                imprimer_zone_de_texte_new(21, "X", e)
            End If

            'imprimer justificatif
            If facfse.prest(saisiefse(0).prestfac(0)).codjustif = 0 Then
                ' codjustif 0 crosses zone 27. Any other value crosses zone 28 plus one sub-zone:
                ' 1→30, 3→31, 4→29, and every other non-zero code, 2 included, →33.
                imprimer_zone_de_texte_new(27, "X", e)
            Else
                imprimer_zone_de_texte_new(28, "X", e)

                Select Case facfse.prest(saisiefse(0).prestfac(0)).codjustif
                    Case 1
                        imprimer_zone_de_texte_new(30, "X", e)
                    Case 3
                        imprimer_zone_de_texte_new(31, "X", e)
                    Case 4

                        imprimer_zone_de_texte_new(29, "X", e)
                    Case Else

                        imprimer_zone_de_texte_new(33, "X", e)
                End Select

            End If
        Else


            ' Both flags can be "O" together. Both blocks then print, and each uses the same
            ' dateaccmat.
            If facfse.ident.acctfse = "O" Then
                imprimer_zone_de_texte_new(16, "X", e)
                imprimer_zone_de_texte_new(17, facfse.ident.noacc & " " & facfse.ident.cleacct, e)
                imprimer_zone_de_texte_new(18, VB6.Format(facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
            End If

            If facfse.ident.matfse = "O" Then
                imprimer_zone_de_texte_new(22, "X", e)
                imprimer_zone_de_texte_new(23, VB6.Format(facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
            End If

        End If

        'fin NATURE de l'activité acc-mat-longueduree

        'ident Tiers-payant OU tiers compémentaire
        If facfse.ident.tpamo = "O" Then
            ' Zone 25 is reachable only when tpamo is also "O".
            imprimer_zone_de_texte_new(24, "X", e)
            If facfse.ident.tpcomp = "O" Then
                imprimer_zone_de_texte_new(25, "X", e)
            End If
        End If
        'fin tiers payant

        impression_parcours_soins_new(facfse.ident.IPS, Formsoin.nomoriente.Text, Formsoin.prenomoriente.Text, e)

        ' Checkbox S7…S15 maps to cross number 7…15 of the same number.
        If Formsoin.S7.CheckState = CheckState.Checked Then imprimer_croix(7, e)
        If Formsoin.S8.CheckState = CheckState.Checked Then imprimer_croix(8, e)
        If Formsoin.S9.CheckState = CheckState.Checked Then imprimer_croix(9, e)
        If Formsoin.S10.CheckState = CheckState.Checked Then imprimer_croix(10, e)
        If Formsoin.S11.CheckState = CheckState.Checked Then imprimer_croix(11, e)
        If Formsoin.S12.CheckState = CheckState.Checked Then imprimer_croix(12, e)
        If Formsoin.S13.CheckState = CheckState.Checked Then imprimer_croix(13, e)
        If Formsoin.S14.CheckState = CheckState.Checked Then imprimer_croix(14, e)
        If Formsoin.S15.CheckState = CheckState.Checked Then imprimer_croix(15, e)
        'Debut recherche du nombre de prestations non vides
        numslot = 0
        ' Counts the leading non-empty slots and stops at the first empty one. nbpagessortie
        ' divides in floating point and rounds on assignment to Short: 25 slots at 10 lines gives
        ' 3.5, rounded to 4, while 15 gives 2.5, rounded to 2.
        Do While numslot < 201 And saisiefse(numslot).prestasaisie <> ""
            numslot = numslot + 1
        Loop

        'fin recherche du nombre de prestations non vides
        'calcul du nombre de page en sortie
        nbpagessortie = numslot / nblignesfseimp + 1


        'fin calcul du nombre de page en sortie
        numslot = 0
        wsnopage = 1
        wsideexec = saisiefse(0).prestasaisie
        ' radia_ion is cleared at the start of each page call and handed to imprimer_radia_ion_new
        ' after that page's lines.
        radia_ion = ""
        'impression
        Do While impnfimp_i < 201 And saisiefse(numslot).prestasaisie <> ""
            ' On continuation pages (impnfimp_i not 0), the print parameters are reloaded. If
            ' msg_page is non-zero, the user is asked to insert the next sheet before anything is
            ' drawn.
            If impnfimp_i <> 0 Then

                'impression de la page suivante
                rechparam_actes_fse(pd, wpen, wfont)

                If msg_page <> 0 Then
                    MsgBox("Inserer la feuille de soins suivante.", MsgBoxStyle.OkOnly, "Impression FSE")
                End If
                'fin de la page suivante
            End If

            'PARAMETRAGE DES POSTITIONS DES ZONES D'IMPRESSION 

            '4)impression de la date de prescription
            imprimer_datpres(facfse.ident.datpres, e)
            '5) impression de l'identifiant du prescripteur
            imprimer_idprescripteur_new(facfse.ident.idprescripteur, e)
            '6) impression du nom du prescripteur
            imprimer_nomprescrip_new(facfse.ident.nomprescrip, e)
            'recherche du libellé de la zone de text libre
            wsprov = Space(255)
            ' result1 is the length that was read, so Left keeps exactly those characters. A
            ' missing key with default "" yields an empty label, and the block is skipped.
            result1 = GetPrivateProfileString(wsrecto, "libellett", "", wsprov, 250, fisisoinini)
            wsprov = Left(wsprov, result1)

            If wsprov <> "" Then
                wspos_libre = Space(255)
                result1 = GetPrivateProfileString(wsrecto, "positiontt", "0,0 ", wspos_libre, 250, fisisoinini)
                wspos_libre = Left(wspos_libre, result1)
                result1 = InStr(wspos_libre, ",", CompareMethod.Text)

                If wspos_libre <> "" Then
                    MsgBox("Printer.Print(varpath3)")
                End If
            End If


            wsprov = Space(255)
            result1 = GetPrivateProfileString(wsrecto, "libellenofacture", "", wsprov, 250, fisisoinini)
            wsprov = Left(wsprov, result1)

            If wsprov <> "" Then
                'recherche du prochain numero de facture
                rs_bdd = bdd.OpenRecordset("select max(sdes_code) as [maxsto] from stockage_DES", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' EOF and BOF both true means the query returned no row.
                If rs_bdd.EOF And rs_bdd.BOF Then
                Else
                    wspos_libre = Space(255)
                    result1 = GetPrivateProfileString(wsrecto, "positionnofacture", "0,0 ", wspos_libre, 250, fisisoinini)
                    wspos_libre = Left(wspos_libre, result1)
                    result1 = InStr(wspos_libre, ",", CompareMethod.Text)
                    If wspos_libre <> "" Then

                    End If

                End If
                ' The recordset is closed on both the empty and non-empty paths.
                rs_bdd.Close()
                rs_bdd = Nothing
            End If

            wsprov = Space(255)
            result1 = GetPrivateProfileString(wsrecto, "libellepage", "", wsprov, 250, fisisoinini)
            wsprov = Left(wsprov, result1)

            If wsprov <> "" Then
                wspos_libre = Space(255)
                result1 = GetPrivateProfileString(wsrecto, "positionpage", "0,0 ", wspos_libre, 250, fisisoinini)
                wspos_libre = Left(wspos_libre, result1)
                result1 = InStr(wspos_libre, ",", CompareMethod.Text)
                If wspos_libre <> "" Then
                End If
            End If

            '10) impression des prestations mené.


            wsws = 0
            ' wsws is the row on the current page, while impnfimp_i is the global slot index that
            ' carries over between page calls. With 10 lines per page and 23 slots, the pages
            ' print slots 0–9, 10–19, then 20–22 plus totals.
            Do While wsws < nblignesfseimp And saisiefse(CShort(impnfimp_i)).prestasaisie <> ""
                imprimeruneligne_fse_new(impnfimp_i, wsws, "1", e)
                wsws = wsws + 1
                numslot = numslot + 1
                impnfimp_i = impnfimp_i + 1

            Loop

            'FIN 10) IMPRESSION DES PRESTATIONS 
            result = radia_ion
            imprimer_radia_ion_new(radia_ion, e)

            wsnopage = wsnopage + 1
            ' If the next slot is empty, this is the last page, and the loop ends so the totals
            ' print. If the page is full, HasMorePages asks for another page and the Sub returns
            ' at once. The totals therefore appear only on the final page.
            If saisiefse(CShort(impnfimp_i)).prestasaisie = "" Then
                e.HasMorePages = False
                Exit Do
            ElseIf wsws >= nblignesfseimp Then
                e.HasMorePages = True
                Exit Sub
            End If
        Loop

        ' wsws here is the number of lines printed on the final page. If saisiefse(0) is empty,
        ' the loop never runs and the totals receive 0.
        imprimertotalfse_new(wsws, nblignesfseimp, e)
        imprimertotaleneuro_new(wsws, nblignesfseimp, e)


        ' The cursor is restored only on the final page, because the page-full path returns before
        ' this point.
        Cursor.Current = Cursors.Default
        Exit Sub
    End Sub
    ''' <summary>
    ''' Reads the position "x,y" stored under key "r" &amp; numero in wsrecto. It adds the left
    ''' margin to x and the top margin minus 200 to y, then prints Texte on a new PowerPacks VB6
    ''' Printer. Empty Texte prints nothing. For example, "1000,500" gives x = 1000 + vmargeg and y
    ''' = 300 + vmargeh.
    ''' </summary>
    Public Sub imprimer_zone_de_titre(ByRef numero As Object, ByRef Texte As Object)

        'idem imprimer zone de texte sauf pour les TG (grasses
        Dim resultat As Object
        Dim pos_x, pos_y As Object
        Dim Printer1 As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        Dim wsdefimp As String

        Dim result As Object
        Dim wschar As String
        Dim vsup As Object
        Dim wshelp, wsprovisoire As String
        Dim wsindex1 As Object

        If Texte <> "" Then
            wschar = Space(255)
            result = GetPrivateProfileString(wsrecto, "r" & numero, "0,0 ", wschar, 250, fisisoinini)
            wschar = Left(wschar, result)
            ' The comma position splits the value: the characters before it are x and the
            ' characters after it are y.
            pos_y = InStr(wschar, ",", CompareMethod.Text)
            If wschar <> "" Then
                wsdefimp = "impressions"
                wshelp = "apercu"
                ' When apercu is 1 in the impressions section of tcecini, nothing is printed.
                If GetPrivateProfileint(wsdefimp, wshelp, 0, tcecini) = 1 Then
                Else
                    Printer1.CurrentX = CDbl(Left(wschar, pos_y - 1)) + vmargeg
                    Printer1.CurrentY = CDbl(Right(wschar, Len(wschar) - pos_y)) + vmargeh - 200


                    'PRINT 0.25CM = POSITION X,0 ET LE NOM VITALE = POSITION X,4
                    Printer1.Print(Texte)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Same as imprimer_zone_de_titre, but the position key is "c" &amp; numero instead of "r"
    ''' &amp; numero.
    ''' </summary>
    Public Sub imprimer_zone_de_titre_c(ByRef numero As Object, ByRef Texte As Object)

        'idem imprimer zone de texte sauf pour les TG (grasses
        Dim resultat As Object
        Dim pos_x, pos_y As Object
        Dim Printer1 As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        Dim wsdefimp As String

        Dim result As Object
        Dim wschar As String
        Dim vsup As Object
        Dim wshelp, wsprovisoire As String
        Dim wsindex1 As Object

        If Texte <> "" Then
            wschar = Space(255)
            result = GetPrivateProfileString(wsrecto, "c" & numero, "0,0 ", wschar, 250, fisisoinini)
            wschar = Left(wschar, result)
            pos_y = InStr(wschar, ",", CompareMethod.Text)
            If wschar <> "" Then
                wsdefimp = "impressions"
                wshelp = "apercu"
                If GetPrivateProfileint(wsdefimp, wshelp, 0, tcecini) = 1 Then
                Else
                    Printer1.CurrentX = CDbl(Left(wschar, pos_y - 1)) + vmargeg
                    Printer1.CurrentY = CDbl(Right(wschar, Len(wschar) - pos_y)) + vmargeh - 200


                    'PRINT 0.25CM = POSITION X,0 ET LE NOM VITALE = POSITION X,4
                    Printer1.Print(Texte)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Marks the care-pathway code as a cross in one zone. Blank or space →50, S→51, N→52, D→54,
    ''' U→55, H→56, R→57. Code "O" prints the orienting name and first name in zones 58 and 59
    ''' instead of a cross. Any other code prints nothing.
    ''' </summary>
    Public Sub impression_parcours_soins_new(ByRef IPS As String, ByRef nomorienteur As String, ByRef prenomorienteur As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Select Case IPS
            Case " ", ""
                imprimer_zone_de_texte_new(50, "X", e)
            Case "S"
                imprimer_zone_de_texte_new(51, "X", e)
            Case "N"
                imprimer_zone_de_texte_new(52, "X", e)
            Case "O"
                imprimer_zone_de_texte_new(58, nomorienteur, e)
                imprimer_zone_de_texte_new(59, prenomorienteur, e)
            Case "D"
                imprimer_zone_de_texte_new(54, "X", e)
            Case "U"
                imprimer_zone_de_texte_new(55, "X", e)
            Case "H"
                imprimer_zone_de_texte_new(56, "X", e)
            Case "R"
                imprimer_zone_de_texte_new(57, "X", e)
        End Select
    End Sub
    ''' <summary>
    ''' Returns the text after the last "/". "a/b/c" gives "c", "a/" gives "", text without a slash
    ''' is returned unchanged, and empty input returns "".
    ''' </summary>
    Public Function apresslash(ByRef entree As Object) As String
        Dim pos_slash As Integer
        If entree = "" Then apresslash = "" : Exit Function
        ' InStrRev searches from the end, so only the last slash counts.
        pos_slash = InStrRev(entree, "/", , CompareMethod.Text)
        If pos_slash > 0 Then
            apresslash = Right(entree, Len(entree) - pos_slash)
        Else
            apresslash = entree
        End If
    End Function

End Module
