' Copies a template file to a new file one character at a time, replacing each %CODE placeholder
' with a value read from shared module state: the patient recordset, card data in VITALE, the
' current invoice in facfse and saisiefse, the totals, and controls on the Formsoin form. Output
' is built one line at a time in lenord and written with PrintLine at each line feed. A code is
' read up to the first delimiter character, and that delimiter is put back after the replacement.
' An ACTESFACTURE code ending in two digits goes to editionactesfacture instead, and the template
' text that follows it is skipped up to a given number of \cell words. Option Compare Text makes
' the string comparisons in this file case-insensitive, Select Case labels included.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module gmanuelle


    ''' <summary>
    ''' namefichier is read and namefichierd is created or truncated by the Output open, both on
    ''' fixed file numbers 1 and 2. Any run-time error in the method, including errors raised inside
    ''' the helper calls, jumps to err_open. The lines already written stay in the output file.
    ''' </summary>
    Public Sub replace_rtf(ByRef namefichier As String, ByRef namefichierd As String, ByRef nametitre As String)
        ' Holds each character consumed while skipping cells after an ACTESFACTURE code. These
        ' characters are discarded and never reach lenord.
        Dim caract As Object
        Dim carrentcode As String
        ' Text of the current output line, flushed by PrintLine at each line feed and once more at
        ' the end.
        Dim lenord As String = ""
        ' Starts empty and is read only by the NATUREASSURANCE case.
        Dim lasrcerem As String = ""
        ' The delimiter that ended the current code. It is appended back after the replacement so
        ' the surrounding punctuation or RTF markup survives.
        Dim carretoileavant As String
        Dim conut As Short
        Dim caractere As Object
        ' Number of \cell words still to skip after an ACTESFACTURE code. The skip only starts
        ' when this is above 0 after editionactesfacture returns.
        Dim nbcell As Short
        ' Gathers skipped characters until, trimmed, they read "\cell" or "cell". It is cleared
        ' only on such a match and is not reset between codes.
        Dim strexport As String
        ' The wait cursor is put back to the default on both the normal exit and the error exit.
        Cursor.Current = Cursors.WaitCursor
        On Error GoTo err_open
        FileOpen(1, namefichier, OpenMode.Input, , , 255)
        FileOpen(2, namefichierd, OpenMode.Output) ' Open file.
        strexport = ""
        ' Reading past the end of file 1 inside one of the inner loops raises an error, which is
        ' handled by err_open.
        Do While Not EOF(1)
            caractere = InputString(1, 1)
            ' A carriage return is dropped, so a CR LF pair gives exactly one PrintLine, and a
            ' lone CR vanishes from the output.
            If caractere = vbCr Then
            ElseIf caractere = vbLf Then
                PrintLine(2, lenord)
                lenord = ""
            Else
                ' Only a % starts a code. Every other character is copied into lenord unchanged.
                If caractere = "%" Then
                    carrentcode = ""
                    ' The loop body always runs at least once because caractere is "%" on entry.
                    ' The delimiter is consumed and ends up as the last character of carrentcode.
                    ' % itself is not a delimiter, so "%NOM%PRENOM " is read as the single code
                    ' "NOM%PRENOM".
                    Do While caractere <> " " And caractere <> "," And caractere <> "." And caractere <> "/" And caractere <> vbLf And caractere <> vbCr And caractere <> ")" And caractere <> "{" And caractere <> "}" And caractere <> "\"
                        caractere = InputString(1, 1)
                        carrentcode = carrentcode & caractere
                    Loop

                    ' carrentcode holds at least one character here, so Left with Len - 1 is never
                    ' given a negative length. For "% " the code becomes "" with delimiter " ",
                    ' falls to Case Else, and "% " is written back.
                    carretoileavant = Right(carrentcode, 1)
                    carrentcode = UCase(Trim(Left(carrentcode, Len(carrentcode) - 1)))
                    ' "%ACTESFACTURE03 " gives the 14-character code ACTESFACTURE03, so Val("03")
                    ' = 3 is passed as the first argument.
                    If Len(carrentcode) = 14 And Left(carrentcode, 12) = "ACTESFACTURE" Then
                        editionactesfacture(Val(Right(carrentcode, 2)), carrentcode, nbcell)
                        ' This tests carrentcode as it stands after the call. In this branch
                        ' carrentcode is not appended to the output; only the delimiter still held
                        ' in caractere is added at the end.
                        If carrentcode <> "" Then
                            ' The EOF test is made only once, before the loop. Running out of
                            ' input during the skip raises an error.
                            If Not EOF(1) And nbcell > 0 Then
                                ' Consumes template characters until a brace or until nbcell
                                ' reaches 0. Because of Option Compare Text, "\CELL" counts as
                                ' well.
                                While True
                                    caract = InputString(1, 1)
                                    If caract = "}" Or caract = "{" Then
                                        Exit While
                                    Else
                                        strexport = strexport & caract
                                        If Trim(strexport) = "\cell" Or Trim(strexport) = "cell" Then
                                            nbcell = nbcell - 1
                                            strexport = ""
                                        End If
                                        If nbcell = 0 Then
                                            Exit While
                                        End If
                                    End If
                                End While
                                ' After the skip, unless the last character was a quote or a
                                ' closing brace, one more character is consumed. If that character
                                ' is a space, a second one is consumed too. Both are dropped
                                ' whatever they are.
                                If caract <> "'" And caract <> "}" Then
                                    caract = InputString(1, 1)
                                    If caract = " " Then
                                        caract = InputString(1, 1)
                                        If caract = "\" Then
                                        Else
                                            caract = caract
                                        End If
                                    End If
                                End If
                            End If

                        End If

                    Else
                        ' A case that assigns nothing leaves carrentcode holding the code without
                        ' its "%". The patient fields are cleared first, so when benec is 0 or the
                        ' patient recordset is at BOF or EOF, "%VILLE," prints ",".
                        Select Case carrentcode

                            ' bloc1cps and situcps(situec) are read without any check on benec,
                            ' unlike the patient cases below.
                            Case "NOMPS"
                                carrentcode = bloc1cps.Fields(5)
                            Case "PRENOMPS"
                                carrentcode = bloc1cps.Fields(6)
                            Case "ADRESSEPS"
                                carrentcode = ""
                            Case "IDPS"
                                ' Splits Fields(8) into groups of 2, 1 and 6 characters, followed
                                ' by fields 1 and 12 and fields 14 and 15 padded to two digits.
                                ' For example, "123456789" becomes "12 3 456789" before the
                                ' remaining fields.
                                carrentcode = Mid(situcps(situec).Fields(8), 1, 2) & " " & Mid(situcps(situec).Fields(8), 3, 1) & " " & Mid(situcps(situec).Fields(8), 4, 5) & Mid(situcps(situec).Fields(8), 9, 1) & " " & situcps(situec).Fields(1) & " " & situcps(situec).Fields(12) & " " & VB6.Format(situcps(situec).Fields(14), "00") & "  " & VB6.Format(situcps(situec).Fields(15), "00")
                            Case "PRESCRIPTEUR"
                                carrentcode = Formsoin._combosaiprescripteur_1.Text
                            Case "NUMPRESCRIPTEUR"
                                carrentcode = Formsoin._saiprescripteur_2.Text
                            Case "DATE"
                                ' #12:00:00 AM# is the default Date value. While datfse is unset,
                                ' today is printed with a two-digit year; once it is set, datfse
                                ' is printed with a four-digit year.
                                If sto_fse.datfse = #12:00:00 AM# Then
                                    carrentcode = VB6.Format(Now, "dd/mm/yy")
                                Else
                                    carrentcode = VB6.Format(sto_fse.datfse, "dd/mm/yyyy")
                                End If
                            Case "DATJOUR"
                                carrentcode = VB6.Format(Now, "dd mmm yyyy")
                            ' This and the following recordset cases print an empty value unless
                            ' benec is above 0 and dyna_patient is on a current row. videsinull is
                            ' applied to the field that is read.
                            Case "ADRESSEASSU"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("adresseassu"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "CPASSU"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("cpassu"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "VILLEASSU"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("villeassu"))
                                    Else

                                    End If
                                Else

                                End If

                            Case "CP", "CPPATIENT"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("cp"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "VILLE", "VILLEPATIENT"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("ville"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "ADRESSE", "ADRESSEPATIENT"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("adresse"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "LIBELLECV"
                                carrentcode = ""
                                If benec > 0 Then
                                    If Not accesbd32.dyna_patient.EOF And Not accesbd32.dyna_patient.BOF Then
                                        carrentcode = videsinull(accesbd32.dyna_patient.Fields("libellecartevitale"))
                                    Else

                                    End If
                                Else

                                End If
                            Case "RGEM"
                                ' Fields(VITALE_RANG_GEMELLAIRE) is formatted as a single digit.
                                carrentcode = VB6.Format(VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE), "0")
                            ' The card cases from here down stay empty when benec is 0. The assure
                            ' fields are read with no recordset position check.
                            Case "NOIMMAT", "NUMSECU"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
                                Else

                                End If
                            Case "CLEIMMAT", "CLESECU"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
                                Else

                                End If
                            Case "REGIME"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = VITALE.assure.Fields(VITALE_CODE_REGIME)
                                Else

                                End If
                            Case "CAISSE"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                                Else

                                End If
                            Case "CENTRE"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
                                Else

                                End If

                            Case "NOM", "NOMPATIENT"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = Trim(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))
                                Else

                                End If
                            Case "TITRE"
                                carrentcode = ""
                            Case "PRENOM", "PRENOMPATIENT"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = Trim(VITALE.benef(benec).Fields(VITALE_PRENOM))
                                Else

                                End If

                            ' Reads the birth date as year, month and day packed together. For
                            ' example, "19850312" becomes "12/03/1985". DATE_DE_NAISSANCE produces
                            ' the same output.
                            Case "DATNAIS"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)
                                Else

                                End If
                            Case "DATE_DE_NAISSANCE"
                                carrentcode = ""
                                If benec > 0 Then
                                    carrentcode = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)
                                Else

                                End If
                            ' The four SOINS codes print a fixed sentence when their check box is
                            ' ticked and nothing otherwise.
                            Case "SOINSACCIDENT1"
                                If Formsoin.Check1(0).CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "Soins en rapport avec un accident"
                                Else
                                    carrentcode = ""
                                End If

                            Case "SOINSALD"
                                If Formsoin.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "Soins en rapport avec l'ALD du patient"
                                Else
                                    carrentcode = ""
                                End If

                            Case "SOINSPREVENTION"
                                If Formsoin.checkPrevention.CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "Soins en rapport avec un acte de prévention"
                                Else
                                    carrentcode = ""
                                End If

                            Case "SOINSNOUVEAUNE"
                                If Formsoin.Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "Soins destiné à un nouveau-né"
                                Else
                                    carrentcode = ""
                                End If

                            ' The accident date is printed when either Check1(0) or Check1(1) is
                            ' ticked. SOINSACCIDENT2 below looks only at Check1(0).
                            Case "DATEACCIDENT"
                                If Formsoin.Check1(0).CheckState = System.Windows.Forms.CheckState.Checked Or Formsoin.Check1(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "Du : " & Formsoin.dateacc.Text
                                Else
                                    carrentcode = ""
                                End If

                            Case "SOINSACCIDENT2"
                                If Formsoin.Check1(0).CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = "OUI"
                                Else
                                    carrentcode = "NON"
                                End If

                            ' When mater is ticked, the output is lasrcerem, which stays "" in
                            ' this method. Otherwise Check1(1) chooses between the two fixed
                            ' labels.
                            Case "NATUREASSURANCE"
                                If Formsoin.mater.CheckState = System.Windows.Forms.CheckState.Checked Then
                                    carrentcode = lasrcerem
                                Else
                                    If Formsoin.Check1(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                                        carrentcode = "Accident du Travail"
                                    Else
                                        carrentcode = "Maladie"
                                    End If
                                End If


                            Case "CODECOUVERTURE"
                                ' Joins the trimmed ALD text and the trimmed situation text with
                                ' no separator. date_de_reference_AMO is passed as both dates of
                                ' each call.
                                carrentcode = Trim(voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO))
                                carrentcode = carrentcode & Trim(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO))

                            Case "NOMASSURE", "NOMASSU"
                                ' These two cases index donnpatient.patient by indpat, not by
                                ' benec.
                                carrentcode = donnpatient.patient(indpat).nomass
                            Case "PRENOMASSURE", "PRENOMASSU"
                                carrentcode = donnpatient.patient(indpat).prenomass

                            Case "CONTRATMUTUELLE"
                                carrentcode = Formsoin.idmut.Text
                            Case "AMCCONTRAT"
                                carrentcode = facfse.ident.cc.contrat
                            Case "AMCAIGUILLAGE"
                                carrentcode = facfse.ident.cc.aiguillage
                            Case "AMCROUTAGE"
                                carrentcode = facfse.ident.cc.Routage
                            Case "AMCHOTE"
                                carrentcode = facfse.ident.cc.hote
                            Case "AMCDOMAINE"
                                carrentcode = facfse.ident.cc.domaine
                            Case "AMCINDICTRT"
                                carrentcode = facfse.ident.cc.indictrt
                            Case "AMCTYPECONV"
                                carrentcode = facfse.ident.cc.typeconvention
                            Case "AMCADHERENT"
                                carrentcode = facfse.ident.cc.noadherent
                            Case "SECU"
                                carrentcode = Trim(VITALE.assure.Fields(VITALE_NUMERO_IMMAT))

                            ' At most 201 entries are read, stopping at the first empty
                            ' prestasaisie, and they are joined by the RTF paragraph break "\par
                            ' ". If the first entry is empty the output is empty.
                            Case "ACTES"
                                carrentcode = ""
                                For conut = 0 To 200
                                    If saisiefse(conut).prestasaisie = "" Then
                                        Exit For
                                    Else
                                        If conut > 0 Then
                                            carrentcode = carrentcode & "\par "
                                        Else
                                            carrentcode = ""
                                        End If
                                        ' An entry whose date differs from the invoice date in
                                        ' dd/mm/yyyy form gets that date and two spaces in front
                                        ' of its text. Entries on the invoice date show their text
                                        ' alone.
                                        If saisiefse(conut).datesaisie <> VB6.Format(facfse.ident.datfse, "dd/mm/yyyy") Then
                                            carrentcode = carrentcode & saisiefse(conut).datesaisie & "  "
                                        End If
                                        carrentcode = carrentcode & Trim(saisiefse(conut).prestasaisie)
                                    End If
                                Next conut

                            Case "NUMERO"
                                ' Str keeps a leading space for a positive number, so invoice 12
                                ' prints as " 12".
                                carrentcode = Str(facfse.ident.nofse(1))
                            Case "TOTALFAC"
                                ' At least one integer digit and exactly two decimals are shown,
                                ' so 5 prints as "5.00" and 1234.5 as "1234.50".
                                carrentcode = VB6.Format(montantf1910, "#######0.00")
                            Case "TOTALAMO"
                                carrentcode = VB6.Format(montantr1910, "#######0.00")
                            Case "TOTALASS"
                                carrentcode = VB6.Format(montanta1910, "#######0.00")
                            Case "TOTALAMC1"
                                carrentcode = VB6.Format(montantc1910, "#######0.00")
                            Case "TOTALAMC2"
                                carrentcode = VB6.Format(montantc1910, "#######0.00")
                            Case "MTRECU"
                                carrentcode = VB6.Format(donfds.montanttotalregle, "#######0.00")
                            Case Else
                                ' An unknown code is written back with its %, uppercased and with
                                ' its delimiter. For example, "%foo," comes out as "%FOO,".
                                carrentcode = "%" & carrentcode

                        End Select
                        ' For example, "%NOM," becomes the trimmed name followed by ",". A
                        ' delimiter that is a line break is also kept this way: it goes into
                        ' lenord instead of causing a PrintLine.
                        caractere = carrentcode & carretoileavant

                    End If
                End If
                ' caractere is an Object. Here it holds either the single character that was read,
                ' or the replacement followed by its delimiter.
                lenord = lenord + caractere

            End If

        Loop
        ' Writes the text after the last line feed. If the input ended with a line feed, this
        ' writes one extra empty line.
        PrintLine(2, lenord)
        FileClose(1) 'fermeture des fichiers
        FileClose(2)
        Cursor.Current = Cursors.Default
        Exit Sub
' Shows only the error number, then closes both files and restores the cursor. The partial output
' file is left in place.
err_open:
        MsgBox(Str(Err.Number))
        FileClose(1) 'fermeture des fichiers
        FileClose(2)
        Cursor.Current = Cursors.Default
    End Sub

End Module
