' Works out a rate, a tauxcom value and a just code for a care item, returning 1 on success or a
' negative status. traitt92 and traitt92bis decide from the digits of a centre code, an ald flag
' and membership tests that prestaT21X and speciaT20X run against numbered sub-tables of T21X and
' T20X. traittgen reads the matching rows of tauremb1 through the shared bdd database and snapremb
' recordset, and prefers an exact accident or prestation match over a default row. Results go back
' through ByRef arguments, so callers read them from their own variables after the call.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Tauremb
    ''' <summary>
    ''' Fills tauxt92, tauxcomt92 and justt92 and returns 1, -7 when the centre code's leading digit
    ''' or last four digits are not handled, or -12 when the centre code has a non-zero leading
    ''' digit and ald is neither O nor N.
    ''' </summary>
    Function traitt92(ByRef t92regimpat As Object, ByRef t92typs As Object, ByRef t92cc As Object, ByRef t92ald As Object, ByRef t92acc As Object, ByRef t92date As Object, ByRef t92presta As Object, ByRef t92specia As Object, ByRef tauxt92 As Object, ByRef tauxcomt92 As Object, ByRef justt92 As Object) As Short
        Dim cc1t92 As New VB6.FixedLengthString(1)
        Dim cc3t92 As New VB6.FixedLengthString(4)

        'Analyse du taux de prise en charge si identification possible du centre de soin a partir du code centre

        cc1t92.Value = VB.Left(VB6.Format(t92cc, "0000"), 1)
        ' Format with 0000 pads to at least four digits, so 900 gives "0900" and a leading 0,
        ' while 10900 keeps all five digits and gives 1. This line pads to five digits and keeps
        ' the last four, so both values give "0900".
        cc3t92.Value = VB.Right(VB6.Format(t92cc, "00000"), 4)

        ' Cleared first so that the ald O branch and every early exit that does not set it still
        ' leave 0 in the caller's variable.
        tauxcomt92 = 0
        Select Case cc1t92.Value
            ' Only leading digits 0 to 3 continue. Any other digit, such as the 5 in 50900, falls
            ' to the -7 branch at the end.
            Case "1", "2", "3", "0"
                'Code Centre valide sur 5 positions
                If cc1t92.Value <> "0" Then
                    ' The ald check runs only when the leading digit is 1 to 3. O settles the
                    ' result at 100 with code 4 whatever the prestation, N falls through to the
                    ' tests on the last four digits, and an empty or any other value returns -12.
                    ' A code padded to a leading 0 skips this check.
                    Select Case True
                        Case t92ald = ""
                            tauxt92 = 0
                            justt92 = 0
                            traitt92 = -12
                            Exit Function
                        Case t92ald = "O"
                            tauxt92 = 100
                            justt92 = CShort(4)
                            traitt92 = 1
                            Exit Function

                        Case t92ald = "N"

                        Case Else
                            tauxt92 = 0
                            justt92 = 0
                            traitt92 = -12
                            Exit Function
                    End Select
                End If


                Select Case cc3t92.Value
                    ' Val turns an empty or non-numeric specialty into 0, which is then looked up
                    ' like any other number. The specialty is tried against T20X sub-table 4, then
                    ' sub-table 3. Within each branch a prestation found in a T21X table wins over
                    ' the literal HN test, HN yields the -1 rate, and anything else gets the
                    ' branch's default pair.
                    Case "0900"
                        If speciaT20X(4, Val(t92specia)) Then
                            If prestaT21X(5, Trim(CStr(t92presta))) Then
                                tauxt92 = 100
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            ElseIf prestaT21X(6, Trim(CStr(t92presta))) Then
                                tauxt92 = 75
                                tauxcomt92 = 25
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function
                            ElseIf t92presta = "HN" Then
                                tauxt92 = -1
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function
                            Else
                                ' Default pair for sub-table 4 specialties. Every pair set in this
                                ' function adds up to 100, except the HN case.
                                tauxt92 = 65
                                tauxcomt92 = 35
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            End If
                        ElseIf speciaT20X(3, Val(t92specia)) Then
                            If prestaT21X(4, Trim(CStr(t92presta))) Then
                                tauxt92 = 100
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            ElseIf t92presta = "HN" Then
                                tauxt92 = -1
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function
                            Else
                                tauxt92 = 75
                                tauxcomt92 = 25
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            End If
                        Else
                            If prestaT21X(7, Trim(CStr(t92presta))) Then
                                tauxt92 = 100
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            ElseIf t92presta = "HN" Then
                                tauxt92 = -1
                                tauxcomt92 = 0
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function
                            Else
                                tauxt92 = 75
                                tauxcomt92 = 25
                                justt92 = CShort(0)
                                traitt92 = 1
                                Exit Function

                            End If
                        End If

                    ' These four suffixes give 100 with code 5, whatever the prestation or
                    ' specialty.
                    Case "0901", "0902", "0903", "0904"
                        tauxt92 = 100
                        tauxcomt92 = 0
                        justt92 = CShort(5)
                        traitt92 = 1
                        Exit Function


                    ' Any other suffix after a valid leading digit, such as 0905, returns -7, just
                    ' as an invalid leading digit does.
                    Case Else

                        tauxt92 = 0
                        justt92 = 0
                        traitt92 = -7
                        Exit Function
                End Select
            Case Else

                tauxt92 = 0
                justt92 = 0
                traitt92 = -7
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' Uses the same centre-code split and ald handling as traitt92. For 0900, though, the
    ''' prestation is looked up in T21X sub-table 8 before the specialty is tested, and only
    ''' specialties in T20X sub-table 5 get 65/35 instead of 75/25.
    ''' </summary>
    Function traitt92bis(ByRef t92bregimpat As Object, ByRef t92btyps As Object, ByRef t92bcc As Object, ByRef t92bald As Object, ByRef t92bacc As Object, ByRef t92bdate As Object, ByRef t92Bpresta As Object, ByRef t92bspecia As Object, ByRef tauxt92bis As Object, ByRef tauxcomt92bis As Object, ByRef justt92bis As Object) As Short
        Dim cc1t92 As New VB6.FixedLengthString(1)
        Dim cc3t92 As New VB6.FixedLengthString(4)

        'Analyse du taux de prise en charge si identification possible du centre de soin a partir du code centre

        cc1t92.Value = VB.Left(VB6.Format(t92bcc, "0000"), 1)
        cc3t92.Value = VB.Right(VB6.Format(t92bcc, "00000"), 4)
        tauxcomt92bis = 0
        Select Case cc1t92.Value
            Case "1", "2", "3", "0"
                If cc1t92.Value <> "0" Then
                    Select Case True
                        Case t92bald = ""
                            tauxt92bis = 0
                            justt92bis = 0
                            traitt92bis = -12
                            Exit Function
                        Case t92bald = "O"
                            tauxt92bis = 100
                            justt92bis = CShort(4)
                            traitt92bis = 1
                            Exit Function

                        Case t92bald = "N"

                        Case Else
                            tauxt92bis = 0
                            justt92bis = 0
                            traitt92bis = -12
                            Exit Function
                    End Select
                End If

                Select Case cc3t92.Value
                    Case "0900"
                        ' Because the prestation test comes first, a prestation in sub-table 8 or
                        ' equal to HN decides the result even for a specialty in sub-table 5.
                        If prestaT21X(8, Trim(CStr(t92Bpresta))) Then
                            tauxt92bis = 100
                            tauxcomt92bis = 0
                            justt92bis = CShort(0)
                            traitt92bis = 1
                            Exit Function

                        ElseIf t92Bpresta = "HN" Then
                            tauxt92bis = -1
                            tauxcomt92bis = 0
                            justt92bis = CShort(0)
                            traitt92bis = 1
                            Exit Function
                        ElseIf speciaT20X(5, Val(t92bspecia)) Then

                            tauxt92bis = 65
                            tauxcomt92bis = 35
                            justt92bis = CShort(0)
                            traitt92bis = 1
                            Exit Function

                        Else
                            tauxt92bis = 75
                            tauxcomt92bis = 25
                            justt92bis = CShort(0)
                            traitt92bis = 1
                            Exit Function

                        End If
                    ' tauxcomt92bis is not set here, so it keeps the 0 written before the Select.
                    Case "0901", "0902", "0903", "0904"

                        tauxt92bis = 100
                        justt92bis = CShort(5)
                        traitt92bis = 1
                        Exit Function


                    Case Else

                        tauxt92bis = 0
                        justt92bis = 0
                        traitt92bis = -7
                        Exit Function

                End Select
            Case Else

                tauxt92bis = 0
                justt92bis = 0
                traitt92bis = -7
                Exit Function
        End Select
    End Function


    ''' <summary>
    ''' Queries tauremb1 by type, normalised centre code and a date inside the validity range, then
    ''' scans the rows for the best match. Returns -8 when no row applies. Otherwise it returns 1
    ''' with the default row's values, or gettaux's return when an exact match ends the scan early.
    ''' </summary>
    Function traittgen(ByRef genregimpat As Object, ByRef gentyps As Object, ByRef gencc As String, ByRef genald As Object, ByRef genacc As Object, ByRef gendate As Object, ByRef genpresta As Object, ByRef genspecia As Object, ByRef tauxgen As Single, ByRef tauxcomgen As Object, ByRef justgen As Short) As Short
        '---------------------------------------------------------------------------
        '---------------------Remboursement général Table tauremb1----------------
        Dim tauxdefaut As Short
        Dim justdefaut As Short
        Dim xcc As String
        ' Codes starting with 4, 5 or 6 are searched under a 0 prefix, so "41234" becomes "01234".
        ' Other codes are used as given.
        If Left(gencc, 1) = "4" Or Left(gencc, 1) = "5" Or Left(gencc, 1) = "6" Then
            xcc = "0" & Right(gencc, 4)
        Else
            xcc = gencc
        End If
        ' A regime of 7 with 01 in positions two and three is treated as 99. genregimpat is ByRef,
        ' so the caller's variable also becomes 99.
        If genregimpat = 7 Then
            If Mid(gencc, 2, 2) = "01" Then genregimpat = 99
        End If


        ' Regime 99 searches all regimes. Any other regime first opens the regimepat-filtered
        ' query only to see whether it is empty; if it is, sqlstr is rebuilt without that filter.
        ' In both cases the recordset is closed and the final sqlstr is opened again below. Single
        ' quotes in text values are doubled, and dates are written as #mm/dd/yyyy# literals.
        If genregimpat = 99 Then
            sqlstr = "select * from tauremb1 where typeps='" & Replace(Trim(CStr(gentyps)), "'", "''") & "' AND codecouverture='" & Replace(Trim(xcc), "'", "''") & "' AND debutvalid<=#" & VB6.Format(gendate, "mm/dd/yyyy") & "# AND finvalid>=#" & VB6.Format(gendate, "mm/dd/yyyy") & "#"
        Else
            sqlstr = "select * from tauremb1 where regimepat=" & Trim(Str(genregimpat)) & " AND typeps='" & Replace(Trim(CStr(gentyps)), "'", "''") & "' AND codecouverture='" & Replace(Trim(xcc), "'", "''") & "' AND debutvalid<=#" & VB6.Format(gendate, "mm/dd/yyyy") & "# AND finvalid>=#" & VB6.Format(gendate, "mm/dd/yyyy") & "#"
            snapremb = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If snapremb.EOF And snapremb.BOF Then
                'recherche erronnee donc reprise avec prise en compte de toutes les lignes
                sqlstr = "select * from tauremb1 where typeps='" & Replace(Trim(CStr(gentyps)), "'", "''") & "' AND codecouverture='" & Replace(Trim(xcc), "'", "''") & "' AND debutvalid<=#" & VB6.Format(gendate, "mm/dd/yyyy") & "# AND finvalid>=#" & VB6.Format(gendate, "mm/dd/yyyy") & "#"
            End If
            snapremb.Close()
            snapremb = Nothing
        End If
        snapremb = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)


        ' When no row is found even after the fallback, the result is -8 with rate and code at 0.
        If snapremb.EOF And snapremb.BOF Then
            tauxgen = 0
            justgen = 0
            traittgen = -8
            snapremb.Close()
            snapremb = Nothing
            Exit Function

        Else
            snapremb.MoveFirst()
        End If

        ' Each row is tested twice, once as an ald-free row and once against genald. A row with
        ' empty accident and empty prest is a default: its values are kept and the scan goes on,
        ' so a later default overwrites an earlier one. A row whose prest equals genpresta, or
        ' whose accident equals genacc with an empty or matching prest, ends the function at once
        ' with that row's values. Rows come in recordset order because the query has no ORDER BY.
        Do Until snapremb.EOF
            If snapremb.Fields("ald").Value Is System.DBNull.Value Or videsinull(snapremb.Fields("ald")) = "" Then
                If snapremb.Fields("accident").Value Is System.DBNull.Value Or videsinull(snapremb.Fields("accident")) = "" Then
                    If snapremb.Fields("prest").Value Is System.DBNull.Value Or videsinull(snapremb.Fields("prest")) = "" Then
                        traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                        ' CShort rounds tauxgen to a whole number, so a default rate of 65.5 is
                        ' stored as 66.
                        tauxdefaut = CShort(tauxgen)
                        justdefaut = justgen
                    Else
                        If snapremb.Fields("prest").Value = genpresta Then
                            traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                            snapremb.Close()
                            snapremb = Nothing
                            Exit Function
                        End If

                    End If
                Else
                    If snapremb.Fields("accident").Value = genacc Then
                        ' OrElse stops before the string comparison when prest is DBNull.
                        If snapremb.Fields("prest").Value Is System.DBNull.Value OrElse snapremb.Fields("prest").Value = "" Then
                            traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                            snapremb.Close()
                            snapremb = Nothing
                            Exit Function
                        Else
                            If snapremb.Fields("prest").Value = genpresta Then
                                traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                                snapremb.Close()
                                snapremb = Nothing
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
            ' When genald is empty, a row whose videsinull ald value is empty meets both this test
            ' and the one above. The first block's early exits come first, and a default row is
            ' simply recorded a second time with the same values.
            If videsinull(snapremb.Fields("ald")) = genald Then
                If snapremb.Fields("accident").Value Is System.DBNull.Value Or videsinull(snapremb.Fields("accident")) = "" Then
                    If videsinull(snapremb.Fields("prest")) = "" Then
                        traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                        tauxdefaut = CShort(tauxgen)
                        justdefaut = justgen
                    Else
                        If snapremb.Fields("prest").Value = genpresta Then
                            traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                            snapremb.Close()
                            snapremb = Nothing

                            Exit Function
                        End If

                    End If
                Else
                    If snapremb.Fields("accident").Value = genacc Then
                        If snapremb.Fields("prest").Value Is System.DBNull.Value OrElse snapremb.Fields("prest").Value = "" Then
                            traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                            snapremb.Close()
                            snapremb = Nothing
                            Exit Function
                        Else
                            If snapremb.Fields("prest").Value = genpresta Then
                                traittgen = gettaux(snapremb.Fields("tauxremb").Value, snapremb.Fields("justifexo").Value, tauxgen, justgen)
                                snapremb.Close()
                                snapremb = Nothing
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
            snapremb.MoveNext()
        Loop


        snapremb.Close()
        snapremb = Nothing
        ' tauxdefaut and justdefaut start at 0, so with no default row the result is 1 with 0 and
        ' 0. The -8 result comes only when a default row set both values below zero.
        If tauxdefaut < 0 And justdefaut < 0 Then

            tauxgen = 0
            justgen = 0
            traittgen = -8
        Else
            tauxgen = tauxdefaut
            justgen = justdefaut
            traittgen = 1
        End If
    End Function
    ''' <summary>
    ''' Returns the number formed by the second and third characters of cc, so "10900" gives 9. A
    ''' numeric 900 becomes "900" and gives 0, and non-digit characters also give 0 through Val.
    ''' </summary>
    Function traitfsesansvitale(ByRef regime As Object, ByRef typeprof As Object, ByRef cc As Object, ByRef ald As Object, ByRef acc As Object, ByRef sdate As Object, ByRef presta As Object, ByRef specia As Object, ByRef tauxi As Object, ByRef tauxcomind As Object, ByRef justind As Object) As Short
        Dim cc1 As Short
        'cas forcé de non presentation carte vitale
        cc1 = Val(Mid(cc, 2, 2))


        traitfsesansvitale = cc1

    End Function


    ''' <summary>
    ''' True when T21X holds at least one row for sub-table X with exactly this presta. Quotes are
    ''' doubled, so a value such as O'B stays a literal. The recordset is closed before returning.
    ''' </summary>
    Function prestaT21X(ByRef X As Short, ByRef presta As String) As Boolean
        Dim sqlstr As String
        Dim snaptmp As DAO.Recordset
        ' Str adds a leading space to a non-negative number, and Trim removes it before the value
        ' goes into the query.
        sqlstr = "select * from T21X where notable=" & Trim(Str(X)) & " and presta='" & Replace(presta, "'", "''") & "'"
        snaptmp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If snaptmp.EOF And snaptmp.BOF Then
            prestaT21X = False
        Else
            prestaT21X = True
        End If
        snaptmp.Close()
        snaptmp = Nothing
    End Function
    ''' <summary>
    ''' Runs the same existence test against T20X with a numeric specia, so the value needs no
    ''' quoting.
    ''' </summary>
    Function speciaT20X(ByRef X As Short, ByRef specia As Short) As Boolean
        Dim sqlstr As String
        Dim snaptmp As DAO.Recordset
        sqlstr = "select * from T20X where notable=" & Trim(Str(X)) & " and specia=" & Trim(Str(specia)) & ""
        snaptmp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If snaptmp.EOF And snaptmp.BOF Then
            speciaT20X = False
        Else
            speciaT20X = True
        End If
        snaptmp.Close()
        snaptmp = Nothing
    End Function

End Module
