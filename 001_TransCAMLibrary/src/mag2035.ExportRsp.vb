' Exports a client's payment-return rows (table retourpaiements, selected by identrsp) to the
' ag2035 export file named by varag2035n. Each exported entry becomes one comma-separated line
' written through file number 3. Both functions open the file the same way: they append if it
' exists, create it if its folder exists, and otherwise stop. ev79exportrsp writes optional
' per-row detail lines and one optional payment total line, and reports through retmsg and
' nbecritures. exportRSP_Ag2035 writes one negated line per row, with labels chosen by
' optionExport, and can flag rows as processed. Both need the module's bdd database open and
' tcecini pointing at the settings file.
Imports System.Deployment.Application
Imports System.Math
Imports DAO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileSystem
Imports Microsoft.VisualBasic.Compatibility

Partial Module mag2035

    ''' <summary>
    ''' Returns True only when the export finished; every early exit leaves it False with a reason
    ''' in retmsg. nbecritures is ByRef and is only ever incremented, never reset, so a caller
    ''' reusing one variable gets a running count across several calls. The payment-return rows
    ''' should already be matched with their payment before the export runs.
    ''' </summary>
    Function ev79exportrsp(ByVal identrsp As Integer, ByVal exporterdetail As Boolean, ByVal exporterreglement As Boolean, ByRef retmsg As String, ByRef nbecritures As Integer) As Boolean
        'Export du retour de paiement d'un client sur le format ag2035
        'Les factures folios RSP doivent avoir été pointées avec leur règlement

        Dim tvoieag2035 As String
        Dim nclientag2035 As String
        Dim referencepa2035 As String = ""
        Dim datedessoins As String = ""
        Dim libelleag2035 As String = ""
        Dim debitag2035 As String
        Dim libellepayeur As String = ""
        Dim codejournalag2035 As String
        Dim refexterne As String = ""
        Dim modetransfert As String
        Dim tiedser As String
        Dim datetraitement As String
        Dim ttvaseul As String
        Dim tidanal As String
        Dim tiddemplmt As String
        Dim tmp As String
        Dim tiddev As String
        Dim montanttva As String
        Dim codeligne As String
        Dim refpiece As String = ""
        Dim datecomptable As String
        Dim montantagtot As Double
        Dim Rst As DAO.Recordset
        Dim libelleutil As String = ""

        ev79exportrsp = False
        'détermination du lien ag2035
        Dim keyetude As String = "general"
        Dim nomkey As String = "lienag2035"
        ' A zero value for general/lienag2035 in the settings file (default 0) means the ag2035
        ' link is off, so nothing is opened or written.
        If GetPrivateProfileint(keyetude, nomkey, 0, tcecini) = 0 Then
            retmsg = "Lien ag2035 non défini"
            Exit Function
        Else
            If UCase(varag2035n) <> "" Then
                If Dir(varag2035n) <> "" Then
                    FileOpen(3, varag2035n, OpenMode.Append)
                Else
                    ' InStrRev returns 0 when the path has no backslash, which the If treats as
                    ' False; the path is then relative and the file is created in the current
                    ' directory.
                    If InStrRev(varag2035n, "\") Then

                        ' Dir with FileAttribute.Directory on the text up to and including the
                        ' last backslash is non-empty only if that folder exists, so a new file is
                        ' created only in an existing folder.
                        If Dir(Mid(varag2035n, 1, InStrRev(varag2035n, "\")), FileAttribute.Directory) <> "" Then
                            FileOpen(3, varag2035n, OpenMode.Output)
                        Else
                            retmsg = "Chemin fichier invalide"
                            Exit Function
                        End If
                    Else
                        FileOpen(3, varag2035n, OpenMode.Output)
                    End If
                End If

            Else
                retmsg = "Fichier d'export non défini"
                Exit Function
            End If
        End If
        ' The Finally below closes file 3 on every path out of the Try, including exceptions
        ' raised by the recordset or the writes.
        Try
        keyetude = "general"
        nomkey = "optionrspag"
        GetPrivateProfileint(keyetude, nomkey, 0, tcecini)
        montantagtot = 0
        ' Ordering by ident keeps the lines in record order, and it decides which row supplies the
        ' values the total line reuses.
        Rst = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & identrsp & " order by ident")
        If Rst.EOF And Rst.BOF Then
            retmsg = "Aucune écriture à exporter"
            FileClose(3)
            Exit Function
        End If
        While Not Rst.EOF
            'récupération du libellé du payeur
            If libellepayeur = "" Then
                If videsinull(Rst.Fields("payeur")) <> "" Then
                    libellepayeur = videsinull(Rst.Fields("payeur"))
                Else
                    libellepayeur = videsinull(Rst.Fields("regimeemetteur")) & "/" & videsinull(Rst.Fields("caisseemetteur"))
                End If
            End If
            'récupération de la référence du réglement
            referencepa2035 = Replace(Trim(videsinull(Rst.Fields("libellevir1")) & " " & videsinull(Rst.Fields("libellevir2"))), ",", ".")
            'récupération de la date comptable
            If IsDate(videsinull(Rst.Fields("Datecomptable"))) AndAlso Format(CDate(videsinull(Rst.Fields("Datecomptable"))), "dd/MM/yyyy") <> "01/01/0001" Then
                datedessoins = Format(CDate(videsinull(Rst.Fields("Datecomptable"))), "dd/MM/yyyy")
            Else
                datedessoins = Format(CDate(videsinull(Rst.Fields("Datedessoins"))), "dd/MM/yyyy")
            End If
            'export des lignes de detail si demande
            If exporterdetail Then
                'écriture des lignes de détails 
                If zerorsinull(Rst.Fields("montantact")) + zerorsinull(Rst.Fields("montantsup")) + zerorsinull(Rst.Fields("mtalsace")) + zerorsinull(Rst.Fields("mtcomp")) <> 0 Then
                    nclientag2035 = VB6.Format(zerorsinull(Rst.Fields("montantact")) + zerorsinull(Rst.Fields("montantsup")) + zerorsinull(Rst.Fields("mtalsace")) + zerorsinull(Rst.Fields("mtcomp")), "#####0.00")
                    tvoieag2035 = ""
                    ' Replaces the decimal separator with a period whatever the regional settings.
                    ' For example, a sum of 12.5 formatted under French settings is "12,50"; Len
                    ' is 5, so character 3 becomes "." and the field is "12.50".
                    Mid(nclientag2035, Len(nclientag2035) - 2, 1) = "."
                    datetraitement = datedessoins
                    ttvaseul = "01" 'condition uniquement definie en mode mutualiste
                    keyetude = "ev79lienag2035"
                    nomkey = "bqedefaut"
                    ' Reads the default bank from ev79lienag2035/bqedefaut, defaulting to 1. Only
                    ' its first character reaches the line.
                    tidanal = CStr(GetPrivateProfileint(keyetude, nomkey, 1, tcecini))
                    tiddemplmt = ag_comptee2035
                    tiddev = "100"
                    If zerosinull(Rst.Fields("fsecreation")) = 0 Then
                        If videsinull(Rst.Fields("detlibelle")) = "" Then
                            libelleag2035 = videsinull(Rst.Fields("detlibelle"))
                        Else
                            libelleag2035 = videsinull(Rst.Fields("detlibelle"))
                        End If

                    Else
                        libelleag2035 = "FSE" & VB6.Format(zerosinull(Rst.Fields("fsecreation")), "####0")
                    End If
                    libelleutil = videsinull(Rst.Fields("nompatient")) & " " & videsinull(Rst.Fields("prenompatient")) & " " & referencepa2035
                    modetransfert = 2
                    tiedser = "R"
                    refexterne = ""
                    tmp = "1.0"
                    montanttva = "0.00" 'uniquement valable en mode pharmaciens
                    codeligne = " "
                    codejournalag2035 = ""
                    debitag2035 = " "
                    datecomptable = datedessoins

                    ' Each field is cut with Mid to a fixed maximum width, for example 36 for the
                    ' user label and 8 for the ag2035 label. Text fields are wrapped in double
                    ' quotes, while amounts and dates are not. The last field joins the payer and
                    ' the transfer reference with "|".
                    PrintLine(3, datetraitement & ",""" & Mid(ttvaseul, 1, 2) & """,""" & Mid(tidanal, 1, 1) & """," & Mid(nclientag2035, 1, 10) & "," & Mid(tiddev, 1, 3) & ",""" & Mid(libelleutil, 1, 36) & """,""" & Mid(libelleag2035, 1, 8) & """,""" & Mid(tiedser, 1, 1) & """,""" & Mid(refexterne, 1, 8) & """," & Mid(montanttva, 1, 10) & ",""" & Mid(tiddemplmt, 1, 4) & """,""" & Mid(Trim(tvoieag2035), 1, 8) & """," & Mid(tmp, 1, 8) & ",""" & Mid(codeligne, 1, 1) & """,""" & Mid(refpiece, 1, 8) & """,""" & Mid(codejournalag2035, 1, 1) & """,""" & Mid(debitag2035, 1, 1) & """,,""" & Mid(modetransfert, 1, 1) & """," & datecomptable & ",""" & libellepayeur & "|" & referencepa2035 & """")
                    nbecritures += 1
                End If
            End If

            ' Every row is added to the total, whether or not detail lines are requested, so the
            ' total line can be written on its own.
            montantagtot = montantagtot + zerorsinull(Rst.Fields("montantact")) + zerorsinull(Rst.Fields("mtcomp")) + zerorsinull(Rst.Fields("mtalsace")) + zerorsinull(Rst.Fields("montantsup"))
            Rst.MoveNext()
        End While
        ' écriture de la ligne de total réglement
        If exporterreglement And montantagtot > 0 Then
            nclientag2035 = VB6.Format(montantagtot, "#####0.00")
            tvoieag2035 = ""
            Mid(nclientag2035, Len(nclientag2035) - 2, 1) = "."
            datetraitement = datedessoins
            ttvaseul = "01" 'condition uniquement definie en mode mutualiste
            keyetude = "ev79lienag2035"
            nomkey = "bqedefaut"
            tidanal = CStr(GetPrivateProfileint(keyetude, nomkey, 1, tcecini))
            tiddemplmt = ag_comptee2035
            tiddev = "100"
            ' In the total line the ag2035 label takes the payer name, cut to 8 characters when
            ' written, and the user label takes the transfer reference.
            libelleag2035 = libellepayeur
            libelleutil = referencepa2035
            modetransfert = 2
            tiedser = "R"
            refexterne = ""
            tmp = "1.0"
            montanttva = "0.00" 'uniquement valable en mode pharmaciens
            codeligne = " "
            codejournalag2035 = ""
            debitag2035 = " "
            datecomptable = datedessoins

            PrintLine(3, datetraitement & ",""" & Mid(ttvaseul, 1, 2) & """,""" & Mid(tidanal, 1, 1) & """," & Mid(nclientag2035, 1, 10) & "," & Mid(tiddev, 1, 3) & ",""" & Mid(libelleutil, 1, 36) & """,""" & Mid(libelleag2035, 1, 8) & """,""" & Mid(tiedser, 1, 1) & """,""" & Mid(refexterne, 1, 8) & """," & Mid(montanttva, 1, 10) & ",""" & Mid(tiddemplmt, 1, 4) & """,""" & Mid(Trim(tvoieag2035), 1, 8) & """," & Mid(tmp, 1, 8) & ",""" & Mid(codeligne, 1, 1) & """,""" & Mid(refpiece, 1, 8) & """,""" & Mid(codejournalag2035, 1, 1) & """,""" & Mid(debitag2035, 1, 1) & """,,""" & Mid(modetransfert, 1, 1) & """," & datecomptable & ",""" & libellepayeur & "|" & referencepa2035 & """")
            nbecritures += 1
        End If
        Rst.Close()
        Rst = Nothing

        ev79exportrsp = True
        Finally
            FileClose(3)
        End Try
    End Function
    ''' <summary>
    ''' Returns the number of lines written, or -1 after a message box when the file's folder does
    ''' not exist. The module's sqlstr variable is overwritten. Amounts are written negated, and
    ''' when marquertraités is True each exported row is flagged "T" in retourtraite.
    ''' </summary>
    Function exportRSP_Ag2035(ByVal noRSP As String, ByVal reference As String, ByVal optionExport As Integer, ByVal marquertraités As Boolean) As Integer
        'Export du retour de paiement d'un client sur le format ag2035
        'Les factures folios RSP doivent avoir été pointées avec leur règlement

        Dim tvoieag2035 As String
        Dim nclientag2035 As String
        Dim libelleag2035 As String = ""
        Dim debitag2035 As String
        Dim libelleutil As String = ""
        Dim codejournalag2035 As String
        Dim refexterne As String
        Dim modetransfert As String
        Dim tiedser As String
        Dim datetraitement As String
        Dim ttvaseul As String
        Dim tidanal As String
        Dim tiddemplmt As String
        Dim tmp As String
        Dim tiddev As String
        Dim montanttva As String
        Dim codeligne As String
        Dim refpiece As String = ""
        Dim datecomptable As String
        Dim Rst As DAO.Recordset
        Dim referencepa2035 As String

        Dim nbecritures As Integer
        'la connection est déjà ouverte
        If Dir(varag2035n) <> "" Then
            FileOpen(3, varag2035n, OpenMode.Append)
        Else
            If InStrRev(varag2035n, "\") Then

                ' Same folder check as in ev79exportrsp, using Left instead of Mid on the text up
                ' to the last backslash.
                If Dir(Microsoft.VisualBasic.Left(varag2035n, InStrRev(varag2035n, "\")), FileAttribute.Directory) <> "" Then
                    FileOpen(3, varag2035n, OpenMode.Output)
                Else
                    MsgBox("Chemin fichier invalide")
                    Return -1
                End If
            Else
                FileOpen(3, varag2035n, OpenMode.Output)
            End If
        End If
        Try
        nbecritures = 0
        ' Val keeps only the leading numeric part of noRSP, so text that is not a number yields 0
        ' and CLng places a whole number in the query. The dynaset type is what allows the
        ' Edit/Update below.
        sqlstr = "select * from retourpaiements where identrsp=" & CLng(Val(noRSP))
        Rst = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        If Not (Rst.EOF And Rst.BOF) Then
            While Not Rst.EOF
                referencepa2035 = reference
                ' The row's four amounts are summed and negated. Under French settings, a sum of
                ' 40 gives "-40,00"; Len is 6, so character 4 becomes "." below, giving "-40.00".
                nclientag2035 = VB6.Format(-1.0 * (zerorsinull(Rst.Fields("montantact")) + zerorsinull(Rst.Fields("montantsup")) + zerorsinull(Rst.Fields("mtalsace")) + zerorsinull(Rst.Fields("mtcomp"))), "#####0.00")
                ' The gerecodetpamo option is read again for each row. When it is off, every line
                ' carries "CPAM"; otherwise the line uses the value codetpamo returns for the
                ' row's emitting scheme and fund, with "0000" as the third argument.
                If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                    tvoieag2035 = "CPAM"
                Else
                    tvoieag2035 = codetpamo(videsinull(Rst.Fields("regimeemetteur")), _
                                            videsinull(Rst.Fields("caisseemetteur")), _
                                            "0000")
                End If

                Mid(nclientag2035, Len(nclientag2035) - 2, 1) = "."
                datetraitement = VB6.Format(videsinull(Rst.Fields("Datedessoins")), "dd/mm/yyyy")
                ttvaseul = "90"
                tidanal = "9"
                tiddemplmt = "9000"
                'Récupération du fse
                Select Case optionExport
                    Case 0
                        If zerosinull(Rst.Fields("fsecreation")) = 0 Then
                            libelleag2035 = "0"
                        Else
                            libelleag2035 = "FSE" & VB6.Format(zerosinull(Rst.Fields("fsecreation")), "####0")
                        End If
                        libelleutil = videsinull(Rst.Fields("nompatient")) & " " & videsinull(Rst.Fields("prenompatient"))
                    Case 1
                        If zerosinull(Rst.Fields("fsecreation")) = 0 Then
                            libelleag2035 = "0"
                        Else
                            libelleag2035 = "FSE" & VB6.Format(zerosinull(Rst.Fields("fsecreation")), "####0")
                        End If
                        ' The name is cut so that it and the bracketed reference fit in 36
                        ' characters, and is left out when the reference alone is too long.
                        libelleutil = Left(videsinull(Rst.Fields("nompatient")) & " " & _
                                           videsinull(Rst.Fields("prenompatient")), Max(0, 33 - Len(referencepa2035))) & _
                                                        " (" & referencepa2035 & ")"
                    Case 2
                        libelleag2035 = Left(referencepa2035, 8)
                        libelleutil = videsinull(Rst.Fields("nompatient")) & " " & videsinull(Rst.Fields("prenompatient"))
                    Case 3
                        libelleag2035 = Left(referencepa2035, 8)
                        If zerosinull(Rst.Fields("fsecreation")) = 0 Then
                            libelleutil = videsinull(Rst.Fields("nompatient")) & " " & videsinull(Rst.Fields("prenompatient"))
                        Else
                            ' The care-sheet suffix is built first and the name gets the remaining
                            ' room. For care sheet 1234, Trim(Str(1234)) is "1234", the suffix "
                            ' (FSE 1234)" is 11 characters, and 25 characters of the name remain.
                            libelleutil = Left(videsinull(Rst.Fields("nompatient")) & " " & _
                                               videsinull(Rst.Fields("prenompatient")), 36 - Len(" (FSE " & Trim(Str(zerosinull(Rst.Fields("fsecreation")))) & ")")) & _
                                                             " (FSE " & Trim(Str(zerosinull(Rst.Fields("fsecreation")))) & ")"
                        End If
                    Case 4
                        If zerosinull(Rst.Fields("fsecreation")) = 0 Then
                            libelleag2035 = Left(referencepa2035, 8)
                            libelleutil = videsinull(Rst.Fields("nompatient")) & " " & videsinull(Rst.Fields("prenompatient"))
                        Else
                            libelleag2035 = "FSE" & VB6.Format(zerosinull(Rst.Fields("fsecreation")), "####0")
                            ' For example, with the 6-character reference "VIR123", the name is
                            ' cut to 27 characters; adding " (" (2), the reference (6) and ")" (1)
                            ' makes exactly 36.
                            libelleutil = (Left(videsinull(Rst.Fields("nompatient")) & " " & _
                                                videsinull(Rst.Fields("prenompatient")), Max(0, 33 - Len(referencepa2035)))) & _
                                                " (" & referencepa2035 & ")"
                        End If

                End Select
                'devise
                If videsinull(Rst.Fields("devise")) = "E" Then
                    tiddev = 2
                Else
                    tiddev = 1
                End If
                modetransfert = "0" 'non traitée 
                tiedser = "A"
                refexterne = "REG"
                tmp = "1.0"
                montanttva = "0.00"
                codeligne = " " 'versable sur un compte null
                codejournalag2035 = "" 'aucune commande qui revient
                debitag2035 = " "
                ' The accounting date is left empty, so each line ends with a comma followed by an
                ' empty field.
                datecomptable = ""
                ' Uses the same quoting and width rules as the ag2035 lines in ev79exportrsp. The
                ' slot after the amount receives modetransfert, and the slot before the accounting
                ' date receives the currency code.
                PrintLine(3, datetraitement & ",""" & Left(ttvaseul, 2) & """,""" & Left(tidanal, 1) & """," & Left(nclientag2035, 10) & "," & Left(modetransfert, 3) & ",""" & Left(libelleutil, 36) & """,""" & Left(libelleag2035, 8) & """,""" & Left(tiedser, 1) & """,""" & Left(refexterne, 8) & """," & Left(montanttva, 10) & ",""" & Left(tiddemplmt, 4) & """,""" & Left(Trim(tvoieag2035), 8) & """," & Left(tmp, 8) & ",""" & Left(codeligne, 1) & """,""" & Left(refpiece, 8) & """,""" & Left(codejournalag2035, 1) & """,""" & Left(debitag2035, 1) & """,,""" & Left(tiddev, 1) & """," & datecomptable)
                nbecritures += 1
                'Mise à jour du flag retour traité si demande
                If marquertraités Then
                    ' Edit/Update writes the flag on the current row before MoveNext; moving first
                    ' would flag the next row instead.
                    Rst.Edit()
                    Rst.Fields("retourtraite").Value = "T"
                    Rst.Update()
                End If
                Rst.MoveNext()
            End While
        End If
        ' Setting Rst to Nothing after Close stops the Finally from closing it a second time on
        ' the normal path.
        Rst.Close()
        Rst = Nothing
        exportRSP_Ag2035 = nbecritures
        Finally
            ' On an exception the recordset may still be open, so it is closed here before the
            ' file.
            If Rst IsNot Nothing Then Rst.Close()
            FileClose(3)
        End Try

    End Function

End Module
