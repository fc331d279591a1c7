' Writes one care sheet's acts and payments as comma-separated lines of 19 fields, appended to the
' exchange file whose path is held in varag2035c. savag2035 first builds an 8-character sheet
' reference and resolves that path from varag2035b. If the file's last byte marks an earlier
' export, it asks before deleting the file. It then reads shared module state (facfse, saisiefse,
' ereglement, the 2035 counters and the tcecini ini options) and picks one of two layouts: a
' detailed one (act lines, then payment lines, then third-party lines) or a single summary line.
' Any runtime error goes to one handler that closes file 1 and returns 0, while success returns
' -1.
Imports System.Windows.Forms
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mag2035
    ''' <summary>
    ''' optionsave = 1 is the manual-sheet case, which uses the fixed reference "FSMT" and is
    ''' refused when AMO or complementary third-party payment is set. Otherwise the reference comes
    ''' from the FSE number. The function returns -1 once lines are written. It returns 0 when the
    ''' user declines deletion, when an error occurs or when varag2035b is empty, because in that
    ''' last case no branch assigns the result and the Short default of 0 is returned.
    ''' </summary>
    Function savag2035(ByVal params As structures_publiques_librairie.parametresSauvegardeReglement, ByRef optionsave As Short) As Short

        Dim longfic As Integer
        Dim kar As Byte
        Dim refdoss8 As String = ""
        Dim refrepet As String = ""
        Dim flagref4 As String = ""
        Dim idEffecteur As String = ""
        Dim dateamj As String = ""
        Dim uprcu8 As String = ""
        Dim montant As String = ""
        Dim idTiersPayant As String = ""
        Dim acte As String = ""
        Dim codecaisse As String = ""
        Dim taux As String = ""
        Dim idRefCentrale As String = ""
        Dim idNoEtude As String = ""
        Dim flagCodage As String = ""
        Dim idCodeMonnaie As String = ""
        Dim numdossier As String = ""
        Dim identpatie As String = ""
        ' Scratch text for every amount formatted with VB6.Format before its decimal separator is
        ' forced to a dot.
        Dim montantdiv As String
        ' Amount written in the fourth field of the payment and summary lines. It can still hold
        ' the last payment's amount from the loop at 102 when a later branch does not overwrite
        ' it.
        Dim monantente As String = ""
        Dim montantactepaye As String = ""
        Dim ctrl As Short
        Dim ifrap As Short
        Dim idNomDossier As String = ""
        Dim titre As String = ""
        ' Index into saisiefse (entered acts), capped at 201.
        Dim indicefse As Short
        ' Index into an entered act's prestfac list, which points into facfse.prest, also capped
        ' at 201.
        Dim indice2mad As Short

        If optionsave = 1 Then
            refdoss8 = "FSMT"
            If params.tpAmo Or params.tpComp Then
                MsgBox("Pas de feuille de soins en mode tiers payant pour ce mode" & Chr(10) & Chr(13) & "Le montant n'a pas été transféré dans Ag2035")
                savag2035 = 0
                Exit Function
            End If
        Else
            ' The reference must fit 8 characters. For example, FSE number 1234 gives "FSE1234",
            ' while 1234567 gives "F" plus its last 7 digits, "F1234567". "FSE" plus six digits
            ' would be 9 characters and lose a digit when the line is written.
            If facfse.ident.nofse(1) < 100000 Then
                refdoss8 = "FSE" & VB6.Format(facfse.ident.nofse(1), "####0")
            Else
                refdoss8 = "F" & Right(VB6.Format(facfse.ident.nofse(1), "########0"), 7)
            End If

        End If
        ' With the agrefman option set, the user's own reference replaces the generated one. Both
        ' branches amount to keeping its first 8 characters.
        If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
            If Len(params.reference) < 9 Then
                refdoss8 = params.reference
            Else
                refdoss8 = Left(params.reference, 8)
            End If
        End If
        If varag2035b <> "" Then
            If varag2035c = "" Then
                ' With no explicit exchange path, the last 10 characters of varag2035b are dropped
                ' and "ag2035.ag" is appended in their place.
                varag2035c = Left(varag2035b, Len(varag2035b) - 10) & "ag2035.ag"
            Else
                ' A value ending in a backslash is treated as a folder, so the file name is added
                ' to it.
                If Right(varag2035c, 1) = "\" Then varag2035c = varag2035c & "ag2035.ag"
            End If
            If Dir(varag2035c) <> "" And varag2035c <> "" Then
                ' The file is opened in binary mode with record length 1, so LOF gives the byte
                ' count and FileGet at position longfic reads the last byte.
                FileOpen(1, varag2035c, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, 1)
                longfic = LOF(1)
                If longfic > 0 Then
                    FileGet(1, kar, longfic)
                    FileClose(1)
                    ' A trailing byte 26 (Ctrl-Z) is taken as the sign that the file holds an
                    ' export result. Lines can be appended only after the user agrees to delete
                    ' the file. Declining exits with the default result 0.
                    If kar = 26 Then
                        titre = "Attention"
                        ctrl = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
                        If MsgBox("Le fichier d'échange Ag2035 contient le resultat d'un export." & Chr(10) & Chr(13) & "Voulez vous l'effacer pour enregistrer ?", ctrl, titre) = MsgBoxResult.Yes Then
                            Kill(varag2035c)
                        Else
                            Exit Function
                        End If
                    End If
                Else
                    ' An empty file is closed here, because only the non-empty branch closes it
                    ' after the read.
                    FileClose(1)
                End If
            End If
            ' qtepai2035 is a module-level count of payers. Each third-party payer adds one, and
            ' more than one payer in total switches to the detailed layout at 107.
            If params.tpAmo And montantr1910 > 0 Then
                qtepai2035 = qtepai2035 + 1
            End If
            If params.tpComp Then
                qtepai2035 = qtepai2035 + 1
            End If
            idEffecteur = "A"
            montant = "0.00"
            taux = "1.0"
            ' The integer 2 is stored as the text "2". This is the default currency code, and
            ' later branches may replace it.
            idCodeMonnaie = 2
            'si parametre tcec ini (réf. de l'équipe) on marque le fse, sinon le nom du patient
            If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
                idNomDossier = params.nomCompletPatient & " / FSE" & VB6.Format(facfse.ident.nofse(1), "#####0")
            Else
                idNomDossier = params.nomCompletPatient
            End If
            ' From here on, any runtime error, including failed file opens and DAO queries, jumps
            ' to err_savag2035.
            On Error GoTo err_savag2035
            ' Only the last payment's amount survives this loop in monantente. Mid$ replaces the
            ' character three places from the end with a dot, so a locale result such as "12,50"
            ' becomes "12.50".
            For ifrap = 1 To ereglement.nbpai
                montantdiv = VB6.Format(ereglement.pai(ifrap).montantpaye, "######0.00")
                Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                monantente = montantdiv
            Next ifrap
            ' The detailed layout is used for several acts, several payers or a pending
            ' carried-over amount. Otherwise a single summary line is written, starting at 405.
            If qteact2035 > 1 Or qtepai2035 > 1 Or reportmontant2035 = True Then
                ' A carry-over is kept only while some payment has typetp 99. Otherwise the shared
                ' carry-over amount and currency are cleared, so later sheets do not reuse them.
                If reportmontant2035 = True Then
                    Dim booltest As Boolean
                    booltest = False
                    For ifrap = 1 To ereglement.nbpai
                        If ereglement.pai(ifrap).typetp = 99 Then booltest = True
                    Next ifrap
                    If booltest = False Then
                        reportmontant2035 = False
                        montantareporter = 0
                        monnaieareporter = ""
                    End If
                End If
                ' These defaults mark act lines as third-party entries. Every act line shares
                ' them, and the payment loop later overwrites them field by field.
                dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                uprcu8 = "GRAP"
                refrepet = "9"
                idNoEtude = "90"
                idTiersPayant = ag_tiers2035
                codecaisse = "0"
                flagref4 = "T"
                ' Append mode with record length -1 (the default length). Each PrintLine adds one
                ' line at the end of the file.
                FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)

                'ligne prestation
                indicefse = 0
                ' Entered acts are read in order until the first empty prestasaisie. Index 201 is
                ' the last one examined, because of the cap at 220.
                Do Until saisiefse(indicefse).prestasaisie = ""

                    dateamj = Trim(VB6.Format(saisiefse(indicefse).datesaisie, "dd/mm/yy"))

                    'ag ne permet pas de saisir ensemble des actes avec des coeff diff (e gest il y a un champs cotation).
                    'choix (ag_optccam2035) : l'integralité de la chaine saisie, ou le code de regroupmenet, ou le code

                    If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                        acte = Trim(saisiefse(indicefse).prestasaisie) & ag_prf2035
                        taux = "1.0"
                        'montant total payé par le patient et les tiers payants
                        Dim montantactepai As Double = 0
                        Dim montantactebase As Single = 0
                        indice2mad = 0
                        ' Sums paid amount and reimbursement base over the act's prestations until
                        ' an empty code is found. At most 202 entries are read, indices 0 to 201.
                        Do Until facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed = ""
                            montantactepai = montantactepai + facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye
                            montantactebase = montantactebase + facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).baseremb
                            indice2mad = indice2mad + 1
                            If indice2mad > 201 Then Exit Do
                        Loop
                        montantdiv = VB6.Format(montantactepai, "########0.00")
                        Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                        montantactepaye = montantdiv
                        ' With agaut set and a non-zero payment, the tenth field carries the
                        ' amount paid above the reimbursement base. For example, 30.00 paid on a
                        ' 25.00 base gives "5.00". Otherwise it is "0.00".
                        If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And montantactepai <> 0 Then
                            montant = VB6.Format(montantactepai - montantactebase, "######0.00")
                        Else
                            montant = "0.00"
                        End If
                        Mid$(montant, Len(montant) - 2, 1) = "."
                        ' Text fields are quoted and numeric fields are not, and each field is cut
                        ' to a fixed width with Left. Field 18 is left empty on act lines.
                        PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(montantactepaye, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """,""" & Left(flagref4, 1) & """,""" & Left(flagCodage, 1) & """,,""" & Left(idCodeMonnaie, 1) & """")
                    Else
                        ' Every prestfac slot 0 to 201 is visited, and empty codes are skipped by
                        ' the test below instead of ending the loop.
                        For indice2mad = 0 To 201
                            ' With ignoreactesparcours set, any prestation for which
                            ' indicateurdeparcours returns true is skipped entirely by jumping to
                            ' the loop's Next.
                            If GetPrivateProfileint("general", "ignoreactesparcours", 0, tcecini) = 1 And indicateurdeparcours(Trim(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed)) Then GoTo suivant2035
                            If facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed <> "" Then
                                montantdiv = VB6.Format(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye, "########0.00")
                                Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                                montantactepaye = montantdiv
                                ' The rate field is quantity times arrondi1(coefficient /
                                ' divisor), formatted with one decimal. The separator one place
                                ' from the end is forced to a dot, so "1,5" becomes "1.5".
                                taux = VB6.Format(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).quantite * arrondi1(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).coefficient / facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).diviseur), "#####0.0")
                                Mid$(taux, Len(taux) - 1, 1) = "."
                                ' ag_optccam2035 picks the act code written to the file. In every
                                ' option, codes that are not CCAM get ag_prf2035 appended. Option
                                ' 0 writes CCAM codes bare, option 1 writes their regrouping code
                                ' plus the suffix, and option 2 looks up an agccam mapping.
                                Select Case ag_optccam2035
                                    Case 0
                                        If facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).prestaCCAM Then
                                            acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed
                                        Else
                                            acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed & ag_prf2035
                                        End If
                                        'Code ccam de regroupement
                                    Case 1
                                        If facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).prestaCCAM Then
                                            acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).regroupementCCAM & ag_prf2035
                                        Else
                                            acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed & ag_prf2035
                                        End If
                                    'Code ccam transformé
                                    Case 2
                                        If facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).prestaCCAM Then
                                            ' Single quotes in the code are doubled so the value
                                            ' stays a valid SQL string literal.
                                            Dim requetea As String = "select * from agccam where ccam='" & Replace(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed, "'", "''") & "'"
                                            Dim recordset_Renamed As Recordset = bdd.OpenRecordset(requetea, RecordsetTypeEnum.dbOpenSnapshot)
                                            ' EOF and BOF both true means the query returned no
                                            ' row, so the regrouping code is used instead. A
                                            ' matching row supplies codeag, passed through
                                            ' videsinull.
                                            If recordset_Renamed.EOF And recordset_Renamed.BOF Then
                                                acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).regroupementCCAM & ag_prf2035
                                            Else
                                                acte = videsinull(recordset_Renamed.Fields("codeag")) & ag_prf2035
                                            End If
                                            recordset_Renamed.Close()
                                            recordset_Renamed = Nothing
                                        Else
                                            acte = facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed & ag_prf2035
                                        End If
                                End Select
                                If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye <> 0 Then
                                    montant = VB6.Format(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye - facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).baseremb, "######0.00")
                                Else
                                    montant = "0.00"
                                End If
                                Mid$(montant, Len(montant) - 2, 1) = "."
                                ' Act lines take their currency code from devisetarif: 0 gives
                                ' "1", any other value gives "2".
                                If devisetarif = 0 Then
                                    idCodeMonnaie = 1
                                Else
                                    idCodeMonnaie = 2
                                End If
                                flagref4 = "T"
                                ' Same layout as the per-act line at 160, except that the flag
                                ' field is written unquoted here.
                                PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(montantactepaye, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """," & Left(flagref4, 1) & ",""" & Left(flagCodage, 1) & """,,""" & Left(idCodeMonnaie, 1) & """")
                            End If
suivant2035:
                        Next indice2mad
                    End If
                    'fin si individuel par acte, ou par cumul
                    'suivant ligne saisiefse
                    indicefse = indicefse + 1
                    ' Bounds the entered-act scan at index 201 even if no empty entry is ever
                    ' reached.
                    If indicefse > 201 Then Exit Do
                Loop
                ' File 1 is closed and reopened between sections, so each section starts a fresh
                ' append. montant is reset because payment lines carry no excess amount.
                FileClose(1)
                montant = "0.00"
                FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)

                ' When there are neither payments nor third-party payers, one zero "REG" line is
                ' still written, so the sheet has a settlement line in the file.
                If ereglement.nbpai = 0 And qtepai2035 = 0 Then
                    montantdiv = VB6.Format(0, "######0.00")
                    Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                    monantente = montantdiv
                    idCodeMonnaie = "2"
                    dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                    acte = "REG"
                    uprcu8 = ""
                    numdossier = ""
                    identpatie = ""
                    idNoEtude = "01"
                    idTiersPayant = ag_comptee2035
                    codecaisse = "100"
                    taux = "1.0"
                    refrepet = "9"
                    PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(monantente, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """,""" & Left(flagref4, 1) & """,""" & Left(flagCodage, 1) & """,""" & Trim(identpatie) & """,""" & Left(idCodeMonnaie, 1) & """")
                Else
                    ' One "REG" line is written per payment, except typetp 99, which marks the
                    ' carried-over amount handled at 108. Fields the current case does not set
                    ' keep the values from the previous line.
                    For ifrap = 1 To ereglement.nbpai
                        If ereglement.pai(ifrap).typetp <> 99 Then
                            montantdiv = VB6.Format(ereglement.pai(ifrap).montantpaye, "######0.00")
                            Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                            monantente = montantdiv
                            'gestion du code client : defaut ou en dur de tcec.ini
                            If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                                If Trim(params.reference) <> "" Then
                                    idNomDossier = Trim(params.reference) & " / " & params.nomCompletPatient
                                End If
                            End If
                            ' The currency of each payment line is taken from its payment.
                            Select Case ereglement.pai(ifrap).monnaie
                                Case "E"
                                    idCodeMonnaie = "2"
                                Case Else
                                    idCodeMonnaie = "1"
                            End Select
                            dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                            acte = "REG"
                            ' A non-zero typetp marks a third-party payment, and the case picks
                            ' the account and label. With gerecodetpamo or gerecodetpcomp set, the
                            ' label comes from codetpamo or codetpcomp instead of the fixed
                            ' "CPAM".
                            If ereglement.pai(ifrap).typetp <> 0 Then
                                Select Case ereglement.pai(ifrap).typetp
                                    Case 1
                                        refrepet = "9"
                                        idNoEtude = "90"
                                        idTiersPayant = ag_comptee2035
                                        codecaisse = "0"
                                        uprcu8 = "DIF"
                                    Case 2
                                        refrepet = "9"
                                        idNoEtude = "90"
                                        idTiersPayant = ag_tiers2035
                                        codecaisse = "0"
                                        'gestion des codes en dur contre codetpamo ou codetpcomp.
                                        If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                                            uprcu8 = "CPAM"
                                        Else
                                            uprcu8 = codetpamo(params.regime, params.caisse, params.centre)
                                        End If
                                    Case 3
                                        refrepet = "9"
                                        idNoEtude = "90"
                                        idTiersPayant = ag_mut2035
                                        codecaisse = "0"
                                        If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                                            uprcu8 = "CPAM"
                                        Else
                                            uprcu8 = codetpcomp(facfse.ident.cc.modegestion, params.regime, params.caisse, params.centre)
                                        End If
                                    Case 4
                                        refrepet = "9"
                                        idNoEtude = "90"
                                        idTiersPayant = ag_tiers2035
                                        codecaisse = "0"
                                        uprcu8 = "AMG"
                                    Case 5
                                        refrepet = "9"
                                        idNoEtude = "90"
                                        idTiersPayant = ag_tiers2035
                                        codecaisse = "0"
                                        uprcu8 = "DIF"
                                End Select
                            Else
                                ' Patient payment: modereg 0 gives flag "0", 3 gives "7", and
                                ' every other mode gives "6". Mode "6" also carries the bank code
                                ' and, when datenc is a valid date, the cashing date in field 18.
                                uprcu8 = ""
                                numdossier = ""
                                identpatie = ""
                                If ereglement.pai(ifrap).modereg = 0 Then
                                    refrepet = "0"
                                Else
                                    If ereglement.pai(ifrap).modereg = 3 Then
                                        refrepet = "7"
                                    Else
                                        refrepet = "6"
                                        'controle si banque presente, si non on passe.(type paiement TIP idem)
                                        If params.libelleBanque <> "" Then
                                            numdossier = ereglement.pai(ifrap).codbanq
                                            If IsDate(ereglement.pai(ifrap).datenc) Then
                                                identpatie = ereglement.pai(ifrap).datenc
                                            Else
                                                identpatie = ""
                                            End If
                                        Else
                                            numdossier = ""
                                        End If
                                    End If
                                End If
                                idNoEtude = "01"
                                idTiersPayant = ag_comptee2035
                                codecaisse = "100"
                            End If
                            taux = "1.0"
                            flagref4 = "T"
                            ' Unlike the act lines, field 18 carries identpatie, which is the
                            ' cashing date for qualifying cheque-type payments and empty
                            ' otherwise.
                            PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(monantente, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """," & Left(flagref4, 1) & ",""" & Left(flagCodage, 1) & """,""" & Trim(identpatie) & """,""" & Left(idCodeMonnaie, 1) & """")
                        End If
                    Next ifrap
                End If
                FileClose(1)

                'ligne tiers amo
                If params.tpAmo And montantr1910 <> 0 Then
                    montantdiv = VB6.Format(montantr1910, "######0.00")
                    Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                    monantente = montantdiv
                    dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                    acte = "REG"
                    refrepet = "9"
                    idNoEtude = "90"
                    idTiersPayant = ag_tiers2035
                    codecaisse = "0"
                    numdossier = ""
                    'gestion des codes en dur contre codetpamo ou codetpcomp.
                    If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                        uprcu8 = "CPAM"
                    Else
                        uprcu8 = codetpamo(params.regime, params.caisse, params.centre)
                    End If
                    'gestion du code client : defaut ou en dur de tcec.ini
                    If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                        If Trim(params.reference) <> "" Then
                            idNomDossier = params.nomCompletPatient
                        End If
                    End If
                    taux = "1.0"
                    If devisetarif = 0 Then
                        idCodeMonnaie = "1"
                    Else
                        idCodeMonnaie = "2"
                    End If
                    FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)

                    flagref4 = "T"
                    PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(monantente, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """," & Left(flagref4, 1) & ",""" & Left(flagCodage, 1) & """,,""" & Left(idCodeMonnaie, 1) & """")
                    FileClose(1)
                End If

                'ligne tiers comp
                If params.tpComp And montantc1910 <> 0 Then
                    montantdiv = VB6.Format(montantc1910, "######0.00")
                    Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                    monantente = montantdiv
                    dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                    acte = "REG"
                    refrepet = "9"
                    idNoEtude = "90"
                    idTiersPayant = ag_mut2035
                    codecaisse = "0"
                    numdossier = ""
                    'gestion des codes en dur contre codetpamo ou codetpcomp.
                    If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                        uprcu8 = "CPAM"
                    Else
                        uprcu8 = codetpcomp(facfse.ident.cc.modegestion, params.regime, params.caisse, params.centre)
                    End If
                    taux = "1.0"
                    FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)

                    flagref4 = "T"
                    PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(monantente, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """," & Left(flagref4, 1) & ",""" & Left(flagCodage, 1) & """,,""" & Left(idCodeMonnaie, 1) & """")
                    FileClose(1)
                End If
            Else
                'ecriture de la seule ligne par fse (manuel ou automatique)
                dateamj = Trim(VB6.Format(params.dateFeuilleDeSoins, "dd/mm/yy"))
                flagref4 = ""

                If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                    ' The entered text is used without the ag_prf2035 suffix here, unlike the
                    ' per-act lines at 139.
                    acte = Trim(saisiefse(0).prestasaisie)
                Else
                    Select Case ag_optccam2035
                        Case 0
                            If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                                acte = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed
                            Else
                                acte = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed & ag_prf2035
                            End If
                            'Code ccam de regroupement
                        Case 1
                            If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                                acte = facfse.prest(saisiefse(0).prestfac(0)).regroupementCCAM & ag_prf2035
                            Else
                                acte = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed & ag_prf2035
                            End If
                            'Code ccam transformé
                        Case 2
                            If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                                ' The lookup key reads indicefse and indice2mad, which this branch
                                ' never assigns.
                                Dim requetea As String = "select * from agccam where ccam='" & Replace(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).presta_Renamed, "'", "''") & "'"
                                Dim recordset_Renamed As Recordset = bdd.OpenRecordset(requetea, RecordsetTypeEnum.dbOpenSnapshot)
                                If recordset_Renamed.EOF And recordset_Renamed.BOF Then
                                    acte = facfse.prest(saisiefse(0).prestfac(0)).regroupementCCAM & ag_prf2035
                                Else
                                    acte = videsinull(recordset_Renamed.Fields("codeag")) & ag_prf2035
                                End If
                                recordset_Renamed.Close()
                                recordset_Renamed = Nothing
                            Else
                                acte = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed & ag_prf2035
                            End If
                    End Select
                End If

                ' Any settlement other than a plain patient payment, or any positive third-party
                ' amount, is written as a third-party line. When both AMO and complementary
                ' amounts are positive, only the AMO amount is used.
                If params.typeReglement <> "Paiement patient" Or (params.tpAmo And montantr1910 > 0) Or (params.tpComp And montantc1910 > 0) Then
                    ' Settlement types map to labels: "Paiement différé" gives "DIF" and "Paiement
                    ' patient suivant" gives "GRAP". A positive AMO or complementary amount then
                    ' replaces the label.
                    If Trim(params.typeReglement) = "Paiement différé" Then
                        uprcu8 = "DIF"
                    End If
                    If params.typeReglement = "Paiement patient suivant" Then
                        uprcu8 = "GRAP"
                    End If
                    refrepet = "9"
                    idNoEtude = "90"
                    idTiersPayant = ag_tiers2035
                    codecaisse = "0"
                    If params.tpAmo And montantr1910 > 0 Then
                        If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                            uprcu8 = "CPAM"
                        Else
                            uprcu8 = codetpamo(params.regime, params.caisse, params.centre)
                        End If
                        codecaisse = "0"
                        montantdiv = VB6.Format(montantr1910, "######0.00")
                        Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                        monantente = montantdiv
                    Else
                        If params.tpComp And montantc1910 > 0 Then
                            If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                                uprcu8 = "CPAM"
                            Else
                                uprcu8 = codetpcomp(facfse.ident.cc.modegestion, params.regime, params.caisse, params.centre)
                            End If
                            codecaisse = "0"
                            montantdiv = VB6.Format(montantc1910, "######0.00")
                            Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                            monantente = montantdiv
                        End If
                    End If
                Else
                    ' Patient case: the flag follows the first payment's mode, with the same
                    ' mapping as in the payment loop. Here the bank code and date are taken
                    ' without checking the bank name.
                    If ereglement.pai(1).modereg = 0 Then
                        refrepet = "0"
                    Else
                        If ereglement.pai(1).modereg = 3 Then
                            refrepet = "7"
                        Else
                            refrepet = "6"
                            ifrap = 1
                            numdossier = ereglement.pai(ifrap).codbanq
                            If IsDate(ereglement.pai(ifrap).datenc) Then
                                identpatie = ereglement.pai(ifrap).datenc
                            Else
                                identpatie = ""
                            End If
                        End If
                    End If
                    ' A zero first payment, or no payment at all, forces flag "9". With no payment
                    ' the written amount is also forced to "0.00".
                    If ereglement.pai(1).montantpaye = 0 Then
                        refrepet = "9"
                    End If
                    If ereglement.nbpai = 0 Then
                        refrepet = "9"
                        montantdiv = VB6.Format(0, "######0.00")
                        Mid$(montantdiv, Len(montantdiv) - 2, 1) = "."
                        monantente = montantdiv
                    End If
                    idNoEtude = "01"
                    idTiersPayant = ag_comptee2035
                    codecaisse = "100"
                End If
                ' In this branch indicefse and indice2mad are still at their initial value 0, so
                ' the rate and excess are read from the first act's first prestation.
                If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                    taux = "1.0"
                Else
                    taux = VB6.Format(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).quantite * arrondi1(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).coefficient / facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).diviseur), "#####0.0")
                    Mid$(taux, Len(taux) - 1, 1) = "."
                End If
                If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye <> 0 Then

                    ' When the payment currency and posteuro agree, the excess over the base is
                    ' written as is. When they differ, it goes through franceuro for an "E"
                    ' payment and through eurofranc otherwise.
                    If (ereglement.pai(1).monnaie = "E" And UCase(posteuro) = "E") Or (ereglement.pai(1).monnaie <> "E" And UCase(posteuro) <> "E") Then
                        montant = VB6.Format(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye - facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).baseremb, "######0.00")
                    Else
                        If ereglement.pai(1).monnaie = "E" Then
                            montant = VB6.Format(franceuro(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye - facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).baseremb), "######0.00")
                        Else
                            montant = VB6.Format(eurofranc(facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).montantpaye - facfse.prest(saisiefse(indicefse).prestfac(indice2mad)).baseremb), "######0.00")
                        End If
                    End If
                Else
                    montant = "0.00"
                End If
                Mid$(montant, Len(montant) - 2, 1) = "."
                FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Shared, -1)
                ' A non-empty label means a third-party line, whose currency follows devisetarif.
                ' Otherwise the first payment's currency decides.
                If uprcu8 <> "" Then
                    If devisetarif = 0 Then
                        idCodeMonnaie = "1"
                    Else
                        idCodeMonnaie = "2"
                    End If
                Else
                    Select Case ereglement.pai(1).monnaie
                        Case "E"
                            idCodeMonnaie = "2"
                        Case Else
                            idCodeMonnaie = "1"
                    End Select
                End If
                ' The summary line is flagged "F", unlike the "T" on every detailed-layout line.
                flagref4 = "F"
                If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                    If Trim(params.reference) <> "" Then
                        idNomDossier = Trim(params.reference) & " / " & params.nomCompletPatient
                    End If
                End If
                PrintLine(1, """" & Left(dateamj, 8) & """,""" & Left(idNoEtude, 2) & """,""" & Left(refrepet, 1) & """," & Left(monantente, 10) & "," & Left(codecaisse, 3) & ",""" & Left(idNomDossier, 36) & """,""" & Left(refdoss8, 8) & """,""" & Left(idEffecteur, 1) & """,""" & Left(acte, 8) & """," & Left(montant, 10) & ",""" & Left(idTiersPayant, 4) & """,""" & Left(Trim(uprcu8), 8) & """," & Left(taux, 8) & ",""" & Left(idRefCentrale, 1) & """,""" & Left(numdossier, 8) & """," & Left(flagref4, 1) & ",""" & Left(flagCodage, 1) & """,""" & Trim(identpatie) & """,""" & Left(idCodeMonnaie, 1) & """")
                FileClose(1)
            End If
            ' -1 is the success value the caller receives.
            savag2035 = -1
            Exit Function
err_savag2035:
            ' File 1 may have been open when the error occurred, so it is closed before the
            ' message is shown.
            FileClose(1)
            ' Error 3051 gets its own message. Both cases resume at fin_savag2035 so the function
            ' returns 0.
            Select Case Err.Number
                    'déja ouvert read-write
                Case 3051
                    MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf & "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
                    Resume fin_savag2035
                Case Else
                    MsgBox("Lien Ag2035 Erreur n° " & Err.Number & ". impossible enregistrement!", MsgBoxStyle.Critical, "Annulé")
                    Resume fin_savag2035
            End Select
fin_savag2035:
            savag2035 = 0
            Exit Function
        End If
    End Function

End Module
