' Produces diagnostic text exports of tariff data through file number 1 opened in binary mode, and
' also copies act definitions from one specialty to another. testSituations and testActes each
' delete and reopen their target file and reset the shared byte counter deplafichier to zero. They
' then pass each text line to enregligne, which writes it after that counter. mefligne formats one
' tab-separated line for a prestation. testSituations sets the global regime, ALD flag and
' situation code in nested loops and calls calculbasetauxremb before each line. recopieTarifs
' works only on the saisie_actesE table through DAO recordsets and never touches the file.
Imports DAO
Imports Microsoft.VisualBasic.Compatibility
Public Module mtesttarifs
    ''' <summary>
    ''' Set to True at the start of testSituations and back to False after its file is closed.
    ''' </summary>
    Public testtarifs As Boolean
    ''' <summary>
    ''' Byte position of the last write in file number 1; enregligne increments it before every
    ''' write, so resetting it to 0 makes the next write land at position 1.
    ''' </summary>
    Public deplafichier As Integer
    ''' <summary>
    ''' One-digit text form of the loop counter tdtt in testSituations, refreshed before each
    ''' situation sweep for that value.
    ''' </summary>
    Public testald As New VB6.FixedLengthString(1)
    ''' <summary>
    ''' Situation code as four digits (situ 105 becomes "0105", 9000 stays "9000"), refreshed for
    ''' each situation tested.
    ''' </summary>
    Public testsitu As New VB6.FixedLengthString(4)


    ''' <summary>
    ''' Writes Texte one character per position into file number 1, then appends CR and LF, so a
    ''' 3-character text advances deplafichier by 5. The caller must already have opened file 1 in
    ''' binary mode and set deplafichier.
    ''' </summary>
    Public Sub enregligne(Texte As String)
        Dim i As Integer
        Dim Tb As New VB6.FixedLengthString(1)
        ' Each character goes to its own explicit position rather than being appended, so output
        ' order depends entirely on deplafichier staying in step across calls.
        For i = 1 To Len(Texte)
            deplafichier = deplafichier + 1
            Tb.Value = Mid(Texte, i, 1)
            FilePut(1, Tb.Value, deplafichier, False)
        Next
        ' The line terminator is always added here, even when the caller's text already ends in CR
        ' LF as in testActes, which then produces an empty line after the text.
        deplafichier = deplafichier + 1
            Tb.Value = vbCr
            FilePut(1, Tb.Value, deplafichier, False)
        deplafichier = deplafichier + 1
            Tb.Value = vbLf
            FilePut(1, Tb.Value, deplafichier, False)
    End Sub
    ''' <summary>
    ''' Rebuilds Texte from scratch through ByRef for the prestation at slot indtesttt of
    ''' saisiefse(0).prestfac, which holds the index into facfse.prest. Each of the 13 values is
    ''' followed by a tab, including the last.
    ''' </summary>
    Public Sub mefligne(ByRef Texte As String, indtesttt As Short)
        ' Reads situcps at the current index situec, so that record must exist before this is
        ' called.
        Texte = situcps(situec).Fields(13) + vbTab
        Texte = Texte + VITALE.assure.Fields(VITALE_CODE_REGIME) + vbTab
        Texte = Texte + facfse.prest(saisiefse(0).prestfac(indtesttt)).presta_Renamed + vbTab
        ' The quantity is padded to two digits, so 3 becomes "03". The amounts below use
        ' "#####0.00", so 12.5 becomes "12.50" with at least one integer digit.
        Texte = Texte + VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).quantite, "00") + vbTab
        Texte = Texte + VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).montantpaye, "#####0.00") + vbTab
        Texte = Texte + facfse.prest(saisiefse(0).prestfac(indtesttt)).qualifdep + vbTab
        Texte = Texte + VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).prixunitaire, "#####0.00") + vbTab
        Texte = Texte + VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).baseremb, "#####0.00") + vbTab
        Texte = Texte + saisiefse(0).ald + vbTab
        ' Passes date_de_reference_AMO as both date arguments and writes the result next to the
        ' ALD flag that was just set by the caller.
        Texte = Texte + interface_entree_vitale.voirald(benec, date_de_reference_AMO, date_de_reference_AMO) + vbTab
        Texte = Texte + getCodeSituationActuelle() + vbTab
        Texte = Texte + CStr(facfse.prest(saisiefse(0).prestfac(indtesttt)).codjustif) + vbTab
        Texte = Texte + VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).tauxremb, "##0.00") + vbTab

    End Sub

    ''' <summary>
    ''' For each regime from regimeDebut to regimeFin, each tdtt value from 0 to 6 and each
    ''' situation code defined for that regime, recomputes reimbursement for every entered
    ''' prestation. It writes one line per nonempty prestation code to nomfichierexporttt.
    ''' </summary>
    Public Sub testSituations(nomfichierexporttt As String, regimeDebut As String, regimeFin As String)
        Dim regime, tdtt, tactt As Short
        Dim situ As Short
        testtarifs = True
        ' Val turns non-numeric text into 0, so an empty or alphabetic start regime is rejected
        ' here. The end regime must lie between the start and 99 inclusive.
        If Val(regimeDebut) < 1 Then
            MsgBox("Régime de début invalide")
            Exit Sub
        End If
        If Val(regimeFin) < Val(regimeDebut) Or Val(regimeFin) > 99 Then
            MsgBox("Régime de fin invalide")
            Exit Sub
        End If
        ' benec and the entered prestation line are required because mefligne and
        ' calculbasetauxremb read the beneficiary and prestation state.
        If benec = 0 Then
            MsgBox("Le test doit etre fait en mode securise en mode vitale")
            Exit Sub
        End If
        If saisiefse(0).prestasaisie = "" Then
            MsgBox("Le test doit etre fait avec une ligne de prestation")
            Exit Sub
        End If

        ' Deletes any existing file so output from a previous longer run cannot remain past the
        ' new end of data.
        If Dir(nomfichierexporttt) <> "" Then Kill(nomfichierexporttt)
        FileOpen(1, nomfichierexporttt, OpenMode.Binary)
        deplafichier = 0
        Dim textelignettt As String = ""
        ' Val returns a Double that is narrowed into the Short loop variable; the range check
        ' above keeps it within 1 to 99.
        For regime = Val(regimeDebut) To Val(regimeFin)

            ' Overwrites the regime code in the insured record with two digits (regime 7 becomes
            ' "07"), so each later calculbasetauxremb and mefligne call sees the regime under
            ' test.
            VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(regime, "00")
            ' Every regime is swept seven times, once for each tdtt value. Only values 1, 2 and 3
            ' also produce the ALD "O" lines.
            For tdtt = 0 To 6
                testald.Value = VB6.Format(tdtt, "0")

                ' Each case lists its own situation code range. Regimes 8 and 10 to 98 have no
                ' situations here and write nothing.
                Select Case regime
                    Case 1
                        For situ = 100 To 110
                            ' DoEvents runs once per situation code so the user interface keeps
                            ' processing messages during the long sweep.
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")
                            ' Walks the prestation slots and stops at the first slot holding 0.
                            ' Slot 0 being 0 means no lines are written for that situation.
                            For tactt = 0 To 201
                                ' The ALD flag is set before calculbasetauxremb so the computed
                                ' base and rate reflect it. The same slot is then recomputed with
                                ' "O" when tdtt is 1 to 3.
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If


                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next

                    ' Unlike the other cases, this one checks for an empty slot before
                    ' recomputing, so a 0 in the slot skips the calculbasetauxremb call.
                    Case 2
                        For situ = 200 To 227
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()

                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next
                    Case 3
                        For situ = 300 To 303
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next
                    Case 4
                        For situ = 400 To 415
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next
                    Case 5
                        For situ = 500 To 553
                            Application.DoEvents()

                            ' Codes 511 to 549 inclusive are skipped, so regime 5 only tests 500
                            ' to 510 and 550 to 553.
                            If situ < 511 Or situ > 549 Then
                                testsitu.Value = VB6.Format(situ, "0000")
                                For tactt = 0 To 201
                                    saisiefse(0).ald = "N"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If

                                    If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                        saisiefse(0).ald = "O"
                                        calculbasetauxremb()
                                        If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                        If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                            mefligne(textelignettt, tactt)
                                            enregligne(textelignettt)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Case 6
                            For situ = 600 To 610
                                Application.DoEvents()
                                testsitu.Value = VB6.Format(situ, "0000")
                                For tactt = 0 To 201
                                    saisiefse(0).ald = "N"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If

                                    If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                        saisiefse(0).ald = "O"
                                        calculbasetauxremb()
                                        If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                        If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                            mefligne(textelignettt, tactt)
                                            enregligne(textelignettt)
                                        End If
                                    End If
                            Next
                        Next
                    Case 7
                        For situ = 700 To 721
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    ' Regimes 7 and 99 write a second "N" line before the "O" line
                                    ' when tdtt is 1 to 3, giving three lines per prestation
                                    ' instead of two.
                                    saisiefse(0).ald = "N"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next
                    Case 9
                        For situ = 900 To 904
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                    Next
                    Case 99
                        ' Regime 99 uses four-digit codes from 9000 to 9024, which already fill
                        ' the "0000" format.
                        For situ = 9000 To 9024
                            Application.DoEvents()
                            testsitu.Value = VB6.Format(situ, "0000")

                            For tactt = 0 To 201
                                saisiefse(0).ald = "N"
                                calculbasetauxremb()
                                If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                    mefligne(textelignettt, tactt)
                                    enregligne(textelignettt)
                                End If

                                If tdtt = 1 Or tdtt = 2 Or tdtt = 3 Then
                                    saisiefse(0).ald = "N"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If

                                    saisiefse(0).ald = "O"
                                    calculbasetauxremb()
                                    If saisiefse(0).prestfac(tactt) = 0 Then Exit For
                                    If facfse.prest(saisiefse(0).prestfac(tactt)).presta_Renamed <> "" Then
                                        mefligne(textelignettt, tactt)
                                        enregligne(textelignettt)
                                    End If
                                End If
                            Next
                        Next
                    Case 8
                End Select
            Next
        Next

        ' The flag is cleared only on this path after the file is closed. The early Exit Sub
        ' returns above leave it True.
        FileClose(1)
        testtarifs = False
    End Sub
    ''' <summary>
    ''' Writes a listing of every code in prestations to a fixed path. Each code is followed by its
    ''' saisie_actesE prices for specialties 1 to 99, then by the matching prixprestE rows one per
    ''' line.
    ''' </summary>
    Public Sub testActes()
        Dim var As Object
        Dim i As Short
        Dim tmpdb1 As Recordset
        Dim tmpdb As Recordset
        Dim tmpdb2 As Recordset
        Dim sql As String
        Dim textelignettt As String
        var = "c:\testt.txt"

        If Dir(var) <> "" Then Kill(var)
        ' Uses file number 1 and deplafichier like testSituations, so the two must not run at the
        ' same time.
        FileOpen(1, var, OpenMode.Binary)
        deplafichier = 0

        sql = "select * from prestations"
        tmpdb1 = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Do While Not tmpdb1.EOF
            ' The line starts with the prestation code and two spaces. Each matching specialty
            ' then adds text such as "01 000023.00  " for specialty 1 at price 23.
            textelignettt = tmpdb1.Fields("code").Value + "  "
            For i = 1 To 99
                ' Str puts a leading space before a positive number, and Trim removes it so the
                ' specialty compares as "1". Quotes in the code are doubled to keep the SQL
                ' literal intact.
                sql = "select * from saisie_actesE where specialite='" & Trim(Str(i)) & "' and acte_saisi='" & Replace(tmpdb1.Fields("code").Value & "", "'", "''") & "'"

                tmpdb = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                Do While Not tmpdb.EOF
                    textelignettt = textelignettt + VB6.Format(tmpdb.Fields("specialite").Value, "00") + " " + VB6.Format(tmpdb.Fields("prix_acte").Value, "000000.00") + "  "
                    tmpdb.MoveNext()
                Loop
            Next

            ' Adds CR LF on top of the one enregligne writes, so each code's price line is
            ' followed by an empty line.
            textelignettt = textelignettt + Chr(13) + Chr(10)
            enregligne(textelignettt)
            ' Only the first prixprestE row of a code starts with the code. The buffer is cleared
            ' after each row is written.
            textelignettt = tmpdb1.Fields("code").Value + "  "
            For i = 1 To 99
                ' Here the specialty is compared as a number, while saisie_actesE above compares
                ' it as text. Only rows whose validity starts or ends on or after the literal date
                ' are kept.
                sql = "select * from prixprestE where specia=" & Trim(Str(i)) & " and prestation='" & Replace(tmpdb1.Fields("code").Value & "", "'", "''") & "' and (debutvalid>=#01/01/2006# or finvalid>=#01/01/2006#)"
                tmpdb2 = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                Do While Not tmpdb2.EOF
                    ' Each row gives start date, specialty, prestation, tariff zone, price,
                    ' convention, and the night and Sunday/holiday surcharges, in fixed-width
                    ' formats.
                    textelignettt = textelignettt + VB6.Format(tmpdb2.Fields("debutvalid").Value, "dd/mm/yyyy") + " " + VB6.Format(tmpdb2.Fields("specia").Value, "00") & " " + tmpdb2.Fields("Prestation").Value + " " + VB6.Format(tmpdb2.Fields("zonetarif").Value, "00") + "  " + VB6.Format(tmpdb2.Fields("prixconv").Value, "00000.00") + " " + VB6.Format(tmpdb2.Fields("convention").Value, "0") + " " + VB6.Format(tmpdb2.Fields("majornuit").Value, "00.00") + " " + VB6.Format(tmpdb2.Fields("majordjf").Value, "00.00")
                    enregligne(textelignettt)
                    textelignettt = ""
                    tmpdb2.MoveNext()
                Loop
            Next
            textelignettt = textelignettt + Chr(13) + Chr(10)
            tmpdb1.MoveNext()
        Loop
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Copies every saisie_actesE row of specialiteDebut into specialiteFin when that act code is
    ''' missing there. Acts that already exist in the target are left unchanged.
    ''' </summary>
    Public Sub recopieTarifs(specialiteDebut As String, specialiteFin As String)
        Dim dbss As Recordset
        Dim dbss1 As Recordset
        Dim fldtt As Object
        ' Read with a snapshot in act-code order. An empty result is reported to the user and
        ' nothing is copied.
        dbss = bdd.OpenRecordset("select * from saisie_actesE where specialite='" & Replace(specialiteDebut, "'", "''") & "' order by acte_saisi", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If dbss.EOF And dbss.BOF Then
            MsgBox("Verifiez la spécialité de départ ... aucun acte trouvé")
            dbss.Close()
            Exit Sub
        End If
        Do While Not dbss.EOF
            ' Opened as a dynaset because a new row may be added to it. A missing act code is
            ' treated as an empty string through the & "" concatenation.
            dbss1 = bdd.OpenRecordset("select * from saisie_actesE where specialite='" & Replace(specialiteFin, "'", "''") & "' and acte_saisi='" & Replace(dbss.Fields("acte_saisi").Value & "", "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' A row is added only when the target has no row for this act, so running the copy
            ' twice never duplicates or overwrites entries.
            If dbss1.EOF And dbss1.BOF Then
                dbss1.AddNew()
                ' Copies every column by name, which works because source and target are the same
                ' table.
                For Each fldtt In dbss.Fields
                    dbss1.Fields(fldtt.Name).Value = dbss.Fields(fldtt.Name).Value
                Next
                ' Replaces the copied source specialty so the new row belongs to the target
                ' specialty.
                dbss1.Fields("specialite").Value = specialiteFin
                dbss1.Update()
            End If
            dbss1.Close()
            dbss.MoveNext()
        Loop
        dbss.Close()
    End Sub

End Module
