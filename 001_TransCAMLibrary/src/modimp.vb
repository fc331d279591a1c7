' Draws billing data onto pre-printed form pages during PrintDocument page events, placing each
' value at an "x,y" position read from keys of the fisisoinini INI file, using the shared wfont
' and wpen. Two page routines drive it. imp_nou_feuille prints the fse currently held in Strfse
' and saisiefse. reimpression_d_une_fse_new first rebuilds a stored fse from database rows and SSV
' blocs, then prints it. Both point wsrecto and wsverso at wsnouf and call rechparam_actes_fse,
' which fills the module-level layout state (margins, font, lines per page, line spacing) that
' printer_X and printer_Y use for every position. Act lines are printed nblignesfseimp per page,
' and impnfimp_i carries the next line index from one page event to the next. Many helpers skip
' drawing when the apercu key of tcecini's impressions section is 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Drawing.Printing
Imports DAO

Public Module modimp
    ''' <summary>
    ''' Act lines per page, read from the nbrligne key (default 2). It bounds the inner print loops,
    ''' decides the page breaks and feeds the page count shown on reprints.
    ''' </summary>
    Public nblignesfseimp As Short
    ''' <summary>
    ''' Vertical step between act lines, in the same units as the INI positions, read from
    ''' interligne (default 500). printer_Y multiplies it by the line index, so line n of a column
    ''' sits n steps below that column's configured Y.
    ''' </summary>
    Public interlignesfseimp As Short
    Public abandonchoiximprimante As Boolean
    Public pd As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Identification values from the appareils table, one per printed act line, joined by "/".
    ''' Each page routine resets it to "" before its loop and draws it at key t4 after the lines.
    ''' </summary>
    Public radia_ion As String
    Public numpagefse As Short
    ''' <summary>
    ''' When non-zero, printer_Y adds ecart_ald to every Y. The line printers set it from aldfse (0
    ''' for "N", True, that is -1, otherwise) and imprimer_entete_fse_new clears it, so the last
    ''' line printed decides the offset for the draws that follow it.
    ''' </summary>
    Public impald As Short
    ''' <summary>
    ''' Extra Y offset read from the ecartald key (default 0), applied only while impald is
    ''' non-zero.
    ''' </summary>
    Public ecart_ald As Integer
    Public msg_page As Short
    Public biris_monttotf As Double
    Public biris_monttotra As Double
    Public biris_monttotrc As Double
    Public biris_nbfac As Short
    ''' <summary>
    ''' Pen and font shared by every draw. Both page routines set wpen to Pens.Black, and
    ''' rechparam_actes_fse replaces wfont; only the pen's Brush is used for DrawString.
    ''' </summary>
    Public wpen As System.Drawing.Pen
    Public wfont As System.Drawing.Font
    ''' <summary>
    ''' Number of the stored fse that reimpressionfse_new hands to reimpression_d_une_fse_new.
    ''' </summary>
    Public impnofse As Integer
    ''' <summary>
    ''' Divisor that turns INI positions and margins into page coordinates: the rapportx key divided
    ''' by 100. printer_X and printer_Y divide by it, so it must be set before any draw on a page.
    ''' </summary>
    Public rapportimpression As Single
    ''' <summary>
    ''' Index into saisiefse of the next act line to print. The page routines here only advance it
    ''' or set it to the next entry, so each PrintPage call resumes where the previous one stopped.
    ''' </summary>
    Public impnfimp_i As Short
    ''' <summary>
    ''' Reused by rechparam_actes_fse instead of building a new Font, but only when the police key
    ''' reads back empty and this field is not Nothing.
    ''' </summary>
    Public default_font As System.Drawing.Font = Nothing
    Public default_page_settings As PageSettings = Nothing

    ''' <summary>
    ''' Reads key s&lt;num&gt; from the wsrecto section, drops the last character left after Trim,
    ''' and splits the value at the first comma into X and Y. Those strings are added to the numeric
    ''' margins, so VB converts them to numbers. Unlike imprimer_croix_avecapercu, this draws even
    ''' when apercu is 1.
    ''' </summary>
    Public Sub imprimer_croix(ByRef num As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Wcroix As String
        Dim varint As Object

        ' The buffer is pre-filled because GetPrivateProfileString writes the value into it; 250
        ' caps how many characters the read may copy.
        Wcroix = Space(254)
        varint = GetPrivateProfileString(wsrecto, "s" & num, "0,0 ", Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        Wcroix = VB.Left(Wcroix, Len(Wcroix) - 1)
        varint = InStr(Wcroix, ",")
        If Trim(Wcroix) <> "" Then
            ' Like printer_X and printer_Y, this position and the margins are divided by
            ' rapportimpression.
            e.Graphics.DrawString("X", wfont, wpen.Brush, (VB.Left(Wcroix, varint - 1) + vmargeg) / rapportimpression, (VB.Right(Wcroix, Len(Wcroix) - varint) + vmargeh) / rapportimpression)
        End If
    End Sub

    ''' <summary>
    ''' Draws cross s&lt;num&gt; on the page like imprimer_croix, but only when apercu is not 1.
    ''' </summary>
    Public Sub imprimer_croix_avecapercu(ByRef num As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Wcroix As String
        Dim varint As Object

        Wcroix = Space(254)
        varint = GetPrivateProfileString(wsrecto, "s" & num, "0,0 ", Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        Wcroix = VB.Left(Wcroix, Len(Wcroix) - 1)
        varint = InStr(Wcroix, ",")
        If Trim(Wcroix) <> "" Then
            If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                e.Graphics.DrawString("X", wfont, wpen.Brush, (VB.Left(Wcroix, varint - 1) + vmargeg) / rapportimpression, (VB.Right(Wcroix, Len(Wcroix) - varint) + vmargeh) / rapportimpression)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the page layout of the wsverso section into module state and onto the passed
    ''' PrintDocument: orientation, margins, font, lines per page, spacing, ecart_ald and msg_page.
    ''' Both page routines call it before drawing and again on every continuation page, so each page
    ''' re-reads these keys. Callers pass the module field wfont ByRef, so the chosen font lands in
    ''' the module-wide wfont.
    ''' </summary>
    Public Sub rechparam_actes_fse(ByRef pd As System.Drawing.Printing.PrintDocument, ByRef wfont As System.Drawing.Font)
        Dim hndpass As Object
        Dim Wcroix As String
        Dim wsection As String
        Dim wchamp As String
        Dim lpDefault As String

        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "orientation"
        hndpass = GetPrivateProfileint(wsection, wchamp, 0, fisisoinini)
        ' An orientation of 1 gives portrait with vorientimp 1. Any other value, including the
        ' default 0 for a missing key, gives landscape with vorientimp 2.
        If hndpass = 1 Then
            vorientimp = 1
            pd.DefaultPageSettings.Landscape = False

        Else
            vorientimp = 2
            pd.DefaultPageSettings.Landscape = True
        End If

        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "margeh"
        lpDefault = "0 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        ' Worked number: margeh "10.5" formats to "10.50", and multiplying by 56.7 gives 595.35 in
        ' vmargeh. The page top margin below then becomes CInt(595.35 / 14.4) = 41.
        vmargeh = Val(VB6.Format((VB.Left(Wcroix, Len(Wcroix) - 1)), "###0.00") * 56.7)
        ' The same value, in hundredths of an inch, also becomes the page's top margin, besides
        ' being added to each Y in printer_Y.
        pd.DefaultPageSettings.Margins.Top = CInt(vmargeh / 14.4)
        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "margeg"
        lpDefault = "0 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        ' Same conversion for the left margin. printer_X adds vmargeg to every X, and the page's
        ' left margin gets CInt(vmargeg / 14.4).
        vmargeg = Val(VB6.Format((VB.Left(Wcroix, Len(Wcroix) - 1)), "###0.00") * 56.7)
        pd.DefaultPageSettings.Margins.Left = CInt(vmargeg / 14.4)

        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "police"
        lpDefault = ""
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        ' GetPrivateProfileString returns the number of characters copied, so 0 with an empty
        ' default means the police key is missing or empty. Only in that case, and only if
        ' default_font has been assigned, is the stored font reused; otherwise a font is built
        ' from police and taille.
        If hndpass = 0 And Not default_font Is Nothing Then
            wfont = default_font
        Else
            '***************cache du public**********************************
            Wcroix = Space(254)
            wsection = wsverso
            wchamp = "police"
            lpDefault = "Courier New "
            hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
            Wcroix = Trim(Wcroix)
            ' A missing police key falls back to Courier New and a missing taille to 9. Val turns
            ' a non-numeric size into 0.
            policenom = VB.Left(Wcroix, Len(Wcroix) - 1)
            Wcroix = Space(254)
            wsection = wsverso
            wchamp = "taille"
            lpDefault = "9 "
            hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
            Wcroix = Trim(Wcroix)
            policetaille = Val(VB.Left(Wcroix, Len(Wcroix) - 1))
            wfont = New System.Drawing.Font(policenom, policetaille, FontStyle.Regular)
        End If
        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "nbrligne"
        lpDefault = "2 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        ' Lines per page (default 2), spacing (default 500) and ecartald (default 0) are each cut
        ' before their last character and converted with Val, so non-numeric text becomes 0.
        nblignesfseimp = Val(VB.Left(Wcroix, Len(Wcroix) - 1))
        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "interligne"
        lpDefault = "500 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        interlignesfseimp = Val(VB.Left(Wcroix, Len(Wcroix) - 1))
        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "ecartald"
        lpDefault = "0 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        ecart_ald = Val(VB.Left(Wcroix, Len(Wcroix) - 1))
        Wcroix = Space(254)
        wsection = wsverso
        wchamp = "msgpage"
        lpDefault = "1 "
        hndpass = GetPrivateProfileString(wsection, wchamp, lpDefault, Wcroix, 250, fisisoinini)
        Wcroix = Trim(Wcroix)
        ' Only the text "1", which is also the default, turns msg_page on; any other value turns
        ' it off.
        If UCase(VB.Left(Wcroix, Len(Wcroix) - 1)) = "1" Then
            msg_page = True
        Else
            msg_page = False
        End If
    End Sub

    ''' <summary>
    ''' PrintPage routine for the fse held in Strfse and saisiefse. Each call redraws the header
    ''' zones: date, insured, beneficiary, regime, accident or maternity boxes, exemption
    ''' justification, third-party payment, care pathway and extra crosses. It then prints up to
    ''' nblignesfseimp act lines starting at impnfimp_i. When more lines remain, it sets
    ''' HasMorePages and returns at once, so only the call that prints the last line reaches the
    ''' totals at the end.
    ''' </summary>
    Public Sub imp_nou_feuille(ByVal pd As System.Drawing.Printing.PrintDocument, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Declared outside the Try so the total calls after the Catch can use the number of lines
        ' printed on the last page.
        Dim nba4 As Short = 0

        Try

            Dim varpath3 As String
            Dim p As Short
            Dim var_s_imp As String
            Dim varint As Integer
            ' This local hides the module field of the same name, so the page counting below
            ' leaves the module-level numpagefse unchanged.
            Dim numpagefse As Short

            '**********chargement de inisoin**************************
            Call interface_librairie.charger_sup_assure()
            ' Both section names point at wsnouf. Zone keys checked in wsrecto, for example by
            ' imprimer_zone_de_texte_new, and positions read from wsverso by printer_X and
            ' printer_Y therefore come from the same section.
            wsrecto = wsnouf
            wsverso = wsnouf
            Call rechparam_actes_fse(pd, wfont)
            'recherche du rapport entre papier et PC pour le POSITION X et Y sinon en pouce
            rapportimpression = GetPrivateProfileint("impressions", "rapportx", 1440, fisisoinini) / 100
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            var_s_imp = Space(254)
            ' These re-read margeh and margeg from wsrecto after rechparam_actes_fse has set them
            ' from wsverso. The two sections are the same here, and "###0.##" and "###0.00" give
            ' the same number, so the margins keep their values.
            varint = GetPrivateProfileString(wsrecto, "margeh", "0 ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)
            vmargeh = Val(VB6.Format((VB.Left(var_s_imp, Len(var_s_imp) - 1)), "###0.##") * 56.7)
            var_s_imp = Space(254)
            varint = GetPrivateProfileString(wsrecto, "margeg", "0 ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)
            vmargeg = Val(VB6.Format((VB.Left(var_s_imp, Len(var_s_imp) - 1)), "###0.##") * 56.7)


            var_s_imp = Space(254)
            '' UPGRADE_WARNING: Une valeur constante littérale était passée comme paramètre 'ByRef' à la méthode 'GetPrivateProfileString'.
            varint = GetPrivateProfileString(wsrecto, "police", "Courier New ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)
            var_s_imp = Space(254)
            varint = GetPrivateProfileString(wsrecto, "taille", "9 ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)


            wpen = Pens.Black

            ' Each header value goes to zone r<n>. imprimer_zone_de_texte_new skips empty text and
            ' numbers with no key, so these numbers are the only link between a value and its box
            ' on the form.
            Call imprimer_zone_de_texte_new(34, Strfse.facfse.ident.datfse.ToString("dd/MM/yyyy"), e)
            Call imprimer_zone_de_texte_new(0, VITALE.assure.Fields(VITALE_NUMERO_IMMAT), e)
            Call imprimer_zone_de_texte_new(1, VITALE.assure.Fields(VITALE_CLE_MATRICULE), e)
            ' Zone r10 shows NOM_PATRO and PRENOM, with NOM_USUEL added in brackets when it is not
            ' empty.
            If VITALE.benef(benec).Fields(VITALE_NOM_USUEL) <> "" Then
                Call imprimer_zone_de_texte_new(10, VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & " (" & VITALE.benef(benec).Fields(VITALE_NOM_USUEL) & ")", e)
            Else
                Call imprimer_zone_de_texte_new(10, VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM), e)
            End If
            If VITALE.benef(benec).Fields(VITALE_QUALITE) <> "00" Then
                'pas d'affichage du lien avec l'assure social si l'identifiant est de lui-meme
                Call imprimer_zone_de_texte_new(2, Trim(Strfse.facfse.ident.nom_assure & " " & Strfse.facfse.ident.prenom_assure), e)
            End If
            Call imprimer_zone_de_texte_new(14, VITALE.assure.Fields(VITALE_CODE_REGIME) & " " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & " " & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), e)
            ' The first act date is the datep of the prestation that saisiefse(0).prestfac(0)
            ' points to; when it is blank, r15 is left empty.
            If Trim(Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).datep) <> "" Then
                Call imprimer_zone_de_texte_new(15, VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).datep, "dd/mm/yyyy"), e)
            End If

            ' If neither acctfse nor matfse is "O", box r26 is ticked, then r19 plus the date in
            ' r20 when accfse is "O", or r21 otherwise. If either is "O", the acctfse boxes (r16
            ' to r18) and the matfse boxes (r22, r23) are filled independently, both using
            ' dateaccmat.
            If Strfse.facfse.ident.acctfse <> "O" And Strfse.facfse.ident.matfse <> "O" Then
                Call imprimer_zone_de_texte_new(26, "X", e)
                If Strfse.facfse.ident.accfse = "O" Then
                    Call imprimer_zone_de_texte_new(19, "X", e)
                    Call imprimer_zone_de_texte_new(20, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                Else
                    Call imprimer_zone_de_texte_new(21, "X", e)
                End If
                ' The codjustif of the first prestation decides the exemption boxes. A value of 0
                ' ticks r27. Any other value ticks r28 plus one more box: 1 gives r30, 3 gives
                ' r31, 4 gives r29 and anything else r33.
                If Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif = 0 Then
                    Call imprimer_zone_de_texte_new(27, "X", e)
                Else
                    Call imprimer_zone_de_texte_new(28, "X", e)

                    Select Case Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif
                        Case 1
                            Call imprimer_zone_de_texte_new(30, "X", e)
                        Case 3
                            Call imprimer_zone_de_texte_new(31, "X", e)
                        Case 4
                            Call imprimer_zone_de_texte_new(29, "X", e)
                        Case Else
                            Call imprimer_zone_de_texte_new(33, "X", e)
                    End Select
                End If
            Else
                If Strfse.facfse.ident.acctfse = "O" Then
                    Call imprimer_zone_de_texte_new(16, "X", e)
                    Call imprimer_zone_de_texte_new(17, Strfse.facfse.ident.noacc & " " & Strfse.facfse.ident.cleacct, e)
                    Call imprimer_zone_de_texte_new(18, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                End If
                If Strfse.facfse.ident.matfse = "O" Then
                    Call imprimer_zone_de_texte_new(22, "X", e)
                    Call imprimer_zone_de_texte_new(23, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                End If
            End If
            ' tpcomp is only checked when tpamo is "O", so r25 is never ticked on its own here.
            ' The reprint reads both flags independently from the stored record.
            If Strfse.facfse.ident.tpamo = "O" Then
                Call imprimer_zone_de_texte_new(24, "X", e)
                If Strfse.facfse.ident.tpcomp = "O" Then
                    Call imprimer_zone_de_texte_new(25, "X", e)
                End If
            End If
            'imprime le parcours de soins
            Call impression_parcours_soins_new(Strfse.facfse.ident.IPS, Strfse.facfse.ident.nomOriente, Strfse.facfse.ident.prenomOriente, e)
            ' Flags 7 to 15 of croix_a_imprimer each draw cross s<n>. These use imprimer_croix,
            ' which does not check apercu.
            If Strfse.facfse.ident.croix_a_imprimer(7) Then
                Call imprimer_croix(7, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(8) Then
                Call imprimer_croix(8, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(9) Then
                Call imprimer_croix(9, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(10) Then
                Call imprimer_croix(10, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(11) Then
                Call imprimer_croix(11, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(12) Then
                Call imprimer_croix(12, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(13) Then
                Call imprimer_croix(13, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(14) Then
                Call imprimer_croix(14, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(15) Then
                Call imprimer_croix(15, e)
            End If

            ' Counts filled entries from index 0, stopping at the first empty prestasaisie or at
            ' 201.
            p = 0

            While (p < 201 And saisiefse(p).prestasaisie <> "")
                p = p + 1
            End While
            Dim nbsimp As Short
            nbsimp = (p / nblignesfseimp) + 1
            p = 0
            numpagefse = 1
            radia_ion = ""
            ' The outer test reads saisiefse(p), where p counts the lines printed in this call,
            ' while the inner loop indexes by impnfimp_i.
            While (impnfimp_i < 201 And saisiefse(p).prestasaisie <> "")
                If impnfimp_i <> 0 Then
                    'rappel des parametres pour un change de page
                    Call rechparam_actes_fse(pd, wfont)
                    If msg_page Then MsgBox("Inserer la feuille de soins suivante.", MsgBoxStyle.OkOnly, "Impression FSE")
                End If
                Call imprimer_datpres(Strfse.facfse.ident.datpres, e)
                Call imprimer_idprescripteur_new(Strfse.facfse.ident.idprescripteur, e)
                Call imprimer_nomprescrip_new(Strfse.facfse.ident.nomprescrip, e)


                var_s_imp = Space(254)
                varint = GetPrivateProfileString(wsrecto, "libellett", "", var_s_imp, 250, fisisoinini)
                var_s_imp = Left(var_s_imp, varint)
                If var_s_imp <> "" Then
                    varpath3 = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "positiontt", "0,0 ", varpath3, 250, fisisoinini)
                    varpath3 = Left(varpath3, varint)
                    varint = InStr(varpath3, ",")
                    If varpath3 <> "" Then
                        MsgBox("Printer.Print(varpath3)")
                    End If
                End If

                var_s_imp = Space(254)
                varint = GetPrivateProfileString(wsrecto, "libellenofacture", "", var_s_imp, 250, fisisoinini)
                var_s_imp = Left(var_s_imp, varint)
                If var_s_imp <> "" Then
                    Dim rsnumero_facture As Recordset
                    rsnumero_facture = bdd.OpenRecordset("select max(sdes_code) as [maxsto] from stockage_DES", RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (rsnumero_facture.EOF And rsnumero_facture.BOF) Then
                        varpath3 = Space(255)
                        varint = GetPrivateProfileString(wsrecto, "positionnofacture", "0,0 ", varpath3, 250, fisisoinini)
                        varpath3 = Left(varpath3, varint)
                        varint = InStr(varpath3, ",")
                    End If
                    rsnumero_facture.Close()
                    rsnumero_facture = Nothing
                End If

                var_s_imp = Space(254)
                varint = GetPrivateProfileString(wsrecto, "libellepage", "", var_s_imp, 250, fisisoinini)
                var_s_imp = Left(var_s_imp, varint)
                If var_s_imp <> "" Then
                    varpath3 = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "positionpage", "0,0 ", varpath3, 250, fisisoinini)
                    varpath3 = Left(varpath3, varint)
                    varint = InStr(varpath3, ",")
                End If
                ' Prints at most nblignesfseimp lines and stops early at the first empty entry.
                ' nba4 is the slot on the page and impnfimp_i the entry, so after a full page
                ' impnfimp_i already points at the first line of the next page.
                nba4 = 0
                While nba4 < nblignesfseimp And saisiefse(impnfimp_i).prestasaisie <> ""
                    Call imprimeruneligne_fse_new(impnfimp_i, nba4, "1", e)
                    nba4 = nba4 + 1
                    p = p + 1
                    'on passe au suivant
                    impnfimp_i = impnfimp_i + 1
                End While


                ' radia_ion now holds the identifications of every line printed in this call.
                Call imprimer_radia_ion_new(radia_ion, e)
                numpagefse = numpagefse + 1
                ' The end test runs before the page-full test. A page that is both full and last
                ' therefore ends with HasMorePages False and falls through to the totals; only a
                ' full page with entries after it returns early.
                If saisiefse(impnfimp_i).prestasaisie = "" Then
                    e.HasMorePages = False
                    'C'est la fin on s’arrete
                    Exit While
                End If

                ' Exit Sub here skips the totals and leaves the wait cursor in place until a later
                ' call restores it.
                If nba4 >= nblignesfseimp Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            End While

        Catch ex As Exception
            ' An exception only shows its message; control then goes on to the totals with
            ' whatever nba4 had reached.
            MessageBox.Show(ex.Message)
        End Try
        ' The total's line is chosen from nba4 and nblignesfseimp (see imprimertotalfse_new); the
        ' amount is mttotal with two decimals.
        Call imprimertotalfse_new(nba4, nblignesfseimp, VB6.Format(Strfse.facfse.ident.mttotal, "######0.00"), e)
        Call imprimertotaleneuro_new(nba4, nblignesfseimp, e)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' PrintPage adapter that reprints the stored fse whose number is held in impnofse.
    ''' </summary>
    Public Sub reimpressionfse_new(pd As System.Drawing.Printing.PrintDocument, ev As System.Drawing.Printing.PrintPageEventArgs)
        Call reimpression_d_une_fse_new(pd, impnofse, ev)
    End Sub

    ''' <summary>
    ''' Rebuilds one stored fse and prints the current page of it. The stockage_DES row gives the
    ''' patient and the flags. The stockage_FSE rows with SFSE_SIGNEE false give SSV blocs, decoded
    ''' by type into Strfse, facfse, impfds and saisiefse. Printing then follows imp_nou_feuille,
    ''' with written texts instead of crosses for invoice type 2 and a page-number label. Every call
    ''' that passes the record check also runs initnoufds, loadrecto and reinitialiserMontant at the
    ''' end.
    ''' </summary>
    Public Function reimpression_d_une_fse_new(pd As System.Drawing.Printing.PrintDocument, ByRef nofse As Object, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Boolean

        Dim nba As Short
        Dim varpath As String
        Dim varpath3 As String
        Dim varint As Object
        Dim tabssv() As SSVBloc
        Dim rsdes As Recordset
        Dim rsfse As Recordset

        Dim nbc As Short
        Dim nbc2 As Short

        Dim pa_reimp As Object

        Dim i As Integer

        Dim var_s_imp As String
        Dim p As Short
        Dim nbp As Short
        Dim indligfse As Integer


        ' reimpression_en_cours stays True for the whole call and is set back to False on both
        ' return paths.
        reimpression_en_cours = True

        Dim varint4 As Integer = 0

        Dim varint2 As Integer

        Dim innumfse As Integer
        Dim rangfse As Short

        ' pa_reimp is always Yes when tested below, so the print block runs on every call that
        ' gets past the record check.
        pa_reimp = MsgBoxResult.Yes


        ' Same rapportx key as in imp_nou_feuille, also divided by 100. The defaults give 14.5
        ' and 14.4, while a value set in the file gives the same ratio in both paths.
        rapportimpression = GetPrivateProfileint("impressions", "rapportx", 1450, fisisoinini) / 100

        ' nofse arrives as an Object; this Integer copy is what goes into both SQL strings and
        ' onto the page.
        innumfse = nofse

        ''**************************cherche s'il y a une fse a imprimer ou a stocker******************
        Dim strsqlfse As String
        Dim strsqlfds As String

        strsqlfds = "select * from stockage_DES where SDES_CODE = " & innumfse
        strsqlfse = "select * from stockage_FSE where (SFSE_SIGNEE = false AND SFSE_CODE_STOCK = " & innumfse & ") order by SFSE_CODE"
        rsdes = bdd.OpenRecordset(strsqlfds)
        rsfse = bdd.OpenRecordset(strsqlfse)

        ' If either query is empty, the message is shown, both recordsets are closed and nothing
        ' is drawn. rsfse holds only rows with SFSE_SIGNEE false for this stock code, in SFSE_CODE
        ' order.
        If rsdes.EOF Or rsfse.EOF Then
            MsgBox("La feuille de soins N° " & innumfse & " n'a pas été stockée ou n'est pas signée.", MsgBoxStyle.Exclamation, "Copie d'une feuille de soins")
            rsdes.Close()
            rsfse.Close()
            reimpression_en_cours = False
            Return False
        End If
        ''***********************fin sql sur la fse stockée pour impresssion***************************
        impfds.nomimpfds = rsdes.Fields("sdes_nompatient").Value
        impfds.prenomimpfds = rsdes.Fields("sdes_prenompatient").Value
        ' The insured's names come from recupereInfosPatientImpression. When patientOk is False,
        ' the names already in Strfse stay in place.
        Dim structAssure As tPatientInfos = structures_publiques_librairie.interface_librairie.recupereInfosPatientImpression(rsdes.Fields("SDES_NOPATIENT").Value, rsdes.Fields("sdes_nompatient").Value, rsdes.Fields("sdes_prenompatient").Value)
        If structAssure.patientOk Then
            Strfse.facfse.ident.prenom_assure = structAssure.prenom_assure
            Strfse.facfse.ident.nom_assure = structAssure.nom_assure
        End If
        ' Each stored row becomes one SSVBloc. ReDim Preserve always leaves one spare slot after
        ' the last bloc, so varint4, not the array length, is the bloc count.
        While Not rsfse.EOF

            ReDim Preserve tabssv(varint4 + 1)
            tabssv(varint4) = InterfaceSSV.SSVBuffer2Bloc(rsfse.Fields("sfse_ssvbloc").Value)
            varint4 = varint4 + 1
            rsfse.MoveNext()
        End While

        ' Attention l'ordre de traitement des sous block corresponds a l'ordre du secondary
        rangfse = -1
        ' varint2 is the next free facfse.prest index and starts at 1, because the print loops
        ' treat a prestfac value of 0 as the end of a line's acts. rangfse starts at -1, so the
        ' first act bloc always resets indligfse.
        varint2 = 1
        ' Strfse's total is cleared here; the act blocs below add each montantpaye to
        ' facfse.ident.mttotal.
        Strfse.facfse.ident.mttotal = 0

        For i = 0 To (varint4 - 1)
            With tabssv(i)
                Select Case tabssv(i).Type
                    Case 1110
                        'renseignenent de l'assuré
                        Strfse.facfse.ident.datfse = CDate(Mid(tabssv(i).Fields(2), 7, 2) + "/" + Mid(tabssv(i).Fields(2), 5, 2) + "/" + Mid(tabssv(i).Fields(2), 1, 4))
                    Case 1130
                        impfds.Rgimpfds = tabssv(i).Fields(4)
                    Case 1180
                        impfds.PSimpfds = tabssv(i).Fields(0)
                        impfds.psorienteur = tabssv(i).Fields(4)
                        impfds.psprenomorienteur = tabssv(i).Fields(5)
                    Case 1220
                        Strfse.facfse.ident.atnbjours = Val(tabssv(i).Fields(0))
                        Strfse.facfse.ident.atdatefin = CDate(Mid(tabssv(i).Fields(1), 7, 2) + "/" + Mid(tabssv(i).Fields(1), 5, 2) + "/" + Mid(tabssv(i).Fields(1), 1, 4))
                    Case 1310
                        ' Three fields joined by spaces; this text is later printed in r14.
                        impfds.RCCimpfds = tabssv(i).Fields(0) & " " & tabssv(i).Fields(1) & " " & tabssv(i).Fields(2)

                    Case 1321
                        Strfse.facfse.ident.cc.contrat = tabssv(i).Fields(1)
                        Strfse.facfse.ident.cc.domaine = tabssv(i).Fields(8)
                        Strfse.facfse.ident.cc.hote = tabssv(i).Fields(10)
                        Strfse.facfse.ident.cc.identifiantassureAMC = tabssv(i).Fields(3)
                        Strfse.facfse.ident.cc.Routage = tabssv(i).Fields(7)

                    Case 1450
                        Strfse.facfse.ident.cc.aiguillage = tabssv(i).Fields(0)
                    Case 1610
                        ' Fields(0) is the 1-based line number, so nbc is the 0-based saisiefse
                        ' index. A new line number restarts indligfse at 0. Blocs with the same
                        ' number are appended to that line: their codes are joined by "+" in
                        ' prestasaisie, and each act takes the next facfse.prest slot, recorded in
                        ' prestfac.
                        nbc = Val(tabssv(i).Fields(0)) - 1

                        If nbc <> rangfse Then
                            rangfse = nbc
                            indligfse = 0
                        End If
                        If saisiefse(nbc).prestasaisie <> "" Then
                            saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & "+"
                        End If
                        saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & tabssv(i).Fields(3)
                        saisiefse(nbc).prestfac(indligfse) = varint2
                        facfse.prest(varint2).presta_Renamed = tabssv(i).Fields(3)
                        facfse.prest(varint2).complementp = tabssv(i).Fields(4)
                        facfse.prest(varint2).quantite = Val(tabssv(i).Fields(8))
                        ' Coefficient, unit price and amount are stored in hundredths. Fields(10)
                        ' "1250" gives a unit price of 12.5, and Fields(5) "2350" adds 23.5 to the
                        ' total.
                        facfse.prest(varint2).coefficient = Val(tabssv(i).Fields(7)) / 100
                        facfse.prest(varint2).prixunitaire = Val(tabssv(i).Fields(10)) / 100
                        facfse.prest(varint2).qualifdep = tabssv(i).Fields(6)
                        facfse.prest(varint2).montantpaye = Val(tabssv(i).Fields(5)) / 100
                        facfse.ident.mttotal = facfse.ident.mttotal + facfse.prest(varint2).montantpaye

                        varint2 = varint2 + 1
                        indligfse = indligfse + 1
                        saisiefse(nbc).datesaisie = Mid(tabssv(i).Fields(1), 7, 2) + "/" + Mid(tabssv(i).Fields(1), 5, 2) + "/" + Mid(tabssv(i).Fields(1), 1, 4)
                    ' 1620 blocs take the code from Fields(2), the amount from Fields(3), the
                    ' quantity from Fields(4) and the unit price from Fields(5), with the
                    ' coefficient fixed at 1. They do not set datesaisie.
                    Case 1620
                        nbc = Val(tabssv(i).Fields(0)) - 1

                        If nbc <> rangfse Then
                            rangfse = nbc
                            indligfse = 0
                        End If
                        If saisiefse(nbc).prestasaisie <> "" Then
                            saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & "+"
                        End If
                        saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & tabssv(i).Fields(2)
                        saisiefse(nbc).prestfac(indligfse) = varint2
                        facfse.prest(varint2).presta_Renamed = tabssv(i).Fields(2)
                        facfse.prest(varint2).quantite = Val(tabssv(i).Fields(4))
                        facfse.prest(varint2).coefficient = 1
                        facfse.prest(varint2).prixunitaire = Val(tabssv(i).Fields(5)) / 100
                        facfse.prest(varint2).montantpaye = Val(tabssv(i).Fields(3)) / 100
                        facfse.ident.mttotal = facfse.ident.mttotal + facfse.prest(varint2).montantpaye
                        varint2 = varint2 + 1
                        indligfse = indligfse + 1

                    ' 1630 blocs read like 1620 blocs, but with the quantity in Fields(3) and the
                    ' amount in Fields(4).
                    Case 1630
                        nbc = Val(tabssv(i).Fields(0)) - 1
                        If nbc <> rangfse Then
                            rangfse = nbc
                            indligfse = 0
                        End If
                        If saisiefse(nbc).prestasaisie <> "" Then
                            saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & "+"
                        End If
                        saisiefse(nbc).prestasaisie = saisiefse(nbc).prestasaisie & tabssv(i).Fields(2)
                        saisiefse(nbc).prestfac(indligfse) = varint2
                        facfse.prest(varint2).presta_Renamed = tabssv(i).Fields(2)
                        facfse.prest(varint2).quantite = Val(tabssv(i).Fields(3))
                        facfse.prest(varint2).coefficient = 1
                        facfse.prest(varint2).prixunitaire = Val(tabssv(i).Fields(5)) / 100
                        facfse.prest(varint2).montantpaye = Val(tabssv(i).Fields(4)) / 100
                        facfse.ident.mttotal = facfse.ident.mttotal + facfse.prest(varint2).montantpaye

                        varint2 = varint2 + 1
                        indligfse = indligfse + 1
                    ' The CCAM detail is attached to the last act added for line nbc
                    ' (prestfac(indligfse - 1)), so it depends on the bloc order. Setting
                    ' prestaCCAM to True later sends the line to
                    ' imprimeruneligne_fse_acteCCAM_new.
                    Case 2100
                        nbc = Val(tabssv(i).Fields(0)) - 1
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).prestaCCAM = True
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).actedetail = tabssv(i).Fields(1)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).associationCCAM = tabssv(i).Fields(9)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).modCCAM.modAMO(1) = tabssv(i).Fields(5)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).modCCAM.modAMO(2) = tabssv(i).Fields(6)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).modCCAM.modAMO(3) = tabssv(i).Fields(7)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).modCCAM.modAMO(4) = tabssv(i).Fields(8)
                        facfse.prest(saisiefse(nbc).prestfac(indligfse - 1)).remboursementexceptionnelCCAM = tabssv(i).Fields(10)
                End Select
            End With
        Next i


        If pa_reimp = MsgBoxResult.Yes Then

            ' The layout is loaded as in imp_nou_feuille: both sections set to wsnouf,
            ' rechparam_actes_fse called, then the margins re-read from wsrecto.
            wpen = Pens.Black
            Call interface_librairie.charger_sup_assure()
            wsrecto = wsnouf
            wsverso = wsnouf
            Call rechparam_actes_fse(pd, wfont)

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            var_s_imp = Space(254)
            varint = GetPrivateProfileString(wsrecto, "margeh", "0 ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)
            vmargeh = Val(VB6.Format((VB.Left(var_s_imp, Len(var_s_imp) - 1)), "###0.##") * 56.7)
            var_s_imp = Space(254)
            varint = GetPrivateProfileString(wsrecto, "margeg", "0 ", var_s_imp, 250, fisisoinini)
            var_s_imp = Trim(var_s_imp)
            vmargeg = Val(VB6.Format((VB.Left(var_s_imp, Len(var_s_imp) - 1)), "###0.##") * 56.7)


            structures_publiques_librairie.interface_librairie.avant_reimpression_fse()

            ' Type 2 prints headings and the complementary-cover data; other types print neither.
            If rsdes.Fields("SDES_TYPE_FACTURE").Value = 2 Then
                Call imprimer_zone_de_titre(34, "Date Facture", e)
                '*************entete de colonne******************
                Call imprimer_zone_de_titre(0, "No SS Assure", e)
                Call imprimer_zone_de_titre(10, "Nom et prénom du malade", e)
                Call imprimer_zone_de_titre(14, "Régime/caisse", e)

                Call imprimer_zone_de_titre(40, "Données remboursement complémentaire", e)
                '*************entete de colonne******************
                Call imprimer_zone_de_titre_c(0, "Dates des actes", e)
                Call imprimer_zone_de_titre_c(1, "Actes effectués", e)
                Call imprimer_zone_de_titre_c(2, "Montants facturés", e)


                ' The six cc values go one per zone, r40 to r45, each after a fixed label.
                Call imprimer_zone_de_texte_new(40, "CONTRAT : " & Strfse.facfse.ident.cc.contrat, e)
                Call imprimer_zone_de_texte_new(41, "DOMAINE : " & Strfse.facfse.ident.cc.domaine, e)
                Call imprimer_zone_de_texte_new(42, "HOTE    : " & Strfse.facfse.ident.cc.hote, e)
                Call imprimer_zone_de_texte_new(43, "ASSURE  : " & Strfse.facfse.ident.cc.identifiantassureAMC, e)
                Call imprimer_zone_de_texte_new(44, "ROUTAGE : " & Strfse.facfse.ident.cc.Routage, e)
                Call imprimer_zone_de_texte_new(45, "AIGUIL. : " & Strfse.facfse.ident.cc.aiguillage, e)


            End If

            ' On reprint, the pathway data comes from the 1180 bloc stored in impfds rather than
            ' from Strfse.
            Call impression_parcours_soins_new(impfds.PSimpfds, impfds.psorienteur, impfds.psprenomorienteur, e)

            ' r14 gets the text built from the 1310 bloc. Zones r0, r2 and r10 are drawn later,
            ' inside the page loop.
            Call imprimer_zone_de_texte_new(14, impfds.RCCimpfds, e)
            If Trim(Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).datep) <> "" Then
                Call imprimer_zone_de_texte_new(15, VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).datep, "dd/mm/yyyy"), e)
            End If

            ' Same decision tree as imp_nou_feuille. For type 2, sentences are written into the
            ' zones instead of crosses: codjustif 4 and 7 get their own texts and every other
            ' non-zero value gets the "AUTRE" text.
            If Strfse.facfse.ident.acctfse <> "O" And Strfse.facfse.ident.matfse <> "O" Then
                If rsdes.Fields("SDES_TYPE_FACTURE").Value = 2 Then
                    Call imprimer_zone_de_texte_new(26, "NATURE ASSURANCE : MALADIE", e)
                Else
                    Call imprimer_zone_de_texte_new(26, "X", e)
                End If

                If rsdes.Fields("SDES_TYPE_FACTURE").Value = 2 Then
                    If Strfse.facfse.ident.accfse = "O" Then
                        Call imprimer_zone_de_texte_new(19, "EN RAPPORT AVEC UN ACCIDENT DU", e)
                        Call imprimer_zone_de_texte_new(20, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                    Else
                        Call imprimer_zone_de_texte_new(21, "SANS RAPPORT AVEC UN ACCIDENT", e)
                    End If
                    If Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif = 0 Then
                        Call imprimer_zone_de_texte_new(27, "EXONERATION TICKET MODERATEUR : NON", e)
                    Else
                        Select Case Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif
                            Case 4
                                Call imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (ALD)", e)
                            Case 7
                                Call imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (PREVENTION)", e)
                            Case Else
                                Call imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (AUTRE)", e)
                        End Select
                    End If
                Else
                    If Strfse.facfse.ident.accfse = "O" Then
                        Call imprimer_zone_de_texte_new(19, "X", e)
                        Call imprimer_zone_de_texte_new(20, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                    Else
                        Call imprimer_zone_de_texte_new(21, "X", e)
                    End If
                    If Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif = 0 Then
                        Call imprimer_zone_de_texte_new(27, "X", e)
                    Else
                        Call imprimer_zone_de_texte_new(28, "X", e)
                        Select Case Strfse.facfse.prest(Strfse.saisiefse(0).prestfac(0)).codjustif
                            Case 1
                                Call imprimer_zone_de_texte_new(30, "X", e)
                            Case 3
                                Call imprimer_zone_de_texte_new(31, "X", e)
                            Case 4
                                Call imprimer_zone_de_texte_new(29, "X", e)
                            Case Else
                                Call imprimer_zone_de_texte_new(33, "X", e)
                        End Select
                    End If
                End If
            Else
                If Strfse.facfse.ident.acctfse = "O" Then
                    Call imprimer_zone_de_texte_new(16, "X", e)
                    Call imprimer_zone_de_texte_new(17, Strfse.facfse.ident.noacc & " " & Strfse.facfse.ident.cleacct, e)
                    Call imprimer_zone_de_texte_new(18, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                End If
                If Strfse.facfse.ident.matfse = "O" Then
                    Call imprimer_zone_de_texte_new(22, "X", e)
                    Call imprimer_zone_de_texte_new(23, VB6.Format(Strfse.facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                End If

            End If
            ' The third-party flags come from the stored sdes_tpamo and sdes_tpcomp fields, each
            ' passed through Videsinull and tested independently. For type 2, the texts are
            ' right-aligned on the zone's X by imprimer_zone_de_texte_fin_new.
            If rsdes.Fields("SDES_TYPE_FACTURE").Value = 2 Then
                If Videsinull(rsdes.Fields("sdes_tpamo")) = "O" Then
                    Call imprimer_zone_de_texte_fin_new(24, "TIERS PAYANT PART OBLIGATOIRE : X", e)
                End If

                If Videsinull(rsdes.Fields("sdes_tpcomp")) = "O" Then
                    Call imprimer_zone_de_texte_fin_new(25, "TIERS PAYANT PART COMPLEMENTAIRE : X", e)
                End If
            Else
                If Videsinull(rsdes.Fields("sdes_tpamo")) = "O" Then
                    Call imprimer_zone_de_texte_new(24, "X", e)
                End If

                If Videsinull(rsdes.Fields("sdes_tpcomp")) = "O" Then
                    Call imprimer_zone_de_texte_new(25, "X", e)
                End If
            End If

            ' These crosses use the variant that checks apercu, so a value of 1 suppresses them.
            If Strfse.facfse.ident.croix_a_imprimer(7) Then
                Call imprimer_croix_avecapercu(7, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(8) Then
                Call imprimer_croix_avecapercu(8, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(9) Then
                Call imprimer_croix_avecapercu(9, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(10) Then
                Call imprimer_croix_avecapercu(10, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(11) Then
                Call imprimer_croix_avecapercu(11, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(12) Then
                Call imprimer_croix_avecapercu(12, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(13) Then
                Call imprimer_croix_avecapercu(13, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(14) Then
                Call imprimer_croix_avecapercu(14, e)
            End If
            If Strfse.facfse.ident.croix_a_imprimer(15) Then
                Call imprimer_croix_avecapercu(15, e)
            End If

            '****************debut impression ligne******************
            p = 0
            ' Counts filled entries from index 0, as in imp_nou_feuille.
            While (p < 201 And saisiefse(p).prestasaisie <> "")
                p = p + 1
            End While

            ' Whole pages needed for p entries. nbp is the total shown in the page label.
            nbp = ((p - 1) \ nblignesfseimp) + 1
            nbc2 = impnfimp_i ' numero du tarif on continue la ou l'on en est.
            ' ntp is this page's number: impnfimp_i of 0, 2 and 4 at 2 lines per page give 1, 2
            ' and 3. The conversion to Short rounds, so the value is exact at page starts, which
            ' always fall on multiples of nblignesfseimp because breaks happen only there.
            Dim ntp As Short = (impnfimp_i / nblignesfseimp) + 1
            radia_ion = ""

            While (nbc2 < 201 And saisiefse(nbc2).prestasaisie <> "")
                '******************recupération des parametres pour un eventuel changement de page
                If nbc2 <> 0 Then
                    'rappel des parametres pour un change de page
                    varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
                    Call rechparam_actes_fse(pd, wfont)
                    If msg_page Then MsgBox("Inserer la feuille de soins suivante.", MsgBoxStyle.OkOnly, "Impression FSE")


                End If
                varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)

                If varint <> 1 Then
                    Call imprimer_datpres(Strfse.facfse.ident.datpres, e)
                    Call imprimer_idprescripteur_new(Strfse.facfse.ident.idprescripteur, e)
                    Call imprimer_nomprescrip_new(Strfse.facfse.ident.nomprescrip, e)

                End If
                ' The title is libelledre for type 2 and libellett otherwise; the fixed defaults
                ' apply when the key is missing. It is drawn at positiontt only when apercu is not
                ' 1. These title, number and page draws use the raw INI coordinates, without
                ' margins or rapportimpression.
                If rsdes.Fields("SDES_TYPE_FACTURE").Value = 2 Then
                    varpath = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "libelledre", "Duplicata Demande de remboursement électronique", varpath, 250, fisisoinini)
                    varpath = Left(varpath, varint)
                Else
                    varpath = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "libellett", "Duplicata Feuille de soins électronique", varpath, 250, fisisoinini)
                    varpath = Left(varpath, varint)
                End If
                If varpath <> "" Then
                    varpath3 = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "positiontt", "0,0 ", varpath3, 250, fisisoinini)
                    varpath3 = Left(varpath3, varint)
                    varint = InStr(varpath3, ",")
                    If varpath3 <> "" Then
                        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                            e.Graphics.DrawString(varpath, wfont, wpen.Brush, CDbl(VB.Left(varpath3, varint - 1)), CDbl(VB.Right(varpath3, Len(varpath3) - varint)))
                        End If
                    End If
                End If
                ' The fse number is appended to the libellenofacture text as nine digits, so 42
                ' prints as 000000042.
                varpath = Space(254)
                varint = GetPrivateProfileString(wsrecto, "libellenofacture", "", varpath, 250, fisisoinini)
                varpath = Left(varpath, varint)
                If varpath <> "" Then
                    If Not (rsdes.EOF And rsdes.BOF) Then
                        varpath3 = Space(254)
                        varint = GetPrivateProfileString(wsrecto, "positionnofacture", "0,0 ", varpath3, 250, fisisoinini)
                        varpath3 = Left(varpath3, varint)
                        varint = InStr(varpath3, ",")
                        If varpath3 <> "" Then
                            If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                                e.Graphics.DrawString(varpath & VB6.Format(innumfse, "000000000"), wfont, wpen.Brush, CDbl(VB.Left(varpath3, varint - 1)), CDbl(VB.Right(varpath3, Len(varpath3) - varint)))
                            End If
                        End If
                    End If
                End If
                ' The page label is libellepage followed by "ntp / nbp", for example "2 / 3" on
                ' the second of three pages.
                varpath = Space(255)
                varint = GetPrivateProfileString(wsrecto, "libellepage", "", varpath, 250, fisisoinini)
                varpath = Left(varpath, varint)
                If varpath <> "" Then
                    varpath3 = Space(254)
                    varint = GetPrivateProfileString(wsrecto, "positionpage", "0,0 ", varpath3, 250, fisisoinini)
                    varpath3 = Left(varpath3, varint)
                    varint = InStr(varpath3, ",")
                    If varpath3 <> "" Then
                        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                            e.Graphics.DrawString(varpath & VB6.Format(ntp, "#0") & " / " & VB6.Format(nbp, "#0"), wfont, wpen.Brush, CDbl(VB.Left(varpath3, varint - 1)), CDbl(VB.Right(varpath3, Len(varpath3) - varint)))
                        End If
                    End If
                End If
                ' Identity zones are redrawn on each page: date in r34, the stored sdes_nosecu in
                ' r0, nothing in r1 (empty text is skipped), the names from stockage_DES in r10
                ' and the insured's name in r2.
                Call imprimer_zone_de_texte_new(34, facfse.ident.datfse.ToString("dd/MM/yyyy"), e)
                Call imprimer_zone_de_texte_new(0, Videsinull(rsdes.Fields("sdes_nosecu")), e)
                Call imprimer_zone_de_texte_new(1, "", e)
                Call imprimer_zone_de_texte_new(10, impfds.nomimpfds & " " & impfds.prenomimpfds, e)
                Call imprimer_zone_de_texte_new(2, Trim(Strfse.facfse.ident.nom_assure & " " & Strfse.facfse.ident.prenom_assure), e)
                nba = 0
                ' Each line is routed by the prestaCCAM flag of its first act only. The invoice
                ' type is passed as fsedre, so type 2 leaves out the detail column.
                While nba < nblignesfseimp And saisiefse(nbc2).prestasaisie <> ""
                    If facfse.prest(saisiefse(nbc2).prestfac(0)).prestaCCAM = True Then
                        Call imprimeruneligne_fse_acteCCAM_new(nbc2, nba, rsdes.Fields("SDES_TYPE_FACTURE").Value, e)
                    Else
                        Call imprimeruneligne_fse_new(nbc2, nba, rsdes.Fields("SDES_TYPE_FACTURE").Value, e)
                    End If
                    nba = nba + 1
                    nbc2 = nbc2 + 1
                End While
                Call imprimer_radia_ion_new(radia_ion, e)
                ' impnfimp_i takes the next entry index, so the following page event resumes
                ' there.
                impnfimp_i = nbc2

                ' Worked example, 5 entries at 2 lines per page. Page 1 ends with impnfimp_i at 2;
                ' 2 Mod 2 = 0 and nbp 3 > ntp 1, so another page is requested. Page 3 prints entry
                ' 4, stops at the empty entry 5 and the loop ends. A last page that is exactly
                ' full fails nbp > ntp and also ends the loop.
                If ((impnfimp_i Mod nblignesfseimp) = 0) And (nbp > ntp) Then
                    e.HasMorePages = True
                    Exit While ' on arrete là et on imprime une page recto
                End If

            End While

            ' Exit While only leaves the loop. Unlike imp_nou_feuille, the total is therefore
            ' drawn, and the reset calls below run, on every page of a reprint.
            Call imprimertotalfse_new(nba, nblignesfseimp, VB6.Format(Strfse.facfse.ident.mttotal, "######0.00"), e)
            If nbc2 <> 0 Then
                varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' After the print block, initnoufds, loadrecto and reinitialiserMontant run and
        ' oklirevitale is set to 0.
        Call initnoufds()
        Call interface_librairie.loadrecto()
        Call interface_librairie.reinitialiserMontant()
        Dim pauuse As Object

        ' Pumps pending window messages 1000 times through DoEvents before the recordsets are
        ' closed.
        For pauuse = 1 To 1000
            System.Windows.Forms.Application.DoEvents()
        Next

        oklirevitale = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        rsdes.Close()
        rsfse.Close()
        reimpression_en_cours = False
        ' Both exits return False, so the result does not tell a printed reprint apart from a
        ' missing record.
        Return False

    End Function

    ''' <summary>
    ''' Draws a heading on the page, 200 twips above the position of the same r key.
    ''' </summary>
    Public Sub imprimer_zone_de_titre(ByRef numero As Object, ByRef Texte As Object, ByRef e As PrintPageEventArgs)

        Dim Waltere As String

        Dim varint As Object

        ' Empty text, a missing r key or apercu set to 1 each skip the draw. The offset of 200 is
        ' in INI units, so it is divided by rapportimpression like the position.
        If Texte <> "" Then
            Waltere = Space(254)
            varint = GetPrivateProfileString(wsrecto, "r" & numero, "0,0 ", Waltere, 250, fisisoinini)
            Waltere = Left(Waltere, varint)
            varint = InStr(Waltere, ",")
            If Waltere <> "" Then
                If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                    e.Graphics.DrawString(Texte, wfont, wpen.Brush, printer_X("r" & numero, 0), printer_Y("r" & numero, 0) - 200 / rapportimpression)
                End If
            End If
        End If

    End Sub

    Public Sub imprimer_zone_de_titre_c(ByRef numero As Object, ByRef Texte As Object, ByRef e As PrintPageEventArgs)

        Dim Waltere As String

        Dim varint As Object

        If Texte <> "" Then
            Waltere = Space(254)
            varint = GetPrivateProfileString(wsrecto, "c" & numero, "0,0 ", Waltere, 250, fisisoinini)
            Waltere = Left(Waltere, varint)
            varint = InStr(Waltere, ",")
            If Waltere <> "" Then
                If GetPrivateProfileint("impressions", "apercu", 0, tcecini) <> 1 Then
                    e.Graphics.DrawString(Texte, wfont, wpen.Brush, printer_X("c" & numero, 0), printer_Y("c" & numero, 0) - 200 / rapportimpression)
                End If
            End If
        End If

    End Sub

    'impression du parcours de soins
    Public Sub impression_parcours_soins_new(IPS As String, nomorienteur As String, prenomorienteur As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        ' Each pathway code maps to one zone: blank or empty to r50, S to r51, N to r52, D to r54,
        ' U to r55, H to r56 and R to r57. O writes the orienting name and first name into r58 and
        ' r59. Any other code draws nothing.
        Select Case IPS

            Case " ", ""
                Call imprimer_zone_de_texte_new(50, "X", e)
            Case "S"
                Call imprimer_zone_de_texte_new(51, "X", e)
            Case "N"
                Call imprimer_zone_de_texte_new(52, "X", e)
            Case "O"
                Call imprimer_zone_de_texte_new(58, nomorienteur, e)
                Call imprimer_zone_de_texte_new(59, prenomorienteur, e)
            Case "D"
                Call imprimer_zone_de_texte_new(54, "X", e)
            Case "U"
                Call imprimer_zone_de_texte_new(55, "X", e)
            Case "H"
                Call imprimer_zone_de_texte_new(56, "X", e)
            Case "R"
                Call imprimer_zone_de_texte_new(57, "X", e)
        End Select

    End Sub
    ' renvoi ce qui est après un slash
    Public Function apresslash(ByRef entree As Object) As String
        ' Returns the text after the last "/": "a/b/c" gives "c". Text without a slash comes back
        ' whole, and an empty input gives "".
        If entree = "" Then
            apresslash = ""
            Exit Function
        End If
        Dim nombre As Integer
        nombre = InStrRev(CStr(entree), "/")
        If nombre > 0 Then
            apresslash = Right(CStr(entree), Len(entree) - nombre)
        Else
            apresslash = CStr(entree)
        End If

    End Function

    Public Sub imprimer_zone_de_texte_new(ByVal numero As Integer, ByVal Texte As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varpath4 As String

        Dim varint As Integer
        If Texte <> "" Then
            varpath4 = Space(254)
            varint = GetPrivateProfileString(wsrecto, "r" & numero, "0,0 ", varpath4, 250, fisisoinini)
            ' Left by the returned character count keeps only the value read; a missing key
            ' returns the "0,0 " default, so a drawable position is still found.
            varpath4 = Left(varpath4, varint)
            varint = InStr(varpath4, ",")

            If varpath4 <> "" Then
                varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)

                If varint <> 1 Then

                    e.Graphics.DrawString(Texte, wfont, wpen.Brush, printer_X("r" & numero, 0), printer_Y("r" & numero, 0))
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears impald before drawing, so the name at t2 is not shifted by ecart_ald.
    ''' </summary>
    Public Sub imprimer_entete_fse_new(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        impald = 0
        Call imprimer_nom_new(impfds.nomimpfds, e)
    End Sub

    Public Sub imprimer_nom_new(ByVal textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t2", 0), printer_Y("t2", 0))

        End If

    End Sub

    ''' <summary>
    ''' Prints one saisiefse entry on page line ligneimp. It walks the entry's prestfac indices
    ''' until it meets a 0, adds each act's amount to a line total and to one of three groups by
    ''' code, and builds the detail text (actedetail and detaildent joined by "+") and the
    ''' designation text. Each column is drawn at its c key, shifted down by ligneimp lines; an
    ''' entry whose first prestfac is 0 prints nothing.
    ''' </summary>
    Public Sub imprimeruneligne_fse_new(ByVal lignepresta As Integer, ByVal ligneimp As Integer, ByVal fsedre As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim a As Object
        Dim rs As Recordset
        Dim radiaion As String
        Dim somme_ik As Double
        Dim somme_autres As Double
        Dim somme_ald As Double
        Dim montant_total As Double
        Dim totq_tmp As Double

        If saisiefse(lignepresta).prestfac(0) <> 0 Then
            If radia_ion <> "" Then
                radia_ion = radia_ion & "/"
            End If

            ' The appareils lookup appends this entry's identification to radia_ion. The "/"
            ' separator is added before the lookup, so a missing row still adds a separator with
            ' empty text.
            sqlstr = "select * from appareils where ident=" + Trim(Str(saisiefse(lignepresta).appasaisi)) & ""
            rs = accesbd32.bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenSnapshot)
            If rs.EOF And rs.BOF Then
                radiaion = ""
            Else
                rs.MoveFirst()
                radiaion = Videsinull(rs.fields("identification"))
            End If
            rs.Close()
            rs = Nothing
            radia_ion = radia_ion & radiaion
            Dim varpkg5 As String = ""
            Dim varpkg As String = ""
            Dim i As Short = 0
            While i <= 201 AndAlso saisiefse(lignepresta).prestfac(i) <> 0
                If facfse.prest(saisiefse(lignepresta).prestfac(i)).actedetail <> "" Then
                    If varpkg <> "" Then
                        varpkg = varpkg & "+"
                    End If
                    varpkg = varpkg & facfse.prest(saisiefse(lignepresta).prestfac(i)).actedetail
                End If
                If facfse.prest(saisiefse(lignepresta).prestfac(i)).detaildent <> "" Then
                    If varpkg <> "" Then
                        varpkg = varpkg & "+"
                    End If
                    varpkg = varpkg & facfse.prest(saisiefse(lignepresta).prestfac(i)).detaildent
                End If
                a = facfse.prest(saisiefse(lignepresta).prestfac(i)).presta_Renamed

                montant_total = montant_total + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye

                Select Case a
                    Case "IK", "IKM", "IKS"
                        somme_ik = somme_ik + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye
                        ' For IK-group acts, quantite times arrondi1(coefficient / diviseur) is
                        ' added to totq_tmp, which is printed in c5.
                        totq_tmp = totq_tmp + facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite * arrondi1(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient / facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur)

                    Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                        somme_ald = somme_ald + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye
                    Case Else
                        somme_autres = somme_autres + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye

                        If varpkg5 <> "" Then
                            varpkg5 = varpkg5 & "+"
                        End If

                        ' Designation worked example: quantity 2, code "ABC", coefficient 1.5 and
                        ' divisor 1 give "2ABC1.5"; a next act with quantity 1, code "DEF" and
                        ' coefficient 3 adds "+DEF3". Whole numbers print without decimals, others
                        ' with one, and a quantity or coefficient of 1 is left out.
                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite <> 1 Then
                            If CShort(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite) = facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite Then
                                varpkg5 = varpkg5 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite, "##0")
                            Else
                                varpkg5 = varpkg5 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite, "##0.0")
                            End If
                        End If
                        varpkg5 = varpkg5 & a
                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient <> 1 Then
                            If CShort(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient) = facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient Then
                                varpkg5 = varpkg5 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient, "##0")
                            Else
                                varpkg5 = varpkg5 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient, "##0.0")
                            End If

                        End If


                        ' A divisor other than 1 is appended as "/n".
                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur <> 1 Then
                            varpkg5 = varpkg5 & "/" & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur, "0")
                        End If

                End Select
                i = i + 1

            End While

            ' impald is set for each line before its columns are drawn, so printer_Y adds
            ' ecart_ald to this line's positions unless aldfse is "N".
            If facfse.ident.aldfse = "N" Then
                impald = 0

            Else
                impald = True
            End If

            Call imprimer_datesaisie_new(saisiefse(lignepresta).datesaisie, Val(ligneimp), e)
            ' fsedre "2" leaves out the detail column; the new-sheet path always passes "1".
            If fsedre <> "2" Then
                Call imprimer_detail_new(varpkg, Val(ligneimp), e)
            End If
            Call imprimer_designation_new(varpkg5, Val(ligneimp), e)

            ' Each amount column is drawn only when its sum is non-zero: other acts in c2, the
            ' ID/IF group in c4, the IK amount in c6 and the line total in c7.
            If somme_autres <> 0 Then
                varpkg5 = VB6.Format(somme_autres, "##0.00")
                Call imprimer_montantpercu_new(varpkg5, Val(ligneimp), e)

            End If
            If somme_ald <> 0 Then
                varpkg5 = VB6.Format(somme_ald, "##0.00")
                Call imprimer_montantid_new(varpkg5, Val(ligneimp), e)
            End If
            ' Str puts a leading space before positive numbers and turns zero into " 0", which
            ' imprimer_nbik_new trims and then skips.
            varpkg5 = Str(totq_tmp)
            Call imprimer_nbik_new(varpkg5, Val(ligneimp), e)
            If somme_ik <> 0 Then
                varpkg5 = VB6.Format(somme_ik, "##0.00")
                Call imprimer_montantik_new(varpkg5, Val(ligneimp), e)

            End If
            If montant_total <> 0 Then
                Call imprimer_montantdu_new(VB6.Format(montant_total, "##0.00"), Val(ligneimp), e)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Returns the page X for an INI key: the number before the first comma of its wsverso value,
    ''' plus vmargeg, divided by rapportimpression; limp is not used. Worked: "1000,3000" with
    ''' vmargeg 567 and divisor 14.4 gives 1567 / 14.4, about 108.8.
    ''' </summary>
    Public Function printer_X(ByVal KeyName As String, ByVal limp As Short) As Single
        ' Recupere X dans fisoin et le determine en twips
        ' KeyName Ligne de fisoin ou recuperer X et Y
        Dim varpath4 As New VB6.FixedLengthString(255)
        Dim varint As Integer
        Dim varpath As String
        Dim varpath2 As String
        Dim prixactuel As Single

        varint = GetPrivateProfileString(wsverso, KeyName, "0,0 ", varpath4.Value, 250, fisisoinini)
        varpath = Trim(varpath4.Value)
        ' The last character left after Trim is dropped before the value is split at the comma.
        varpath2 = Left(varpath, Len(varpath) - 1)
        varint = InStr(varpath2, ",")
        prixactuel = (Left(varpath2, varint - 1) + vmargeg) / rapportimpression
        Return prixactuel
    End Function
    ''' <summary>
    ''' Y is the number after the first comma, plus limp steps of interlignesfseimp, plus vmargeh,
    ''' plus ecart_ald when impald is non-zero, all divided by rapportimpression. Worked:
    ''' "1000,3000", limp 2, spacing 500, vmargeh 567 and impald 0 give (3000 + 1000 + 567) / 14.4,
    ''' about 317.2.
    ''' </summary>
    Public Function printer_Y(ByVal KeyName As String, ByVal limp As Short) As Single
        ' Recupere Y dans fisoin et le determine en twips
        ' KeyName Ligne de fisoin ou recuperer X et Y
        Dim varpath4 As New VB6.FixedLengthString(255)
        Dim varint As Integer
        Dim varpath As String
        Dim prixactuel As Single

        varint = GetPrivateProfileString(wsverso, KeyName, "0,0 ", varpath4.Value, 250, fisisoinini)
        varpath = Trim(varpath4.Value)
        varpath = Left(varpath, Len(varpath) - 1)
        varint = InStr(varpath, ",")
        If impald <> 0 Then
            prixactuel = (Right(varpath, Len(varpath) - varint) + (limp * interlignesfseimp) + vmargeh + ecart_ald) / rapportimpression
        Else
            prixactuel = (Right(varpath, Len(varpath) - varint) + (limp * interlignesfseimp) + vmargeh) / rapportimpression
        End If
        Return prixactuel
    End Function

    ''' <summary>
    ''' Draws the joined identifications at t4, skipped when the text is blank or apercu is 1.
    ''' </summary>
    Public Sub imprimer_radia_ion_new(textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t4", 0), printer_Y("t4", 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern at key t5; imprimer_prenom_new and imprimer_atdatefin_new below use t3 and t6.
    ''' </summary>
    Public Sub imprimer_atnbjours_new(textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t5", 0), printer_Y("t5", 0))
            End If
        End If
    End Sub

    Public Sub imprimer_prenom_new(textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer
        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t3", 0), printer_Y("t3", 0))
            End If
        End If

    End Sub

    Public Sub imprimer_atdatefin_new(textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t6", 0), printer_Y("t6", 0))
            End If
        End If
    End Sub

    Public Sub imprimer_idprescripteur_new(ByVal textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim verif As Short
        Dim varpath As String
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            ' A nine-character identifier is spaced out one character per cell, so "123456789"
            ' becomes "1 2 3 4 5 6 7 8 9 ". Any other length prints unchanged; both cases check
            ' apercu.
            If Len(textimp) <> 9 Then

                varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
                If varint <> 1 Then
                    e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t9", 0), printer_Y("t9", 0))
                End If
            Else

                varpath = ""
                verif = 1
                Do
                    varpath = varpath & Mid(textimp, verif, 1) & " "
                    verif = verif + 1
                Loop Until verif = 10
                varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
                If varint <> 1 Then
                    e.Graphics.DrawString(varpath, wfont, wpen.Brush, printer_X("t9", 0), printer_Y("t9", 0))
                End If


            End If
        End If
    End Sub


    ''' <summary>
    ''' Draws at t8; this and imprimer_datpres (t7) do not check apercu.
    ''' </summary>
    Public Sub imprimer_nomprescrip_new(ByVal textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t8", 0), printer_Y("t8", 0))
        End If
    End Sub

    Public Sub imprimer_datpres(ByVal textimp As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t7", 0), printer_Y("t7", 0))
        End If
    End Sub

    ''' <summary>
    ''' Text that parses as a date is printed as eight digits in ddMMyyyy order; anything else is
    ''' printed unchanged, at c0 on line limpa.
    ''' </summary>
    Public Sub imprimer_datesaisie_new(ByVal textimp As String, ByVal limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            If Not IsDate(textimp) Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c0", limpa), printer_Y("c0", limpa))
            Else
                e.Graphics.DrawString(Format(CDate(textimp), "ddMMyyyy"), wfont, wpen.Brush, printer_X("c0", limpa), printer_Y("c0", limpa))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Detail text goes to cd and designation text to c1, shifted by limpa lines, without an apercu
    ''' check.
    ''' </summary>
    Public Sub imprimer_detail_new(ByVal textimp As String, ByVal limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("cd", limpa), printer_Y("cd", limpa))

        End If
    End Sub


    Public Sub imprimer_designation_new(ByVal textimp As String, ByVal limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) <> "" Then
            e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c1", limpa), printer_Y("c1", limpa))
        End If
    End Sub


    ''' <summary>
    ''' The X part of c7 is read first; a configured X of 99999 suppresses the amount. Otherwise the
    ''' amount is drawn at c7 on line limpa, with no apercu check.
    ''' </summary>
    Public Sub imprimer_montantdu_new(ByVal textimp As String, ByVal limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varpath3 As String
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varpath3 = Space(254)
            varint = GetPrivateProfileString(wsverso, "c7", "0,0 ", varpath3, 250, fisisoinini)
            varpath3 = Left(varpath3, Len(varpath3) - 1)
            varint = InStr(varpath3, ",")
            If Val(Left(varpath3, varint - 1)) <> 99999 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c7", limpa), printer_Y("c7", limpa))
            End If
        End If
    End Sub


    Public Sub imprimertotalfse_new(ByVal limpa As Short, ByVal maxligfse As Short, ByVal totalStr As String, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Object
        Dim varpath4 As String
        Dim varpath As String

        varpath4 = Space(254)
        varint = GetPrivateProfileString(wsverso, "totallib", "", varpath4, 250, fisisoinini)
        varpath = Left(varpath4, varint)


        varpath = varpath & " " & totalStr

        varpath4 = Space(254)
        varint = GetPrivateProfileString(wsverso, "totalval", "", varpath4, 250, fisisoinini)
        varpath4 = Left(varpath4, varint)
        If varpath4 <> "" Then
            varint = InStr(varpath4, ",")

            If Val(Left(varpath4, varint - 1)) <> 99999 Then
                If GetPrivateProfileint(wsverso, "totalhaut", 0, fisisoinini) = 1 Then
                    e.Graphics.DrawString(varpath, wfont, wpen.Brush, printer_X("totalval", limpa), printer_Y("totalval", limpa))
                Else
                    e.Graphics.DrawString(varpath, wfont, wpen.Brush, printer_X("totalval", maxligfse), printer_Y("totalval", maxligfse))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' At totaleuro, when X is not 99999, the total is printed with two decimals: devisetarif 0
    ''' passes mttotal through mpaiements.franceuro, any other value prints it as is. With X at
    ''' 99999 an empty string is drawn. The line is always maxligfse; in this module only
    ''' imp_nou_feuille calls it.
    ''' </summary>
    Public Sub imprimertotaleneuro_new(ByRef limpa As Short, ByRef maxligfse As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Object
        Dim varpath As String
        Dim varpath2 As String = ""
        Dim varpath4 As String
        varpath4 = Space(254)
        varint = GetPrivateProfileString(wsverso, "totaleuro", "", varpath4, 250, fisisoinini)
        varpath = Left(varpath4, varint)

        If varpath <> "" Then

            varint = InStr(varpath, ",")
            If Val(Left(varpath, varint - 1)) <> 99999 Then

                If devisetarif = 0 Then
                    varpath2 = VB6.Format(mpaiements.franceuro(facfse.ident.mttotal), "#######0.00")
                    e.Graphics.DrawString(varpath2, wfont, wpen.Brush, printer_X("totaleuro", maxligfse), printer_Y("totaleuro", maxligfse))
                Else
                    varpath2 = VB6.Format(facfse.ident.mttotal, "#######0.00")
                    e.Graphics.DrawString(varpath2, wfont, wpen.Brush, printer_X("totaleuro", maxligfse), printer_Y("totaleuro", maxligfse))
                End If
            Else
                e.Graphics.DrawString(varpath2, wfont, wpen.Brush, printer_X("totaleuro", maxligfse), printer_Y("totaleuro", maxligfse))

            End If
        End If

    End Sub

    ''' <summary>
    ''' The amount column helpers draw at c4 here, c5, c6 and c2 below, on line limpa, each skipping
    ''' blank text and apercu set to 1.
    ''' </summary>
    Public Sub imprimer_montantid_new(ByRef textimp As String, ByRef limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)

            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c4", limpa), printer_Y("c4", limpa))
            End If
        End If
    End Sub
    Public Sub imprimer_nbik_new(ByRef textimp As String, ByRef limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer

        ' Besides blank text, the quantity "0" is also skipped.
        If Trim(textimp) <> "" And Trim(textimp) <> "0" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c5", limpa), printer_Y("c5", limpa))
            End If
        End If
    End Sub
    Public Sub imprimer_montantik_new(ByRef textimp As String, ByRef limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c6", limpa), printer_Y("c6", limpa))
            End If
        End If
    End Sub

    Public Sub imprimer_montantpercu_new(ByRef textimp As String, ByRef limpa As Short, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim varint As Integer

        If Trim(textimp) <> "" Then
            varint = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
            If varint <> 1 Then
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c2", limpa), printer_Y("c2", limpa))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as imprimeruneligne_fse_new, except that in the designation the act code is replaced by
    ''' varpkg1. Each act outside the IK and ID/IF groups shows quantity, the modifier block,
    ''' coefficient and divisor. Worked: quantity 1, modifiers "A" then three empty ones,
    ''' association "1" and an empty refund code give "     A  1  ". rs is an Object, so its members
    ''' are late-bound.
    ''' </summary>
    Public Sub imprimeruneligne_fse_acteCCAM_new(ByVal lignepresta As Integer, ByVal ligneimp As Integer, ByVal fsedre As Object, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rs As Object

        Dim radiaion As String

        Dim varpkg As String
        Dim varpkg1 As Object
        Dim varpkg2 As String = ""
        Dim somme_ik As Double
        Dim somme_autres As Double
        Dim somme_ald As Double
        Dim montant_total As Double
        Dim i As Short
        Dim totq_tmp As Double

        If saisiefse(lignepresta).prestfac(0) <> 0 Then
            If radia_ion <> "" Then
                radia_ion = radia_ion & "/"
            End If

            sqlstr = "select * from appareils where ident=" + Trim(Str(saisiefse(lignepresta).appasaisi)) & ""
            rs = accesbd32.bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenSnapshot)
            If rs.EOF And rs.BOF Then
                radiaion = ""
            Else
                rs.MoveFirst()
                radiaion = Videsinull(rs.fields("identification"))
            End If
            rs.Close()
            rs = Nothing
            radia_ion = radia_ion & radiaion
            varpkg = ""
            i = 0
            While i <= 201 AndAlso saisiefse(lignepresta).prestfac(i) <> 0
                If facfse.prest(saisiefse(lignepresta).prestfac(i)).actedetail <> "" Then
                    If varpkg <> "" Then
                        varpkg = varpkg & "+"
                    End If
                    varpkg = varpkg & facfse.prest(saisiefse(lignepresta).prestfac(i)).actedetail
                End If
                If facfse.prest(saisiefse(lignepresta).prestfac(i)).detaildent <> "" Then
                    If varpkg <> "" Then
                        varpkg = varpkg & "+"
                    End If
                    varpkg = varpkg & facfse.prest(saisiefse(lignepresta).prestfac(i)).detaildent
                End If

                ' varpkg1, the designation: five spaces, the four AMO modifiers, the association
                ' code and the exceptional-refund code. The act's code picks its column below.
                varpkg1 = "     "
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).modCCAM.modAMO(1)
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).modCCAM.modAMO(2)
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).modCCAM.modAMO(3)
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).modCCAM.modAMO(4)
                varpkg1 = varpkg1 & "  "
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).associationCCAM
                varpkg1 = varpkg1 & "  "
                varpkg1 = varpkg1 & facfse.prest(saisiefse(lignepresta).prestfac(i)).remboursementexceptionnelCCAM

                montant_total = montant_total + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye


                Select Case facfse.prest(saisiefse(lignepresta).prestfac(i)).presta_Renamed
                    Case "IK", "IKM", "IKS"
                        somme_ik = somme_ik + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye

                        totq_tmp = totq_tmp + facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite * arrondi1(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient / facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur)

                    Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                        somme_ald = somme_ald + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye

                    Case Else
                        somme_autres = somme_autres + facfse.prest(saisiefse(lignepresta).prestfac(i)).montantpaye

                        If varpkg2 <> "" Then
                            varpkg2 = varpkg2 & "+"
                        End If

                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite <> 1 Then
                            If CShort(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite) = facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite Then
                                varpkg2 = varpkg2 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite, "##0")
                            Else
                                varpkg2 = varpkg2 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).quantite, "##0.0")
                            End If
                        End If
                        varpkg2 = varpkg2 & varpkg1
                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient <> 1 Then
                            If CShort(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient) = facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient Then
                                varpkg2 = varpkg2 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient, "##0")
                            Else
                                varpkg2 = varpkg2 & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).coefficient, "##0.0")
                            End If

                        End If


                        If facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur <> 1 Then
                            varpkg2 = varpkg2 & "/" & VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(i)).diviseur, "0")
                        End If


                End Select
                i = i + 1
            End While

            If facfse.ident.aldfse = "N" Then
                impald = 0

            Else
                impald = True
            End If

            Call imprimer_datesaisie_new(saisiefse(lignepresta).datesaisie, Val(ligneimp), e)
            ' Any invoice type other than "2" keeps the detail column, as in the non-CCAM line
            ' printer.
            If fsedre <> "2" Then

                Call imprimer_detail_new(varpkg, Val(ligneimp), e)
            End If
            Call imprimer_designation_new(varpkg2, Val(ligneimp), e)


            If somme_autres <> 0 Then
                varpkg2 = VB6.Format(somme_autres, "##0.00")
                Call imprimer_montantpercu_new(varpkg2, Val(ligneimp), e)
            End If

            If somme_ald <> 0 Then
                varpkg2 = VB6.Format(somme_ald, "##0.00")

                Call imprimer_montantid_new(varpkg2, Val(ligneimp), e)
            End If

            varpkg2 = Str(totq_tmp)
            Call imprimer_nbik_new(varpkg2, Val(ligneimp), e)

            If somme_ik <> 0 Then
                varpkg2 = VB6.Format(somme_ik, "##0.00")
                Call imprimer_montantik_new(varpkg2, Val(ligneimp), e)
            End If

            If montant_total <> 0 Then
                Call imprimer_montantdu_new(VB6.Format(montant_total, "##0.00"), Val(ligneimp), e)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Needs the r key in wsrecto and skips empty text, but draws even when apercu is 1.
    ''' </summary>
    Public Sub imprimer_zone_de_texte_fin_new(ByRef numero As Object, ByRef Texte As Object, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        Dim Waltere As String

        Dim varint As Integer
        If Texte <> "" Then
            Waltere = Space(254)
            varint = GetPrivateProfileString(wsrecto, "r" & numero, "0,0 ", Waltere, 250, fisisoinini)
            Waltere = Left(Waltere, varint)
            varint = InStr(Waltere, ",")
            If Waltere <> "" Then
                ' X is the right edge: the measured width is subtracted from the position given
                ' by printer_X, with margins and rapportimpression applied.
                e.Graphics.DrawString(Texte, wfont, wpen.Brush, printer_X("r" & numero, 0) - e.Graphics.MeasureString(Texte, wfont).Width, printer_Y("r" & numero, 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a new PrintDialog with the normal cursor, then restores the wait cursor. Cancel
    ''' returns 0 and an error returns 0; any other result returns True, which as a Short is -1.
    ''' </summary>
    Public Function choix_imprimante() As Short
        On Error GoTo erreurx

        abandonchoiximprimante = False

        Windows.Forms.Cursor.Current = Cursors.Default

        Dim result As DialogResult = New PrintDialog().ShowDialog()

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If result = Windows.Forms.DialogResult.Cancel Then
            Return 0
        End If

        Return True

erreurx:
        Return 0

    End Function
End Module
