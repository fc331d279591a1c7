' Writes the payment-return rows of one batch (identrsp) from the retourpaiements table to a
' comma-separated export file. It writes one line per row with a non-zero amount, and optionally
' one closing line for the batch total. It first checks an INI flag and the export path, then
' opens the file on channel 3 and reads the rows in ident order. The payer taken from the first
' row, and the transfer label and accounting date left by the last row, carry over into the
' closing line.
Option Compare Text
Imports DAO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module mag2035

    ''' <summary>
    ''' nbecritures is only incremented here, never reset, so the caller must start it at the count
    ''' it wants. retmsg explains each failure, and the function returns True only after both loops
    ''' finish.
    ''' </summary>
    Function ev79exportrsp(ByVal identrsp As Integer, ByVal exporterdetail As Boolean, ByVal exporterreglement As Boolean, ByRef retmsg As String, ByRef nbecritures As Integer) As Boolean
        Dim Rtemp1, Rtemp2, Rtemp3, Rtemp4, Rtemp5, Rtemp6, Rtemp7, Rtemp8, Rtemp9, Rtemp10, Rtemp11, Rtemp12, Rtemp13, Rtemp14, Rtemp15, Rtemp16, Rtemp17, Rtemp18, Rtemp19, Rtemp20, Rtemp21, Rtemp22 As String
        Dim reponse As Boolean = False
        Rtemp3 = ""
        Rtemp22 = ""
        Rtemp5 = ""
        Rtemp8 = ""
        Rtemp12 = ""
        Rtemp2 = ""
        Dim tot_bordereau As Double
        Dim valdef As Integer
        Dim rs1 As Recordset
        ' A missing key reads as 0, so the export is refused unless lienag2035 is explicitly set
        ' to a non-zero value.
        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 0 Then
            retmsg = "Lien ag2035 non défini"
            Return False
        End If
        If UCase(varag2035n) <> "" Then
            ' An existing file is appended to. A new file is created only if its folder exists, or
            ' if the name has no backslash and so lands in the current directory.
            If Dir(varag2035n) <> "" Then
                FileOpen(3, varag2035n, OpenMode.Append)
            Else
                If InStrRev(varag2035n, "\") <> 0 Then
                    If Dir(Mid(varag2035n, 1, InStrRev(varag2035n, "\")), FileAttribute.Directory) <> "" Then
                        FileOpen(3, varag2035n, OpenMode.Output)
                    Else 'erreur sur le chemin
                        retmsg = "Chemin fichier invalide"
                        ' Exit Function leaves the Boolean result at its default, False.
                        Exit Function
                    End If
                Else 'pas dans le répertoire de base
                    FileOpen(3, varag2035n, OpenMode.Output)
                End If
            End If
        Else
            retmsg = "Fichier d'export non défini"
            Return False
        End If

        valdef = GetPrivateProfileint("general", "optionrspag", 0, tcecini)
        tot_bordereau = 0.0#
        rs1 = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & identrsp & " order by ident")
        ' Both EOF and BOF true means the batch has no rows. By this point the export file is
        ' already open, and created if it was new.
        If rs1.EOF And rs1.BOF Then
            retmsg = "Aucune écriture à exporter"
            rs1.Close()
            FileClose(3)
            Exit Function
        End If
        While Not rs1.EOF
            ' The payer reference is fixed from the first row only. It falls back to
            ' "regime/caisse" when payeur is empty.
            If Rtemp2 = "" Then
                If videsinull(rs1.Fields("payeur")) <> "" Then
                    Rtemp2 = videsinull(rs1.Fields("payeur"))
                Else
                    Rtemp2 = videsinull(rs1.Fields("regimeemetteur")) & "/" & videsinull(rs1.Fields("caisseemetteur"))
                End If
            End If
            ' Commas become periods so the label cannot split a field of the comma-separated line.
            ' This value and Rtemp12 are overwritten on every row.
            Rtemp8 = Replace(Trim(videsinull(rs1.Fields("libellevir1")) & " " & videsinull(rs1.Fields("libellevir2"))), ",", ".")
            Rtemp12 = If(IsDate(videsinull(rs1.Fields("Datecomptable"))), Format(CDate(videsinull(rs1.Fields("Datecomptable"))), "dd/MM/yyyy"), "")
            If exporterdetail Then
                ' Rows whose four amounts sum to zero produce no line, but they still go through
                ' the total below.
                If CSng(zerorsinull(rs1.Fields("montantact")) + zerorsinull(rs1.Fields("montantsup")) + zerorsinull(rs1.Fields("mtalsace")) + zerorsinull(rs1.Fields("mtcomp"))) <> 0 Then
                    Rtemp14 = VB6.Format((zerorsinull(rs1.Fields("montantact")) + zerorsinull(rs1.Fields("montantsup")) + zerorsinull(rs1.Fields("mtalsace")) + zerorsinull(rs1.Fields("mtcomp"))), "#####0.00")
                    Rtemp16 = ""
                    ' This forces a period as the decimal mark whatever the locale gives. For
                    ' example, 12.5 formatted as "12,50" has length 5, so position 3 becomes "."
                    ' and the result is "12.50".
                    Mid(Rtemp14, Len(Rtemp14) - 2, 1) = "."
                    ' The accounting date is used when it is valid and not Date.MinValue;
                    ' otherwise the date of care is used.
                    If IsDate(videsinull(rs1.Fields("Datecomptable"))) Then
                        If CDate(videsinull(rs1.Fields("Datecomptable"))) <> Date.MinValue Then
                            Rtemp1 = Format(CDate(videsinull(rs1.Fields("Datecomptable"))), "dd/MM/yyyy")
                        Else
                            Rtemp1 = Format(CDate(videsinull(rs1.Fields("Datedessoins"))), "dd/MM/yyyy")
                        End If
                    Else
                        Rtemp1 = Format(CDate(videsinull(rs1.Fields("Datedessoins"))), "dd/MM/yyyy")
                    End If
                    Rtemp11 = "01"
                    Rtemp9 = GetPrivateProfileint("ev79lienag2035", "bqedefaut", 1, tcecini)
                    Rtemp7 = ag_comptee2035
                    Rtemp10 = "100"
                    ' When fsecreation is non-zero the reference becomes "FSE" plus the number.
                    ' For example, 12345 gives "FSE12345", which exactly fills the 8 characters
                    ' kept on output.
                    If zerosinull(rs1.Fields("fsecreation")) = 0 Then
                        If videsinull(rs1.Fields("detlibelle")) = "" Then
                            Rtemp3 = videsinull(rs1.Fields("detlibelle"))
                        Else
                            Rtemp3 = videsinull(rs1.Fields("detlibelle"))
                        End If
                    Else
                        Rtemp3 = "FSE" & VB6.Format(zerosinull(rs1.Fields("fsecreation")), "####0")
                    End If
                    Rtemp5 = videsinull(rs1.Fields("nompatient")) & " " & videsinull(rs1.Fields("prenompatient")) & " " & Rtemp8
                    Rtemp15 = 2
                    Rtemp13 = "R"
                    Rtemp17 = ""
                    Rtemp4 = "1.0"
                    Rtemp6 = "0.00"
                    Rtemp18 = " "
                    Rtemp19 = ""
                    Rtemp20 = " "
                    Rtemp21 = Rtemp12
                    ' Each field is cut by Mid to a fixed maximum width. Text fields are quoted,
                    ' and an empty field sits between Rtemp20 and Rtemp15. The last field joins
                    ' payer and label with "|" and is not truncated.
                    PrintLine(3, Rtemp1 & ",""" & Mid(Rtemp11, 1, 2) & """,""" & Mid(Rtemp9, 1, 1) & """," & Mid(Rtemp14, 1, 10) & "," & Mid(Rtemp10, 1, 3) & ",""" & Mid(Rtemp5, 1, 36) & """,""" & Mid(Rtemp3, 1, 8) & """,""" & Mid(Rtemp13, 1, 1) & """,""" & Mid(Rtemp17, 1, 8) & """," & Mid(Rtemp6, 1, 10) & ",""" & Mid(Rtemp7, 1, 4) & """,""" & Mid(Trim(Rtemp16), 1, 8) & """," & Mid(Rtemp4, 1, 8) & ",""" & Mid(Rtemp18, 1, 1) & """,""" & Mid(Rtemp22, 1, 8) & """,""" & Mid(Rtemp19, 1, 1) & """,""" & Mid(Rtemp20, 1, 1) & """,,""" & Mid(Rtemp15, 1, 1) & """," & Rtemp21 & ",""" & Rtemp2 & "|" & Rtemp8 & """")
                    nbecritures += 1
                End If
            End If
            ' The total includes every row, even when exporterdetail is False.
            tot_bordereau = tot_bordereau + zerorsinull(rs1.Fields("montantact")) + zerorsinull(rs1.Fields("mtcomp")) + zerorsinull(rs1.Fields("mtalsace")) + zerorsinull(rs1.Fields("montantsup"))
            rs1.MoveNext()
        End While
        ' The closing line reuses the date and label left by the last row, so its date is empty if
        ' that row had no valid accounting date. Its reference is the payer cut to 8 characters.
        If exporterreglement And tot_bordereau > 0.0 Then
            Rtemp14 = VB6.Format(tot_bordereau, "#####0.00")
            Rtemp16 = ""
            Mid(Rtemp14, Len(Rtemp14) - 2, 1) = "."
            Rtemp1 = Rtemp12
            Rtemp11 = "01"
            Rtemp9 = GetPrivateProfileint("ev79lienag2035", "bqedefaut", 1, tcecini)
            Rtemp7 = ag_comptee2035
            Rtemp3 = Rtemp2
            Rtemp5 = Rtemp8
            Rtemp15 = 2
            Rtemp10 = "100"
            Rtemp13 = "R"
            Rtemp17 = ""
            Rtemp4 = "1.0"
            Rtemp6 = "0.00"
            Rtemp18 = " "
            Rtemp19 = ""
            Rtemp20 = " "
            Rtemp21 = Rtemp12
            PrintLine(3, Rtemp1 & ",""" & Mid(Rtemp11, 1, 2) & """,""" & Mid(Rtemp9, 1, 1) & """," & Mid(Rtemp14, 1, 10) & "," & Mid(Rtemp10, 1, 3) & ",""" & Mid(Rtemp5, 1, 36) & """,""" & Mid(Rtemp3, 1, 8) & """,""" & Mid(Rtemp13, 1, 1) & """,""" & Mid(Rtemp17, 1, 8) & """," & Mid(Rtemp6, 1, 10) & ",""" & Mid(Rtemp7, 1, 4) & """,""" & Mid(Trim(Rtemp16), 1, 8) & """," & Mid(Rtemp4, 1, 8) & ",""" & Mid(Rtemp18, 1, 1) & """,""" & Mid(Rtemp22, 1, 8) & """,""" & Mid(Rtemp19, 1, 1) & """,""" & Mid(Rtemp20, 1, 1) & """,,""" & Mid(Rtemp15, 1, 1) & """," & Rtemp21 & ",""" & Rtemp2 & "|" & Rtemp8 & """")
            nbecritures += 1
        End If
        rs1.Close()
        rs1 = Nothing
        reponse = True
        FileClose(3)
        Return reponse
    End Function
End Module
