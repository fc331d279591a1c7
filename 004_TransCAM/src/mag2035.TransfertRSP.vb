' Turns the payment-return rows of one reception into comma-separated lines written to an already
' open file, and supplies the lookups used along the way. transfertRSP reads each joined row and
' takes the third-party code from codetpamo when the ini option gerecodetpamo is set. It shapes
' the invoice number and patient label according to the optionrspag setting, prints the line, and
' can flag the row as processed. codetpamo and codetpcomp map regime, caisse and centre to a code
' through numbered ini entries, falling back to CPAM. OuvrirBaseAg7 and
' CompteHonorairesParDefautAg7 open a Jet database and read a default fee account from it. Option
' Compare Text makes string comparisons in this module case-insensitive.
Option Compare Text

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic

Partial Module mag2035


    ''' <summary>
    ''' Writes one line per row to file number 3, so the caller must have opened that file for
    ''' output first. No value is ever assigned to the result, so callers always get 0.
    ''' </summary>
    Public Function transfertRSP(ByVal norsp As Integer, ByVal marquertraites As Int16) As Integer
        Dim zone2a, typftiers As String
        Dim damo, birth As String
        Dim lescc As String = ""
        Dim codesortie, codeabattement, clerefglissant, rupture As String
        Dim codeautorisation, datetraitement, typenumero As String
        Dim montant, montaint, montverse As String
        Dim zcmplt As String
        Dim actiorg, bases As String
        zone2a = ""
        typftiers = ""
        damo = ""
        birth = ""
        codesortie = ""
        codeabattement = ""
        clerefglissant = ""
        rupture = ""
        codeautorisation = ""
        datetraitement = ""
        typenumero = ""
        montant = ""
        montaint = ""
        montverse = ""
        zcmplt = ""
        actiorg = ""
        bases = ""
        ' The layout option is read once, before the loop, and applies to every row of this
        ' reception.
        Dim optiontraceintg As Integer = 0
        optiontraceintg = GetPrivateProfileint("general", "optionrspag", 0, tcecini)
        sqlstr = "select * from retourpaiements inner join reception_ARL on reception_ARL.rec_code=retourpaiements.identrsp" _
           & " where identrsp=" & Trim(Str(norsp))
        Dim mhrs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' With no joined rows nothing is written and no row is marked.
        If mhrs.EOF And mhrs.BOF Then
            mhrs.Close()
            Exit Function
        End If
        While Not mhrs.EOF
            ''INTEGRATION EXTERNE
            Dim codeIntegrationExterne_ = videsinull(mhrs.Fields("rec_nom_fichier"))

            ' The four amounts are summed and negated, so 30 + 0 + 5.5 + 0 gives "-35.50", or
            ' "-35,50" under a locale that uses a decimal comma.
            montant = Format(-1 * (zerorsinull(mhrs.Fields("montantact")) + zerorsinull(mhrs.Fields("montantsup")) + zerorsinull(mhrs.Fields("mtalsace")) + zerorsinull(mhrs.Fields("mtcomp"))), "#####0.00")

            Dim regime_ As String
            Dim caisse_ As String
            Dim centre_ As String

            If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                typftiers = "CPAM"
            Else
                regime_ = videsinull(mhrs.Fields("regimeemetteur"))
                caisse_ = videsinull(mhrs.Fields("caisseemetteur"))
                centre_ = videsinull(mhrs.Fields("centreemetteur"))
                typftiers = codetpamo(regime_, caisse_, centre_)
            End If
            ' Format always yields two decimals, so the third character from the end is the
            ' decimal separator; forcing it to a dot turns "-35,50" into "-35.50" whatever the
            ' locale.
            Mid$(montant, Len(montant) - 2, 1) = "."
            datetraitement = Format(videsinull(mhrs.Fields("Datedessoins")), "dd/MM/yyyy")
            damo = "90"
            codesortie = "9"
            zone2a = "9000"
            ' Any option value outside 0 to 4 leaves typenumero and birth as empty strings for
            ' every row, because they are only assigned in these branches.
            Select Case optiontraceintg
                Case 0
                    '' NFacture - sorti prestations - DDN - DDS
                    If zerosinull(mhrs.Fields("fsecreation")) = 0 Then
                        typenumero = "0"
                    Else
                        If zerosinull(mhrs.Fields("fsecreation")) < 100000 Then
                            ' A small FSE number keeps all its digits, for example 4521 gives
                            ' "FSE4521".
                            typenumero = "FSE" & Format(zerosinull(mhrs.Fields("fsecreation")), "####0")
                        Else
                            ' Larger numbers keep their last seven digits so the result fits the
                            ' 8-character field, for example 1234567 gives "F1234567" and 12345678
                            ' gives "F2345678".
                            typenumero = "F" & Right(Format(zerosinull(mhrs.Fields("fsecreation")), "########0"), 7)
                        End If
                    End If
                    birth = videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient"))

                Case 1
                    '' NFacture - nom sans code porteur
                    '' DAMO si prestation sortie et FSE
                    If zerosinull(mhrs.Fields("fsecreation")) = 0 Then
                        typenumero = "0"
                    Else
                        ' Unlike option 0 there is no 7-digit cut here; the printed field keeps
                        ' only the first 8 characters.
                        typenumero = "FSE" & Format(zerosinull(mhrs.Fields("fsecreation")), "####0")
                    End If
                    ' A code longer than 34 characters leaves no room for the name.
                    birth = Left(videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient")), Math.Max(0, 34 - Len(codeIntegrationExterne_))) & " (" & codeIntegrationExterne_ & ")"
                Case 2
                    '' N FActure - nom patient
                    '' DAMO si prestation sortie et FSE
                    typenumero = Left(codeIntegrationExterne_, 8)
                    birth = videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient"))
                Case 3
                    '' N Facture - nom patient - F si fse
                    typenumero = Left(codeIntegrationExterne_, 8)
                    If zerosinull(mhrs.Fields("fsecreation")) = 0 Then
                        birth = videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient"))
                    Else
                        ' The name is cut so that name plus suffix fills 36 characters; with
                        ' fsecreation 42 the suffix " (FSE 42)" is 9 characters long, leaving 27
                        ' for the name. Trim removes the leading space that Str adds.
                        birth = Left(videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient")), 36 - Len(" (FSE " & Trim(Str(zerosinull(mhrs.Fields("fsecreation")))) & ")")) & " (FSE " & Trim(Str(zerosinull(mhrs.Fields("fsecreation")))) & ")"
                    End If

                Case 4
                    '' F
                    '' DAMO si prestation sortie et FSE
                    '' DN - DDS
                    If zerosinull(mhrs.Fields("fsecreation")) = 0 Then
                        ' Without an FSE the file name supplies the number and the plain name is
                        ' used; with an FSE the number follows option 0 and the file name is
                        ' appended to the name.
                        typenumero = Left(codeIntegrationExterne_, 8)
                        birth = videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient"))
                    Else
                        If zerosinull(mhrs.Fields("fsecreation")) < 100000 Then
                            typenumero = "FSE" & Format(zerosinull(mhrs.Fields("fsecreation")), "####0")
                        Else
                            typenumero = "F" & Right(Format(zerosinull(mhrs.Fields("fsecreation")), "########0"), 7)
                        End If
                        birth = Left(videsinull(mhrs.Fields("nompatient")) & " " & videsinull(mhrs.Fields("prenompatient")), Math.Max(0, 34 - Len(codeIntegrationExterne_))) & " (" & codeIntegrationExterne_ & ")"

                    End If
            End Select

            '' unitémonnétaire
            If videsinull(mhrs.Fields("devise")) = "E" Then
                ' A euro currency code "E" gives "2", anything else gives "1"; under Option
                ' Compare Text a lowercase "e" also matches.
                codeabattement = 2
            Else
                codeabattement = 1
            End If
            ' These remaining fields are constants, identical on every line.
            rupture = "0"
            '' refrglissant
            clerefglissant = "A"
            '' code autorisation
            codeautorisation = "REG"
            bases = "1.0"
            montaint = "0.00"
            montverse = " "
            lescc = ""
            actiorg = " "

            ' Text fields are wrapped in double quotes and numeric fields are not, each cut with
            ' Left to its fixed width; the empty pair of commas before the last field keeps an
            ' empty column in place.
            PrintLine(3, datetraitement & ",""" & Microsoft.VisualBasic.Left(damo, 2) & """,""" & Microsoft.VisualBasic.Left(codesortie, 1) & """," & Microsoft.VisualBasic.Left(montant, 10) & "," & Microsoft.VisualBasic.Left(rupture, 3) & ",""" &
                   Microsoft.VisualBasic.Left(birth, 36) & """,""" & Microsoft.VisualBasic.Left(typenumero, 8) & """,""" & Microsoft.VisualBasic.Left(clerefglissant, 1) & """,""" &
                   Microsoft.VisualBasic.Left(codeautorisation, 8) & """," & Microsoft.VisualBasic.Left(montaint, 10) & ",""" & Microsoft.VisualBasic.Left(zone2a, 4) & """,""" & Microsoft.VisualBasic.Left(Trim(typftiers), 8) & """," & Microsoft.VisualBasic.Left(bases, 8) &
                   ",""" & Microsoft.VisualBasic.Left(montverse, 1) & """,""" & Microsoft.VisualBasic.Left(zcmplt, 8) & """,""" & Microsoft.VisualBasic.Left(lescc, 1) & """,""" & Microsoft.VisualBasic.Left(actiorg, 1) & """,,""" & Microsoft.VisualBasic.Left(codeabattement, 1) & """")


            ' Only the value 6 flags rows; the dynaset's Edit and Update write "T" back to the
            ' database before moving on.
            If marquertraites = 6 Then
                mhrs.Edit()
                mhrs.Fields("retourtraite").Value = "T"
                mhrs.Update()
            End If
            mhrs.MoveNext()
        End While
        mhrs.Close()
    End Function

    ''' <summary>
    ''' Returns True when the code is one of the listed three-letter codes. Option Compare Text
    ''' makes the match case-insensitive, so "aco" also counts.
    ''' </summary>
    Public Function acteregroupementccam(ByRef entree As Object) As Boolean
        Dim codeccam As Object
        codeccam = entree
        If (codeccam = "ACO" OrElse codeccam = "ADA" OrElse codeccam = "ADC" OrElse codeccam = "ADI" OrElse codeccam = "ADE" OrElse codeccam = "ADP" OrElse codeccam = "ATM" OrElse codeccam = "AXI" OrElse codeccam = "DEN" OrElse (codeccam = "ADI" OrElse codeccam = "IMP") OrElse codeccam = "PAR" OrElse codeccam = "PDA" OrElse codeccam = "PFE" OrElse codeccam = "PFM" OrElse codeccam = "SDE" OrElse codeccam = "TOR") Then
            acteregroupementccam = True
        Else
            acteregroupementccam = False
        End If
    End Function

    ''' <summary>
    ''' Returns an open connection only when the file exists and Open succeeds. A missing file or
    ''' any exception leaves the result as Nothing.
    ''' </summary>
    Public Function OuvrirBaseAg7(ByRef base As String) As ADODB.Connection
        Try
            If Dir(base) <> "" Then
                Dim mconnexionAg7 As New ADODB.Connection
                mconnexionAg7.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                    "Data Source=" & base
                mconnexionAg7.Open()
                OuvrirBaseAg7 = mconnexionAg7
                Exit Function
            End If

        Catch excp As Exception

        End Try

    End Function

    ''' <summary>
    ''' Result starts at "7000" and becomes "7060" only when the first agfsys row, ordered by
    ''' libelle, has VALEUR "3". Values "1", "2", any other value and a missing row all keep "7000".
    ''' </summary>
    Public Function CompteHonorairesParDefautAg7(ByRef base As String) As String
        On Error GoTo erreur

        CompteHonorairesParDefautAg7 = "7000"

        Dim MaConnexionAg7 As New ADODB.Connection
        MaConnexionAg7 = OuvrirBaseAg7(base)
        Dim rs As New ADODB.Recordset

        ' If the database could not be opened the connection is Nothing, so reading State raises
        ' an error and control jumps to erreur with the result still "7000".
        If MaConnexionAg7.State Then
            rs.Open("select * from agfsys where cle = 'VNC' and code = 'NOMENC' order by libelle", MaConnexionAg7)
            If Not rs.EOF Then
                Select Case rs.Fields("VALEUR").Value
                    Case "1"
                        CompteHonorairesParDefautAg7 = "7000"
                    Case "2"
                        CompteHonorairesParDefautAg7 = "7000"
                    Case "3"
                        CompteHonorairesParDefautAg7 = "7060"
                End Select

            End If
            rs.Close()
            MaConnexionAg7.Close()
        End If

' Reached both after an error and on the normal path; each object is closed only if it is still
' open, so nothing is closed twice.
erreur:
        If Not rs Is Nothing AndAlso rs.State <> 0 Then rs.Close()
        If Not MaConnexionAg7 Is Nothing AndAlso MaConnexionAg7.State <> 0 Then MaConnexionAg7.Close()
    End Function

    '' Lecture du code Tpamo de l'organisme
    Public Function codetpamo(ByRef regime As String, ByRef caisse As String, ByRef centre As String) As String
        ''ces valeurs sont deja mises  a CPAM dans le reglement
        Dim i As Integer
        Dim zl As String
        Dim tfc As New FixedLengthString(255)
        Dim lgr As Integer

        ' Without a matching entry in the ini file, the result stays "CPAM".
        codetpamo = "CPAM"

        If GetPrivateProfileint("options", "nbparcodetpamo", 0, tcecini) > 0 Then
            ' Entries are numbered parcodetpamo1 to parcodetpamoN, with N taken from
            ' nbparcodetpamo; each has a partner corcodetpamoN holding the code to return.
            For i = 1 To GetPrivateProfileint("options", "nbparcodetpamo", 0, tcecini)
                lgr = GetPrivateProfileString("options", "parcodetpamo" & Format(i, "#0"), "", tfc.Value, 255, tcecini)
                ' GetPrivateProfileString returns the number of characters it copied, so only that
                ' many characters of the 255-character buffer are kept.
                zl = Microsoft.VisualBasic.Left$(tfc.Value, lgr)
                ' Only 9-character entries are used: 2 characters of regime, 3 of caisse, 4 of
                ' centre, so "01" & "751" & "0001" splits into 01, 751 and 0001.
                If Len(zl) = 9 Then
                    If compinterro(Microsoft.VisualBasic.Left(zl, 2), regime) Then
                        If compinterro(caisse, Microsoft.VisualBasic.Mid$(zl, 3, 3)) Then
                            If compinterro(centre, Microsoft.VisualBasic.Mid$(zl, 6, 4)) Then
                                ' The buffer is filled with spaces before the second read.
                                tfc.Value = Space(255)
                                lgr = GetPrivateProfileString("options", "corcodetpamo" & Format(i, "#0"), "", tfc.Value, 255, tcecini)
                                ' The loop never exits early, so when several entries match, the
                                ' last one decides the code.
                                codetpamo = Microsoft.VisualBasic.Left$(tfc.Value, lgr)
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Only mode 1 looks up the organism code; every other mode returns "CPAM".
    ''' </summary>
    Public Function codetpcomp(ByRef modegestion As Object, ByRef regime As Object, ByRef caisse As Object, ByRef centre As Object) As String

        codetpcomp = "CPAM"
        If modegestion = 1 Then
            codetpcomp = codetpamo(regime, caisse, centre)
        Else

        End If
    End Function

End Module
