' Rate rules for several reimbursement checks, each returning a Short status and writing rates and
' a justification code back through ByRef arguments. traitt2ter splits a five-digit code into its
' first digit and last four digits, decides regime 9 itself and passes every other regime to
' traittgen. traitt3 and traitt36 read flags from the shared Strfse.facfse.ident structure, and
' traitt37 looks up a rate in the prestadiv table through bdd. In the rules decided here, 1 means
' a rate was set, 0 means the rule did not apply, and negative values report a failed check.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb

    '+----------------------------------------------------------------------------+
    '|  traitt2ter/3r                                                             |
    '+----------------------------------------------------------------------------+
    Function traitt2ter(ByRef t2tregimpat, ByRef t2ttyps, ByRef t2tcc, ByRef t2tald, ByRef t2tacc, ByRef t2tdate, ByRef t2tpresta, ByRef t2tspecia, ByRef tauxt2ter, ByRef tauxcomt2ter, ByRef justt2ter) As Short
        Dim t2cccpam As New VB6.FixedLengthString(1)
        Dim t2cccact As New VB6.FixedLengthString(4)
        ' The code is padded to five digits. For example, 10900 gives "1" and "0900", and 901
        ' gives "00901", which splits into "0" and "0901". A value of six or more digits keeps its
        ' first digit and its last four.
        t2cccpam.Value = VB.Left(VB6.Format(t2tcc, "00000"), 1)
        t2cccact.Value = VB.Right(VB6.Format(t2tcc, "00000"), 4)
        ' Regimes 1, 2, 10 and 90, and any regime not listed, go to traittgen unchanged. Only
        ' regime 9 is decided in this function.
        Select Case t2tregimpat
            Case 1, 2, 10, 90
                traitt2ter = traittgen(t2tregimpat, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
            Case 9
                ' The leading digit is checked first. For digits 1 to 3, t2tald must be "O" (full
                ' rate, then exit) or "N" (go on to the next check). Digit 0 goes on without any
                ' check, and any other digit returns -7.
                Select Case t2cccpam.Value
                    Case "1", "2", "3"
                        Select Case t2tald
                            Case ""
                                tauxt2ter = 0
                                justt2ter = 0
                                ' An empty t2tald returns -12 with a zero rate and justification.
                                ' The unknown-value branch below does the same, and both leave
                                ' tauxcomt2ter as it was.
                                traitt2ter = -12
                                Exit Function
                            Case "O"
                                tauxt2ter = 100
                                justt2ter = CShort(4)
                                traitt2ter = 1
                                Exit Function
                            Case "N"
                            ' The empty "N" case falls through to the check on the last four
                            ' digits.
                            Case Else
                                tauxt2ter = 0
                                justt2ter = 0
                                traitt2ter = -12
                                Exit Function
                        End Select
                    Case "0"
                        'null
                    Case Else
                        tauxt2ter = 0
                        justt2ter = 0
                        traitt2ter = -7
                        Exit Function
                End Select
                ' This check is reached only for leading digit 0, or for digits 1 to 3 with t2tald
                ' "N". The four digits and t2tpresta then pick the rate and its complement. For
                ' example, "0900" with "PH7" gives 65 and 35, which add up to 100.
                Select Case t2cccact.Value
                    Case "0900"
                        Select Case t2tpresta
                            Case "B"
                                tauxt2ter = 70
                                tauxcomt2ter = 30
                                justt2ter = CShort(0)
                                traitt2ter = 1
                            Case "SNG", "PHA", "PH1", "CPH", "UPH", "ORC", "ORP", "VAG", "VEH"
                                tauxt2ter = 100
                                tauxcomt2ter = 0
                                justt2ter = CShort(0)
                                traitt2ter = 1
                            Case "PH7", "PH4", "MX7"
                                tauxt2ter = 65
                                tauxcomt2ter = 35
                                justt2ter = CShort(0)
                                traitt2ter = 1
                            Case "PHN"
                                ' PHN stores -1 in the rate rather than a percentage, in every
                                ' branch where it appears.
                                tauxt2ter = -1
                                tauxcomt2ter = 0
                                justt2ter = CShort(0)
                                traitt2ter = 1
                            Case Else
                                tauxt2ter = 75
                                tauxcomt2ter = 25
                                justt2ter = CShort(0)
                                traitt2ter = 1
                        End Select
                    Case "0901"
                        If t2tpresta = "PHN" Then
                            tauxt2ter = -1
                            tauxcomt2ter = 0
                            ' Codes 0901 to 0904 set justification 5, while 0900 sets 0.
                            justt2ter = CShort(5)
                            traitt2ter = 1
                        Else
                            tauxt2ter = 100
                            tauxcomt2ter = 0
                            justt2ter = CShort(5)
                            traitt2ter = 1
                        End If
                    Case "0902", "0903", "0904"
                        Select Case t2tpresta
                            Case "PH4"
                                tauxt2ter = 65
                                tauxcomt2ter = 35
                                justt2ter = CShort(5)
                                traitt2ter = 1
                            Case "PHN"
                                tauxt2ter = -1
                                tauxcomt2ter = 0
                                justt2ter = CShort(5)
                                traitt2ter = 1
                            Case Else
                                tauxt2ter = 100
                                tauxcomt2ter = 0
                                justt2ter = CShort(5)
                                traitt2ter = 1
                        End Select
                    Case Else
                        ' Unknown last digits return -7, the same code as an unknown leading
                        ' digit.
                        tauxt2ter = 0
                        justt2ter = 0
                        traitt2ter = -7
                End Select
            Case 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                ' The literal 1 is passed in place of the regime, so traittgen sees regime 1 and
                ' the caller's t2tregimpat is not modified.
                traitt2ter = traittgen(1, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
            Case Else
                traitt2ter = traittgen(t2tregimpat, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
        End Select
    End Function

    '+----------------------------------------------------------------------------+
    '|  traitt3                                                                   |
    '+----------------------------------------------------------------------------+
    Function traitt3(ByRef t3regimpat, ByRef t3typs, ByRef t3cc, ByRef t3dateremb, ByRef t3presta, ByRef tauxt3, ByRef justt3) As Short
        ' Only the shared Strfse.facfse.ident flags are read, not the parameters. If either flag
        ' is "O", the result is 100% with justification 0. Otherwise the function returns 0 and
        ' writes no output.
        If Strfse.facfse.ident.matfse = "O" Or Strfse.facfse.ident.acctfse = "O" Then
            tauxt3 = 100
            justt3 = CShort(0)
            traitt3 = 1
        Else
            traitt3 = 0
        End If
    End Function

    '+----------------------------------------------------------------------------+
    '|  traitt35                                                                  |
    '+----------------------------------------------------------------------------+
    Function traitt35(ByRef t35regimpat, ByRef t35typs, ByRef t35cc, ByRef t35dateremb, ByRef t35presta, ByRef t35actexo, ByRef t35traitexo, ByRef tauxt35, ByRef justt35) As Short
        ' t35actexo is tested before t35traitexo, so when both are "O" the result takes
        ' justification 1, not 3.
        If t35actexo = "O" Then
            tauxt35 = 100
            ' A nonzero justification already present is kept; only a zero one is replaced.
            If justt35 = 0 Then justt35 = CShort(1)
            traitt35 = 1
        Else
            If t35traitexo = "O" Then
                tauxt35 = 100
                If justt35 = 0 Then justt35 = CShort(3)
                traitt35 = 1
            Else
                traitt35 = 0
            End If
        End If
    End Function

    '+----------------------------------------------------------------------------+
    '|  traitt36                                                                  |
    '+----------------------------------------------------------------------------+
    Function traitt36(ByRef t36regimpat, ByRef t36typs, ByRef t36cc, ByRef t36dateremb, ByRef datnaist36, ByRef t36presta, ByRef t36trentej, ByRef tauxt36, ByRef justt36) As Short
        ' Both the t36trentej flag and the shared actes_en_serie flag must hold. The other inputs,
        ' datnaist36 included, are not read.
        If t36trentej = "O" And Strfse.facfse.ident.actes_en_serie Then
            tauxt36 = 100
            justt36 = CShort(3)
            traitt36 = 1
        Else
            traitt36 = 0
        End If
    End Function


    '+----------------------------------------------------------------------------+
    '|  traitt37                                                                  |
    '+----------------------------------------------------------------------------+
    Function traitt37(ByRef t37regimpat, ByRef t37typs, ByRef t37cc, ByRef t37dateremb, ByRef t37presta, ByRef codbudget, ByRef tauxt37, ByRef justt37) As Short
        Dim queryt37 As String
        'Requete pour obtenir le Taux théorique AMPI selon N3 et N4
        queryt37 = "PARAMETERS pcodepresta Text ( 255 ); select * from prestadiv where codeprestation=[pcodepresta]"
        ' A temporary QueryDef binds the code as a parameter after Trim, so surrounding spaces in
        ' t37presta do not stop a match.
        Dim qdft37 As DAO.QueryDef = bdd.CreateQueryDef("", queryt37)
        qdft37.Parameters("pcodepresta").Value = Trim(t37presta)
        ' snapbase37 is not a local variable; the same module-level recordset is reopened on every
        ' call.
        snapbase37 = qdft37.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both true means no row matched. The function then returns -8 after closing
        ' the recordset and the query.
        If snapbase37.EOF And snapbase37.BOF Then
            tauxt37 = 0
            justt37 = 0 : traitt37 = -8
            snapbase37.Close() : qdft37.Close() : Exit Function
        Else
            ' Only the first matching row is read; any further rows for the same code are ignored.
            snapbase37.MoveFirst()
            ' Only "N3" selects the TRtheorAMPIN3 column. Any other codbudget value, including an
            ' empty one, reads TRtheorAMPI.
            If codbudget = "N3" Then
                tauxt37 = snapbase37.Fields("TRtheorAMPIN3").Value : justt37 = CShort(0) : traitt37 = 1
            Else
                tauxt37 = snapbase37.Fields("TRtheorAMPI").Value : justt37 = CShort(0) : traitt37 = 1
            End If
        End If
        ' Both objects are closed on the success path as well, before returning 1.
        snapbase37.Close()
        qdft37.Close()
    End Function


    '+----------------------------------------------------------------------------+
    '|  traitt4                                                                   |
    '+----------------------------------------------------------------------------+
    Function traitt4(ByRef t4regimpat, ByRef t4typs, ByRef t4cc, ByRef t4dateremb, ByRef t4presta, ByRef t4coeffk, ByRef tauxt4, ByRef justt4) As Short
        ' Test Interventions medicales
        If (t4presta = "ORT" Or t4presta = "TO" Or t4presta = "Z" Or t4presta = "K" _
         Or t4presta = "KE" Or t4presta = "KC" Or t4presta = "D" Or t4presta = "DC") _
          AndAlso t4coeffk >= 60S Then
            ' Eight listed codes qualify when the coefficient is at least 60, and they get 100%
            ' with justification 3. For example, "K" with 60 qualifies, while "K" with 59 or "C"
            ' with 80 returns 0 without touching the outputs.
            tauxt4 = 100
            justt4 = CShort(3)
            traitt4 = 1
        Else
            traitt4 = 0
        End If
    End Function

End Module
