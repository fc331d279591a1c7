' Reprints one stored electronic care sheet (FSE) onto the current print page. It loads the stored
' header row and the unsigned SSV blocks for the given number from DAO, and decodes each block
' into the shared Facfse, saisiefse and impfds structures. It then draws header zones, checkboxes
' and up to nblignesfseimp act lines through the imprimer_* helpers. Paging depends on the
' module-level impnfimp_i, which carries the index of the next act line from one PrintPage call to
' the next; e.HasMorePages is raised while full pages remain. Afterwards the entry form is
' reinitialised and its totals cleared.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports System.Drawing

Partial Module modimp
    ''' <summary>
    ''' Called once per PrintPage event with the stored FSE number in nofse, and draws one page on
    ''' e.Graphics. It returns False on every path, including the early exit, where the default
    ''' return value is used.
    ''' </summary>
    Public Function reimpression_d_une_fse_new(ByVal pd As PrintDocument, ByRef nofse As Object, ByVal e As PrintPageEventArgs) As Boolean ' Reimpression_d_une_fse V920_4 - 20/01/2014
        Dim trfse As New VB6.FixedLengthString(32001), qqq As Object
        Dim I, ilib As Short
        ' bloc_ssv receives the decoded blocks in the order the stored rows are read; the decoding
        ' loop depends on that order.
        Dim rst, rss, rsb As DAO.Recordset : Dim bloc_ssv() As InterfaceSSV.SSVBloc
        Dim recherche_Cfx, wrep As String
        Dim rep, msg As Object

        Dim n, recno As Integer
        Dim indpresta, K, ipgfu, ipage As Short
        Dim oripr As Object
        Dim j, nbP, ik As Integer
        Dim wres, wpresta, wradia, reponse, wrepmsg As Object
        Dim wordtoprint As String

        ' The flag raised here is lowered again on both exits: the missing-data return and the
        ' normal end.
        donfds.reimpression_en_cours = True
        nbP = 0
        Dim fields_count As Integer

        Dim ss_pg As String = "impressions"
        Dim ss_cle As String = "rapportx"
        ' Reads an integer under [impressions] rapportx and divides it by 10; with the default 145
        ' the division gives 14.5 before it is stored in rapportimpression.
        rapportimpression = GetPrivateProfileint(ss_pg, ss_cle, 145, fisisoinini) / 10
        ' recno takes the numeric value of nofse; both queries below concatenate it directly into
        ' SQL, so it must be a plain number.
        recno = nofse
        Dim Sqladre, SqlFSE As String
        Sqladre = "select * from stockage_DES where SDES_CODE = " & recno
        ' Only unsigned rows for this stock code are taken, sorted by SFSE_CODE. A 2100 block
        ' attaches to the act decoded just before it, so this order matters.
        SqlFSE = "select * from stockage_FSE where (SFSE_SIGNEE = false AND SFSE_CODE_STOCK = " & recno & ") order by SFSE_CODE"
        rst = bdd.OpenRecordset(Sqladre)
        rss = bdd.OpenRecordset(SqlFSE)
        ' If either the header or its blocks are missing, the user is warned and nothing is
        ' printed.
        If rst.EOF Or rss.EOF Then
            msg = "Copie d'une feuille de soins"
            rep = MsgBoxStyle.Exclamation
            oripr = "La feuille de soins N° " & recno & " n'a pas été stockée ou n'est pas signée."
            wrepmsg = MsgBox(oripr, rep, msg)
            donfds.reimpression_en_cours = False
            ' Only these two recordsets are open at this point; rsb is opened later.
            rst.Close() : rss.Close()
            Exit Function
        End If
        impfds.nomimpfds = rst.Fields("sdes_nompatient").Value
        impfds.prenomimpfds = rst.Fields("sdes_prenompatient").Value

        ' The patient number is formatted as a plain integer without separators before it goes
        ' into the query.
        recherche_Cfx = "select * from patient where identifiant=" & VB6.Format(rst.Fields("SDES_NOPATIENT").Value, "#######0") ' Modif V925-8 - 09/05/2014
        rsb = base_patient.OpenRecordset(recherche_Cfx, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' There are three outcomes. If no patient row is found, or if the name does not match,
        ' r(2) is cleared and dyna_patient is pointed at an identifiant=0 query. If the name
        ' matches, r(2) shows the insured person's name. With Option Compare Text, the name
        ' comparison ignores case.
        If rsb.EOF And rsb.BOF Then
            Formsoin.r(2).Text = "" : dyna_patient = base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ElseIf rsb.Fields("nom").Value = Trim(rst.Fields("sdes_nompatient").Value) And rsb.Fields("prenom").Value = Trim(rst.Fields("sdes_prenompatient").Value) Then
            dyna_patient = base_patient.OpenRecordset(recherche_Cfx, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Formsoin.r(2).Text = Trim(videsinull(dyna_patient.Fields("nomassu"))) & " " & Trim(videsinull(dyna_patient.Fields("prenomassu")))
        Else : Formsoin.r(2).Text = "" : dyna_patient = base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If

        ' The array is grown with ReDim Preserve so that it is always one slot longer than the
        ' blocks read so far; nbP ends as the number of decoded blocks.
        While Not rss.EOF
            ReDim Preserve bloc_ssv(nbP + 1)
            bloc_ssv(nbP) = InterfaceSSV.SSVBuffer2Bloc(rss.Fields("sfse_ssvbloc").Value)
            nbP = nbP + 1 : rss.MoveNext()
        End While
        ' K holds the last act-line index seen, and ik is the position inside that line's prestfac
        ' list. j is the 1-based running index into Facfse.prest. mttotal is reset here because
        ' act blocks add to it.
        K = -1
        j = 1
        Facfse.ident.mttotal = 0
        For n = 0 To nbP - 1
            fields_count = bloc_ssv(n).Type
            fields_count = bloc_ssv(n).FieldsCount
            Select Case bloc_ssv(n).Type
                Case 1110 'M10-POSTE-ID (LD)
                    ' Fields(2) holds a YYYYMMDD string; characters 7-8, 5-6 and 1-4 are put back
                    ' together as DD/MM/YYYY.
                    Formsoin.datefds.Text = Mid(bloc_ssv(n).Fields(2), 7, 2) & "/" & Mid(bloc_ssv(n).Fields(2), 5, 2) & "/" & Mid(bloc_ssv(n).Fields(2), 1, 4)
                Case 1130 ' M12
                    impfds.Rgimpfds = bloc_ssv(n).Fields(4)
                Case 1180 'M18-ORIENTEUR (LD)
                    impfds.PSimpfds = bloc_ssv(n).Fields(0)
                    impfds.psorienteur = bloc_ssv(n).Fields(4)
                    impfds.psprenomorienteur = bloc_ssv(n).Fields(5) ' ajout V925-8 - 07/04/2014
                Case 1220 'M22-ACTE (LD)
                    Facfse.ident.atnbjours = Val(bloc_ssv(n).Fields(0))
                    ' CDate parses the rebuilt DD/MM/YYYY string using the current culture, and it
                    ' throws if the field is not an eight-character date.
                    Facfse.ident.atdatefin = CDate(Mid$(bloc_ssv(n).Fields(1), 7, 2) & "/" & Mid$(bloc_ssv(n).Fields(1), 5, 2) & "/" & _
                                    Mid$(bloc_ssv(n).Fields(1), 1, 4))
                Case 1310 'M31-DATE-ACTE (LD) ' Modif V920_4 - 20/01/2014
                    impfds.RCCimpfds = bloc_ssv(n).Fields(0) & " " & bloc_ssv(n).Fields(1) & " " & bloc_ssv(n).Fields(2)
                Case 1321 'M32-ASSURANCE-COMPLEMENTAIRE (LD)
                    Facfse.ident.cc.contrat = bloc_ssv(n).Fields(1)
                    Facfse.ident.cc.domaine = bloc_ssv(n).Fields(8)
                    Facfse.ident.cc.hote = bloc_ssv(n).Fields(10)
                    Facfse.ident.cc.identifiantassureAMC = bloc_ssv(n).Fields(3)
                    Facfse.ident.cc.Routage = bloc_ssv(n).Fields(7)
                Case 1450 'M41-REGLEMENT-TRANSFERE-CPAM (LD)
                    Facfse.ident.cc.aiguillage = bloc_ssv(n).Fields(0)

                Case 1610 'M61-DETAIL-SOINS-INFIRMIERS-LIBERAUX (LD)
                    ' Fields(0) is a 1-based line number, turned into the 0-based saisiefse index.
                    ' A change of line restarts ik, so several act blocks with the same number are
                    ' grouped on one printed line.
                    ilib = Val(bloc_ssv(n).Fields(0)) - 1
                    If ilib <> K Then
                        K = ilib : ik = 0 'Modif V922-3 - 19/02/2014
                    End If
                    If saisiefse(ilib).prestasaisie <> "" Then saisiefse(ilib).prestasaisie = _
                    saisiefse(ilib).prestasaisie & "+"
                    saisiefse(ilib).prestasaisie = saisiefse(ilib).prestasaisie & bloc_ssv(n).Fields(3)
                    saisiefse(ilib).prestfac(ik) = j
                    Facfse.prest(j).presta_Renamed = bloc_ssv(n).Fields(3)
                    Facfse.prest(j).complementp = bloc_ssv(n).Fields(4)
                    Facfse.prest(j).quantite = Val(bloc_ssv(n).Fields(8))
                    ' Coefficient, price and amount are stored as integers in hundredths; for
                    ' example, "1250" becomes 12.5.
                    Facfse.prest(j).coefficient = Val(bloc_ssv(n).Fields(7)) / 100
                    Facfse.prest(j).prixunitaire = Val(bloc_ssv(n).Fields(10)) / 100
                    Facfse.prest(j).qualifdep = bloc_ssv(n).Fields(6)
                    Facfse.prest(j).montantpaye = Val(bloc_ssv(n).Fields(5)) / 100
                    ' The running total is the sum of montantpaye over all act blocks of every
                    ' type.
                    Facfse.ident.mttotal = Facfse.ident.mttotal + Facfse.prest(j).montantpaye
                    j = j + 1 : ik = ik + 1
                    ' Every block of the line overwrites datesaisie, so the date of the last block
                    ' for that line is kept.
                    saisiefse(ilib).datesaisie = (Mid$(bloc_ssv(n).Fields(1), 7, 2) & "/" & Mid$(bloc_ssv(n).Fields(1), 5, 2) & "/" & _
                                    Mid$(bloc_ssv(n).Fields(1), 1, 4))
                Case 1620 'M62-DETAIL-ORTHOPHONISTE (LD)
                    ' Same grouping as the nursing block, but the code is in Fields(2), quantity
                    ' in Fields(4), paid amount in Fields(3) and unit price in Fields(5); the
                    ' coefficient is fixed at 1.
                    ilib = Val(bloc_ssv(n).Fields(0)) - 1
                    If ilib <> K Then
                        K = ilib : ik = 0 'Modif V922-3 - 19/02/2014
                    End If
                    If saisiefse(ilib).prestasaisie <> "" Then saisiefse(ilib).prestasaisie = _
                    saisiefse(ilib).prestasaisie & "+"
                    saisiefse(ilib).prestasaisie = saisiefse(ilib).prestasaisie & bloc_ssv(n).Fields(2)
                    saisiefse(ilib).prestfac(ik) = j
                    Facfse.prest(j).presta_Renamed = bloc_ssv(n).Fields(2)
                    Facfse.prest(j).quantite = Val(bloc_ssv(n).Fields(4))
                    Facfse.prest(j).coefficient = 1
                    Facfse.prest(j).prixunitaire = Val(bloc_ssv(n).Fields(5)) / 100
                    Facfse.prest(j).montantpaye = Val(bloc_ssv(n).Fields(3)) / 100
                    Facfse.ident.mttotal = Facfse.ident.mttotal + Facfse.prest(j).montantpaye
                    j = j + 1 : ik = ik + 1
                Case 1630 'M63-DETAIL-AUXILIAIRE-MEDICAL (LD)
                    ' Same as the previous case except that quantity comes from Fields(3) and the
                    ' paid amount from Fields(4).
                    ilib = Val(bloc_ssv(n).Fields(0)) - 1
                    If ilib <> K Then
                        K = ilib : ik = 0 'Modif V922-3 - 19/02/2014
                    End If
                    If saisiefse(ilib).prestasaisie <> "" Then saisiefse(ilib).prestasaisie = _
                    saisiefse(ilib).prestasaisie & "+"
                    saisiefse(ilib).prestasaisie = saisiefse(ilib).prestasaisie & bloc_ssv(n).Fields(2)
                    saisiefse(ilib).prestfac(ik) = j
                    Facfse.prest(j).presta_Renamed = bloc_ssv(n).Fields(2)
                    Facfse.prest(j).quantite = Val(bloc_ssv(n).Fields(3))
                    Facfse.prest(j).coefficient = 1
                    Facfse.prest(j).prixunitaire = Val(bloc_ssv(n).Fields(5)) / 100
                    Facfse.prest(j).montantpaye = Val(bloc_ssv(n).Fields(4)) / 100
                    Facfse.ident.mttotal = Facfse.ident.mttotal + Facfse.prest(j).montantpaye
                    j = j + 1 : ik = ik + 1
                Case 2100 ' @ M86-DOMICILE-SOINS-INFIRMIERS-LIBERAUX
                    ' Adds CCAM details to the act most recently recorded: prestfac(ik - 1) uses
                    ' ik as left by the last act block. This block therefore has to come right
                    ' after its act block in stored order.
                    ilib = Val(bloc_ssv(n).Fields(0)) - 1 ' Item Lib
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).prestaCCAM = True
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).actedetail = bloc_ssv(n).Fields(1)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).associationCCAM = bloc_ssv(n).Fields(9)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).modCCAM.modAMO(1) = bloc_ssv(n).Fields(5)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).modCCAM.modAMO(2) = bloc_ssv(n).Fields(6)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).modCCAM.modAMO(3) = bloc_ssv(n).Fields(7)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).modCCAM.modAMO(4) = bloc_ssv(n).Fields(8)
                    Facfse.prest(saisiefse(ilib).prestfac(ik - 1)).remboursementexceptionnelCCAM = bloc_ssv(n).Fields(10)
                Case Else ' ajout V925-8 - 13/03/2014
            End Select
        Next n
        reponse = MsgBoxResult.Yes
        Select Case reponse
            ' wsnouf becomes the ini section name used for every layout read below, and the pen is
            ' set to black.
            Case MsgBoxResult.Yes : wpen = Pens.Black : donnpatient.charger_sup_assure() : wsrecto = wsnouf : wsverso = wsnouf
                rechparam_actes_fse(pd, wpen, wfont) ' Modif V920_4 - 20/01/2014
                Cursor.Current = Cursors.WaitCursor
                ' Each ini read fills a 255-space buffer with at most 250 characters. After Trim,
                ' the last character is dropped before conversion. A stored margin of 12 yields 12
                ' × 56.7 = 680.4.
                wrep = VB.Space(255)
                wres = GetPrivateProfileString(wsrecto, "margeh", "0 ", wrep, 250, fisisoinini)
                wrep = Trim(wrep)
                vmargeh = Val(CStr(CDbl(VB6.Format(Left(wrep, Len(wrep) - 1), "###0.##")) * 56.7#))
                wrep = VB.Space(255)
                wres = GetPrivateProfileString(wsrecto, "margeg", "0 ", wrep, 250, fisisoinini)
                wrep = Trim(wrep)
                vmargeg = Val(CStr(CDbl(VB6.Format(Left(wrep, Len(wrep) - 1), "###0.##")) * 56.7#))
                wrep = VB.Space(255)
                wres = GetPrivateProfileString(wsrecto, "police", "Courier New ", wrep, 250, fisisoinini)
                wrep = Trim(wrep)
                ' Font name and size change only the preview picture box, and only when apercu=1
                ' in tcecini.
                If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                    frmapercu.Picapercu.Font = VB6.FontChangeName(frmapercu.Picapercu.Font, VB.Left(wrep, VB.Len(wrep) - 1))
                End If
                wrep = VB.Space(255)
                wres = GetPrivateProfileString(wsrecto, "taille", "9 ", wrep, 250, fisisoinini)
                wrep = Trim(wrep)
                If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                    frmapercu.Picapercu.Font = VB6.FontChangeSize(frmapercu.Picapercu.Font, CDec(Left(wrep, VB.Len(wrep) - 1)))
                End If
                ' SDES_TYPE_FACTURE = 2 selects the DRE layout. Only this layout prints titles and
                ' the complementary-insurance data in zones 40 to 45.
                If rst.Fields("SDES_TYPE_FACTURE").Value = 2 Then 'FSE sous forme DRE
                    imprimer_zone_de_titre(34, "Date Facture")
                    imprimer_zone_de_titre(0, "No SS Assure")
                    imprimer_zone_de_titre(10, "Nom et prénom du malade")
                    imprimer_zone_de_titre(14, "Régime/caisse") 'Modif V925-8 - 10/04/2014
                    imprimer_zone_de_titre(40, "Données remboursement complémentaire")
                    imprimer_zone_de_titre_c(0, "Dates des actes")
                    imprimer_zone_de_titre_c(1, "Actes effectués")
                    imprimer_zone_de_titre_c(2, "Montants facturés")
                    imprimer_zone_de_texte_new(40, "CONTRAT : " & Facfse.ident.cc.contrat, e)
                    imprimer_zone_de_texte_new(41, "DOMAINE : " & Facfse.ident.cc.domaine, e)
                    imprimer_zone_de_texte_new(42, "HOTE    : " & Facfse.ident.cc.hote, e)
                    imprimer_zone_de_texte_new(43, "ASSURE  : " & Facfse.ident.cc.identifiantassureAMC, e)
                    imprimer_zone_de_texte_new(44, "ROUTAGE : " & Facfse.ident.cc.Routage, e)
                    imprimer_zone_de_texte_new(45, "AIGUIL. : " & Facfse.ident.cc.aiguillage, e)
                End If
                impression_parcours_soins_new(impfds.PSimpfds, impfds.psorienteur, impfds.psprenomorienteur, e) ' Modif V925-8 - 16/04/2014
                imprimer_zone_de_texte_new(14, impfds.RCCimpfds, e) ' Modif V925-8 - 16/03/2014
                ' The first act of the first line (saisiefse(0).prestfac(0)) supplies the date in
                ' zone 15; a blank date prints nothing.
                If Trim(Facfse.prest(saisiefse(0).prestfac(0)).datep) <> "" Then
                    imprimer_zone_de_texte_new(15, VB6.Format(Facfse.prest(saisiefse(0).prestfac(0)).datep, "dd/mm/yyyy"), e)
                End If
                ' When neither the work-accident flag nor the maternity flag is "O", the insurance
                ' nature and the accident and exoneration zones are printed. Otherwise only the
                ' work-accident and maternity zones are filled.
                If Facfse.ident.acctfse <> "O" And Facfse.ident.matfse <> "O" Then
                    If rst.Fields("SDES_TYPE_FACTURE").Value = 2 Then 'FSE sous forme DRE
                        imprimer_zone_de_texte_new(26, "NATURE ASSURANCE : MALADIE", e)
                    Else ' On se présume dans le cas d'une FSE
                        imprimer_zone_de_texte_new(26, "X", e)
                    End If

                    If rst.Fields("SDES_TYPE_FACTURE").Value = 2 Then 'FSE sous forme demande de remboursement électronique
                        If Facfse.ident.accfse = "O" Then
                            imprimer_zone_de_texte_new(19, "EN RAPPORT AVEC UN ACCIDENT DU", e)
                            imprimer_zone_de_texte_new(20, VB6.Format(Facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                        Else
                            imprimer_zone_de_texte_new(21, "SANS RAPPORT AVEC UN ACCIDENT", e)
                        End If
                        'Modif V925-8 - 03/04/2014 TM PREV TM ALD TM AUTRE
                        If Facfse.prest(saisiefse(0).prestfac(0)).codjustif = 0 Then
                            imprimer_zone_de_texte_new(27, "EXONERATION TICKET MODERATEUR : NON", e)
                        Else
                            ' In the DRE wording, code 4 prints ALD, code 7 prints prevention, and
                            ' any other non-zero code prints autre.
                            Select Case Facfse.prest(saisiefse(0).prestfac(0)).codjustif
                                Case 4 'ALD
                                    imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (ALD)", e)
                                Case 7 'prevention
                                    imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (PREVENTION)", e)
                                Case Else
                                    imprimer_zone_de_texte_new(27, "EXO. TICKET MODERATEUR : OUI (AUTRE)", e)
                            End Select
                        End If
                    Else 'FSE sous forme conventionnelle
                        If Facfse.ident.accfse = "O" Then            '5a marqué "X" en accim
                            imprimer_zone_de_texte_new(19, "X", e)
                            imprimer_zone_de_texte_new(20, VB6.Format(Facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                        Else                   '5a marqué "X" en matim
                            imprimer_zone_de_texte_new(21, "X", e)
                        End If
                        'Modif V925-8 - 03/04/2014 TM PREV TM ALD TM AUTRE
                        If Facfse.prest(saisiefse(0).prestfac(0)).codjustif = 0 Then
                            imprimer_zone_de_texte_new(27, "X", e)
                        Else
                            imprimer_zone_de_texte_new(28, "X", e)
                            ' The conventional form always ticks zone 28, plus zone 30 for code 1,
                            ' 31 for code 3, 29 for code 4, or 33 for any other code. Code 4 does
                            ' not have the same meaning here as in the DRE branch.
                            Select Case Facfse.prest(saisiefse(0).prestfac(0)).codjustif
                                Case 1 'ALD
                                    imprimer_zone_de_texte_new(30, "X", e)
                                Case 3 'prevention
                                    imprimer_zone_de_texte_new(31, "X", e)
                                Case 4 'AT / MP
                                    imprimer_zone_de_texte_new(29, "X", e)
                                Case Else 'FAM
                                    imprimer_zone_de_texte_new(33, "X", e)
                            End Select
                        End If
                    End If
                Else
                    ' Both flags can be "O" at once, and then both groups are printed. They share
                    ' the same dateaccmat.
                    If Facfse.ident.acctfse = "O" Then
                        imprimer_zone_de_texte_new(16, "X", e)
                        imprimer_zone_de_texte_new(17, Facfse.ident.noacc & " " & Facfse.ident.cleacct, e)
                        imprimer_zone_de_texte_new(18, VB6.Format(Facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                    End If
                    If Facfse.ident.matfse = "O" Then
                        imprimer_zone_de_texte_new(22, "X", e)
                        imprimer_zone_de_texte_new(23, VB6.Format(Facfse.ident.dateaccmat, "dd/mm/yyyy"), e)
                    End If
                End If
                ' Tiers-payant is printed as full text through the _fin_ helper for DRE, and as an
                ' X in zones 24 and 25 otherwise. videsinull is applied to the field first, before
                ' it is compared.
                If rst.Fields("SDES_TYPE_FACTURE").Value = 2 Then 'FSE sous forme DRE
                    If videsinull(rst.Fields("sdes_tpamo")) = "O" Then
                        imprimer_zone_de_texte_fin_new(24, "TIERS PAYANT PART OBLIGATOIRE : X", e)
                    End If
                    If videsinull(rst.Fields("sdes_tpcomp")) = "O" Then
                        imprimer_zone_de_texte_fin_new(25, "TIERS PAYANT PART COMPLEMENTAIRE : X", e)
                    End If
                Else
                    If videsinull(rst.Fields("sdes_tpamo")) = "O" Then imprimer_zone_de_texte_new(24, "X", e)
                    If videsinull(rst.Fields("sdes_tpcomp")) = "O" Then imprimer_zone_de_texte_new(25, "X", e)
                End If

                'marquage des cases d'EXO = case coché actuellement à l'écran
                If Formsoin.S7.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(7, e)
                If Formsoin.S8.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(8, e)
                If Formsoin.S9.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(9, e)
                If Formsoin.S10.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(10, e)
                If Formsoin.S11.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(11, e)
                If Formsoin.S12.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(12, e)
                If Formsoin.S13.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(13, e)
                If Formsoin.S14.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(14, e)
                If Formsoin.S15.CheckState = CheckState.Checked Then imprimer_croix_avecapercu(15, e)

                indpresta = 0
                ' This counts filled items, at most 201. Integer division gives the page count:
                ' 5 items at 10 lines gives 1 page, 10 items gives 1, and 25 items gives 3.
                While indpresta < 201 And saisiefse(indpresta).prestasaisie <> "" : indpresta = indpresta + 1 : End While
                ' With no filled line, indpresta is 0 and (-1) \ n + 1 gives 1, because integer
                ' division truncates toward zero.
                ipgfu = (indpresta - 1) \ nblignesfseimp + 1
                ' Printing restarts at the line saved by the previous PrintPage call.
                indpresta = impnfimp_i
                ' The division is floating-point and the result is stored in a Short. When a next
                ' page has been requested, impnfimp_i is a multiple of nblignesfseimp, so 10 lines
                ' per page with impnfimp_i = 10 gives page 2.
                ipage = impnfimp_i / nblignesfseimp + 1
                wpresta = saisiefse(0).prestasaisie
                ' radia_ion is cleared before the lines are drawn and is printed after them.
                radia_ion = ""
                ' Each pass draws one page. The loop ends when the lines run out or through Exit
                ' While once a follow-up page is requested.
                While indpresta < 201 And saisiefse(indpresta).prestasaisie <> ""
                    If indpresta <> 0 Then
                        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                        Else
                        End If
                        rechparam_actes_fse(pd, wpen, wfont) ' Modif V920_4 - 20/01/2014
                        ' When printing does not start at the first line and msg_page is non-zero,
                        ' the user is asked to insert the next sheet.
                        If msg_page <> 0 Then MsgBox("Inserer la feuille de soins suivante.", , "Impression FSE")
                    End If
                    If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                    Else
                        imprimer_datpres(Facfse.ident.datpres, e) : imprimer_idprescripteur_new(Facfse.ident.idprescripteur, e) : imprimer_nomprescrip_new(Facfse.ident.nomprescrip, e)
                    End If
                    If rst.Fields("SDES_TYPE_FACTURE").Value = 2 Then 'FSE sous forme DRE
                        wrep = VB.Space(255)
                        wres = GetPrivateProfileString(wsrecto, "libelledre", "Duplicata Demande de remboursement électronique", wrep, 250, fisisoinini)
                        ' wres is the count of characters copied, so Left trims the buffer to
                        ' exactly the value read, or to the duplicata default.
                        wrep = VB.Left(wrep, wres)
                    Else
                        wrep = VB.Space(255)
                        wres = GetPrivateProfileString(wsrecto, "libellett", "Duplicata Feuille de soins électronique", wrep, 250, fisisoinini)
                        wrep = VB.Left(wrep, wres)
                    End If

                    If wrep <> "" Then
                        wordtoprint = VB.Space(255)
                        wres = GetPrivateProfileString(wsrecto, "positiontt", "0,0 ", wordtoprint, 250, fisisoinini)
                        wordtoprint = VB.Left(wordtoprint, wres)
                        wres = InStr(wordtoprint, ",")
                        If wordtoprint <> "" Then
                            If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                            Else
                                ' positiontt holds "x,y" and is split at the comma; "120,45" gives
                                ' x "120" and y "45", converted implicitly under Option Strict
                                ' Off.
                                e.Graphics.DrawString(wrep, wfont, wpen.Brush, Left(wordtoprint, wres - 1), Right(wordtoprint, Len(wordtoprint) - wres))
                            End If

                        End If
                    End If

                    wrep = VB.Space(255)
                    wres = GetPrivateProfileString(wsrecto, "libellenofacture", "", wrep, 250, fisisoinini)
                    wrep = VB.Left(wrep, wres)
                    If wrep <> "" Then
                        If rst.EOF And rst.BOF Then
                        Else
                            wordtoprint = VB.Space(255)
                            wres = GetPrivateProfileString(wsrecto, "positionnofacture", "0,0 ", wordtoprint, 250, fisisoinini)
                            wordtoprint = VB.Left(wordtoprint, wres)
                            wres = InStr(wordtoprint, ",")
                            If wordtoprint <> "" Then
                                If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                                Else
                                    ' The FSE number is padded to nine digits, so 1234 prints as
                                    ' "000001234".
                                    e.Graphics.DrawString(wrep & VB6.Format(recno, "000000000"), wfont, wpen.Brush, Left(wordtoprint, wres - 1), Right(wordtoprint, Len(wordtoprint) - wres))
                                End If
                            End If
                        End If
                    End If

                    wrep = VB.Space(255)
                    wres = GetPrivateProfileString(wsrecto, "libellepage", "", wrep, 250, fisisoinini)
                    wrep = VB.Left(wrep, wres)
                    If wrep <> "" Then
                        wordtoprint = VB.Space(255)
                        wres = GetPrivateProfileString(wsrecto, "positionpage", "0,0 ", wordtoprint, 250, fisisoinini)
                        wordtoprint = VB.Left(wordtoprint, wres)
                        wres = InStr(wordtoprint, ",")
                        If wordtoprint <> "" Then
                            If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                            Else
                                ' Prints the label followed by the current and total page numbers,
                                ' such as 2 / 3.
                                e.Graphics.DrawString(wrep & VB6.Format(ipage, "#0") & " / " & VB6.Format(ipgfu, "#0"), wfont, wpen.Brush, Left(wordtoprint, wres - 1), Right(wordtoprint, Len(wordtoprint) - wres))
                            End If
                        End If
                    End If
                    imprimer_zone_de_texte_new(34, VB6.Format(Facfse.ident.datfse, "dd/mm/yyyy"), e)
                    imprimer_zone_de_texte_new(0, videsinull(rst.Fields("sdes_nosecu")), e)
                    ' Zone 1 is always printed empty.
                    imprimer_zone_de_texte_new(1, "", e)
                    imprimer_zone_de_texte_new(10, impfds.nomimpfds & " " & impfds.prenomimpfds, e)
                    ' Zone 2 shows the insured name found during the patient lookup, or blank if
                    ' there was no match.
                    imprimer_zone_de_texte_new(2, Formsoin.r(2).Text, e)

                    I = 0
                    While I < nblignesfseimp And saisiefse(indpresta).prestasaisie <> ""
                        If Facfse.prest(saisiefse(indpresta).prestfac(0)).prestaCCAM Then
                            imprimeruneligne_fse_acteCCAM_new(indpresta, I, rst.Fields("SDES_TYPE_FACTURE").Value, e)
                        Else
                            imprimeruneligne_fse_new(indpresta, I, rst.Fields("SDES_TYPE_FACTURE").Value, e)  '(lancement de la fonction)
                        End If
                        I = I + 1 : indpresta = indpresta + 1
                    End While
                    wradia = radia_ion
                    imprimer_radia_ion_new(radia_ion, e)
                    ' Saves the position so that the next PrintPage call continues from it.
                    impnfimp_i = indpresta
                    ' Another page is requested only when this page is full and is not the last.
                    ' With 25 lines at 10 per page, pages 1 and 2 end on multiples of 10 and ask
                    ' for more; page 3 ends at 25 and stops. With exactly 20 lines, page 2 reaches
                    ' ipgfu and stops.
                    If impnfimp_i Mod nblignesfseimp = 0 And ipage < ipgfu Then
                        e.HasMorePages = True  ' Modif V925-8 - 02/04/2014
                        Exit While
                    End If
                End While
                Formsoin.c(5).Text = VB6.Format(Facfse.ident.mttotal, "######0.00")
                imprimertotalfse_new(I, nblignesfseimp, e) 'Modif V925-8 - 09/04/2014
                If indpresta <> 0 Then
                    If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then
                    Else
                    End If
                End If
                Cursor.Current = Cursors.Default
            Case Else
        End Select
        Cursor.Current = Cursors.Default
        ' After the page is drawn, the entry form is reset through initnoufds and loadrecto, and
        ' the payment fields and displayed total are cleared.
        initnoufds()
        loadrecto()
        Formsoin.Montantregle.Text = "" : Formsoin.mtpaye.Text = ""
        Formsoin.c(5).Text = VB6.Format(0, "0.00")
        ' Calls DoEvents a thousand times, so pending window messages are processed before
        ' continuing.
        For qqq = 1 To 1000 : System.Windows.Forms.Application.DoEvents() : Next qqq
        oklirevitale = 0
        Cursor.Current = Cursors.Default
        ' The header, block and patient snapshot recordsets are closed here on the normal path.
        rst.Close() : rss.Close() : rsb.Close()
        reimpression_d_une_fse_new = False : donfds.reimpression_en_cours = False
    End Function

End Module
