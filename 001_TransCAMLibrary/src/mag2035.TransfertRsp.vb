' Exports payment-return rows for one reception as comma-separated lines to file number 3, which
' must already be open for output before transfertRSP is called. Rows come from retourpaiements
' joined to reception_ARL, and each one can be marked treated after it is written. Settings are
' read from the INI file named by tcecini. The helpers map an emitting regime, caisse and centre
' to a payer code through numbered INI entries, recognise CCAM grouping act codes, and read a
' default fee account from an Access database opened through ADO.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mag2035
	
    ''' <summary>
    ''' Writes one output line per row whose identrsp equals norsp. When marquertraites is 6, each
    ''' row's retourtraite field is also set to "T".
    ''' </summary>
    Public Function transfertRSP(ByVal norsp As Integer, ByVal marquertraites As Short) As Integer
        Dim lemontant As String
        Dim montantAu1ercarac As String
        Dim montantAu4emecarac As String
        Dim montantAu5emecarac As String

        Dim tauxdevaleur As String
        Dim pas As String

        Dim datesoins As String
        Dim regime As String
        Dim codeconsult As String
        Dim codeamo As String
        Dim lapriotvrmt As String
        Dim caisse As String
        Dim numfact As String
        Dim libéllé As String
        Dim iban As String
        Dim bic As String
        Dim nomprenom As String
        Dim rsAutoinc As DAO.Recordset
        Dim temprenumfact As String = ""
        Dim optionrspag As Integer = 0
        Dim nomfichpdf As String
        Const NomSection As String = "general"
        Const nomentree As String = "optionrspag"
        ' This option, read from section general with a default of 0, chooses how the invoice
        ' reference and the label are built for rows that have no detcodif.
        optionrspag = GetPrivateProfileint(NomSection, nomentree,
            0, tcecini
        )

        sqlstr = "select * from retourpaiements " &
            "inner join reception_ARL on reception_ARL.rec_code=retourpaiements.identrsp where identrsp=" & Trim(Str(norsp))

        rsAutoinc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' When the query returns no rows, the recordset is closed and nothing is written.
        If rsAutoinc.EOF And rsAutoinc.BOF Then rsAutoinc.Close() : Exit Function
        Do While Not rsAutoinc.EOF
            nomfichpdf = videsinull(rsAutoinc.Fields("rec_nom_fichier"))
            ' The amount is the negated sum of four fields, with nulls counted as zero. For
            ' example, montantact 20 and montantsup 5 with the other two null give -25, formatted
            ' with two decimals.
            lemontant = VB6.Format((zerorsinull(rsAutoinc.Fields("montantact")) + zerorsinull(rsAutoinc.Fields("montantsup")) +
                zerorsinull(rsAutoinc.Fields("mtalsace")) +
                zerorsinull(rsAutoinc.Fields("mtcomp"))) * -1, "#####0.00")

            ' The payer code stays "CPAM" unless gerecodetpamo is nonzero, in which case codetpamo
            ' maps the emitter fields.
            If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                caisse = "CPAM"
            Else
                caisse = codetpamo(videsinull(rsAutoinc.Fields("regimeemetteur")), videsinull(rsAutoinc.Fields("caisseemetteur")), videsinull(rsAutoinc.Fields("centreemetteur")))
            End If

            ' Overwrites the third character from the end with a period, so the decimal separator
            ' is "." whatever the locale. For example, "-25,00" (length 6) has position 4
            ' replaced, giving "-25.00".
            Mid(lemontant, Len(lemontant) - 2, 1) = "."
            datesoins = VB6.Format(videsinull(rsAutoinc.Fields("Datedessoins")), "dd/mm/yyyy")
            regime = "90"
            codeconsult = "9"
            numfact = "9000"
            ' Rows with a detcodif use detperiode followed by the detdeb date as ddMMyy for the
            ' reference, and detlibelle for the label.
            If videsinull(rsAutoinc.Fields("detcodif")) <> "" Then
                Dim datedebut As Date = CDate(videsinull(rsAutoinc.Fields("detdeb")))
                temprenumfact = Trim(videsinull(rsAutoinc.Fields("detperiode")) & datedebut.ToString("ddMMyy"))
                libéllé = videsinull(rsAutoinc.Fields("detlibelle"))
            Else
                Select Case optionrspag
                    Case 0
                        'on réimpute le no dossier zones *pour éviter de saisir à nouveau à main les relevés 
                        If zerosinull(rsAutoinc.Fields("fsecreation")) = 0 Then
                            temprenumfact = "0"
                        Else
                            ' FSE numbers below 100000 become "FSE" plus the number, for example
                            ' 4521 gives "FSE4521". Larger numbers keep only their last seven
                            ' digits after "F", for example 12345678 gives "F2345678". Both forms
                            ' fit the 8-character reference column written below.
                            If zerosinull(rsAutoinc.Fields("fsecreation")) < 100000 Then
                                temprenumfact = "FSE" & VB6.Format(zerosinull(rsAutoinc.Fields("fsecreation")), "####0")
                            Else
                                temprenumfact = "F" & Right(VB6.Format(zerosinull(rsAutoinc.Fields("fsecreation")), "########0"), 7)
                            End If
                        End If
                        libéllé = videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient"))
                    Case 1
                        If zerosinull(rsAutoinc.Fields("fsecreation")) = 0 Then
                            temprenumfact = "0"
                        Else
                            temprenumfact = "FSE" & VB6.Format(zerosinull(rsAutoinc.Fields("fsecreation")), "####0")
                        End If
                        ' Cuts the patient name so that the name plus " (" + file name + ")" fills
                        ' the 36-character label column. An 8-character file name leaves 25
                        ' characters of name, and 25 + 3 + 8 = 36.
                        libéllé = Left(videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient")), Math.Max(0, 33 - Len(nomfichpdf))) & " (" & nomfichpdf & ")"
                    Case 2
                        ' Options 2 and 3 use the first 8 characters of the reception file name as
                        ' the reference.
                        temprenumfact = Left(nomfichpdf, 8)
                        libéllé = videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient"))
                    Case 3
                        temprenumfact = Left(nomfichpdf, 8)
                        If zerosinull(rsAutoinc.Fields("fsecreation")) = 0 Then
                            libéllé = videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient"))
                        Else
                            ' Cuts the name so that it fits with the " (FSE n)" suffix in 36
                            ' characters. For example, FSE 4521 gives an 11-character suffix and
                            ' leaves 25 characters for the name.
                            libéllé = Left(videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient")), 36 - Len(" (FSE " & Trim(Str(zerosinull(rsAutoinc.Fields("fsecreation")))) & ")")) & " (FSE " & Trim(Str(zerosinull(rsAutoinc.Fields("fsecreation")))) & ")"
                        End If
                    ' Option 4 uses the file name as the reference when there is no FSE number.
                    ' Otherwise it builds the reference as option 0 does and appends the file name
                    ' to the label as option 1 does.
                    Case 4
                        If zerosinull(rsAutoinc.Fields("fsecreation")) = 0 Then
                            temprenumfact = Left(nomfichpdf, 8)
                            libéllé = videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient"))
                        Else
                            If zerosinull(rsAutoinc.Fields("fsecreation")) < 100000 Then
                                temprenumfact = "FSE" & VB6.Format(zerosinull(rsAutoinc.Fields("fsecreation")), "####0")
                            Else
                                temprenumfact = "F" & Right(VB6.Format(zerosinull(rsAutoinc.Fields("fsecreation")), "########0"), 7)
                            End If
                            libéllé = Left(videsinull(rsAutoinc.Fields("nompatient")) & " " & videsinull(rsAutoinc.Fields("prenompatient")), Math.Max(0, 33 - Len(nomfichpdf))) & " (" & nomfichpdf & ")"
                        End If
                End Select
            End If


            ' The currency flag "E" gives code 2 and any other value gives 1. The code is written
            ' as the last field.
            If videsinull(rsAutoinc.Fields("devise")) = "E" Then
                tauxdevaleur = 2
            Else
                tauxdevaleur = 1
            End If
            iban = "0"
            bic = "A"
            codeamo = "REG"
            montantAu1ercarac = "1.0"
            lapriotvrmt = "0.00"
            montantAu4emecarac = " "
            pas = ""
            montantAu5emecarac = " "
            ' Each value is cut with Left to a fixed column width. Text columns are wrapped in
            ' double quotes and numeric ones are not, and an empty unquoted column comes before
            ' the currency code.
            PrintLine(3, datesoins & ",""" & VB.Left(regime, 2) & """,""" & VB.Left(codeconsult, 1) & """," & VB.Left(lemontant, 10) & "," & VB.Left(iban, 3) & ",""" & VB.Left(libéllé, 36) & """,""" & VB.Left(temprenumfact, 8) & """,""" & VB.Left(bic, 1) & """,""" & VB.Left(codeamo, 8) & """," & VB.Left(lapriotvrmt, 10) & ",""" & VB.Left(numfact, 4) & """,""" & VB.Left(Trim(caisse), 8) & """," & VB.Left(montantAu1ercarac, 8) & ",""" & VB.Left(montantAu4emecarac, 1) & """,""" & VB.Left(nomprenom, 8) & """,""" & VB.Left(pas, 1) & """,""" & VB.Left(montantAu5emecarac, 1) & """,,""" & VB.Left(tauxdevaleur, 1) & """")
            ' The edit goes through the same dynaset that is being iterated, so the row is updated
            ' before MoveNext.
            If marquertraites = 6 Then
                rsAutoinc.Edit()
                rsAutoinc.Fields("retourtraite").Value = "T"
                rsAutoinc.Update()
            End If
            rsAutoinc.MoveNext()
        Loop
        rsAutoinc.Close()
    End Function
	
    ''' <summary>
    ''' Returns True only when entree equals one of the listed three-letter codes. With Option
    ''' Strict Off, the Object is compared as a string.
    ''' </summary>
    Function acteregroupementccam(ByRef entree As Object) As Boolean
        Select Case entree

            Case "ACO", "ADA", "ADC", "ADI", "ADE", "ADP", "ATM", "AXI", "DEN", "ADI", "IMP", "PAR", "PDA", "PFE", "PFM", "SDE", "TOR"
                acteregroupementccam = True
            Case Else
                acteregroupementccam = False
        End Select
    End Function
    ''' <summary>
    ''' Returns an open Jet connection when the file at base exists. When the file is missing or any
    ''' exception occurs, no value is assigned and the function returns Nothing.
    ''' </summary>
    Function OuvrirBaseAg7(ByRef base As String) As ADODB.Connection
        Try
            Try
                If Dir(base) <> "" Then
                    Dim connexion As ADODB.Connection = New ADODB.Connection
                    connexion.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & base
                    connexion.Open()
                    OuvrirBaseAg7 = connexion
                    Exit Function
                End If
            Catch exInterne As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Defaults to "7000". When the first agfsys row for VNC/NOMENC has VALEUR "3", the result is
    ''' "7060".
    ''' </summary>
    Function CompteHonorairesParDefautAg7(ByRef base As String) As String
        On Error GoTo ErrCompte
        Dim db As New ADODB.Connection
        Dim rs As New ADODB.Recordset
        CompteHonorairesParDefautAg7 = "7000"
        db = OuvrirBaseAg7(base)
        ' If OuvrirBaseAg7 returned Nothing, reading State raises an error, On Error jumps to
        ' ErrCompte, and the default is kept.
        If db.State Then
            rs.Open("select * from agfsys where cle = 'VNC' and code = 'NOMENC' order by libelle", db)
            If Not rs.EOF Then
                Select Case rs.Fields.Item("VALEUR").Value
                    Case "1"
                        CompteHonorairesParDefautAg7 = "7000"
                    Case "2"
                        CompteHonorairesParDefautAg7 = "7000"
                    Case "3"
                        CompteHonorairesParDefautAg7 = "7060"
                End Select
            End If
            rs.Close()
            db.Close()
        End If
' The normal path and the error path both end here. Only the objects that are still open get
' closed, so objects already closed above are not closed twice.
ErrCompte:
        If rs.State <> 0 Then rs.Close()
        If db IsNot Nothing AndAlso db.State <> 0 Then db.Close()
    End Function
    ''' <summary>
    ''' Defaults to "CPAM". Each INI entry parcodetpamoN, for N from 1 to nbparcodetpamo, is a
    ''' 9-character key: regime in positions 1-2, caisse in 3-5 and centre in 6-9. When all three
    ''' parts pass compinterro, the result is corcodetpamoN. The loop does not stop at a match, so
    ''' the last matching entry wins.
    ''' </summary>
    Function codetpamo(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As String
        codetpamo = "CPAM"
        If GetPrivateProfileint("options", "nbparcodetpamo", 0, tcecini) > 0 Then
            Dim maxtab As Integer
            Dim i As Integer
            Dim taille As Integer
            Dim ligne As New VB6.FixedLengthString(255)
            Dim retourtcecini As String
            maxtab = GetPrivateProfileint("options", "nbparcodetpamo", 0, tcecini)
            For i = 1 To maxtab
                taille = GetPrivateProfileString("options", "parcodetpamo" & VB6.Format(i, "#0"), "", ligne.Value, 255, tcecini
                )
                retourtcecini = Left(ligne.Value, taille)
                ' Entries that are not exactly 9 characters long are skipped.
                If Len(retourtcecini) = 9 Then
                    If compinterro(Left(retourtcecini, 2), regime) Then
                        If compinterro(caisse, Mid(retourtcecini, 3, 3)) Then

                            If compinterro(centre, Mid(retourtcecini, 6, 4)) Then

                                ' The fixed-length buffer is reset before the second read, and the
                                ' returned length then trims it to the value that was read.
                                ligne.Value = Space(255)
                                taille = GetPrivateProfileString("options", "corcodetpamo" & VB6.Format(i, "#0"), "", ligne.Value, 255, tcecini
                                )
                                codetpamo = Left(ligne.Value, taille)
                            End If
                        End If
                    End If
                End If

            Next
        End If


    End Function
    ''' <summary>
    ''' Only management mode 1 maps the emitter through codetpamo, and every other mode gives
    ''' "CPAM".
    ''' </summary>
    Function codetpcomp(ByRef modegestion As Object, ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As String
        codetpcomp = "CPAM"
        If modegestion = 1 Then
            codetpcomp = codetpamo(regime, caisse, centre)

        End If

    End Function
End Module
