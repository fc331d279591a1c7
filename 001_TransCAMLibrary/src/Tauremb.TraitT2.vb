' Works out a reimbursement rate, a justification code and a Short status for a claim, using the
' regime, the ALD flag, the specialty, the service and the code held in the cc argument.
' traitt162bis works out the rate itself and returns 1 on success, 0 when the ALD answer is
' missing, and -7 or -12 for values it rejects. traitt2 and traitt2bis mostly pass the call on to
' traittgen, sometimes after rewriting the regime or the cc code. All results go back through
' ByRef arguments, so the caller's variables are overwritten.
Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb
    ''' <summary>
    ''' Splits cc into a leading digit, which decides the ALD handling, and a four-digit tail, which
    ''' picks the rate; the leading digit is checked first.
    ''' </summary>
    Public Function traitt162bis(ByRef t162bregimpat, ByRef t162btyps, ByRef t162bcc, ByRef t162bald, ByRef t162bacc, ByRef t162bdate, ByRef t162bpresta, ByRef t162bspecia, ByRef tauxt162b, ByRef justt162b) As Short
        Dim vcctete As New VB6.FixedLengthString(1)
        Dim vccqueue As New VB6.FixedLengthString(4)
        ' Padding to five digits means a cc of 1600 becomes "01600", giving tete "0" and queue
        ' "1600".
        vcctete.Value = Left(VB6.Format(t162bcc, "00000"), 1)
        vccqueue.Value = Right(VB6.Format(t162bcc, "00000"), 4)

        Select Case vcctete.Value
            Case "1", "2", "3"
                ' When the ALD answer is empty, the user is asked through a message box and 0 is
                ' returned without setting the rate or the justification.
                If t162bald = "" Then
                    MsgBox("Les Soins sont-ils en rapport avec l'ALD ?")
                    traitt162bis = 0
                    Exit Function
                End If
                Select Case t162bald
                    Case "O"
                        tauxt162b = 100
                        justt162b = CShort(4)
                        traitt162bis = 1
                        Exit Function
                    ' "N" falls through to the tail lookup below, just as a leading "0" does.
                    Case "N"
                    Case Else
                        tauxt162b = 0
                        justt162b = 0
                        traitt162bis = -12
                        Exit Function
                End Select
            Case "0"
            Case Else
                tauxt162b = 0
                justt162b = 0
                traitt162bis = -7
                Exit Function
        End Select

        Select Case vccqueue.Value
            Case "1600"
                Select Case t162bpresta
                    Case "IK", "IKM", "IKS"
                        tauxt162b = 100
                        justt162b = CShort(0)
                        traitt162bis = 1
                    Case "HN"
                        ' "HN" sets the rate to -1 rather than to a percentage.
                        tauxt162b = -1
                        justt162b = CShort(0)
                        traitt162bis = 1
                    Case Else
                        tauxt162b = 75
                        justt162b = CShort(0)
                        traitt162bis = 1
                End Select
            ' Example: cc 21601 with ALD "N" gives tete "2" and queue "1601", so the rate is 100
            ' with justification 5.
            Case "1601", "1602", "1603"
                tauxt162b = 100
                justt162b = CShort(5)
                traitt162bis = 1
            Case Else
                tauxt162b = 0
                justt162b = 0
                traitt162bis = -7
        End Select

    End Function

    ''' <summary>
    ''' Regime 7 with specialty 19, 36 or 1 is settled here from the last four cc characters, and
    ''' everything else goes to traittgen; a regime not listed returns 0 with no outputs set.
    ''' </summary>
    Public Function traitt2(ByRef t2regimpat, ByRef t2typs, ByRef t2cc, ByRef t2ALD, ByRef t2acc, ByRef t2date, ByRef t2presta, ByRef t2specia, ByRef tauxt2, ByRef tauxcomt2, ByRef justt2) As Short
        Dim cc As String
        traitt2 = 0

        Select Case t2regimpat
            Case 7
                Select Case t2specia
                    Case 19, 36
                        If t2ALD = "O" Then
                            ' The last four characters get a leading "0" before traittgen sees
                            ' them, so "71234" is passed as "01234".
                            traitt2 = traittgen(t2regimpat, t2typs, ("0" & Right(t2cc, 4)), t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
                        Else
                            cc = Right(t2cc, 4)

                            ' These direct matches set only tauxt2 and justt2; tauxcomt2 keeps
                            ' whatever the caller passed in and the function returns 0.
                            Select Case cc
                                Case "0705", "0713"
                                    tauxt2 = 100
                                    justt2 = 0
                                Case "0706", "0709"
                                    tauxt2 = 80
                                    justt2 = 0
                                Case "0708"
                                    tauxt2 = 0
                                    justt2 = 0
                                Case "0711"
                                    tauxt2 = 90
                                    justt2 = 0
                                Case Else
                                    traitt2 = traittgen(t2regimpat, t2typs, ("0" & Right(t2cc, 4)), t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
                            End Select
                        End If
                    Case 1
                        If t2ALD = "O" Then
                            traitt2 = traittgen(t2regimpat, t2typs, ("0" & Right(t2cc, 4)), t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
                        Else
                            Select Case Right(t2cc, 4)
                                Case "0711"
                                    tauxt2 = 90
                                    justt2 = 0
                                Case "0713", "0714", "0715", "0716"
                                    ' In these cases the rate is set to -1 rather than to a
                                    ' percentage.
                                    tauxt2 = -1
                                    justt2 = 0
                                Case Else
                                    traitt2 = traittgen(t2regimpat, t2typs, ("0" & Right(t2cc, 4)), t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
                            End Select
                        End If
                    Case Else
                        traitt2 = traittgen(t2regimpat, t2typs, ("0" & Right(t2cc, 4)), t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
                End Select
            Case 1, 2, 10, 90, 16, 17
                traitt2 = traittgen(t2regimpat, t2typs, t2cc, t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
            ' These regimes are rated as regime 1 by traittgen, while cc is passed unchanged.
            Case 5, 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                traitt2 = traittgen(1, t2typs, t2cc, t2ALD, t2acc, t2date, t2presta, t2specia, tauxt2, tauxcomt2, justt2)
        End Select

    End Function

    ''' <summary>
    ''' Works like traitt2 without the regime 7 table, but for regimes rated as regime 1 it also
    ''' rewrites a five-character cc.
    ''' </summary>
    Public Function traitt2bis(ByRef t2bregimpat, ByRef t2btyps, ByRef t2bcc, ByRef t2bALD, ByRef t2acc, ByRef t2bdate, ByRef t2bpresta, ByRef t2bspecia, ByRef tauxt2bis, ByRef tauxcomt2bis, ByRef justt2bis) As Short

        traitt2bis = 0
        Select Case t2bregimpat
            Case 1, 2, 7, 10, 16, 90

                traitt2bis = traittgen(t2bregimpat, t2btyps, t2bcc, t2bALD, t2acc, t2bdate, t2bpresta, t2bspecia, tauxt2bis, tauxcomt2bis, justt2bis)
            Case 5, 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                Try
                    ' A cc of Nothing skips traittgen, and 0 is returned.
                    If Not (t2bcc Is Nothing) Then
                        Dim ccbis As String
                        If Len(t2bcc) = 5 Then
                            ' The second and third characters are replaced with "01", so "12345"
                            ' becomes "10145"; a cc of any other length is passed unchanged.
                            ccbis = Mid(t2bcc, 1, 1) & "01" & Mid(t2bcc, 4, 2)
                            traitt2bis = traittgen(1, t2btyps, ccbis, t2bALD, t2acc, t2bdate, t2bpresta, t2bspecia, tauxt2bis, tauxcomt2bis, justt2bis)
                        Else
                            traitt2bis = traittgen(1, t2btyps, t2bcc, t2bALD, t2acc, t2bdate, t2bpresta, t2bspecia, tauxt2bis, tauxcomt2bis, justt2bis)
                        End If
                    End If
                Catch ex As Exception
                End Try

        End Select

    End Function

End Module
