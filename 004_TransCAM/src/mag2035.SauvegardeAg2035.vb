' Appends the care sheet being saved to the Ag2035 exchange file as quoted, comma-separated lines.
' Each line is an act or a payment, with every field cut to a fixed width. The function first
' picks a reference and the file path, and asks before overwriting a file that ends with an export
' marker. It then takes one of two paths: a grouped path that writes one line per act, payment and
' third-party share, or a single-line path for one act paid by one party. Module-level counters,
' Formsoin controls and the facfse, saisiefse and mreglement structures supply all the data.
' Option Compare Text makes every string comparison here, such as the Combotiers labels,
' case-insensitive.
Option Compare Text
Imports DAO
Imports Microsoft.VisualBasic.Compatibility
Partial Module mag2035
    ''' <summary>
    ''' optionsave equal to 1 selects the paper-sheet mode, and any other value takes the sheet
    ''' number from facfse. The result is 0 whenever nothing is written (refused mode, no Ag2035
    ''' path, user declines, error). Success assigns True, which converts to -1 in a Short, so
    ''' callers should test for nonzero rather than for 1.
    ''' </summary>
    Public Function savag2035(ByRef optionsave As Object) As Short
        Dim t As Short
        Dim e As Short
        Dim asupasser As String
        Dim n13 As String
        Dim observation As String
        Dim ra As String
        Dim aliassoc As String
        Dim d13 As String
        Dim montantacte As String
        Dim d11 As String
        Dim usager As String
        Dim d6 As String
        Dim d5 As String
        Dim d3 As String
        Dim d10 As String
        Dim d9 As String
        Dim d2 As String
        Dim d As String
        Dim affecta As String
        Dim deviseur As String
        Dim n As String
        Dim affectas As String
        Dim nbact As Short
        Dim auto3 As String

        affectas = ""
        n13 = ""
        d6 = ""
        d10 = ""
        d3 = ""
        d9 = ""
        affecta = ""
        deviseur = ""
        usager = ""
        d5 = ""
        observation = ""
        d = ""
        d13 = ""
        montantacte = ""
        d11 = ""
        d2 = ""
        ra = ""
        aliassoc = ""
        auto3 = ""
        asupasser = ""
        ' In paper-sheet mode the reference is the fixed "FSMT", and third-party payment is
        ' refused before any file is touched, so the counters below stay unchanged.
        If optionsave = 1 Then
            d10 = "FSMT"
            If Formsoin.tpamo.CheckState = CheckState.Checked Or Formsoin.tpcomp.CheckState = CheckState.Checked Then
                MsgBox("Pas de feuille de soins en mode tiers payant pour ce mode" & Chr(10) & Chr(13) _
                    & "Le montant n'a pas été transféré dans Ag2035")
                savag2035 = 0
                Exit Function
            End If
        Else

            ' Keeps the reference within the 8 characters written to the file. For example, sheet
            ' 4521 gives "FSE4521", and sheet 1234567 gives "F" plus its last seven digits,
            ' "F1234567".
            If facfse.ident.nofse(1) < 100000 Then
                d10 = "FSE" & VB6.Format(facfse.ident.nofse(1), "####0")
            Else
                d10 = "F" & Right(VB6.Format(facfse.ident.nofse(1), "########0"), 7)
            End If

        End If
        ' When manual references are enabled, the text typed in Text1 replaces either reference
        ' above, truncated to 8 characters.
        If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
            If Len(Formsoin.Text1.Text) < 9 Then
                d10 = Formsoin.Text1.Text
            Else
                d10 = Left(Formsoin.Text1.Text, 8)
            End If
        End If

        Dim chemins As String
        ' An empty Ag2035 setting means no link is configured, so the function returns 0 without
        ' writing anything.
        If varag2035b = "" Then
            savag2035 = 0
            Exit Function
        End If
        If varag2035c = "" Then
            ' With no explicit exchange file, the name is built from varag2035b minus its last 10
            ' characters. For example, "C:\AG\abcdefghij" becomes "C:\AG\ag2035.ag". A setting
            ' ending in a backslash is treated as a folder and gets the same file name appended.
            varag2035c = Left(varag2035b, Len(varag2035b) - 10) + "ag2035.ag"
        Else
            If Right(varag2035c, 1) = "\" Then
                varag2035c = varag2035c + "ag2035.ag"
            End If
        End If
        ' Dir returns "" for a missing file, so this check only runs on an existing exchange file.
        If Dir(varag2035c) <> "" And varag2035c <> "" Then
            ' Binary mode with a record length of 1 lets FileGet read the single byte at position
            ' tailf, which is the file's last byte.
            FileOpen(1, varag2035c, OpenMode.Binary, , , 1)
            Dim bb As Byte
            Dim tailf As Integer
            tailf = LOF(1)
            If tailf > 0 Then
                FileGet(1, bb, tailf)
                FileClose(1)
                If bb = 26 Then 'présence d'un eof = fichier d'export
                    chemins = "Attention"
                    n = "Le fichier d'échange Ag2035 contient le resultat d'un export." & Chr(10) & Chr(13)
                    n = n + "Voulez vous l'effacer pour enregistrer ?"
                    Dim style As Short = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.ApplicationModal
                    Dim response As Integer = MsgBox(n, style, chemins)
                    ' Yes deletes the whole exchange file so the lines below start a new one. No
                    ' leaves the file intact and returns 0.
                    If response = MsgBoxResult.Yes Then   ' User chose Yes.
                        Kill(varag2035c)
                    Else        ' User chose No.
                        savag2035 = 0
                        Exit Function
                    End If
                End If
            Else
                ' An empty file is closed and reused as is. In the non-empty case the file was
                ' already closed before the byte test.
                FileClose(1)
            End If
        End If

        ' qtepai2035 is a module-level counter that the caller must reset. Each third-party share
        ' raises it, and a value above 1 forces the grouped path below.
        If Formsoin.tpamo.CheckState = CheckState.Checked And ssvfse.montantr1910 > 0 Then
            qtepai2035 = qtepai2035 + 1
        End If

        If Formsoin.tpcomp.CheckState = CheckState.Checked Then
            qtepai2035 = qtepai2035 + 1
        End If
        ' These defaults apply to every line unless a branch overwrites them. affecta and affectas
        ' stay empty throughout, so their fields are always written as "".
        aliassoc = "A"
        d2 = "0.00"
        deviseur = "1.0"
        ' The integer 2 is converted to the string "2" because d13 is a String.
        d13 = 2 '1.00
        ' The label field combines the two name boxes. In manual-reference mode the sheet number
        ' is appended because the reference field no longer carries it.
        If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
            d3 = Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text) & " / FSE" & VB6.Format(facfse.ident.nofse(1), "#####0")
        Else
            d3 = Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text)
        End If
        Dim i As Short
        Dim af As String

        ' Errors raised from here on go to iti and end with a return of 0. Errors in the steps
        ' above are not handled by this routine.
        On Error GoTo iti
        ' Only the last payment's amount remains in d5. The single-line path relies on it when no
        ' third-party amount replaces it.
        For i = 1 To mreglement.ereglement.nbpai
            af = VB6.Format(mreglement.ereglement.pai(i).montantpaye, "######0.00")
            ' Forces a dot as the decimal separator whatever the regional format produces. For
            ' example, 12.5 formatted as "12,50" has length 5, so character 3 becomes "." and
            ' gives "12.50".
            Mid$(af, Len(af) - 2, 1) = "."
            d5 = af      'montant du paiement
        Next i
        'regroupement
        '--------------
        nbact = qteact2035
        ' More than one act, more than one paying party, or a pending carry-over selects the
        ' grouped path. Otherwise a single line is written in the Else branch.
        If nbact > 1 Or qtepai2035 > 1 Or reportmontant2035 = True Then
            If reportmontant2035 = True Then
                Dim bMatch As Boolean = False
                For i = 1 To mreglement.ereglement.nbpai
                    If mreglement.ereglement.pai(i).typetp = 99 Then
                        bMatch = True
                    End If
                Next i
                ' A carry-over flag without any payment of type 99 is cleared here, together with
                ' the amount and currency to carry.
                If Not bMatch Then
                    reportmontant2035 = False
                    mreglement.montantareporter = 0
                    mreglement.monnaieareporter = ""
                End If
            End If
            'Requete presta 2035 = raz
            d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
            ' Every act line on this path is booked to the third-party account with the same fixed
            ' codes, and asupasser set to "T".
            ra = "GRAP"
            d6 = "9"
            d11 = "90"
            usager = ag_tiers2035
            auto3 = "0"
            asupasser = "T"
            ' Cas ou il y a plusieurs cotations aligner sur les AMC
            FileOpen(1, varag2035c, OpenMode.Append) 'Ouverture des fichier a enregistrer
            ' Stops at the first entry without an act code, with 202 entries at most. e is kept in
            ' a Short, which the single-line path also reads.
            For e = 0 To 201
                If saisiefse(e).prestasaisie = "" Then Exit For
                d9 = Trim(VB6.Format(saisiefse(e).datesaisie, "dd/mm/yy"))
                ' With the entered-act option, one line is written per entered act. Its amount is
                ' the sum of all invoice prestations linked to it, up to the first link whose
                ' prestation code is empty.
                If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                    d = Trim(saisiefse(e).prestasaisie) + ag_prf2035
                    deviseur = "1.0"
                    Dim totalpaiementsaisie As Double = 0
                    Dim baseremb As Single = 0
                    For t = 0 To 201
                        If facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed = "" Then Exit For
                        totalpaiementsaisie = totalpaiementsaisie + facfse.prest(saisiefse(e).prestfac(t)).montantpaye
                        baseremb = baseremb + facfse.prest(saisiefse(e).prestfac(t)).baseremb
                    Next
                    af = VB6.Format(totalpaiementsaisie, "########0.00")
                    Mid$(af, Len(af) - 2, 1) = "."
                    montantacte = af      'montant Total
                    ' The difference field is filled only when that option is on and the total is
                    ' nonzero. For example, a paid total of 30.00 against a base of 25.00 gives
                    ' "5.00". Otherwise it is "0.00".
                    If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And totalpaiementsaisie <> 0 Then
                        d2 = VB6.Format(CDbl(totalpaiementsaisie - CDbl(baseremb)), "######0.00")
                    Else
                        d2 = "0.00"
                    End If
                    Mid$(d2, Len(d2) - 2, 1) = "."
                    ' The field order is: date, two-char code, one-char code, amount (unquoted),
                    ' auto3 (unquoted), label, reference, alias, act code, difference (unquoted),
                    ' account, payer code, multiplier (unquoted), affecta, observation, asupasser,
                    ' affectas, an empty field, and the currency flag. Unlike the per-prestation
                    ' line below, this one quotes asupasser.
                    PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) & _
                              Left(d6, 1) & Chr$(34) & "," & Left(montantacte, 10) & "," & Left(auto3, 3) & "," _
                              & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                              & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) & "," & Chr$(34) & Left(usager, 4) _
                              & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," & Left(deviseur, 8) & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                              & Left(observation, 8) & Chr$(34) & "," & Chr$(34) _
                              & Left(asupasser, 1) & Chr$(34) & "," & Chr$(34) & Left(affectas, 1) & Chr$(34) & ",,""" & Left(d13, 1) & """")

                Else
                    ' Without the entered-act option, every linked invoice prestation gets its own
                    ' line. The loop does not stop at an empty code; it skips such entries and
                    ' runs all 202 links.
                    For t = 0 To 201
                        ' parametrage en vue de l'exclusion des actes de parcours comme le non remboursement
                        If GetPrivateProfileint("general", "ignoreactesparcours", 0, tcecini) = 1 _
                            And indicateurdeparcours(Trim(facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed)) Then
                            'ne pas traiter cette ligne de facfse
                        Else
                            ' Lines with an empty prestation code are skipped, so unused links
                            ' produce no output.
                            If facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed <> "" Then
                                af = VB6.Format(facfse.prest(saisiefse(e).prestfac(t)).montantpaye, "########0.00")
                                Mid$(af, Len(af) - 2, 1) = "."
                                montantacte = af
                                ' The multiplier is quantity times the rounded
                                ' coefficient-to-divisor ratio, with one decimal. For example,
                                ' quantity 2 with a ratio of 1.5 formats as "3,0", and the next
                                ' line turns character Len-1 into ".", giving "3.0".
                                deviseur = VB6.Format(facfse.prest(saisiefse(e).prestfac(t)).quantite * _
                                        arrondi1(facfse.prest(saisiefse(e).prestfac(t)).coefficient / facfse.prest(saisiefse(e).prestfac(t)).diviseur), "#####0.0")
                                Mid$(deviseur, Len(deviseur) - 1, 1) = "."
                                ' ag_optccam2035 selects the act code. With 0, CCAM codes are sent
                                ' raw and others get the ag_prf2035 suffix. With 1, CCAM acts use
                                ' their grouping code plus the suffix. With 2, the code is looked
                                ' up in the agccam table.
                                Select Case ag_optccam2035
                                    Case 0
                                        If facfse.prest(saisiefse(e).prestfac(t)).prestaCCAM Then
                                            d = facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed
                                        Else
                                            d = facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed + ag_prf2035
                                        End If
                                    Case 1
                                        If facfse.prest(saisiefse(e).prestfac(t)).prestaCCAM Then
                                            d = facfse.prest(saisiefse(e).prestfac(t)).regroupementCCAM + ag_prf2035
                                        Else
                                            d = facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed + ag_prf2035
                                        End If
                                    Case 2
                                        If facfse.prest(saisiefse(e).prestfac(t)).prestaCCAM Then
                                            Dim requete As String
                                            Dim rs As Recordset
                                            ' Single quotes in the code are doubled so the value
                                            ' stays one SQL string literal.
                                            requete = "select * from agccam where ccam='" & Replace(facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed, "'", "''") & "'"
                                            rs = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
                                            ' Both EOF and BOF are true only on an empty snapshot.
                                            ' A CCAM code missing from agccam then falls back to
                                            ' the grouping code.
                                            If rs.EOF And rs.BOF Then
                                                d = facfse.prest(saisiefse(e).prestfac(t)).regroupementCCAM + ag_prf2035
                                            Else
                                                d = videsinull(rs.Fields("codeag")) + ag_prf2035
                                            End If
                                            rs.Close()
                                            rs = Nothing
                                        Else
                                            d = facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed + ag_prf2035
                                        End If
                                End Select
                                If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And facfse.prest(saisiefse(e).prestfac(t)).montantpaye <> 0 Then
                                    d2 = VB6.Format(CDbl(facfse.prest(saisiefse(e).prestfac(t)).montantpaye - CDbl(facfse.prest(saisiefse(e).prestfac(t)).baseremb)), "######0.00")
                                Else
                                    d2 = "0.00"
                                End If
                                Mid$(d2, Len(d2) - 2, 1) = "."

                                ' The currency flag follows the tariff setting here, not the
                                ' payment currency.
                                If devisetarif = 0 Then        'code deviseur
                                    d13 = "1"
                                Else
                                    d13 = "2"
                                End If
                                asupasser = "T"
                                'Pas de modif pour existant 
                                PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) & _
                                          Left(d6, 1) & Chr$(34) & "," & Left(montantacte, 10) & "," & Left(auto3, 3) & "," _
                                          & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                                          & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) _
                                          & "," & Chr$(34) & Left(usager, 4) & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," & Left(deviseur, 8) & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                                          & Left(observation, 8) & Chr$(34) & "," & Left(asupasser, 1) & "," _
                                          & Chr$(34) & Left(affectas, 1) & Chr$(34) & ",,""" & Left(d13, 1) & """")

                            End If
                        End If
                    Next
                End If
            Next
            ' The act lines are closed, and the payment lines are appended through a new handle on
            ' the same file number 1. d2 returns to zero because payment lines carry no
            ' difference.
            FileClose(1)
            d2 = "0.00"
            FileOpen(1, varag2035c, OpenMode.Append)
            ' With no payment recorded and no third-party share, a single zero "REG" line is still
            ' written to the patient account.
            If mreglement.ereglement.nbpai = 0 And qtepai2035 = 0 Then
                af = VB6.Format(0, "######0.00")
                Mid$(af, Len(af) - 2, 1) = "."
                d5 = af      'montant du paiement
                ' A zero amount is flagged "2" here, which differs from the currency rules used
                ' for the other lines.
                d13 = "2" ' changement zero non valorisé 2=deviseur
                d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
                d = "REG"
                ra = ""
                observation = ""
                n13 = ""
                d11 = "01"
                usager = ag_comptee2035
                auto3 = "100"
                deviseur = "1.0"
                d6 = "9"
                PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) & _
                    Left(d6, 1) & Chr$(34) & "," & Left(d5, 10) & "," & Left(auto3, 3) & "," _
                    & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                    & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) & "," & Chr$(34) & Left(usager, 4) _
                    & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," & Left(deviseur, 8) & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                    & Left(observation, 8) & Chr$(34) & "," & Chr$(34) & Left(asupasser, 1) & Chr$(34) & "," _
                    & Chr$(34) & Left(affectas, 1) & Chr$(34) & "," & Chr$(34) & Trim(n13) & Chr$(34) _
                    & "," & Chr$(34) & Left(d13, 1) & Chr$(34))
            Else
                ' One "REG" line is written per payment. Type 99 payments are left out, which
                ' keeps them consistent with the carry-over check above.
                For i = 1 To mreglement.ereglement.nbpai
                    If mreglement.ereglement.pai(i).typetp <> 99 Then    'pas traitement pour avance frais
                        af = VB6.Format(mreglement.ereglement.pai(i).montantpaye, "######0.00")
                        Mid$(af, Len(af) - 2, 1) = "."
                        d5 = af      'montant du paiement
                        ' Without manual references, any text typed in Text1 is placed before the
                        ' patient name in the label, and d3 keeps that value for all later lines.
                        If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                            If Trim(Formsoin.Text1.Text) <> "" Then
                                d3 = Trim(Formsoin.Text1.Text) & " / " & Formsoin.t(2).Text & " " & Trim(Formsoin.t(3).Text)
                            End If
                        End If
                        ' The currency flag comes from the payment itself: "E" gives "2", anything
                        ' else gives "1".
                        Select Case mreglement.ereglement.pai(i).monnaie
                            Case "E"
                                d13 = "2" '2.00
                            Case Else
                                d13 = "1" '1.00
                        End Select
                        d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
                        d = "REG"
                        'fin modif pour existant
                        If mreglement.ereglement.pai(i).typetp <> 0 Then  'type garanti correspond listbox
                            Select Case mreglement.ereglement.pai(i).typetp
                                Case 1
                                    d6 = "9"
                                    d11 = "90"
                                    usager = ag_comptee2035
                                    auto3 = "0"
                                    ra = "DIF"
                                Case 2
                                    d6 = "9"
                                    d11 = "90"
                                    usager = ag_tiers2035
                                    auto3 = "0"
                                    ' When the AMO code option is on, the payer code comes from
                                    ' codetpamo using the regime, caisse and centre boxes, instead
                                    ' of the fixed "CPAM". The complementary case uses codetpcomp
                                    ' in the same way.
                                    If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                                        ra = "CPAM"
                                    Else
                                        ra = codetpamo(Formsoin.regime.Text, Formsoin.caisse.Text, Formsoin.centre.Text)
                                    End If
                                Case 3
                                    d6 = "9"
                                    d11 = "90"
                                    usager = ag_mut2035
                                    auto3 = "0"
                                    If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                                        ra = "CPAM"
                                    Else
                                        ra = codetpcomp(facfse.ident.cc.modegestion, Formsoin.regime, Formsoin.caisse, Formsoin.centre)
                                    End If
                                Case 4
                                    d6 = "9"
                                    d11 = "90"
                                    usager = ag_tiers2035
                                    auto3 = "0"
                                    ra = "AMG"
                                Case 5
                                    d6 = "9"
                                    d11 = "90"
                                    usager = ag_tiers2035
                                    auto3 = "0"
                                    ra = "DIF"
                            End Select
                        Else
                            ' A patient payment clears the payer, observation and date fields
                            ' before the payment mode chooses the one-char code.
                            ra = ""
                            observation = ""
                            n13 = ""
                            If mreglement.ereglement.pai(i).modereg = 0 Then
                                d6 = "0" 'espece
                            Else
                                If mreglement.ereglement.pai(i).modereg = 3 Then
                                    d6 = "7" 'cb
                                Else
                                    d6 = "6" 'cheque
                                    ' The bank code and encashment date are written only for a
                                    ' cheque, and only when a bank is selected. A value that
                                    ' IsDate rejects leaves the date field empty.
                                    If Formsoin.Combobanque.Text <> "" Then
                                        observation = mreglement.ereglement.pai(i).codbanq
                                        If IsDate(mreglement.ereglement.pai(i).datenc) = True Then
                                            n13 = mreglement.ereglement.pai(i).datenc
                                        Else
                                            n13 = ""
                                        End If
                                    Else
                                        observation = ""
                                    End If
                                End If
                            End If
                            d11 = "01"
                            usager = ag_comptee2035
                            auto3 = "100"
                        End If
                        ' Payment lines always carry a multiplier of 1.0.
                        deviseur = "1.0"


                        asupasser = "T"
                        'Pas de modif pour existant 
                        PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) _
                                  & Left(d6, 1) & Chr$(34) & "," & Left(d5, 10) & "," & Left(auto3, 3) & "," _
                                  & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                                  & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) & "," & Chr$(34) & Left(usager, 4) & Chr$(34) & "," & _
                                  Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," & Left(deviseur, 8) & "," _
                                  & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                                  & Left(observation, 8) & Chr$(34) & "," & Left(asupasser, 1) & "," _
                                  & Chr$(34) & Left(affectas, 1) & Chr$(34) & "," & Chr$(34) _
                                  & Trim(n13) & Chr$(34) & "," & Chr$(34) & Left(d13, 1) & Chr$(34))
                    End If
                Next i
            End If
            FileClose(1)

            ' The AMO third-party amount gets its own "REG" line to the third-party account,
            ' separate from the payments above. Any nonzero amount counts here, unlike the counter
            ' test above, which needs a positive one.
            If Formsoin.tpamo.CheckState = CheckState.Checked And ssvfse.montantr1910 <> 0 Then
                af = VB6.Format(ssvfse.montantr1910, "######0.00")
                Mid$(af, Len(af) - 2, 1) = "."
                d5 = af      'montant du paiement
                d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
                d = "REG"
                d6 = "9"
                d11 = "90"
                usager = ag_tiers2035
                auto3 = "0"
                observation = ""
                If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                    ra = "CPAM"
                Else
                    ra = codetpamo(Formsoin.regime.Text, Formsoin.caisse.Text, Formsoin.centre.Text)
                End If
                ' Without manual references, d3 drops the Text1 prefix that the payment loop may
                ' have added. The condition still depends on Text1 being non-empty.
                If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                    If Trim(Formsoin.Text1.Text) <> "" Then
                        d3 = Formsoin.t(2).Text & " " & Trim(Formsoin.t(3).Text)
                    End If
                End If
                deviseur = "1.0"
                If devisetarif = 0 Then   'Monnaie
                    d13 = "1" '1.00
                Else
                    d13 = "2" '2.00
                End If
                ' The file was closed after the payment lines, so it is opened again for this
                ' single line and closed straight after.
                FileOpen(1, varag2035c, OpenMode.Append) 'Ouverture des fichier a enregistrer
                asupasser = "T"
                PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) _
                          & Left(d6, 1) & Chr$(34) & "," & Left(d5, 10) & "," & Left(auto3, 3) & "," _
                          & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                          & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) & "," _
                          & Chr$(34) & Left(usager, 4) & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," _
                          & Left(deviseur, 8) & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                          & Left(observation, 8) & Chr$(34) & "," & Left(asupasser, 1) & "," _
                          & Chr$(34) & Left(affectas, 1) & Chr$(34) & ",," & Chr$(34) & Left(d13, 1) & Chr$(34))
                FileClose(1)
            End If
            ' The complementary amount is written the same way, to the ag_mut2035 account. Its
            ' currency flag is the value left by the previous line.
            If Formsoin.tpcomp.CheckState = CheckState.Checked And ssvfse.montantc1910 <> 0 Then
                af = VB6.Format(ssvfse.montantc1910, "######0.00")
                Mid$(af, Len(af) - 2, 1) = "."
                d5 = af      'montant du paiement
                d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
                d = "REG"
                d6 = "9"
                d11 = "90"
                usager = ag_mut2035
                auto3 = "0"
                observation = ""
                If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                    ra = "CPAM"
                Else
                    ra = codetpcomp(facfse.ident.cc.modegestion, Formsoin.regime, Formsoin.caisse, Formsoin.centre)
                End If
                deviseur = "1.0"
                FileOpen(1, varag2035c, OpenMode.Append) 'Ouverture des fichier a enregistrer
                asupasser = "T"
                PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) _
                          & Left(d11, 2) & Chr$(34) & "," & Chr$(34) & Left(d6, 1) & Chr$(34) & "," _
                          & Left(d5, 10) & "," & Left(auto3, 3) & "," & Chr$(34) & Left(d3, 36) & Chr$(34) & "," _
                          & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) & Left(aliassoc, 1) _
                          & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) & "," _
                          & Chr$(34) & Left(usager, 4) & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) _
                          & "," & Left(deviseur, 8) _
                          & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) & Left(observation, 8) & Chr$(34) _
                          & "," & Left(asupasser, 1) & "," & Chr$(34) & Left(affectas, 1) & Chr$(34) _
                          & ",," & Chr$(34) & Left(d13, 1) & Chr$(34))
                FileClose(1)
            End If
        Else
            'Pas d'option
            'Requete presta 2035 = raz
            d9 = Trim(VB6.Format(Formsoin.datefds.Text, "dd/mm/yy"))
            ' The single-line path writes exactly one line. It is marked "F" where the grouped
            ' lines use "T".
            asupasser = ""
            ' With the entered-act option, the code is the first entered act without the
            ' ag_prf2035 suffix. Otherwise the same code rules as the grouped path are applied to
            ' the first linked prestation.
            If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                d = Trim(saisiefse(0).prestasaisie)
            Else
                Select Case ag_optccam2035
                    Case 0
                        If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                            d = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed
                        Else
                            d = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed + ag_prf2035
                        End If
                    Case 1
                        If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                            d = facfse.prest(saisiefse(0).prestfac(0)).regroupementCCAM + ag_prf2035
                        Else
                            d = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed + ag_prf2035
                        End If
                    Case 2
                        If facfse.prest(saisiefse(0).prestfac(0)).prestaCCAM Then
                            Dim requete As String
                            Dim rs As Recordset
                            requete = "select * from agccam where ccam='" & Replace(facfse.prest(saisiefse(e).prestfac(t)).presta_Renamed, "'", "''") & "'"
                            rs = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
                            If rs.EOF And rs.BOF Then
                                d = facfse.prest(saisiefse(0).prestfac(0)).regroupementCCAM + ag_prf2035
                            Else
                                d = videsinull(rs.Fields("codeag")) + ag_prf2035
                            End If
                            rs.Close()
                            rs = Nothing
                        Else
                            d = facfse.prest(saisiefse(0).prestfac(0)).presta_Renamed + ag_prf2035
                        End If
                End Select
            End If

            ' A third-party line is written when the payer choice is not the patient, or when a
            ' positive AMO or complementary share exists. Otherwise the line describes the
            ' patient's own payment.
            If Formsoin.Combotiers.Text <> "Paiement patient" Or (Formsoin.tpamo.CheckState = CheckState.Checked And ssvfse.montantr1910 > 0) Or _
                (Formsoin.tpcomp.CheckState = CheckState.Checked And ssvfse.montantc1910 > 0) Then

                ' DIF and GRAP apply only when no positive AMO or complementary share follows,
                ' because those cases overwrite ra below.
                If Trim(Formsoin.Combotiers.Text) = "Paiement différé" Then
                    ra = "DIF"
                Else
                    'cas paiement avance
                End If
                If Formsoin.Combotiers.Text = "Paiement patient suivant" Then
                    ra = "GRAP"
                End If
                d6 = "9"
                d11 = "90"
                usager = ag_tiers2035
                auto3 = "0"
                ' AMO takes priority: the amount becomes the AMO share, and the complementary
                ' share is used only when there is no positive AMO amount. If neither applies, d5
                ' keeps the last payment amount computed earlier.
                If Formsoin.tpamo.CheckState = CheckState.Checked And ssvfse.montantr1910 > 0 Then
                    If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                        ra = "CPAM"
                    Else
                        ra = codetpamo(Formsoin.regime.Text, Formsoin.caisse.Text, Formsoin.centre.Text)
                    End If
                    auto3 = "0"
                    af = VB6.Format(ssvfse.montantr1910, "######0.00")
                    Mid$(af, Len(af) - 2, 1) = "."
                    d5 = af      'montant du paiement
                Else
                    If Formsoin.tpcomp.CheckState = CheckState.Checked And ssvfse.montantc1910 > 0 Then
                        If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                            ra = "CPAM"
                        Else
                            ra = codetpcomp(facfse.ident.cc.modegestion, Formsoin.regime, Formsoin.caisse, Formsoin.centre)
                        End If
                        auto3 = "0"
                        af = VB6.Format(ssvfse.montantc1910, "######0.00")
                        Mid$(af, Len(af) - 2, 1) = "."
                        d5 = af      'montant du paiement
                    End If
                End If
            Else
                'Cas patient direct
                Select Case mreglement.ereglement.pai(1).modereg
                    Case 0
                        d6 = "0" 'espece
                    Case 3
                        d6 = "7" 'cb
                    Case Else
                        d6 = "6" 'cheque
                        i = 1
                        observation = mreglement.ereglement.pai(i).codbanq
                        If IsDate(mreglement.ereglement.pai(i).datenc) = True Then
                            n13 = mreglement.ereglement.pai(i).datenc
                        Else
                            n13 = ""
                        End If
                End Select
                ' Mode codes come from the first payment only. A zero first payment or an empty
                ' payment list overrides them with "9", and an empty list also sets the amount to
                ' zero.
                If mreglement.ereglement.pai(1).montantpaye = 0 Then
                    d6 = "9" 'montant zero
                End If
                If mreglement.ereglement.nbpai = 0 Then
                    d6 = "9" 'montant zero ou non entré
                    af = VB6.Format(0, "######0.00")
                    Mid$(af, Len(af) - 2, 1) = "."
                    d5 = af      'montant du paiement
                End If
                d11 = "01"
                usager = ag_comptee2035
                auto3 = "100"
            End If

            ' On this path e and t are never assigned, so they are still 0. The multiplier and the
            ' difference below therefore come from the first link of the first entered act.
            If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                deviseur = "1.0"
            Else
                deviseur = VB6.Format(facfse.prest(saisiefse(e).prestfac(t)).quantite * _
                        arrondi1(facfse.prest(saisiefse(e).prestfac(t)).coefficient / facfse.prest(saisiefse(e).prestfac(t)).diviseur), "#####0.0")
                Mid$(deviseur, Len(deviseur) - 1, 1) = "."
            End If


            Dim ecart As Double
            ' The difference is filled only when that option is on and the first prestation's paid
            ' amount is nonzero. Otherwise it is "0.00".
            If GetPrivateProfileint("options", "agaut", 0, tcecini) = 1 And facfse.prest(saisiefse(e).prestfac(t)).montantpaye <> 0 Then
                'cas 1 et operations egales
                If reglement_egal(mreglement.ereglement.pai(1).monnaie, posteuro) Then
                    ' When reglement_egal accepts the payment currency against posteuro, the
                    ' difference is written without conversion.
                    d2 = VB6.Format(CDbl(facfse.prest(saisiefse(e).prestfac(t)).montantpaye - CDbl(facfse.prest(saisiefse(e).prestfac(t)).baseremb)), "######0.00")
                Else
                    'cas 2 - conversion 6.55957 uniq
                    If mreglement.ereglement.pai(1).monnaie = "E" Then
                        ' Otherwise the difference is converted with franceuro or eurofranc,
                        ' chosen by whether the first payment is in "E".
                        ecart = facfse.prest(saisiefse(e).prestfac(t)).montantpaye - facfse.prest(saisiefse(e).prestfac(t)).baseremb
                        d2 = VB6.Format(franceuro(ecart), "######0.00")
                    Else
                        ecart = facfse.prest(saisiefse(e).prestfac(t)).montantpaye - facfse.prest(saisiefse(e).prestfac(t)).baseremb
                        d2 = VB6.Format(eurofranc(ecart), "######0.00")
                    End If
                End If
            Else
                d2 = "0.00"
            End If
            Mid$(d2, Len(d2) - 2, 1) = "."

            ' Unlike the grouped path, the file is opened here in shared mode.
            FileOpen(1, varag2035c, OpenMode.Append, , OpenShare.Shared) 'Ouverture des fichier a enregistrer

            'qt: test montant en monnaie du paiement ou  de garantie

            If ra <> "" Then
                ' A line with a payer code takes its currency flag from the tariff setting. A
                ' direct patient line takes it from the first payment's currency.
                If devisetarif = 0 Then   'Monnaie
                    d13 = "1" '1.00
                Else
                    d13 = "2" '2.00
                End If
            Else
                Select Case mreglement.ereglement.pai(1).monnaie
                    Case "E"
                        d13 = "2" '2.00
                    Case Else
                        d13 = "1" '1.00
                End Select
            End If

            asupasser = "F"
            ' Without manual references, any text in Text1 is placed before the name in the label,
            ' as on the grouped path.
            If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 0 Then
                If Trim(Formsoin.Text1.Text) <> "" Then
                    d3 = Trim(Formsoin.Text1.Text) & " / " & Formsoin.t(2).Text & " " & Trim(Formsoin.t(3).Text)
                End If

            End If
            ' Same field order as the grouped payment lines, including the encashment date field
            ' n13.
            PrintLine(1, Chr$(34) & Left(d9, 8) & Chr$(34) & "," & Chr$(34) & Left(d11, 2) & Chr$(34) & "," & Chr$(34) _
                      & Left(d6, 1) & Chr$(34) & "," & Left(d5, 10) & "," & Left(auto3, 3) & "," _
                      & Chr$(34) & Left(d3, 36) & Chr$(34) & "," & Chr$(34) & Left(d10, 8) & Chr$(34) & "," & Chr$(34) _
                      & Left(aliassoc, 1) & Chr$(34) & "," & Chr$(34) & Left(d, 8) & Chr$(34) & "," & Left(d2, 10) _
                      & "," & Chr$(34) & Left(usager, 4) & Chr$(34) & "," & Chr$(34) & Left(Trim(ra), 8) & Chr$(34) & "," _
                      & Left(deviseur, 8) & "," & Chr$(34) & Left(affecta, 1) & Chr$(34) & "," & Chr$(34) _
                      & Left(observation, 8) & Chr$(34) & "," & Left(asupasser, 1) & "," _
                      & Chr$(34) & Left(affectas, 1) & Chr$(34) _
                      & "," & Chr$(34) & Trim(n13) & Chr$(34) & "," & Chr$(34) & Left(d13, 1) & Chr$(34))
            FileClose(1)

        End If
        ' Reaching this point means every line for the chosen path was written.
        savag2035 = True
        Exit Function
iti:
        ' Error 3051 gets its own message, the open-session warning shown below; any other error
        ' number gets the generic message.
        Select Case Err.Number
            Case 3051
                MsgBox("Une session d'AG2035 est ouverte !" & Chr(13) + Chr(10) & "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attention")
                ' Resume Blanc clears the error state and continues at the cleanup label.
                Resume Blanc
        End Select
        MsgBox("Lien Ag2035 Erreur n° " & Err.Number & ". impossible enregistrement!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Annulé")
        Resume Blanc

Blanc:

        ' Closing file number 1 releases whichever open was in progress when the error occurred,
        ' before the function returns 0.
        FileClose(1)
        savag2035 = 0
    End Function


End Module
